' Drives the main tester form's input and QA tabs: it keeps controls enabled and defaulted to
' match the chosen function, and it copies amount, request and response text between the full,
' simple and QA tabs. When a test is saved, the request is built through CollectFunctionInput,
' InitCommand and PrepareApiFunctionsExecuteApiFunction with IsBuildXmlOnly set, and a <Test>
' element is then appended to the QA XML file at _pathQaXml. LoadTest reloads that file into
' lsvTest, and GoQa replays the selected rows by ID through _pQaFile. The handlers share
' _functionInput and Globals.FunctionInput, which must be filled before InitCommand and the
' execute call.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports BarcodeLib
Imports Newtonsoft.Json
Imports UtilsLib
Imports SmartRetailTester.Classes
Imports SmartRetailTester.Classes.CEnums
Imports SmartRetailTester.Classes.InputClasses
Imports SmartRetailTester.Classes.Response
Imports SmartRetailTester.Classes.ErrorLog
Imports SmartRetailTester.Classes.Defaults
Imports SmartRetailTester.Classes.Globals
Imports SmartRetailTester.Forms

Namespace Forms
Partial Public Class FrmMain
    Inherits Form

    ''' <summary>
    ''' Runs on every function change and rebuilds the enabled state and defaults of most input
    ''' groups, so a maintainer adding a function should check each block below.
    ''' </summary>
    Private Sub cboFunctions_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFunctions.SelectedValueChanged
        ButtonGo1.Enabled = cboFunctions.SelectedItem <> Functions.None
        CheckBoxSetPinPadConfiguration1.Checked = False
        ' The X field is rebuilt as configured output path, then terminal number, then a 12-digit
        ' yyMMddHHmmss timestamp, so each selection gives a new value; TransactionQuery later
        ' replaces it with "LAST".
        txtXField.Text = UtilsL.ConfigIniValue(UtilsL.ConfigIniType.EvtetecPathOutput, "") & txtTermNo.Text & Now.ToString("yyMMddHHmmss")
        If cboFunctions.SelectedItem = Functions.PerformingTransaction Then
            chkSkipDoubleTranCheck.Enabled = True
            ' With J code index 3, a PAN typed in and a continue option past the first entry,
            ' card-inside-before is forced on and card-inside-after is forced off and locked.
            If lstJCodes.SelectedIndex = 3 AndAlso textBoxPanCardNumber.Text <> "" AndAlso ComboBoxContinueJ2.SelectedIndex > 0 Then
                chkAllowCardInsideBefore.Checked = True
                chkAllowCardInsideBefore.Enabled = True
                chkAllowCardInsideAfter.Checked = False
                chkAllowCardInsideAfter.Enabled = False
            End If
        Else
            chkSkipDoubleTranCheck.Enabled = False
            If cboFunctions.SelectedItem = Functions.TransactionQuery Then
                txtXField.Text = "LAST"
            End If

        End If
        ' The installments group is live only for PerformingTransaction; in that case the
        ' credit-terms handler is called directly to recompute it from the current credit term.
        If cboFunctions.SelectedItem <> Functions.PerformingTransaction Then
            grpInstallments.Enabled = False
            grpInstallments.Tag = ""
        Else
            lstCreditTerms_SelectedIndexChanged(Nothing, Nothing)
        End If
        gpbGenericCommand.Enabled = cboFunctions.SelectedItem = Functions.GenericCommand
        gpbPPConfiguration.Enabled = cboFunctions.SelectedItem = Functions.PinPadConfiguration
        CheckBoxSetPinPadConfiguration1.Enabled = gpbPPConfiguration.Enabled
        CheckBoxGetPinPadConfigurationWithoutTerminalId1.Enabled = gpbPPConfiguration.Enabled
        CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked = False
        txtShvaTime.Text = ""
        txtIdleSwipeAddress.Text = ""
        ' The extra-data group is enabled only for the five fetch-file functions.
        grpExtraData.Enabled = cboFunctions.SelectedItem = Functions.FetchStatisFile Or
                               cboFunctions.SelectedItem = Functions.FetchDataFile Or
                               cboFunctions.SelectedItem = Functions.FetchJenrFile Or
                               cboFunctions.SelectedItem = Functions.FetchTotalFile Or
                               cboFunctions.SelectedItem = Functions.FetchTranFile
        ' The amount, cashback, currency and transaction-type controls all follow
        ' labelStarsAmount, so CommunicationTest is the only function that disables them.
        labelStarsAmount.Enabled = cboFunctions.SelectedItem <> Functions.CommunicationTest
        txtStarsAmount.Enabled = labelStarsAmount.Enabled
        label_Cashback_Surcharge.Enabled = labelStarsAmount.Enabled
        textBox_CashbackAmount_Surcharge.Enabled = labelStarsAmount.Enabled
        labelCurrency.Enabled = labelStarsAmount.Enabled
        lstCurrencyCodes.Enabled = labelStarsAmount.Enabled
        label_TransactionType_Action.Enabled = labelStarsAmount.Enabled
        listBox_TransactionType_Action.Enabled = labelStarsAmount.Enabled
        LabelAmount.Enabled = labelStarsAmount.Enabled
        txtAmount.Enabled = labelStarsAmount.Enabled
        ' When enabled, empty paging fields get defaults: 5 records per request (also replacing
        ' "0"), and 0 for file number, current record and add-on data. When disabled, they are
        ' cleared so old values don't carry into another function.
        If grpExtraData.Enabled Then
            If txtRecordsPerRequest.Text = "" Or txtRecordsPerRequest.Text = "0" Then
                txtRecordsPerRequest.Text = "5"
            End If
            If txtFileNumber.Text = "" Then
                txtFileNumber.Text = "0"
            End If
            If txtCurrentRecord.Text = "" Then
                txtCurrentRecord.Text = "0"
            End If
            If txtAddOnData.Text = "" Then
                txtAddOnData.Text = "0"
            End If
        Else
            txtRecordsPerRequest.Text = ""
            txtFileNumber.Text = ""
            txtCurrentRecord.Text = ""
            txtAddOnData.Text = ""
        End If
        ' For any non-transaction function the PAN is cleared. If the continue combo had a choice,
        ' it is reset and stays disabled; otherwise, with J code index 3 the combo is enabled and
        ' card-inside-after is locked.
        If cboFunctions.SelectedItem <> Functions.PerformingTransaction Then
            textBoxPanCardNumber.Text = ""
            ComboBoxContinueJ2.Enabled = False
            If ComboBoxContinueJ2.SelectedIndex > 0 Then
                ComboBoxContinueJ2.SelectedIndex = 0
            Else
                chkAllowCardInsideBefore.Enabled = Not (lstJCodes.SelectedIndex = 1)
                ComboBoxContinueJ2.Enabled = lstJCodes.SelectedIndex = 3
            End If
            chkAllowCardInsideAfter.Enabled = Not (lstJCodes.SelectedIndex = 3)
            LabelContinueJ2.Enabled = ComboBoxContinueJ2.Enabled
        End If
    End Sub

    ''' <summary>
    ''' Unchecking set-configuration re-checks tran steps only when the steps address box is
    ''' read-only, its trimmed text is longer than 11 characters, and it contains ":24321".
    ''' </summary>
    Private Sub chkIsSetConfiguration_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSetPinPadConfiguration1.CheckedChanged
        PPConfigurationPanel.Enabled = DirectCast(sender, CheckBox).Checked
        If Not PPConfigurationPanel.Enabled Then
            If txtTranStepsAddress.ReadOnly AndAlso txtTranStepsAddress.Text.Trim.Length > 11 AndAlso txtTranStepsAddress.Text.Contains(":24321") Then
                chkEnableTranSteps.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exits the whole application when the pressed character is Escape or ChrW(160).
    ''' </summary>
    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(160) OrElse e.KeyChar = ChrW(Keys.Escape) Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' The IdleSwipeListener setting is split on space, slash, backslash, colon or tab; the first
    ''' part is parsed as the IP and the second as the port.
    ''' </summary>
    Private Sub SwipeListenerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwipeListenerToolStripMenuItem.Click
        If String.IsNullOrEmpty(Globals.RegistryManager.GeneralOptions.IdleSwipeListener) Then
            MessageBox.Show(String.Format("Can't Start Server.{0} Pass IPAddress and Port.", vbCrLf))
            Return
        End If
        Try
            ' 1. Ensure that at least one / separator exists in our selected item (otherwise there's *definitely* no address specified)
            Dim spacers As String() = Globals.RegistryManager.GeneralOptions.IdleSwipeListener.Split(New Char() {" "c, "/"c, "\"c, ":"c, ControlChars.Tab})
            ' Fewer than two parts means no port was given, so the same message as an empty
            ' setting is shown.
            If spacers.Count < 2 Then
                MessageBox.Show(String.Format("Can't Start Server.{0} Pass IPAddress and Port.", vbCrLf))
                Return
            End If

            ' 2. Set up the various pieces we're going to need to bind our listener
            Dim addr As IPAddress = IPAddress.Parse(spacers(0))
            ' A bad IP or non-numeric port throws here or above and is reported by the Catch with
            ' the exception text.
            Dim port As Int32 = CInt(spacers(1))

            ' Each click opens a new modeless listener window; earlier ones are left open.
            Dim lst As New SwipeListener(addr, port)
            lst.Show()
        Catch ex As Exception
            MessageBox.Show(String.Format("Can't Start Server.{0} {1}", vbCrLf, ex.Message))
        End Try
    End Sub

    Private Sub chkIdleSwipe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIdleSwipe.CheckedChanged
        txtIdleSwipeAddress.Enabled = DirectCast(sender, CheckBox).Checked
    End Sub

    ''' <summary>
    ''' Shared by both sub-command combos; the ping address boxes and labels on both tabs are
    ''' enabled only when the sender's text contains "Ping Address".
    ''' </summary>
    Private Sub cboSubCommand_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubCommand.SelectedValueChanged, cboSubCommand_2.SelectedValueChanged
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        txtAddressForPing.Enabled = cbo.Text.Contains("Ping Address")
        txtAddressForPing_2.Enabled = txtAddressForPing.Enabled
        labelAddressForPing.Enabled = txtAddressForPing.Enabled
        labelAddressForPing_2.Enabled = labelAddressForPing.Enabled
    End Sub

    Private Sub txtAddressForPing_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddressForPing.KeyPress, txtAddressForPing_2.KeyPress
        Dim tb As TextBox = TryCast(sender, TextBox)
        If e.KeyChar = "."c Then
            If tb.Text.Split("."c).Length > 4 Then
                e.Handled = True
            End If
        End If

        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso
           e.KeyChar <> "."c AndAlso
           e.KeyChar <> "/"c AndAlso
           e.KeyChar <> ":"c Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Either checkbox sets both address boxes from its own state, and a disabled box is emptied.
    ''' </summary>
    Private Sub chkEnableTranSteps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableTranSteps.CheckedChanged, chkEnableTranSteps_2.CheckedChanged
        txtTranStepsAddress.Enabled = DirectCast(sender, CheckBox).Checked
        txtTranStepsAddress_2.Enabled = DirectCast(sender, CheckBox).Checked
        If Not txtTranStepsAddress.Enabled Then
            txtTranStepsAddress.Text = ""
        End If
        If Not txtTranStepsAddress_2.Enabled Then
            txtTranStepsAddress_2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Forwards the step number and abort flag as strings to the steps window and returns True
    ''' boxed as Object.
    ''' </summary>
    Public Function StepReceived(ByVal stepTran As Integer, ByVal abort As Boolean) As Object
        Globals.steps.UpdateTextBox(stepTran.ToString(), abort.ToString())
        Return True
    End Function

    ''' <summary>
    ''' Marks the calling thread as background so it does not keep the process alive at exit, then
    ''' refreshes the steps window.
    ''' </summary>
    Public Sub StepReceived1()
        Thread.CurrentThread.IsBackground = True
        Globals.steps.UpdateTextBox()
    End Sub

    Public Sub ResponseReceived(ByVal xml As String)
        ' A call from another thread is re-posted to the UI thread through BeginInvoke with the
        ' same xml argument, because controls may only be touched from the thread that made them.
        If txtRequestXML.InvokeRequired Then
            Dim d As New UpdateListDelegate(AddressOf ResponseReceived)
            Me.BeginInvoke(d, New Object() {xml})
        Else
            Globals.Opener.txtResponse.Text = "test"
            txtResponse.AppendText("test")
        End If
    End Sub

    ''' <summary>
    ''' Abort only unchecks the endless-cycle box; it does not interrupt a call already running.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        CheckBoxEndlessCycle.Checked = False
    End Sub

    Private Sub txtSimpleAmount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSimpleAmount.TextChanged
        ' Simple amount and main amount mirror each other; the inequality checks stop the two
        ' TextChanged handlers from calling each other endlessly.
        If txtAmount.Text <> txtSimpleAmount.Text Then
            txtAmount.Text = txtSimpleAmount.Text
        End If
        If Globals.Opener IsNot Nothing Then
            Globals.Opener.Amount = txtSimpleAmount.Text
        End If
    End Sub

    Private Sub txtSimpleAmount_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSimpleAmount.Leave
        ' On leaving the box, a non-blank amount is stored trimmed in Opener.Amount, replacing the
        ' untrimmed value set while typing.
        If txtSimpleAmount.Text.Trim <> String.Empty Then
            Globals.Opener.Amount = txtSimpleAmount.Text.Trim
        End If
    End Sub

    Private Sub txtAmount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAmount.TextChanged
        If txtSimpleAmount.Text <> txtAmount.Text Then
            txtSimpleAmount.Text = txtAmount.Text
        End If
    End Sub

    Private Sub lstSimpleTranType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Simple type index 1 maps to action index 6; every other index maps to the same index.
        If lstSimpleTranType.SelectedIndex = 1 Then
            listBox_TransactionType_Action.SelectedIndex = 6
        Else
            listBox_TransactionType_Action.SelectedIndex = lstSimpleTranType.SelectedIndex
        End If
    End Sub

    Private Sub TabSimple_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabSimple.Click
        lstSimpleTranType.SelectedIndex = 0
    End Sub

    Private Sub txtRequestXML_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRequestXML.TextChanged
        ' Once ASCII mode is checked, any edit to the request locks that checkbox.
        If CheckBoxRequestAsciiMode.Checked Then
            CheckBoxRequestAsciiMode.Enabled = False
        End If
        ' Run needs more than 2 non-blank characters, and save needs both a test name and a
        ' request.
        ButtonRunXml.Enabled = txtRequestXML.Text.Trim.Length > 2
        buttonSaveRequestToTests.Enabled = textBoxSaveRequestToTests.Text.Trim <> "" AndAlso txtRequestXML.Text.Trim <> ""
        If txtSimpleRequest.Text <> txtRequestXML.Text Then
            txtSimpleRequest.Text = txtRequestXML.Text
        End If
        ' The QA request is overwritten only by a non-empty request, so clearing the main box
        ' keeps the QA copy.
        If txtRequestXML.Text <> "" AndAlso txtQARequest.Text <> txtRequestXML.Text Then
            txtQARequest.Text = txtRequestXML.Text
        End If
    End Sub

    Private Sub txtResponse_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResponse.TextChanged
        ' A response longer than 2 characters shows the browser, enables clear and scrolls to the
        ' end; shorter text hides them.
        If txtResponse.Text.Length > 2 Then
            WebBrowser2.Visible = True
            buttonClearResponseXml.Enabled = True
            txtResponse.SelectionStart = txtResponse.Text.Length
            txtResponse.ScrollToCaret()
        Else
            WebBrowser2.Visible = False
            buttonClearResponseXml.Enabled = False
        End If
        ' Both the simple and QA response boxes follow the main response box.
        If txtSimpleResponse.Text <> txtResponse.Text Then
            txtSimpleResponse.Text = txtResponse.Text
        End If
        txtQAResponse.Text = txtResponse.Text
    End Sub

    Private Sub TabSimple_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TabSimple.DragEnter
        ' Dragging onto the simple tab starts a send, the same as clicking its Go button.
        btnSimpleGo_Click(Nothing, Nothing)
    End Sub

    Private Sub btnSimpleGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGo8.Click
        ' Only an amount that parses as Integer is sent; otherwise a message is shown and focus
        ' goes back to the amount box.
        If Integer.TryParse(txtSimpleAmount.Text.Trim, _result) Then
            cboFunctions.SelectedIndex = 1
            SetButtonGo1(False)
            ' ButtonGo8 copies Go1's disabled look and moves 2 pixels up-left to look pressed.
            ' Refresh repaints it before Go runs, and the block after Go reverses the offset and
            ' copies Go1's restored look.
            ButtonGo8.Left -= 2
            ButtonGo8.Top -= 2
            ButtonGo8.Height = ButtonGo1.Height
            ButtonGo8.Width = ButtonGo1.Width
            ButtonGo8.Text = ButtonGo1.Text
            ButtonGo8.BackColor = ButtonGo1.BackColor
            ButtonGo8.Refresh()
            Go(Functions.None)

            SetButtonGo1(True)
            ButtonGo8.Left += 2
            ButtonGo8.Top += 2
            ButtonGo8.Height = ButtonGo1.Height
            ButtonGo8.Width = ButtonGo1.Width
            ButtonGo8.Text = ButtonGo1.Text
            ButtonGo8.BackColor = ButtonGo1.BackColor
            ButtonGo8.Refresh()
        Else
            MsgBox("סכום עסקה לשידור לא תקין")
            txtSimpleAmount.Focus()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSaveRequestToTests.Click
        ' The request is collected from the selected function; a nonzero error step is reported
        ' and nothing is saved.
        _functionInput.ApiFunctionCode = CType(cboFunctions.SelectedItem, Functions)
        Dim ErrorStep As Integer = CollectFunctionInput(_functionInput)
        If ErrorStep <> 0 Then
            Globals.ErrorHandler.HandleError(ErrorStep)
            Return
        End If
        ' IsBuildXmlOnly is set before the execute call so the request XML is built for saving
        ' rather than run as a live call.
        _functionInput.IsBuildXmlOnly = True
        Globals.FunctionInput = _functionInput
        InitCommand(_functionInput)
        PrepareApiFunctionsExecuteApiFunction(String.Empty)
        If Not Me.Enabled Then
            SetButtonGo1(True)
        End If
        If textBoxSaveRequestToTests.Text <> "" Then
            Dim doc As XmlDocument = New System.Xml.XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(_pathQaXml)
            doc.PreserveWhitespace = True
            Dim docFrag As XmlDocumentFragment = doc.CreateDocumentFragment()
            Dim nextId As XmlNode = doc.SelectSingleNode("/SmartRetailTesterQA/LastID")
            Dim NumberOfTests As XmlNode = doc.SelectSingleNode("/SmartRetailTesterQA/NumberOfTests")
            Dim inextId As Integer
            ' Missing LastID text counts as 1. The new ID is that value plus one as six digits,
            ' e.g. LastID 41 gives "000042".
            If nextId.InnerText Is Nothing Then
                inextId = 1
            Else
                inextId = Integer.Parse(nextId.InnerText)
            End If
            Dim sId As String = String.Format("{0:000000}", inextId + 1)
            ' The description is XML-escaped, but the request XML goes in as is, so it must be a
            ' well-formed fragment or InnerXml throws. The ID text keeps a space on each side.
            docFrag.InnerXml = "<Test><ID> " & sId & " </ID> <Description>" & System.Security.SecurityElement.Escape(textBoxSaveRequestToTests.Text) & "</Description>" & txtRequestXML.Text & "</Test>"
            doc.DocumentElement.AppendChild(docFrag)
            Dim oTxtWriteSettings As New XmlWriterSettings
            With oTxtWriteSettings
                .Indent = True
                .IndentChars = "  "
                .NewLineChars = Environment.NewLine
                .NewLineHandling = NewLineHandling.Replace
            End With
            ' ChildNodes(0) is the text node of each counter element. LastID takes the new ID so
            ' the next save goes on from it, and NumberOfTests is the grid row count plus one.
            nextId.ChildNodes(0).InnerText = String.Format("{0:000000}", inextId + 1)
            NumberOfTests.ChildNodes(0).InnerText = (lsvTest.Rows.Count + 1).ToString
            doc.PreserveWhitespace = True
            doc.Save(_pathQaXml)
            ' The grid is reloaded, which selects the new last row, and the form switches to tab
            ' index 9.
            LoadTest()
            MyTabControl.SelectedIndex = 9
            MsgBox(_pathQaXml + " document was updated.", MsgBoxStyle.Information, textBoxSaveRequestToTests.Text)
            textBoxSaveRequestToTests.Text = ""
            txtQAResponse.Text = txtResponse.Text
        Else
            lblErrorHandler.Text = "Cannot save test without name"
        End If
    End Sub

    Private Sub btnRunTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGo9.Click
        GoQa()
    End Sub

    ''' <summary>
    ''' Rebuilds the test grid from the QA file, first writing a skeleton file with both counters at
    ''' 0 if it doesn't exist.
    ''' </summary>
    Public Sub LoadTest()
        lsvTest.Rows.Clear()
        If Not File.Exists(CStr(_pathQaXml)) Then
            Dim content As String = "<?xml version=""1.0"" encoding=""utf-8"" standalone=""yes""?>" & System.Environment.NewLine & "<SmartRetailTesterQA>" & System.Environment.NewLine _
                                    & "<NumberOfTests>0</NumberOfTests>" & System.Environment.NewLine _
                                    & "<LastID>0</LastID>" & System.Environment.NewLine _
                                    & "<FileVersion>4.3.1.0</FileVersion>" & System.Environment.NewLine _
                                    & "</SmartRetailTesterQA>" & System.Environment.NewLine
            IO.File.WriteAllText(CStr(_pathQaXml), content, System.Text.Encoding.UTF8)
        End If
        Dim q As New cQaFile(CStr(_pathQaXml), lsvTest)
        Call q.ParseQaFile()
        ' The last row, the most recently appended test, is selected so Run and Rename act on it
        ' by default.
        If lsvTest.Rows.Count > 0 Then
            lsvTest.Rows(lsvTest.Rows.Count - 1).Selected = True
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteQa()
        LoadTest()
    End Sub

    ''' <summary>
    ''' Sets up the ID and description columns and loads the tests; it returns 0.
    ''' </summary>
    Private Function InitializeLsvTest() As Integer
        lsvTest.Columns.Add("ID", "#")
        lsvTest.Columns.Add("Description", "Description")
        lsvTest.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        lsvTest.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
        lsvTest.Columns(0).Width = 100
        LoadTest()
        Return 0
    End Function

    Private Sub lsvTest_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvTest.DoubleClick
        GoQa()
    End Sub

    ''' <summary>
    ''' Runs each selected test in turn as a transaction. The first test with an empty request ends
    ''' the run, and the Go buttons are put back.
    ''' </summary>
    Private Sub GoQa()
        ' Function index 1 is selected and Go1 is disabled for the whole run, and ButtonGo9 gets
        ' the same pressed look as the simple Go button.
        cboFunctions.SelectedIndex = 1
        SetButtonGo1(False)
        ButtonGo9.Left -= 2
        ButtonGo9.Top -= 2
        ButtonGo9.Height = ButtonGo1.Height
        ButtonGo9.Width = ButtonGo1.Width
        ButtonGo9.Text = ButtonGo1.Text
        ButtonGo9.BackColor = ButtonGo1.BackColor
        ButtonGo9.Refresh()
        If lsvTest.SelectedRows.Count > 0 Then
            Dim getSelectedRows As DataGridViewSelectedRowCollection = lsvTest.SelectedRows
            For Each s As DataGridViewRow In getSelectedRows
                ' The request is fetched by the test ID in the first cell. Setting txtRequestXML
                ' also fires its mirroring handler before the transaction is initialized and run.
                txtQARequest.Text = _pQaFile.GetTestRequestXML(s.Cells(0).Value.ToString)
                If String.IsNullOrEmpty(txtQARequest.Text.Trim) Then
                    Exit For
                End If
                txtRequestXML.Text = txtQARequest.Text
                txtSimpleRequest.Text = txtQARequest.Text
                _functionInput.ApiFunctionCode = Functions.PerformingTransaction
                Globals.FunctionInput = _functionInput
                InitCommand(_functionInput)
                PrepareApiFunctionsExecuteApiFunction(txtQARequest.Text)
            Next
        End If
        ' Reached after the loop ends or stops on an empty request, and restores the buttons
        ' either way.
        SetButtonGo1(True)
        ButtonGo9.Left += 2
        ButtonGo9.Top += 2
        ButtonGo9.Height = ButtonGo1.Height
        ButtonGo9.Width = ButtonGo1.Width
        ButtonGo9.Text = ButtonGo1.Text
        ButtonGo9.BackColor = ButtonGo1.BackColor
        ButtonGo9.Refresh()
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's text, which must match "Delete", "Run" or "Rename" exactly.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim CMenu As String
        CMenu = e.ClickedItem.ToString
        If CMenu = "Delete" Then
            DeleteQa()
            LoadTest()
        ElseIf CMenu = "Run" Then
            GoQa()
        ElseIf CMenu = "Rename" Then
            RenameQa()
        Else
            Console.WriteLine("You typed something else")
        End If
    End Sub

    Private Sub RenameQa()
        Globals.renameForm = New FrmRename
        ' With several rows selected, the loop leaves the last row it visits in the rename form.
        If lsvTest.SelectedRows.Count > 0 Then
            Dim getSelectedRows As DataGridViewSelectedRowCollection = lsvTest.SelectedRows
            For Each s As DataGridViewRow In getSelectedRows
                Globals.renameForm.Id = s.Cells(0).Value.ToString
                Globals.renameForm.txtRename.Text = s.Cells(1).Value.ToString
            Next
        End If
        lsvTest.Select()
        Globals.renameForm.StartPosition = FormStartPosition.Manual
        ' Centers the form over Opener using integer division, e.g. Opener at X 100 and width 800
        ' with a 300-wide form gives X 100 + 250 = 350.
        Globals.renameForm.Location = New Point(
                (Globals.Opener.Location.X + (Globals.Opener.Bounds.Width - Globals.renameForm.Width) \ 2),
                (Globals.Opener.Location.Y + (Globals.Opener.Bounds.Height - Globals.renameForm.Height) \ 2))
        ' Shown modeless and owned by Opener, so it stays above the main form and closes with it.
        Globals.renameForm.Show(Globals.Opener)
    End Sub

End Class
End Namespace
