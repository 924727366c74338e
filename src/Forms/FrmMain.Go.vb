' Runs the main form's Go action and feeds its results back into the screen. A click on the Go
' button runs one execution, or counts down a set number of them in endless-cycle mode. Each
' execution can open a TCP steps window, saves the IP address and file path to the registry, and
' fills the shared _functionInput from the form's controls. It then clears the old output and
' calls ApiFunctions.ExecuteApiFunction. Afterwards the request and response XML are written to
' files and shown in two web browsers. A pin pad configuration response is also parsed back into
' the checkboxes. The shared state between runs is _functionInput, LoopCounter, _onLoad and the
' form's Enabled flag.
Imports System.IO
Imports System.Windows
Imports UtilsLib
Imports EvtetecPayment
Imports SmartRetailTester.Classes
Imports SmartRetailTester.Classes.CEnums
Imports System.Net.Sockets
Imports System.Net
Imports SmartRetailTester.Forms


Namespace Forms
Partial Public Class FrmMain
    Inherits Form

    ''' <summary>
    ''' When the settings dialog returns anything other than Ok, nothing on the form changes. After
    ''' Ok, the Start menu item follows the payment-service flag, and the status strip is refreshed
    ''' only when that item ends up enabled.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim res As MsgBoxResult = FrmGeneralSettings.ShowDialog(Globals.RegistryManager.GeneralOptions)

        If res <> MsgBoxResult.Ok Then
            Return
        End If
        UpdateControls()
        StartToolStripMenuItem.Enabled = GlobalObject.WithEvtetecPaymentService
        If StartToolStripMenuItem.Enabled Then
            UpdateStatusStrip()
        End If
    End Sub

    ''' <summary>
    ''' Switches the Go button between its idle and busy looks. Both are measured from the stored
    ''' original geometry, so repeated calls never add up. With an original width of 100, the idle
    ''' width is 96 and the busy width is 104. The busy look also moves the button 2 pixels up and
    ''' left, and the idle look moves it 2 pixels down and right.
    ''' </summary>
    Private Sub SetButtonGo1(isEnabled As Boolean)
        If isEnabled Then
            If Not Enabled Then
                Enabled = isEnabled
            End If
            ButtonGo1.Left = _buttonGo1Left + 2
            ButtonGo1.Top = _buttonGo1Top + 2
            ButtonGo1.Height = _buttonGo1Height - 4
            ButtonGo1.Width = _buttonGo1Width - 4
            ButtonGo1.Text = "Go"
            ButtonGo1.BackColor = Color.Transparent
        Else
            ' The form is disabled only while loop iterations remain. btnGo_Click decrements
            ' LoopCounter before this call, so a run of 3 disables the form on the first two
            ' passes (counter 2 and 1) but not on the last one (counter 0).
            If LoopCounter > 0 Then
                Enabled = isEnabled
            End If
            ButtonGo1.Left = _buttonGo1Left - 2
            ButtonGo1.Top = _buttonGo1Top - 2
            ButtonGo1.Height = _buttonGo1Height + 4
            ButtonGo1.Width = _buttonGo1Width + 4
            ButtonGo1.Text = "      In Process..."
            ButtonGo1.BackColor = Color.Azure
        End If
        ' Forces a repaint now, because the execution that follows blocks the message loop until
        ' it returns.
        ButtonGo1.Refresh()
    End Sub

    ''' <summary>
    ''' Runs Go once, or in endless-cycle mode as many times as the counter box says, showing the
    ''' remaining count as it goes. In single mode the box is reset to "1" and the loop returns
    ''' after the first pass.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGo1.Click

        panelConnectedError.Visible = False
        WebBrowser1.Visible = True

        If CheckBoxEndlessCycle.Checked Then
            ' The placeholder "Till", an empty box and "0" all fall back to 10 runs. Any other
            ' text that is not a number makes Convert.ToInt32 throw here.
            If TextBoxMaximumLoopCounter.Text = "Till" Or TextBoxMaximumLoopCounter.Text = "" Or TextBoxMaximumLoopCounter.Text = "0" Then
                TextBoxMaximumLoopCounter.Text = "10"
            End If

            LoopCounter = Convert.ToInt32(TextBoxMaximumLoopCounter.Text)
        Else
            LoopCounter = 1
            TextBoxMaximumLoopCounter.Text = "1"
        End If

        While LoopCounter > 0
            ' The counter is decremented before the run, so the box shows the runs still left
            ' after this one, and SetButtonGo1 sees 0 on the final pass.
            LoopCounter -= 1
            If CheckBoxEndlessCycle.Checked Then
                TextBoxMaximumLoopCounter.Text = LoopCounter
                TextBoxMaximumLoopCounter.Refresh()
                ' Lets the updated count paint and lets pending UI events run between executions.
                Application.DoEvents()
            End If

            ' Hides the browser panels and resets the ASCII-mode checkbox before the run, so
            ' output from the previous run is not shown meanwhile.
            PrepareWebBrowser(False)
            If MyTabControl.SelectedIndex <> 0 Then
                MyTabControl.SelectedIndex = 0 'If changed, Automatically shows the webbrowser
                MyTabControl.Refresh()
            End If
            LabelFinalNumberOfPoints.Visible = False
            PanelWebBrowser1.Visible = False
            PanelWebBrowser2.Visible = False
            SetButtonGo1(False)
            Go()
            SetButtonGo1(True)
            If lsvTest.SelectedRows.Count > 0 Then
                lsvTest.SelectedRows(0).Selected = False
            End If
            ' While the form is loading, the request and response views are not rebuilt.
            If _onLoad = False Then PrepareWebBrowser(True)
            If CheckBoxEndlessCycle.Checked Then
                Application.DoEvents()
            Else
                Return
            End If
            ' Only endless-cycle mode gets here, because single mode has already returned.
            btnAbort.Visible = True
        End While
    End Sub

    ''' <summary>
    ''' Writes only the running message count into the text box.
    ''' </summary>
    Protected Sub ShowProgress(ByVal totalMessages As Integer, ByVal messagesSoFar As Integer, ByVal done As Boolean)
        textBoxSaveRequestToTests.Text = messagesSoFar.ToString()
    End Sub

    ''' <summary>
    ''' Prepares and runs one API function, moving the progress bar from 1 to 44 and then to 100 on
    ''' success or 0 on failure. Errors from PerformCommand are passed to ErrorHandler rather than
    ''' returned, so the result is always 0.
    ''' </summary>
    Public Function Go(Optional eApiFunctionCode As Classes.CEnums.Functions = Classes.CEnums.Functions.None) As Integer
        Dim errnum As Integer
        lblErrorHandler.Text = ""

        UpdateProgressBar(1)
        If RegistryManager.GeneralOptions.IsTcpEnabled Then

            ' Any earlier steps window is closed before a new one is created, so only one stays
            ' open across runs.
            If steps IsNot Nothing Then
                steps.Close()
            End If

            ' IPAddress.Parse throws if the configured POS address is empty or malformed, and
            ' nothing in this method catches that.
            Dim st As New FrmSteps(System.Net.IPAddress.Parse(UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.POSIPAddress, "")), RegistryManager.GeneralOptions.TCPPortNumber)
            Dim del As EvtetecPayment.MyDelegates = myDelegatesNew
            del.IpAddres = UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.POSIPAddress, "")
            del.Port = RegistryManager.GeneralOptions.TCPPortNumber
            ' The delegates object gets the same address and port as the window, plus StepReceived
            ' as its step callback, and is then published through Globals.
            del.stepProperty = AddressOf StepReceived
            Classes.Globals.myDelegates = del
            Classes.Globals.steps = st
            steps.Show(Me)
        End If
        AddToLog("----------------[ Go ]----------------", True)

        ' Saves the current IP address and file path to the registry before the command runs, so
        ' they persist even if the command fails.
        RegistryManager.GeneralOptions.POSIPAddress = txtIPAddress.Text

        RegistryManager.GeneralOptions.SoftwareUpdateFolder = txtFullFilePath.Text
        RegistryManager.GeneralOptions.SaveAllOptionsInRegistry()
        UpdateProgressBar(44)

        errnum = PerformCommand(eApiFunctionCode, False)

        If errnum <> 0 Then
            ErrorHandler.HandleError(errnum)
            UpdateProgressBar(0)
        Else
            UpdateProgressBar(100)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Works out which function to run and then collects, initialises and executes it. An explicit
    ''' code takes priority over the combo selection, and qatestTab overrides both with
    ''' PerformingTransaction. Any exception while choosing the code is logged and returns 20006.
    ''' </summary>
    Private Function PerformCommand(Optional aEApiFunctionCode As Classes.CEnums.Functions = Classes.CEnums.Functions.None, Optional qatestTab As Boolean = False) As Integer
        Dim ApiFunctionCode As CEnums.Functions
        Try
            ' Interfaces other than the web-service one need PrepareAshraitPciDll to return 0
            ' first. A non-zero code is returned unchanged.
            If RegistryManager.GeneralOptions.InterfaceType <> CEnums.EnuInterface.InterfaceWS Then
                Dim errnum = PrepareAshraitPciDll()

                If errnum <> 0 Then Return errnum
            End If
            If aEApiFunctionCode <> CEnums.Functions.None Then
                ApiFunctionCode = aEApiFunctionCode
            Else
                ApiFunctionCode = CType(cboFunctions.SelectedItem, CEnums.Functions)
            End If
            If qatestTab Then
                ApiFunctionCode = CEnums.Functions.PerformingTransaction
            End If
        Catch ex As Exception
            DllLog(ex.Message)
            Return 20006
        End Try

        _functionInput.ApiFunctionCode = ApiFunctionCode

        ' Input is collected before ClearOutputFields runs. That order matters because clearing
        ' empties the transaction id box and can empty the PAN box, and collection reads both.
        Dim functionInputReturnCode = CollectFunctionInput(_functionInput)
        If functionInputReturnCode = 0 Then
            _functionInput.IsBuildXmlOnly = False
            ClearOutputFields()
            Globals.FunctionInput = _functionInput
            InitCommand(_functionInput)
            ' An empty string is passed as the QA XML for a normal run.
            Return PrepareApiFunctionsExecuteApiFunction("")
        End If
        Return functionInputReturnCode

    End Function


    ''' <summary>
    ''' Writes XML to a file and returns its absolute Uri for a web browser. If anything throws, the
    ''' exception is swallowed and the function returns Nothing.
    ''' </summary>
    Private Function PrepareWebBrowserFile(filename As String, xml As String) As Uri

        Try
            If xml = "" Then
                ' Empty XML is replaced by a minimal EMV_Output document with ResultCode -1, so
                ' the browser still has a valid page to show.
                xml = "<?xml version=" & """1.0""?>" & vbCrLf & "<EMV_Output>" & vbCrLf & "<ResultCode>-1</ResultCode>" & vbCrLf & "</EMV_Output>"
            End If

            If Globals.RegistryManager.GeneralOptions.SmartSignature = False Then xml = DictionaryHelp.AddCommentsToXml(xml)

            File.WriteAllText(filename, xml)

            Return New Uri(Path.GetFullPath(filename))
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' When the response's Command value is PinPadConfiguration, the response is saved to
    ''' _pinpadConfiguration. Whenever that file exists, from this run or an earlier one, its values
    ''' are copied onto the configuration controls.
    ''' </summary>
    Private Sub Command13Response()
        ' Takes the text between "<Command>" and the next "</", reduces it with NumberString and
        ' compares it with the enum values.
        Select Case UtilsL.NumberString(UtilsL.GetStringBetweenTwoStrings(txtResponse.Text, "<Command>", "</"))

            Case CEnums.Functions.PinPadConfiguration

                File.WriteAllText(_pinpadConfiguration, txtResponse.Text)

                Using objWriter As System.IO.StreamWriter = IO.File.CreateText(_pinpadConfiguration)
                    objWriter.WriteLine(txtResponse.Text)
                End Using
        End Select

        If File.Exists(_pinpadConfiguration) Then
            Dim strXmlContent As String = File.ReadAllText(_pinpadConfiguration)

            Dim shvaTime_fromIni As String = UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<ShvaTime>", "</")
            ' An empty or missing ShvaTime tag leaves the current box text as it is.
            If shvaTime_fromIni <> "" Then
                txtShvaTime.Text = shvaTime_fromIni
            End If

            ' Each checkbox is ticked only when its tag holds exactly "1". A missing tag, "0", or
            ' any other value unticks it.
            chkIdleSwipe.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<EnableIdleSwipe>", "</") = "1")
            chkSmartSwipe.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<EnableSmartSwipe>", "</") = "1")
            chkBlockDoubleTrans.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<BlockDoubleTrans>", "</") = "1")
            chkAccessControl.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<AccessControl>", "</") = "1")
            CheckBoxPinpadLock.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<PinpadLock>", "</") = "1")
            chkCardInside.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<CardInside>", "</") = "1")
            CheckBoxBlockAutoSwitchBatchDelete.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<BlockAutoSwitchBatchDelete>", "</") = "1")
            chkMustTranSteps.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<MustTransSteps>", "</") = "1")

            chkUseFullPAN.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<EnableFullPan>", "</") = "1")
            ' With Monitor ticked, transaction steps are forced on whatever the file says.
            If CheckBoxMonitor.Checked Then
                chkEnableTranSteps.Checked = True
            Else
                chkEnableTranSteps.Checked = (UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<EnableTransSteps>", "</") = "1")
            End If


            Dim TranStepsAddress = UtilsL.GetStringBetweenTwoStrings(strXmlContent, "<TransStepsAddress>", "</")

            ' An address containing "24321" is kept only when Monitor and transaction steps are
            ' both ticked. Because Monitor forces steps on, this means it is kept exactly when
            ' Monitor is ticked.
            If TranStepsAddress.Contains("24321") AndAlso ((CheckBoxMonitor.Checked = False) Or (chkEnableTranSteps.Checked = False)) Then
                TranStepsAddress = ""
            End If

            txtTranStepsAddress.Text = TranStepsAddress

        End If
    End Sub

    ''' <summary>
    ''' With view True, the request XML is shown in the first browser. When a response is ready, it
    ''' is shown in the second browser, parsed for pin pad settings, and XField is reloaded from the
    ''' ini. With view False, only the panels are hidden. Both modes untick ASCII mode, and it is
    ''' left enabled only in view mode. The function always returns True.
    ''' </summary>
    Private Function PrepareWebBrowser(view As Boolean)

        If view Then
            WebBrowser1.Url = PrepareWebBrowserFile(_filenameRequestXml, txtRequestXML.Text)
            If ResponseReady() Then
                WebBrowser2.Url = PrepareWebBrowserFile(_filenameResponseXml, txtResponse.Text)
                Command13Response()
                txtXField.Text = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.XField, "")
            End If
        End If
        CheckBoxRequestAsciiMode.Checked = False
        CheckBoxRequestAsciiMode.Enabled = view
        PanelWebBrowser1.Visible = view
        PanelWebBrowser2.Visible = view AndAlso ResponseReady()
        Return True
    End Function

    ''' <summary>
    ''' Runs the collected function and shows the wait cursor during the call. If the form is still
    ''' enabled, the browsers are hidden and the busy look is applied beforehand. If the form is
    ''' disabled, because a loop is mid-run, the busy look is kept and the result views are rebuilt
    ''' after the call.
    ''' </summary>
    Private Function PrepareApiFunctionsExecuteApiFunction(qaXml As String) As Integer
        Cursor = Cursors.WaitCursor

        If Enabled Then
            PrepareWebBrowser(False)
            SetButtonGo1(False)
        End If

        ' A non-zero result is handled here and also returned, and Go then passes the same code to
        ' ErrorHandler as well.
        Dim err = ApiFunctions.ExecuteApiFunction(_functionInput, qaXml)
        If err <> 0 Then
            ErrorHandler.HandleError(err)
        End If

        Cursor = Cursors.Default
        If Enabled = False Then
            SetButtonGo1(False)
            PrepareWebBrowser(True)
        End If

        ' Setting TopMost on and then off brings the form to the front without keeping it pinned
        ' there.
        TopMost = True ' show screen in front of calling screen (pin pad)
        TopMost = False
        Return err

    End Function

    ''' <summary>
    ''' Clears the response, receipt, transaction id and error fields, and empties the transaction
    ''' list through its clear button handler.
    ''' </summary>
    Public Sub ClearOutputFields()
        textBoxAddendumSettlResponse.Text = ""
        txtSimpleResponse.Text = ""
        txtQAResponse.Text = ""
        ' The PAN survives only for a PerformingTransaction with the J code at index 3. Any other
        ' combination clears it.
        If lstJCodes.SelectedIndex <> 3 Or cboFunctions.SelectedItem <> CEnums.Functions.PerformingTransaction Then
            textBoxPanCardNumber.Text = ""
        End If

        ' The continue-J2 controls are enabled only for that same combination. They are not
        ' updated when no function is selected or while the form is loading.
        If cboFunctions.SelectedItem <> Nothing AndAlso _onLoad = False Then

            ComboBoxContinueJ2.Enabled = (cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction AndAlso lstJCodes.SelectedIndex = 3)
            LabelContinueJ2.Enabled = ComboBoxContinueJ2.Enabled
        End If

        lblQaError.Text = String.Empty
        txtResponse.Text = String.Empty
        lblErrorHandler.Text = String.Empty

        txtTransactionId.Text = String.Empty

        txtdepositReport.Text = String.Empty
        txtCustomerReceipt.Text = String.Empty
        txtMerchantReceipt.Text = String.Empty
        btnClearTRANListView_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' A null or empty string gives 0. Whitespace or any non-numeric text makes Convert.ToInt32
    ''' throw, which CollectFunctionInput turns into 20006.
    ''' </summary>
    Private Function ConvertToInt32(inputStr As String) As Integer
        If String.IsNullOrEmpty(inputStr) Then
            Return 0
        Else
            Return Convert.ToInt32(inputStr)
        End If
    End Function

    ''' <summary>
    ''' Copies every input control into pFunctionInput and returns 0, a non-zero code from
    ''' BuildUserDataField, or 20006 if any step throws. It is ByRef because the communication-test
    ''' form can replace the whole object. Fields assigned before a failure remain set on the
    ''' object.
    ''' </summary>
    Private Function CollectFunctionInput(ByRef pFunctionInput As Classes.CFunctionInput) As Integer

        'Note: that this function modifies _functionInput
        Try
            ' Empty numeric fields become 0, and text that is no number returns 20006.
            pFunctionInput.Amount = ConvertToInt32(txtAmount.Text)
            pFunctionInput.StarsAmount = ConvertToInt32(txtStarsAmount.Text)
            pFunctionInput.AuthorizationNumber = txtAuthorizationNumber.Text.Trim()
            ' The Manpik code is the selected index, or an empty string when nothing is selected.
            If comboBoxAuthCodeManpik.SelectedIndex > -1 Then
                pFunctionInput.AuthorizationCodeManpik = comboBoxAuthCodeManpik.SelectedIndex
            Else
                pFunctionInput.AuthorizationCodeManpik = ""
            End If
            pFunctionInput.TermNo = ConvertToInt32(txtTermNo.Text)
            pFunctionInput.FileNo = ConvertToInt32(txtFileNumber.Text)
            pFunctionInput.Zdata = txtAddOnData.Text
            pFunctionInput.CurrentRecord = ConvertToInt32(txtCurrentRecord.Text)
            pFunctionInput.RecordsPerRequest = ConvertToInt32(txtRecordsPerRequest.Text.Trim())
            pFunctionInput.FirstPayment = ConvertToInt32(txtFirstPayment.Text)
            pFunctionInput.NotFirstPayment = ConvertToInt32(txtNotFirstPayment.Text)


            ' With no J code selected, DirectCast yields Nothing, and reading JCode throws, which
            ' ends the collection with 20006.
            Dim cJCodeContent = DirectCast(lstJCodes.SelectedItem, cJCode)
            pFunctionInput.J = cJCodeContent.JCode

            ' Transaction steps start switched off and are set again further down only for
            ' PinPadConfiguration.
            pFunctionInput.MustTranSteps = False 'always false
            pFunctionInput.EnableTranSteps = False
            pFunctionInput.TranStepsAddress = ""


            Dim currencyCode = DirectCast(lstCurrencyCodes.SelectedItem, CCurrencyCode)
            pFunctionInput.CurrencyCode = currencyCode.CurrencyCode

            pFunctionInput.TimeoutInSeconds = UtilsL.NumberString(UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.ANSTimeout, ""))

            ' Installment values are read only when the group's Tag is "1". Otherwise NoPayments
            ' and IndexPayment keep whatever the reused input object already holds.
            If grpInstallments.Tag = "1" Then
                pFunctionInput.NoPayments = ConvertToInt32(txtNoPayments.Text)
                pFunctionInput.FirstPayment = ConvertToInt32(txtFirstPayment.Text)
                pFunctionInput.NotFirstPayment = ConvertToInt32(txtNotFirstPayment.Text)
                If cmbIndexPayment.SelectedIndex > -1 Then
                    pFunctionInput.IndexPayment = cmbIndexPayment.SelectedItem
                End If


            End If

            Dim creditTermCode = DirectCast(lstCreditTerms.SelectedItem, CCreditTerm)
            pFunctionInput.CreditTerm = creditTermCode.CreditTerm

            pFunctionInput.PanEntryModeEntryMode = _cmbPanEntryModeEntryModeSelectedValue
            _cmbPanEntryModeEntryModeSelectedValue = CType(comboBox_PanEntryMode_EntryMode.SelectedValue, CEnums.Enu_PanEntryMode_EntryMode)

            ' The file path is looked up in the ini using the service id combo's Value. A combo
            ' with nothing selected throws here.
            pFunctionInput.FileName = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.OtherFullFilePath, comboBox_RetrieveFileName_ServiceId.SelectedItem.Value)
            pFunctionInput.CashbackAmount = ConvertToInt32(textBox_CashbackAmount_Surcharge.Text)

            If pFunctionInput.ApiFunctionCode = CEnums.Functions.DepositReport Then
                pFunctionInput.DepositDate = txtDepositDate.Text
            End If

            pFunctionInput.Mti = CType(comboBox_Mti_Language.SelectedValue, CEnums.Mti)

            pFunctionInput.XField = txtXField.Text.Trim()
            pFunctionInput.Pan = textBoxPanCardNumber.Text.Trim()

            If lstJCodes.SelectedIndex = 3 AndAlso ComboBoxContinueJ2.Text <> "" Then
                ' Only the first character of the continue-J2 text is sent.
                pFunctionInput.ContinueJ2 = ComboBoxContinueJ2.Text.Substring(0, 1)
            Else
                pFunctionInput.ContinueJ2 = ""

            End If

            pFunctionInput.WithEvtetecPaymentService = GlobalObject.WithEvtetecPaymentService

            pFunctionInput.ImageFullFilePath = txtFullFilePath.Text.Trim()

            pFunctionInput.OtherFullFilePath = txtFetchFileFullPath.Text.Trim()
            pFunctionInput.BatchNumber = txtBatchNumber.Text.Trim()
            pFunctionInput.Asmachta = txtAsmachta.Text.Trim()
            pFunctionInput.ShvaTime = txtShvaTime.Text.Trim()

            pFunctionInput.ShvaTimerType = CType(cboShvaTimerType.SelectedItem, CEnums.ShvaTimerType)

            Dim transactionType = DirectCast(listBox_TransactionType_Action.SelectedItem, cTransactionType)

            pFunctionInput.TransactionType = transactionType.TransactionType

            If txtTranStepsAddress.Text.Trim().Length < 8 Then
                txtTranStepsAddress.Text = ""
                chkEnableTranSteps.Checked = False
            End If

            If cboFunctions.SelectedItem = CEnums.Functions.PinPadConfiguration Then
                pFunctionInput.MustTranSteps = chkMustTranSteps.Checked
                pFunctionInput.EnableTranSteps = chkEnableTranSteps.Checked
                If chkEnableTranSteps.Checked Then
                    pFunctionInput.TranStepsAddress = txtTranStepsAddress.Text.Trim()
                Else
                    pFunctionInput.TranStepsAddress = ""
                End If
            End If
            ' The sub-command enum is the combo index plus one, so index 0 gives value 1. For
            ' every other function the ping box is cleared, so PingAddress is sent empty.
            If cboFunctions.SelectedItem = CEnums.Functions.GenericCommand Then
                pFunctionInput.SubCommand = CType(cboSubCommand.SelectedIndex + 1, CEnums.SubCommand)
            Else
                txtAddressForPing.Text = ""
            End If
            pFunctionInput.PingAddress = txtAddressForPing.Text
            pFunctionInput.SkipDoubleTranCheck = chkSkipDoubleTranCheck.Checked

            pFunctionInput.PinpadLock = CheckBoxPinpadLock.Checked
            ' A signature timeout of 0 is replaced with 30.
            If pFunctionInput.SignatureTimeout = 0 Then pFunctionInput.SignatureTimeout = 30
            pFunctionInput.BlockAutoSwitchBatchDelete = CheckBoxBlockAutoSwitchBatchDelete.Checked
            pFunctionInput.SwitchSend = CheckBoxSwitchSend.Checked
            pFunctionInput.GetToken = CheckBoxGetToken.Checked
            pFunctionInput.CardNumber = txtCardNumber.Text
            pFunctionInput.UseEvtetecPerformCommandFunction = Globals.Opener.UseEvtetecPerformCommand

            pFunctionInput.AutoBuildUserDataField = Globals.RegistryManager.GeneralOptions.AutoBuildUserDataField

            pFunctionInput.TransactionId = txtTransactionId.Text.Trim()


            pFunctionInput.SignatureType = CEnums.EnuSignatureType.SignatureTypeVector

            pFunctionInput.BlockIdleSwipe = chkIdleSwipe.Checked
            If chkIdleSwipe.Checked Then
                pFunctionInput.IdleSwipeAddress = txtIdleSwipeAddress.Text
            End If

            ' A non-zero code from building the user data field stops collection before Track2,
            ' the ordinal record and the later flags are set.
            Dim returnCode = pFunctionInput.BuildUserDataField()
            If returnCode <> 0 Then
                Return returnCode
            End If

            ' The card dialog's track 2, when it is shown, takes the place of the box's.
            pFunctionInput.Track2 = txtTrack2.Text
            ' Only the web-service interface with PerformingTransaction shows the modal card
            ' dialog.
            If RegistryManager.GeneralOptions.InterfaceType = CEnums.EnuInterface.InterfaceWS AndAlso pFunctionInput.ApiFunctionCode = CEnums.Functions.PerformingTransaction Then

                Dim frm As New FrmCreditCard()
                frm.ShowDialog()
                pFunctionInput.Track2 = frm.Track2
                frm.Dispose()
            End If

            ' An empty ordinal box is written back as "0". Non-numeric text makes CInt throw.
            If textBoxOrdinalRecord.Text = "" Then textBoxOrdinalRecord.Text = "0"
            pFunctionInput.OrdinalRecord = CInt(textBoxOrdinalRecord.Text)

            pFunctionInput.SmartSwipe = chkSmartSwipe.Checked
            pFunctionInput.BlockDoubleTrans = chkBlockDoubleTrans.Checked
            pFunctionInput.AccessControl = chkAccessControl.Checked
            ' An empty ID box leaves Id at its previous value.
            If String.IsNullOrEmpty(txtID.Text) = False Then
                pFunctionInput.Id = CInt(txtID.Text)
            End If

            ' For a communication test, endless-cycle mode and loading take the form's Input
            ' without showing the form. Otherwise the Input is taken only when the user presses
            ' OK. Because the parameter is ByRef, the caller's _functionInput then refers to that
            ' new object, and all later assignments go to it.
            If pFunctionInput.ApiFunctionCode = CEnums.Functions.CommunicationTest Then
                Dim pinForm = New CheckPinPadCommunicationForm(pFunctionInput)
                If CheckBoxEndlessCycle.Checked Or _onLoad Then
                    pFunctionInput = pinForm.Input
                Else
                    If pinForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        pFunctionInput = pinForm.Input
                    End If
                End If
            End If

            pFunctionInput.EnableFullPAN = chkUseFullPAN.Checked
            pFunctionInput.AllowCardInsideBefore = chkAllowCardInsideBefore.Checked
            pFunctionInput.AllowCardInsideAfter = chkAllowCardInsideAfter.Checked

            pFunctionInput.IpayAmount = TextBoxIpayAmount.Text.Trim()
            pFunctionInput.IpayCode = TextBoxIpayCode.Text.Trim()
            pFunctionInput.IpayPercent = TextBoxIpayPercent.Text.Trim()
            pFunctionInput.IpayNumber = TextBoxIpayNumber.Text.Trim()

            pFunctionInput.AddendumSettl = textBoxAddendumSettlRequest.Text.Trim()

            Return 0
        Catch ex As Exception
            DllLog(ex.Message)
            Return 20006
        End Try
    End Function

End Class
End Namespace
