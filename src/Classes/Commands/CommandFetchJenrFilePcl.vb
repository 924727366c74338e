' Fetches a file for one terminal number. Execute fills the shared Request, logs it, sends it
' through the given RequestTreatment and runs ParseResponseXml, then XmlParse. ExecuteXml sends
' caller-supplied XML through the instance's own _deal and passes the response straight to
' XmlParse without ParseResponseXml.
Imports EvtetecPayment

Namespace Classes.Commands

    Public Class CommandFetchJenrFilePcl
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _output As New GlobalObject
        Sub New()
            CommandInit(_deal, _input)
        End Sub

        Public Function GetXml() As String Implements Interfaces.ICommand.GetXml
            Dim request As String = _input.GetXml()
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
            ' Fourteen-digit local time stamp, so calls within the same second share an ID.
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' Build-only mode ends here with 0, after GetXml has already logged and shown the
                ' request.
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
            If rc = ErrorCode.Succeeded Then rc = XmlParse()
            Return rc
        End Function
        Public Overrides Function BuildRequestXml() As Integer
            ' Returns 0 without building anything; Execute serialises the request through
            ' _input.GetXml instead.
            Return 0
        End Function
        Public Function ExecuteXml(ByVal xml As String) As Integer Implements Interfaces.ICommand.ExecuteXml
            Dim rc As Integer
            Dim response = ""
            Try
                If _input Is Nothing Then
                    _input = New Request
                End If
                rc = _deal.PerformingTransactionXml(xml, response)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = response
            ' ParseResponseXml is skipped on this path, unlike in Execute, so only XmlParse
            ' decides the returned code.
            rc = XmlParse()
            Return rc
        End Function
    End Class

End Namespace
