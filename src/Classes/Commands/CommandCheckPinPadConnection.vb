' Sends a connectivity check built from the caller's flags and returns a result code, showing the
' request and response XML in Opener's text boxes and log. Execute copies settings into the shared
' Request and logs it through GetXml. It then sends it through the RequestTreatment it receives
' and runs the inherited ParseResponseXml and XmlParse in turn, stopping at the first code that is
' not ErrorCode.Succeeded. ExecuteXml takes ready-made request XML instead and sends it through
' the instance's own _deal.
Imports EvtetecPayment

Namespace Classes.Commands

    Public Class CommandCheckPinPadConnection
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        ''' <summary>
        ''' Passed with _input to CommandInit in the constructor; ExecuteXml sends through this
        ''' field, whereas Execute uses the RequestTreatment given to it.
        ''' </summary>
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _output As New GlobalObject
        Sub New()
            CommandInit(_deal, _input)
        End Sub

        Public Function GetXml() As String Implements Interfaces.ICommand.GetXml
            Try
                ' Fills Opener.txtRequestXML as a side effect, so Execute's logging call also
                ' updates the display; an exception here is only logged.
                Dim _request As String = _input.GetXml()
                Opener.txtRequestXML.Text = _request
                Return _request
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
            End Try
            Return 0
        End Function

        Public Function IsSupported() As Boolean Implements Interfaces.ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) _
            As Integer Implements Interfaces.ICommand.Execute
            CommandInit(deal, _input)
            _pFunctionInput = FunctionInput
            ' Fourteen-digit local time to the second, so two calls within the same second carry
            ' the same RequestId.
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TimeoutInSeconds = _pFunctionInput.TimeoutInSeconds
            _input.TermNo = _pFunctionInput.TermNo 'Integer
            ' IIf yields "1" for True and "0" for False; e.g. CheckShva True with CheckTms False
            ' sends "1" and "0".
            _input.CheckShva = IIf(_pFunctionInput.CheckShva = True, "1", "0") '0 or 1
            _input.CheckSwitch = IIf(_pFunctionInput.CheckSwitch = True, "1", "0") '0 or 1
            _input.CheckEvtetecHost = IIf(_pFunctionInput.CheckEvtetecHost = True, "1", "0") '0 or 1
            _input.CheckTMS = IIf(_pFunctionInput.CheckTms = True, "1", "0") '0 or 1
            _input.CheckCertServer = IIf(_pFunctionInput.CheckCertServer = True, "1", "0") '0 or 1
            _input.CheckReportServer = IIf(_pFunctionInput.CheckReportServer = True, "1", "0") '0 or 1
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' Build-only mode returns 0 after the request XML has been logged and shown,
                ' without sending or touching ResponseXML.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                rc = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            ' A failed or throwing send returns here, before ResponseXML is replaced.
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = _output.Xml
            rc = ParseResponseXml()
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            rc = XmlParse()
            If rc = ErrorCode.Succeeded Then
                ' The raw response is displayed only when both parsing steps succeed.
                Opener.txtResponse.Text = ResponseXML
            End If
            Return rc
        End Function

        Public Overrides Function BuildRequestXml() As Integer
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
            If rc <> ErrorCode.Succeeded Then Return rc
            ResponseXML = response
            rc = ParseResponseXml()
            If rc = ErrorCode.Succeeded Then
                rc = XmlParse()
            End If
            Return rc
        End Function

    End Class

End Namespace
