' Drives the tester's main form: picks a command object for the selected payment function, builds
' its request XML or runs XML typed by the user, and shows the outcome. Response XML is read for
' card data, for result codes that open a centred error dialog, and for settlement text; AddNode
' turns such XML into a tree whose leaf values carry readable descriptions. btnBuildXmlOnly_Click
' and btnRunXml_Click both call InitCommand before anything executes, so the command type always
' matches cboFunctions at that moment. The remaining handlers print a receipt, start or stop the
' payment service, fill combo boxes and tidy text input.
Imports System.ServiceModel
Imports System.Text
Imports System.Xml
Imports EvtetecPayment
Imports SmartRetailTester.Classes
Imports SmartRetailTester.Classes.CEnums
Imports SmartRetailTester.Classes.Common
Imports SmartRetailTester.Classes.Commands
Imports SmartRetailTester.Classes.Globals
Imports SmartRetailTester.Modules
Imports UtilsLib


Namespace Forms
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses in this class can attach to these controls.
    ''' </summary>
    Friend WithEvents lstJCodes As System.Windows.Forms.ListBox
    Friend WithEvents cboFunctions As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonGo1 As System.Windows.Forms.Button
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents comboBox_Mti_Language As System.Windows.Forms.ComboBox
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents lblErrorHandler As System.Windows.Forms.Label
    Friend WithEvents cmbIndexPayment As System.Windows.Forms.ComboBox
    Friend WithEvents btnBuildXmlOnly As System.Windows.Forms.Button
    Friend WithEvents txtRequestXML As System.Windows.Forms.TextBox
    Friend WithEvents ButtonRunXml As System.Windows.Forms.Button
    Friend WithEvents textBoxPanCardNumber As System.Windows.Forms.TextBox
    Friend WithEvents chkAllowCardInsideBefore As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowCardInsideAfter As System.Windows.Forms.CheckBox
    Friend WithEvents PanelWebBrowser1 As System.Windows.Forms.Panel
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents CheckBoxRequestAsciiMode As System.Windows.Forms.CheckBox
    Friend WithEvents panelConnectedError As System.Windows.Forms.Panel
    Friend WithEvents cboSubCommand_2 As System.Windows.Forms.ComboBox
    Friend WithEvents textBoxAddendumSettlResponse As System.Windows.Forms.TextBox
    Friend WithEvents cboShvaTimerType As System.Windows.Forms.ComboBox


#Region "Print"

    ''' <summary>
    ''' Opens the printer named by the Printer ini setting and prints a right-to-left receipt: logo,
    ''' blank line, content rows, a fixed centred footer, then cuts the paper and ends the document.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim printer As New CPosPrinter(UtilsL.ConfigIniValue(UtilsL.ConfigIniType.Printer, ""))

        With printer
            'print logo
            .RTL = True
            .PrintLogo()

            'print page
            .WriteLine("")

            Dim resolvedContent As String = String.Empty
            ' Rows are separated by '/' and only even indexes are printed, so content "A/B/C"
            ' prints A and C, each centred in small, non-bold type.
            Dim rows As String() = resolvedContent.Split("/"c)

            ' Holds the last index, because VB's For upper bound is inclusive.
            Dim length As Int32 = rows.Count() - 1
            For index As Int32 = 0 To length
                If index Mod 2 = 0 Then
                    .AlignCenter()
                    .SmallFont()
                    .Bold = False
                    .WriteLine(rows(index))
                End If
            Next

            .AlignCenter()
            .WriteLine("Gnome")

            .CutPaper()

            .EndDoc()
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Binds a Dictionary through a BindingSource, so each item is a KeyValuePair: "Value" is the
    ''' shown label and "Key" makes SelectedValue the Mti enum member.
    ''' </summary>
    Private Sub PopulateMti()
        comboBox_Mti_Language.Items.Clear()

        Dim source As New Dictionary(Of Mti, String)
        comboBox_Mti_Language.DisplayMember = "Value"
        comboBox_Mti_Language.ValueMember = "Key"

        source.Add(Mti.Regular, "Regular  : 100")
        source.Add(Mti.Cancel, "Cancel   : 400")
        source.Add(Mti.OriginalCancel, "Cancel J5: 420")
        comboBox_Mti_Language.DataSource = New BindingSource(source, Nothing)

        'default
        comboBox_Mti_Language.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Recursively mirrors an XML node into a TreeNode: each child becomes a tree node named after
    ''' its XML name, and leaf nodes (such as text) get their value plus a description chosen by the
    ''' parent element's name.
    ''' </summary>
    Private Sub AddNode(ByRef inXmlNode As XmlNode, ByRef inTreeNode As TreeNode)

        Dim xNodes As XmlNodeList
        ' The leaf branch reads inTreeNode.Parent.Text, so a childless XML node must arrive with a
        ' tree node that already has a parent.
        If inXmlNode.HasChildNodes Then
            xNodes = inXmlNode.ChildNodes
            Dim X As Integer = 0
            Do While X <= xNodes.Count - 1
                Dim xNode As XmlNode = inXmlNode.ChildNodes(X)
                inTreeNode.Nodes.Add(New TreeNode(xNode.Name))
                ' Index X only matches the node just added if inTreeNode had no children before
                ' this loop, since Nodes.Add appends.
                Dim tNode As TreeNode = inTreeNode.Nodes(X)
                AddNode(xNode, tNode)
                X += 1
            Loop
        Else
            Dim parentName As String = inTreeNode.Parent.Text
            If parentName = "Command" Then
                ' VB converts the text to the enum through its number, so a leaf "5" under Command
                ' becomes "5 - " plus the description of Functions value 5; non-numeric text
                ' throws.
                inTreeNode.Text = inXmlNode.OuterXml.Trim() + " - " + GetDescription(CType(inXmlNode.OuterXml.Trim(), Functions))
            ElseIf parentName = "ResultCode" OrElse parentName = "Status" OrElse parentName = "AshStatus" Then
                ' CInt needs numeric text; "0" under ResultCode gives "0 - " followed by the
                ' description ErrorHandler returns for 0.
                inTreeNode.Text = inXmlNode.OuterXml.Trim() + " - " + ErrorHandler.GetResultDescription(CInt(inXmlNode.OuterXml.Trim()))
            ElseIf parentName = "Currency" Then
                inTreeNode.Text = inXmlNode.OuterXml.Trim() + " - " + GetDescription(CType(inXmlNode.OuterXml.Trim(), EnuCurrencyCode))
            ElseIf parentName = "Mti" Then
                inTreeNode.Text = inXmlNode.OuterXml.Trim() + " - " + GetDescription(CType(inXmlNode.OuterXml.Trim(), Mti))
            ElseIf parentName = "PanEntryModeEntryMode" Then
                ' Uses ToString, so this shows the member name, or the bare number when no member
                ' has that value.
                inTreeNode.Text = inXmlNode.OuterXml.Trim() + " - " + CType(inXmlNode.OuterXml.Trim(), Enu_PanEntryMode_EntryMode).ToString()
            Else
                inTreeNode.Text = inXmlNode.OuterXml.Trim()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a response XML string into the form's fields. Malformed XML throws at the first
    ''' LoadXml, before the Try, so the caller sees it.
    ''' </summary>
    Public Sub Show_INT_OT(ByVal xml As String)


        Dim XmlDoc As New XmlDocument()
        XmlDoc.LoadXml(xml)
        Dim myXmlDocument As New XmlDocument()
        Dim Output As New EMV_Output
        ' Any exception from here on is caught and dropped, so controls updated before the failure
        ' keep their new values.
        Try
            chkAllowCardInsideBefore.Checked = False

            myXmlDocument.LoadXml(xml)
            textBoxPanCardNumber.Text = ""
            ' Card data is read only when the second J-code entry is selected; only the first Pan
            ' and PanEntryMode elements are used.
            If lstJCodes.SelectedIndex = 1 Then
                Dim s_xmlNodeList As XmlNodeList
                s_xmlNodeList = myXmlDocument.GetElementsByTagName("Pan")
                If s_xmlNodeList.Count > 0 Then
                    Output.Pan = s_xmlNodeList.Item(0).InnerXml
                    If Not Output.Pan = "" Then
                        textBoxPanCardNumber.Text = Output.Pan
                        If chkAllowCardInsideAfter.Checked Then chkAllowCardInsideAfter.Checked = False
                        s_xmlNodeList = myXmlDocument.GetElementsByTagName("PanEntryMode")
                        If s_xmlNodeList.Count > 0 Then
                            ' Entry mode "0" is replaced by the Manual member cast to String,
                            ' which in VB gives its numeric text, not its name.
                            If s_xmlNodeList.Item(0).InnerXml = "0" Then
                                Output.PanEntryMode = CType(CEnums.Enu_PanEntryMode_EntryMode.Manual, String)
                            Else
                                Output.PanEntryMode = s_xmlNodeList.Item(0).InnerXml
                            End If
                            _cmbPanEntryModeEntryModeSelectedValue = Output.PanEntryMode
                        End If
                    End If
                End If
            End If

            ' Result checks and settlement text are skipped while _onLoad is True.
            If _onLoad = False Then
                Dim s_xmlNodeListResultCode As XmlNodeList
                s_xmlNodeListResultCode = myXmlDocument.GetElementsByTagName("ResultCode")

                Dim s_xmlNodeListStatus As XmlNodeList
                s_xmlNodeListStatus = myXmlDocument.GetElementsByTagName("Status")

                Dim s_xmlNodeListAshStatus As XmlNodeList
                s_xmlNodeListAshStatus = myXmlDocument.GetElementsByTagName("AshStatus")

                If s_xmlNodeListResultCode.Count > 0 Or s_xmlNodeListStatus.Count > 0 Or s_xmlNodeListAshStatus.Count > 0 Then

                    PublicMessageFormShow(False)

                    ' A tag that is absent counts as "0", so the dialog appears only if a present
                    ' tag is non-zero: ResultCode "0", no Status and AshStatus "3" still opens it.
                    Dim tmpResultCode As String = "0"
                    Dim tmpStatus As String = "0"
                    Dim tmpAshStatus As String = "0"

                    If s_xmlNodeListResultCode.Count > 0 Then tmpResultCode = s_xmlNodeListResultCode.Item(0).InnerXml
                    If s_xmlNodeListStatus.Count > 0 Then tmpStatus = s_xmlNodeListStatus.Item(0).InnerXml
                    If s_xmlNodeListAshStatus.Count > 0 Then tmpAshStatus = s_xmlNodeListAshStatus.Item(0).InnerXml

                    If Not tmpResultCode = "0" Or Not tmpStatus = "0" Or Not tmpAshStatus = "0" Then
                        ' Code 10053 is also copied to lblErrorHandler; other codes leave that
                        ' label as it was.
                        If tmpResultCode = "10053" Then
                            lblErrorHandler.Text = tmpResultCode
                        End If

                        ButtonGo1.Text = "        Process Failed..."
                        ButtonGo1.BackColor = Color.Pink

                        Dim actionResult As New FormErrorResultCode(tmpResultCode, tmpStatus, tmpAshStatus)
                        actionResult.StartPosition = FormStartPosition.Manual

                        ' Centres the dialog over Opener with integer division: Opener at X=100,
                        ' 800 wide, and a 400-wide dialog gives X = 100 + (800 - 400) \ 2 = 300.
                        actionResult.Location = New System.Drawing.Point(Opener.Location.X + ((Opener.Bounds.Width - actionResult.Width) \ 2), Opener.Location.Y + ((Opener.Bounds.Height - actionResult.Height) \ 2))
                        actionResult.ShowDialog()
                        ' A form shown with ShowDialog is hidden, not disposed, on close, hence
                        ' the explicit Dispose.
                        actionResult.Dispose()
                    End If
                End If


                ' Runs whether or not a result code was found, as long as the form is not loading.
                Dim s_xmlNodeListAddendumSettl As XmlNodeList
                s_xmlNodeListAddendumSettl = myXmlDocument.GetElementsByTagName("AddendumSettl")
                If s_xmlNodeListAddendumSettl.Count > 0 Then
                    Output.AddendumSettl = s_xmlNodeListAddendumSettl.Item(0).InnerXml
                    textBoxAddendumSettlResponse.Text = Output.AddendumSettl
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Services Manager"


    ''' <summary>
    ''' Shows whatever text StartService returns for the service name kept in the registry's general
    ''' options.
    ''' </summary>
    Private Sub StartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartToolStripMenuItem.Click
        MessageBox.Show(ServicesManager.StartService(RegistryManager.GeneralOptions.EvtetecPaymentServiceName))
    End Sub

    ''' <summary>
    ''' Same as start, but stops the service and shows StopService's returned text.
    ''' </summary>
    Private Sub StopToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopToolStripMenuItem.Click
        MessageBox.Show(ServicesManager.StopService(RegistryManager.GeneralOptions.EvtetecPaymentServiceName))
    End Sub


#End Region


#Region "History"

    ''' <summary>
    ''' Shows LastTransString in a modal dialog and disposes it after it closes.
    ''' </summary>
    Private Sub LastTransactionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LastTransactionToolStripMenuItem.Click
        Dim lastTras As New LastTransaction(LastTransString)
        lastTras.ShowDialog()
        lastTras.Dispose()
    End Sub
    ''' <summary>
    ''' Replaces a message such as "Timeout (Error code 42)" with the dictionary text stored under
    ''' key "ResultCode42". An empty lookup falls back to the original message. If the marker occurs
    ''' more than once, the split gives more than two parts and the label shows the text with tabs
    ''' in place of the markers.
    ''' </summary>
    Public Sub ShowErrorHandler(errorMessage As String)
        Dim res As String = errorMessage
        If res.Contains("(Error code ") Then
            res = errorMessage.Replace("(Error code ", vbTab)
            Dim resSeparated As String() = res.Split(CChar(vbTab))
            If resSeparated.Length = 2 Then
                res = DictionaryHelp.GetText("ResultCode" & resSeparated(1).Replace(")", ""), "")
                If res = "" Then
                    res = errorMessage
                End If
            End If
        End If
        lblErrorHandler.Text = res
    End Sub
#End Region


    ''' <summary>
    ''' Items are not cleared first, so each call appends another full set of IndexPayment values;
    ''' index 0 selects the first member.
    ''' </summary>
    Private Sub PopulateIndexPayment()
        For Each item In [Enum].GetValues(GetType(IndexPayment))
            cmbIndexPayment.Items.Add(item)
        Next
        cmbIndexPayment.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Clears the list before loading, so repeat calls do not duplicate ShvaTimerType members.
    ''' </summary>
    Private Sub PopulateShvaTimerType()
        cboShvaTimerType.Items.Clear()
        For Each item In [Enum].GetValues(GetType(ShvaTimerType))
            cboShvaTimerType.Items.Add(item)
        Next
        cboShvaTimerType.SelectedIndex = 0
    End Sub

    Private Sub PopulateSubCommand()
        ' Sizing the drop-down to the item count shows every entry without scrolling; WinForms
        ' accepts only 1 to 100 here, and SelectedIndex 0 also needs at least one item.
        cboSubCommand.MaxDropDownItems = cboSubCommand.Items.Count
        cboSubCommand.SelectedIndex = 0
        cboSubCommand_2.MaxDropDownItems = cboSubCommand_2.Items.Count
        cboSubCommand_2.SelectedIndex = 0
    End Sub

#Region "build & run"

    ''' <summary>
    ''' Builds the request XML for the selected function without running it: collect input, mark it
    ''' build-only, publish it to FunctionInput, pick the command, then prepare. The Finally block
    ''' restores the caption, the BuildXmlButton flag and ButtonGo1, including after the early
    ''' Return.
    ''' </summary>
    Private Sub btnBuildXmlOnly_Click(sender As Object, e As EventArgs) Handles btnBuildXmlOnly.Click
        Dim buttonGo1Text As String = btnBuildXmlOnly.Text
        BuildXmlButton = True
        btnBuildXmlOnly.Text = "         XML Created"
        btnBuildXmlOnly.Refresh()
        panelConnectedError.Visible = False
        WebBrowser1.Visible = True


        Try
            Dim selectedFunction As Object = cboFunctions.SelectedItem
            SetButtonGo1(False)

            ' The selected item must be a Functions value for this cast to succeed.
            _functionInput.ApiFunctionCode = CType(selectedFunction, Functions)

            Dim valCollectStatus As Integer = CollectFunctionInput(_functionInput)

            ' A collection error stops here, before IsBuildXmlOnly is set or any command is
            ' chosen.
            If valCollectStatus <> 0 Then
                ErrorHandler.HandleError(valCollectStatus)
                Return
            End If
            _functionInput.IsBuildXmlOnly = True

            FunctionInput = _functionInput

            InitCommand(_functionInput)

            ' A prepare error is reported, but the ASCII box and panel below are still updated.
            Dim valPrepare As Integer = PrepareApiFunctionsExecuteApiFunction(String.Empty)

            If valPrepare <> 0 Then
                ErrorHandler.HandleError(valPrepare)
            End If

            CheckBoxRequestAsciiMode.Checked = True

            PanelWebBrowser1.Visible = False
        Finally
            btnBuildXmlOnly.Text = buttonGo1Text
            BuildXmlButton = False
            SetButtonGo1(True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the XML typed in txtRequestXML; when the trimmed text is 22 characters or shorter, only
    ''' the panel and browser visibility change.
    ''' </summary>
    Private Sub btnRunXml_Click(sender As Object, e As EventArgs) Handles ButtonRunXml.Click
        panelConnectedError.Visible = False
        WebBrowser1.Visible = True
        If txtRequestXML.Text.Trim().Length > 22 Then

            PrepareWebBrowser(False)
            SetButtonGo1(False)

            ' Grows the button by 2 pixels on each side and repaints it at once, as a busy cue
            ' during the call below; the same amounts are reversed afterwards.
            ButtonRunXml.Left -= 2
            ButtonRunXml.Top -= 2

            ButtonRunXml.Height += 4
            ButtonRunXml.Width += 4
            ButtonRunXml.BackColor = ButtonGo1.BackColor
            ButtonRunXml.Refresh()

            ClearOutputFields()
            ' InitCommand sets the command on _functionInput, while execution below goes through
            ' FunctionInput.Command.
            InitCommand(_functionInput)

            Dim result As Int32 = FunctionInput.Command.ExecuteXml(txtRequestXML.Text.Trim())

            SetButtonGo1(True)

            ButtonRunXml.Left += 2
            ButtonRunXml.Top += 2

            ButtonRunXml.Height -= 4
            ButtonRunXml.Width -= 4
            ButtonRunXml.BackColor = ButtonGo1.BackColor
            ButtonRunXml.Refresh()

            If result <> 0 Then
                ErrorHandler.HandleError(result)
            End If

            PrepareWebBrowser(True)

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Maps the function selected in cboFunctions, not pFunctionInput.ApiFunctionCode, to a command
    ''' class. An existing command of the right type is kept with its state, and a function with no
    ''' branch leaves Command unchanged.
    ''' </summary>
    Private Sub InitCommand(pFunctionInput As CFunctionInput)
        Dim functionSelectedValue As Object = cboFunctions.SelectedItem

        ' Compares an Object with an enum, which VB resolves at run time by value.
        If functionSelectedValue = Functions.PerformingTransaction Then
            If Not TypeOf pFunctionInput.Command Is CommandPaymentSyncPcl Then
                pFunctionInput.Command = New CommandPaymentSyncPcl()
            End If

        ElseIf functionSelectedValue = Functions.CommunicationTest Then
            If Not TypeOf pFunctionInput.Command Is CommandCheckPinPadConnection Then
                pFunctionInput.Command = New CommandCheckPinPadConnection()
            End If

        ElseIf functionSelectedValue = Functions.GenericCommand Then
            If Not TypeOf pFunctionInput.Command Is CommandGenericPcl Then
                pFunctionInput.Command = New CommandGenericPcl()
            End If

        ElseIf functionSelectedValue = Functions.TransactionQuery Then
            If Not TypeOf pFunctionInput.Command Is CommandTransactionQuery Then
                pFunctionInput.Command = New CommandTransactionQuery()
            End If

        ElseIf functionSelectedValue = Functions.PinPadConfiguration Then
            If Not TypeOf pFunctionInput.Command Is CommandPinPadConfiguration Then
                pFunctionInput.Command = New CommandPinPadConfiguration()
            End If

        ElseIf functionSelectedValue = Functions.Swipe Then
            If Not TypeOf pFunctionInput.Command Is CommandSwipe Then
                pFunctionInput.Command = New CommandSwipe()
            End If

        ElseIf functionSelectedValue = Functions.FetchJenrFile Then

            If Not TypeOf pFunctionInput.Command Is CommandFetchJenrFilePcl Then
                pFunctionInput.Command = New CommandFetchJenrFilePcl()
            End If

        ElseIf functionSelectedValue = Functions.FetchTotalFile Then
            If Not TypeOf pFunctionInput.Command Is CommandFetchTotalFilePcl Then
                pFunctionInput.Command = New CommandFetchTotalFilePcl()
            End If

        ElseIf functionSelectedValue = Functions.TransmitTransactionsToShva Then
            If Not TypeOf pFunctionInput.Command Is CommandTransmitTransactionPcl Then
                pFunctionInput.Command = New CommandTransmitTransactionPcl()
            End If

        ElseIf functionSelectedValue = Functions.FetchTranFile Then
            ' Unlike the other branches, this one always creates a new command, so no state
            ' carries over between runs.
            pFunctionInput.Command = New CommandFetchTranFilePcl()

        ElseIf functionSelectedValue = Functions.FetchDataFile Then
            If Not TypeOf pFunctionInput.Command Is CommandFetchDataFilePcl Then
                pFunctionInput.Command = New CommandFetchDataFilePcl()
            End If

        ElseIf functionSelectedValue = Functions.RetrieveFile Then
            If Not TypeOf pFunctionInput.Command Is CommandRetrieveFilePcl Then
                pFunctionInput.Command = New CommandRetrieveFilePcl()
            End If

        ElseIf functionSelectedValue = Functions.FetchStatisFile Then
            If Not TypeOf pFunctionInput.Command Is CommandFetchStatisPcl Then
                pFunctionInput.Command = New CommandFetchStatisPcl()
            End If

        ElseIf functionSelectedValue = Functions.DepositReport Then
            If Not TypeOf pFunctionInput.Command Is CommandDepositReport Then
                pFunctionInput.Command = New CommandDepositReport()
            End If


        End If

    End Sub


    ''' <summary>
    ''' Ctrl+C copies the selected log lines, one per line.
    ''' </summary>
    Private Sub lstLog_KeyDown(sender As Object, e As KeyEventArgs) Handles lstLog.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.C Then
            Dim sb As New StringBuilder()
            For Each item In lstLog.SelectedItems
                sb.AppendLine(item.ToString())
            Next

            ' Clipboard.SetText rejects an empty string, so nothing is copied when no lines are
            ' selected.
            If sb.Length > 0 Then
                Clipboard.SetText(sb.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the response text and hides the connection error panel.
    ''' </summary>
    Private Sub cmdClearResponseXML_Click(sender As Object, e As EventArgs) Handles buttonClearResponseXml.Click
        panelConnectedError.Visible = False
        txtResponse.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Shared Leave handler for five amount boxes: an empty box becomes "0", while whitespace is
    ''' left unchanged. DirectCast requires each sender to be a TextBox.
    ''' </summary>
    Private Sub TextBoxEmptyToZero_Leave(sender As Object, e As EventArgs) Handles txtStarsAmount.Leave, txtFirstPayment.Leave, txtNotFirstPayment.Leave, txtNoPayments.Leave, textBox_CashbackAmount_Surcharge.Leave

        Dim textBox As TextBox = DirectCast(sender, TextBox)

        If String.IsNullOrEmpty(textBox.Text) Then
            textBox.Text = "0"
        End If
    End Sub

End Class
End Namespace
