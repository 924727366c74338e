' Sends a PIN pad configuration request and parses the reply. Two form check boxes choose what the
' request carries: no terminal id, the configured terminal id alone, or the terminal id plus
' settings taken from the function input. Execute fills _input from Globals.FunctionInput, logs it
' through GetXml, sends it with the caller's RequestTreatment, and then runs ParseResponseXml and
' XmlParse in turn. ExecuteXml instead sends a raw XML string through the instance's own _deal.
' BuildRequestXml does nothing and returns 0.
Imports EvtetecPayment
Imports SmartRetailTester.Interfaces
Imports SmartRetailTester.Classes.XML
Imports SmartRetailTester.Classes.Commands

Namespace Classes.Commands
    Public Class CommandPinPadConfiguration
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
        Private _output As New GlobalObject()

        ''' <summary>
        ''' Command constructor
        ''' </summary>
        Public Sub New()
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

        'supported
        Public Function IsSupported() As Boolean Implements ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) As Integer Implements ICommand.Execute
            Dim err As Short
            ' Runs the same initialization as the constructor, but with the deal passed in by the
            ' caller, which need not be the _deal created with this instance.
            Globals.CommandInit(deal, _input)
            ' Showing request received
            _pFunctionInput = Globals.FunctionInput
            ' Set Transaction
            _input.TermNo = _pFunctionInput.TermNo
            ' Clear pinpad TerminalId
            _input.TerminalId = String.Empty

            ' Clear fields setup
            _input.EnableIdleSwipe = String.Empty
            ' Every setting is blanked on each call because _input lives as long as the command;
            ' otherwise values from an earlier call would be sent again when the check boxes no
            ' longer ask for them.
            _input.ShvaTime = String.Empty
            _input.ShvaTimerType = String.Empty
            _input.IdleSwipeAddress = String.Empty
            _input.EnableSmartSwipe = String.Empty
            _input.BlockDoubleTrans = String.Empty
            _input.AccessControl = String.Empty
            _input.EnableFullPAN = String.Empty
            _input.CardInside = String.Empty
            _input.MustTranSteps = String.Empty
            _input.EnableTranSteps = String.Empty
            _input.TranStepsAddress = String.Empty
            _input.BlockAutoSwitchBatchDelete = String.Empty
            _input.PinpadLock = String.Empty
            _input.SkipDoubleTranCheck = String.Empty

            ' When the "without terminal id" box is checked, TerminalId and all settings stay
            ' empty and the Set box is ignored. Otherwise TerminalId comes from the config file.
            If Not Globals.Opener.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked Then
                _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "")
                ' Settings are filled only with the Set box checked; each boolean input is sent as
                ' the string 1 or 0.
                If Globals.Opener.CheckBoxSetPinPadConfiguration1.Checked Then
                    _input.ShvaTime = _pFunctionInput.ShvaTime
                    _input.ShvaTimerType = _pFunctionInput.ShvaTimerType
                    ' EnableIdleSwipe follows BlockIdleSwipe. True gives 1, and only then is
                    ' IdleSwipeAddress sent; false gives 0 with an empty address.
                    _input.EnableIdleSwipe = IIf(_pFunctionInput.BlockIdleSwipe, "1", "0")

                    If _pFunctionInput.BlockIdleSwipe Then
                        _input.IdleSwipeAddress = _pFunctionInput.IdleSwipeAddress
                    End If

                    _input.EnableSmartSwipe = IIf(_pFunctionInput.SmartSwipe, "1", "0")
                    _input.BlockDoubleTrans = IIf(_pFunctionInput.BlockDoubleTrans, "1", "0")
                    _input.AccessControl = IIf(_pFunctionInput.AccessControl, "1", "0")
                    _input.EnableFullPAN = IIf(_pFunctionInput.EnableFullPAN, "1", "0")
                    _input.CardInside = IIf(_pFunctionInput.CardInside, "1", "0")
                    _input.EnableTranSteps = IIf(_pFunctionInput.EnableTranSteps, "1", "0")
                    ' TranStepsAddress follows the same rule as the idle swipe address: it is sent
                    ' only when EnableTranSteps is true.
                    If (_pFunctionInput.EnableTranSteps) Then
                        _input.TranStepsAddress = _pFunctionInput.TranStepsAddress
                    Else
                        _input.TranStepsAddress = String.Empty
                    End If
                    _input.MustTranSteps = IIf(_pFunctionInput.MustTranSteps, "1", "0")
                    _input.BlockAutoSwitchBatchDelete = IIf(_pFunctionInput.BlockAutoSwitchBatchDelete, "1", "0")
                    _input.PinpadLock = IIf(_pFunctionInput.PinpadLock, "1", "0")
                End If
            End If

            ' Set Transaction
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")

            Globals.Opener.ClearOutputFields()
            Globals.Opener.AddToLog(GetXml(), True)

            Try
                ' In build-only mode the request has already been logged. The method returns 0
                ' without sending, so the result code and description on the form keep their
                ' previous values.
                If (_pFunctionInput.IsBuildXmlOnly) Then Return 0
                err = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            ' The form's result code and description reflect only the send result, success or
            ' failure; a later parse error is returned but not shown here.
            Globals.Opener.ResultCode = CStr(err)
            Globals.Opener.ResultDescription = Globals.ErrorHandler.GetResultDescription(err)
            If Not err = 0 Then Return err

            ' XmlParse runs only when ParseResponseXml returned 0, and the first nonzero code is
            ' returned.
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
                ' Sends through the instance's own _deal, not the deal given to Execute, and
                ' leaves the settings built by Execute untouched.
                err = _deal.PerformingTransactionXml(xml, result)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try

            ' A send error is returned before trying to parse the result.
            If (Not err = 0) Then
                Return err
            End If

            ResponseXML = result

            err = ParseResponseXml()
            If err = 0 Then
                err = XmlParse()
            End If
            Return err
        End Function
    End Class
End Namespace
