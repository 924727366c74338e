Imports EvtetecPayment

Namespace Classes.Commands

    ''' <summary>
    ''' Queries a transaction of the pin pad by its XField; "LAST" asks for the last one.
    ''' </summary>
    Public Class CommandTransactionQuery
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _output As New GlobalObject
        ''' <summary>
        ''' The constructor prepares the command's own _deal, and ExecuteXml sends through that one
        ''' rather than through the deal passed to Execute.
        ''' </summary>
        Sub New()
            CommandInit(_deal, _input)
        End Sub

        Public Function GetXml() As String Implements Interfaces.ICommand.GetXml
            Dim request As String = _input.GetXml()
            ' CApiFunction reads this box after the run to display the request, so on the
            ' ExecuteXml path it shows whatever text the box already held.
            Opener.txtRequestXML.Text = request
            Return request
        End Function

        Public Function IsSupported() As Boolean Implements Interfaces.ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) _
            As Integer Implements Interfaces.ICommand.Execute
            CommandInit(deal, _input)
            _pFunctionInput = FunctionInput
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            ' BuildUserDataField is not called here, so an empty XField is sent empty.
            _input.XField = _pFunctionInput.XField
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' Returning here leaves the request in the log but sends nothing.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                rc = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = _output.Xml
            rc = ParseResponseXml()
            ' XmlParse runs only when ParseResponseXml succeeded; otherwise its error code is
            ' returned.
            If rc = ErrorCode.Succeeded Then rc = XmlParse()
            Return rc
        End Function

        Public Overrides Function BuildRequestXml() As Integer
            ' Builds nothing and returns 0; the request text comes from _input.GetXml in GetXml.
            Return 0
        End Function

        Public Function ExecuteXml(ByVal xml As String) As Integer Implements Interfaces.ICommand.ExecuteXml
            Dim rc As Integer
            Dim response = ""
            Try
                ' Unlike Execute, this path skips ParseResponseXml and passes the response
                ' straight to XmlParse.
                rc = _deal.PerformingTransactionXml(xml, response)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = response
            Return XmlParse()
        End Function
    End Class

End Namespace
