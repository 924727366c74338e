' Sends a card swipe request and parses the reply with the base command's ParseResponseXml and
' XmlParse. The request carries the terminal id from the config file and the function input's
' terminal number and timeout. Execute goes through the caller's RequestTreatment, while
' ExecuteXml sends a raw XML string through the instance's own _deal; both stop at the first
' nonzero code.
Imports System.Xml
Imports SmartRetailTester.Interfaces
Imports SmartRetailTester.Classes.XML
Imports EvtetecPayment

Namespace Classes.Commands
    Public Class CommandSwipe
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
        Private ReadOnly _output As New GlobalObject()

        ''' <summary>
        ''' Command constructor
        ''' </summary>
        Public Sub New()
            Globals.CommandInit(_deal, _input)
        End Sub

        Public Overrides Function BuildRequestXml() As Integer
            ' Returns the fixed code 20006 and writes no RequestXML; the request for this command
            ' exists only as the Request object that GetXml serializes.
            Return 20006
        End Function

        'support only in CL
        Public Function IsSupported() As Boolean Implements ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) As Integer Implements ICommand.Execute
            Globals.CommandInit(deal, _input)
            ' Fields are rewritten on every call. RequestId is the local time to the second, so a
            ' time of 14:05:09 ends it in 140509, and two calls within one second share an id.
            _pFunctionInput = Globals.FunctionInput
            ' Set Transaction
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "")
            _input.TermNo = _pFunctionInput.TermNo
            _input.TimeoutInSeconds = _pFunctionInput.TimeoutInSeconds

            Globals.Opener.ClearOutputFields()
            ' GetXml both returns the serialized request for the log and copies it into the
            ' request text box, so the form shows the request even in build-only mode.
            Globals.Opener.AddToLog(GetXml(), True)

            Dim err As Integer
            Try
                ' End if in case of XML printing
                If (_pFunctionInput.IsBuildXmlOnly) Then
                    Return 0
                End If

                ' Send it  and Wait for reply
                err = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            ' A send error or caught exception returns here, before ResponseXML is assigned, so it
            ' keeps any value from an earlier call.
            If err <> 0 Then Return err

            'Parse the received message
            ResponseXML = _output.Xml

            err = ParseResponseXml()
            If (err = 0) Then
                err = XmlParse()
            End If

            Return err
        End Function

        Public Function ExecuteXml(xml As String) As Integer Implements ICommand.ExecuteXml
            Dim result As String = ""
            Dim err As Integer
            'Send the XML message and Wait for reply
            Try
                If _input Is Nothing Then
                    _input = New Request()
                End If
                ' Uses the instance's own _deal rather than the deal passed to Execute; _input is
                ' only recreated if Nothing and is not part of this send.
                err = _deal.PerformingTransactionXml(xml, result)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            If err <> 0 Then Return err

            'Parse the received message
            ResponseXML = result

            err = ParseResponseXml()
            If (err = 0) Then
                err = XmlParse()
            End If

            Return err
        End Function

        Public Function GetXml() As String Implements ICommand.GetXml
            ' Writing the text box is a side effect of every call, including the one Execute makes
            ' for logging.
            Dim xmlStr As String = _input.GetXml()
            Globals.Opener.txtRequestXML.Text = xmlStr
            Return xmlStr
        End Function
    End Class
End Namespace
