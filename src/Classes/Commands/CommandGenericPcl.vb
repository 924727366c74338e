Imports System.Xml
Imports SmartRetailTester.Interfaces
Imports SmartRetailTester.Classes.XML
Imports SmartRetailTester.Classes.Commands
Imports EvtetecPayment

Namespace Classes.Commands
    ''' <summary>
    ''' Runs a generic PCL command built from the Request object. Request.GetXml produces the
    ''' request, so BuildRequestXml has nothing to build and returns 0.
    ''' </summary>
    Public Class CommandGenericPcl
        Inherits CXmlCommand
        Implements ICommand

        Private _pFunctionInput As CFunctionInput

        ''' <summary>
        ''' PCL Deal instance
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _deal As New RequestTreatment()

        ''' <summary>
        ''' Input object
        ''' </summary>
        ''' <remarks></remarks>
        Private _input As New Request()

        ''' <summary>
        ''' Output object
        ''' </summary>
        ''' <remarks></remarks>
        Private _globalObj As New GlobalObject()

        ''' <summary>
        ''' Command constructor
        ''' </summary>
        Public Sub New()
            ' Binds this instance's deal and request. Execute uses the deal passed in; ExecuteXml
            ' uses this one.
            Globals.CommandInit(_deal, _input)
        End Sub

        ''' <summary>
        ''' Returns the request that was sent for PCL, in XML format
        ''' </summary>
        Public Function GetXml() As String Implements ICommand.GetXml
            Dim xmlStr As String = _input.GetXml()
            Globals.Opener.txtRequestXML.Text = xmlStr
            Return xmlStr
        End Function

        Public Overrides Function BuildRequestXml() As Integer
            Return 0
        End Function

        'EDC-Y availability
        Public Function IsSupported() As Boolean Implements ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As EvtetecPayment.RequestTreatment) As Integer Implements ICommand.Execute
            _pFunctionInput = Globals.FunctionInput

            ' Set Transaction
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            ' _input lives as long as the command, so every field is reassigned on each run.
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "")
            _input.TermNo = _pFunctionInput.TermNo
            _input.SubCommand = _pFunctionInput.SubCommand

            ' The address goes only with Ping Address; any other subcommand sends none.
            _input.Address = If(_pFunctionInput.SubCommand = CEnums.SubCommand.PingAddress, _pFunctionInput.PingAddress, "")

            Globals.Opener.ClearOutputFields()
            ' The request is logged and shown before the build-only check, so build-only mode
            ' still displays it.
            Globals.Opener.AddToLog(GetXml(), True)

            Dim err As Integer
            Try
                ' End if in case of XML printing
                If (_pFunctionInput.IsBuildXmlOnly) Then
                    ' Build-only mode returns 0 without sending, and the output fields stay
                    ' cleared.
                    Return 0
                End If

                ' Send it  and Wait for reply
                err = deal.PerformingTransactionObj(_input, _globalObj)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                ' Any exception during the send is logged and reported as 20023.
                err = ErrorCode.CoreGeneralError
            End Try

            If err <> 0 Then
                Return err
            End If

            ' Parse the received message
            ResponseXML = _globalObj.Xml
            ' ParseResponseXml runs before XmlParse, and the first nonzero code is returned.
            err = ParseResponseXml()
            If Not err = 0 Then
                Return err
            End If

            err = XmlParse()

            If Not err = 0 Then
                Return err
            End If

            ' The response box is filled only when both parses succeed.
            Globals.Opener.txtResponse.Text = ResponseXML

            Return 0 'OK, general problems will return the console return code
        End Function

        Public Function ExecuteXml(xml As String) As Integer Implements ICommand.ExecuteXml
            Dim result As String = ""
            Dim err As Integer
            'Send the XML message and Wait for reply
            Try
                If _input Is Nothing Then
                    _input = New Request
                End If
                err = _deal.PerformingTransactionXml(xml, result)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            If err <> 0 Then Return err

            'Parse the received message
            ResponseXML = result

            err = ParseResponseXml()
            If err = 0 Then
                err = XmlParse()
            End If

            Return err
        End Function
    End Class
End Namespace
