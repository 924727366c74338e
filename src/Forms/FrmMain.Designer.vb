Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer (Dispose is in FrmMain.Setup.vb)
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MyMenuStrip = New MenuStrip()
        Me.MyTabControl = New TabControl()
        Me.MyStatusStrip = New StatusStrip()
        Me.TabMain = New TabPage()
        Me.TabSimple = New TabPage()
        Me.TabMoreFields = New TabPage()
        Me.TabPinPadConfiguration = New TabPage()
        Me.TabGenericCommand = New TabPage()
        Me.TabSignature = New TabPage()
        Me.TabReceipts = New TabPage()
        Me.TabDepositReport = New TabPage()
        Me.TabTransactions = New TabPage()
        Me.TabQaTests = New TabPage()
        Me.TabLog = New TabPage()
        Me.Label2 = New Label()
        Me.cboFunctions = New ComboBox()
        Me.ButtonGo1 = New Button()
        Me.btnBuildXmlOnly = New Button()
        Me.CheckBoxEndlessCycle = New CheckBox()
        Me.TextBoxMaximumLoopCounter = New TextBox()
        Me.btnAbort = New Button()
        Me.ButtonCardo = New Button()
        Me.CheckBoxMonitor = New CheckBox()
        Me.lblErrorHandler = New Label()
        Me.panelConnectedError = New Panel()
        Me.lblConnectedError = New Label()
        Me.panelCheckPinpadConnectionOnStarting = New Panel()
        Me.lblCheckPinpadConnection = New Label()
        Me.LabelAmount = New Label()
        Me.txtAmount = New TextBox()
        Me.labelStarsAmount = New Label()
        Me.txtStarsAmount = New TextBox()
        Me.label_Cashback_Surcharge = New Label()
        Me.textBox_CashbackAmount_Surcharge = New TextBox()
        Me.labelCurrency = New Label()
        Me.lstCurrencyCodes = New ListBox()
        Me.label_TransactionType_Action = New Label()
        Me.listBox_TransactionType_Action = New ListBox()
        Me.lblCreditTerms = New Label()
        Me.lstCreditTerms = New ListBox()
        Me.grpInstallments = New GroupBox()
        Me.lblNoPayments = New Label()
        Me.txtNoPayments = New TextBox()
        Me.lblFirstPayment = New Label()
        Me.txtFirstPayment = New TextBox()
        Me.lblNotFirstPayment = New Label()
        Me.txtNotFirstPayment = New TextBox()
        Me.lblIndexPayment = New Label()
        Me.cmbIndexPayment = New ComboBox()
        Me.Panel7 = New Panel()
        Me.LabelContinueJ2 = New Label()
        Me.ComboBoxContinueJ2 = New ComboBox()
        Me.CheckBoxSwitchSend = New CheckBox()
        Me.lblJCodes = New Label()
        Me.lstJCodes = New ListBox()
        Me.lblMti = New Label()
        Me.comboBox_Mti_Language = New ComboBox()
        Me.lblPanEntryMode = New Label()
        Me.comboBox_PanEntryMode_EntryMode = New ComboBox()
        Me.lblPan = New Label()
        Me.textBoxPanCardNumber = New TextBox()
        Me.CheckBoxGetToken = New CheckBox()
        Me.chkAllowCardInsideBefore = New CheckBox()
        Me.chkAllowCardInsideAfter = New CheckBox()
        Me.chkSkipDoubleTranCheck = New CheckBox()
        Me.grpConnection = New GroupBox()
        Me.Label6 = New Label()
        Me.ComboBoxEnableSerialPorts = New ComboBox()
        Me.btnRefreshSerialPorts = New Button()
        Me.lblSerialPortComment = New Label()
        Me.lblDeviceType = New Label()
        Me.cboDeviceType = New ComboBox()
        Me.lblSerialPortSpeed = New Label()
        Me.cboSerialPortSpeed = New ComboBox()
        Me.lblIPAddress = New Label()
        Me.txtIPAddress = New TextBox()
        Me.lblTCPPortNumber = New Label()
        Me.txtTCPPortNumber = New TextBox()
        Me.btnXmlViewer = New Button()
        Me.lblRequestXML = New Label()
        Me.CheckBoxRequestAsciiMode = New CheckBox()
        Me.ButtonRunXml = New Button()
        Me.PanelWebBrowser1 = New Panel()
        Me.WebBrowser1 = New WebBrowser()
        Me.txtRequestXML = New TextBox()
        Me.lblResponseXML = New Label()
        Me.buttonClearResponseXml = New Button()
        Me.PanelWebBrowser2 = New Panel()
        Me.WebBrowser2 = New WebBrowser()
        Me.txtResponse = New TextBox()
        Me.lblSimpleAmount = New Label()
        Me.txtSimpleAmount = New TextBox()
        Me.ButtonGo8 = New Button()
        Me.lblSimpleTranType = New Label()
        Me.lstSimpleTranType = New ListBox()
        Me.grpSimpleGenericCommand = New GroupBox()
        Me.cboSubCommand_2 = New ComboBox()
        Me.labelAddressForPing_2 = New Label()
        Me.txtAddressForPing_2 = New TextBox()
        Me.grpSimplePinPadConfiguration = New GroupBox()
        Me.CheckBoxSetPinPadConfiguration2 = New CheckBox()
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2 = New CheckBox()
        Me.chkEnableTranSteps_2 = New CheckBox()
        Me.chkMustTranSteps_2 = New CheckBox()
        Me.txtTranStepsAddress_2 = New TextBox()
        Me.txtSimpleRequest = New TextBox()
        Me.WebBrowser5 = New WebBrowser()
        Me.txtSimpleResponse = New TextBox()
        Me.WebBrowser6 = New WebBrowser()
        Me.lblTermNo = New Label()
        Me.txtTermNo = New TextBox()
        Me.lblXField = New Label()
        Me.txtXField = New TextBox()
        Me.lblAuthorizationNumber = New Label()
        Me.txtAuthorizationNumber = New TextBox()
        Me.lblTransactionId = New Label()
        Me.txtTransactionId = New TextBox()
        Me.lblCardNumber = New Label()
        Me.txtCardNumber = New TextBox()
        Me.Label40 = New Label()
        Me.txtTrack2 = New TextBox()
        Me.Label39 = New Label()
        Me.txtID = New TextBox()
        Me.lblBatchNumber = New Label()
        Me.txtBatchNumber = New TextBox()
        Me.lblAsmachta = New Label()
        Me.txtAsmachta = New TextBox()
        Me.lblDepositDate = New Label()
        Me.txtDepositDate = New TextBox()
        Me.lblOrdinalRecord = New Label()
        Me.textBoxOrdinalRecord = New TextBox()
        Me.lblRaiseTimeout = New Label()
        Me.TextBoxRaiseTimeout = New TextBox()
        Me.lblAuthCodeManpik = New Label()
        Me.comboBoxAuthCodeManpik = New ComboBox()
        Me.btnSaveMoreFieldsInRegistry = New Button()
        Me.lblIpayAmount = New Label()
        Me.TextBoxIpayAmount = New TextBox()
        Me.lblIpayCode = New Label()
        Me.TextBoxIpayCode = New TextBox()
        Me.lblIpayPercent = New Label()
        Me.TextBoxIpayPercent = New TextBox()
        Me.lblIpayNumber = New Label()
        Me.TextBoxIpayNumber = New TextBox()
        Me.lblAddendumSettlRequest = New Label()
        Me.textBoxAddendumSettlRequest = New TextBox()
        Me.lblAddendumSettlResponse = New Label()
        Me.textBoxAddendumSettlResponse = New TextBox()
        Me.grpExtraData = New GroupBox()
        Me.lblFileNumber = New Label()
        Me.txtFileNumber = New TextBox()
        Me.lblCurrentRecord = New Label()
        Me.txtCurrentRecord = New TextBox()
        Me.lblRecordsPerRequest = New Label()
        Me.txtRecordsPerRequest = New TextBox()
        Me.lblAddOnData = New Label()
        Me.txtAddOnData = New TextBox()
        Me.GroupBoxFiles = New GroupBox()
        Me.lblFetchFileFullPath = New Label()
        Me.txtFetchFileFullPath = New TextBox()
        Me.btnDeleteFetchedFile = New Button()
        Me.lblRetrieveFileName = New Label()
        Me.comboBox_RetrieveFileName_ServiceId = New ComboBox()
        Me.lblBlockSize = New Label()
        Me.TextBoxBlockSize = New TextBox()
        Me.lblBlockNumber = New Label()
        Me.TextBoxBlockNumber = New TextBox()
        Me.lblFullFilePath = New Label()
        Me.txtFullFilePath = New TextBox()
        Me.btnSelectFileImage = New Button()
        Me.LabelJpeg = New Label()
        Me.TextBoxJpeg = New TextBox()
        Me.LabelSig = New Label()
        Me.TextBoxSig = New TextBox()
        Me.gpbPPConfiguration = New GroupBox()
        Me.CheckBoxSetPinPadConfiguration1 = New CheckBox()
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1 = New CheckBox()
        Me.PPConfigurationPanel = New Panel()
        Me.lblShvaTime = New Label()
        Me.txtShvaTime = New TextBox()
        Me.lblShvaTimerType = New Label()
        Me.cboShvaTimerType = New ComboBox()
        Me.chkIdleSwipe = New CheckBox()
        Me.txtIdleSwipeAddress = New TextBox()
        Me.chkSmartSwipe = New CheckBox()
        Me.chkBlockDoubleTrans = New CheckBox()
        Me.chkAccessControl = New CheckBox()
        Me.chkUseFullPAN = New CheckBox()
        Me.chkCardInside = New CheckBox()
        Me.CheckBoxPinpadLock = New CheckBox()
        Me.CheckBoxBlockAutoSwitchBatchDelete = New CheckBox()
        Me.chkEnableTranSteps = New CheckBox()
        Me.chkMustTranSteps = New CheckBox()
        Me.lblTranStepsAddress = New Label()
        Me.txtTranStepsAddress = New TextBox()
        Me.gpbGenericCommand = New GroupBox()
        Me.lblSubCommand = New Label()
        Me.cboSubCommand = New ComboBox()
        Me.labelAddressForPing = New Label()
        Me.txtAddressForPing = New TextBox()
        Me.lblSignatureFilename = New Label()
        Me.txtSignatureFilename2 = New TextBox()
        Me.btnBrowseSignatureFile2 = New Button()
        Me.btnDisplaySignatureFile2 = New Button()
        Me.btnClearSignatureDisplay2 = New Button()
        Me.picSignature2 = New PictureBox()
        Me.LabelFinalNumberOfPoints = New Label()
        Me.lblCustomerReceipt = New Label()
        Me.txtCustomerReceipt = New RichTextBox()
        Me.lblMerchantReceipt = New Label()
        Me.txtMerchantReceipt = New RichTextBox()
        Me.grpPrinter = New GroupBox()
        Me.TextBoxLine1 = New TextBox()
        Me.ComboBoxAlign1 = New ComboBox()
        Me.TextBoxLine2 = New TextBox()
        Me.ComboBoxAlign2 = New ComboBox()
        Me.TextBoxLine3 = New TextBox()
        Me.ComboBoxAlign3 = New ComboBox()
        Me.TextBoxLine4 = New TextBox()
        Me.ComboBoxAlign4 = New ComboBox()
        Me.btnPrint = New Button()
        Me.txtdepositReport = New RichTextBox()
        Me.listBoxBase64 = New ListBox()
        Me.btnClearTRANListView = New Button()
        Me.ButtonAddTranFromClipboard = New Button()
        Me.DataGridView1 = New DataGridView()
        Me.panelAdditionalInformationBottom = New Panel()
        Me.listBoxInterpretation = New ListBox()
        Me.buttonCopyToClipboard = New Button()
        Me.lsvTest = New DataGridView()
        Me.lblTestName = New Label()
        Me.textBoxSaveRequestToTests = New TextBox()
        Me.buttonSaveRequestToTests = New Button()
        Me.ButtonGo9 = New Button()
        Me.btnDelete = New Button()
        Me.btnQaEdit = New Button()
        Me.ButtonEditRequest = New Button()
        Me.lblQaError = New Label()
        Me.txtQARequest = New TextBox()
        Me.WebBrowser3 = New WebBrowser()
        Me.txtQAResponse = New TextBox()
        Me.WebBrowser4 = New WebBrowser()
        Me.lstLog = New ListBox()
        Me.ButtonClearLog = New Button()
        Me.ButtonSaveLogToFile = New Button()
        Me.FileToolStripMenuItem = New ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New ToolStripMenuItem()
        Me.ExitToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ServiceToolStripMenuItem = New ToolStripMenuItem()
        Me.StartToolStripMenuItem = New ToolStripMenuItem()
        Me.StopToolStripMenuItem = New ToolStripMenuItem()
        Me.HistoryToolStripMenuItem = New ToolStripMenuItem()
        Me.LastTransactionToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New ToolStripMenuItem()
        Me.SwipeListenerToolStripMenuItem = New ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New ToolStripMenuItem()
        Me.StatusBarTerminalId = New ToolStripStatusLabel()
        Me.StatusBarInterface = New ToolStripStatusLabel()
        Me.StatusBarDevice = New ToolStripStatusLabel()
        Me.StatusBarLog = New ToolStripStatusLabel()
        Me.StatusBarWithMonitor = New ToolStripStatusLabel()
        Me.ToolStripStatusLabelProgress = New ToolStripStatusLabel()
        Me.StatusBarProgressBar = New ToolStripProgressBar()
        Me.ContextMenuStrip1 = New ContextMenuStrip(Me.components)
        Me.RunToolStripMenuItem = New ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New ToolStripMenuItem()
        Me.ContextMenuStripNotify = New ContextMenuStrip(Me.components)
        Me.RestoreToolStripMenuItem = New ToolStripMenuItem()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MyToolTip = New ToolTip(Me.components)
        Me.MyOpenFileDialog = New OpenFileDialog()
        Me.SaveFileDialog1 = New SaveFileDialog()
        CType(Me.picSignature2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lsvTest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyMenuStrip.SuspendLayout()
        Me.MyTabControl.SuspendLayout()
        Me.MyStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        'Form layout
        Me.MyMenuStrip.Items.AddRange(New ToolStripItem() {Me.FileToolStripMenuItem, Me.ServiceToolStripMenuItem, Me.HistoryToolStripMenuItem, Me.ToolsToolStripMenuItem,
            Me.HelpToolStripMenuItem})
        Me.MyTabControl.Controls.AddRange(New Control() {Me.TabMain, Me.TabSimple, Me.TabMoreFields, Me.TabPinPadConfiguration,
            Me.TabGenericCommand, Me.TabSignature, Me.TabReceipts, Me.TabDepositReport,
            Me.TabTransactions, Me.TabQaTests, Me.TabLog})
        Me.MyTabControl.Dock = DockStyle.Fill
        Me.MyStatusStrip.Items.AddRange(New ToolStripItem() {Me.StatusBarTerminalId, Me.StatusBarInterface, Me.StatusBarDevice, Me.StatusBarLog,
            Me.StatusBarWithMonitor, Me.ToolStripStatusLabelProgress, Me.StatusBarProgressBar})
        Me.TabMain.Controls.AddRange(New Control() {Me.Label2, Me.cboFunctions, Me.ButtonGo1, Me.btnBuildXmlOnly,
            Me.CheckBoxEndlessCycle, Me.TextBoxMaximumLoopCounter, Me.btnAbort, Me.ButtonCardo,
            Me.CheckBoxMonitor, Me.lblErrorHandler, Me.panelConnectedError, Me.panelCheckPinpadConnectionOnStarting,
            Me.LabelAmount, Me.txtAmount, Me.labelStarsAmount, Me.txtStarsAmount,
            Me.label_Cashback_Surcharge, Me.textBox_CashbackAmount_Surcharge, Me.labelCurrency, Me.lstCurrencyCodes,
            Me.label_TransactionType_Action, Me.listBox_TransactionType_Action, Me.lblCreditTerms, Me.lstCreditTerms,
            Me.grpInstallments, Me.Panel7, Me.lblJCodes, Me.lstJCodes,
            Me.lblMti, Me.comboBox_Mti_Language, Me.lblPanEntryMode, Me.comboBox_PanEntryMode_EntryMode,
            Me.lblPan, Me.textBoxPanCardNumber, Me.CheckBoxGetToken, Me.chkAllowCardInsideBefore,
            Me.chkAllowCardInsideAfter, Me.chkSkipDoubleTranCheck, Me.grpConnection, Me.lblRequestXML,
            Me.CheckBoxRequestAsciiMode, Me.ButtonRunXml, Me.PanelWebBrowser1, Me.txtRequestXML,
            Me.lblResponseXML, Me.buttonClearResponseXml, Me.PanelWebBrowser2, Me.txtResponse})
        Me.TabMain.Text = "Main"
        Me.TabMain.Tag = "Main"
        Me.TabSimple.Controls.AddRange(New Control() {Me.lblSimpleAmount, Me.txtSimpleAmount, Me.ButtonGo8, Me.lblSimpleTranType,
            Me.lstSimpleTranType, Me.grpSimpleGenericCommand, Me.grpSimplePinPadConfiguration, Me.txtSimpleRequest,
            Me.WebBrowser5, Me.txtSimpleResponse, Me.WebBrowser6})
        Me.TabSimple.Text = "Simple"
        Me.TabSimple.Tag = "Simple"
        Me.TabMoreFields.Controls.AddRange(New Control() {Me.lblTermNo, Me.txtTermNo, Me.lblXField, Me.txtXField,
            Me.lblAuthorizationNumber, Me.txtAuthorizationNumber, Me.lblTransactionId, Me.txtTransactionId,
            Me.lblCardNumber, Me.txtCardNumber, Me.Label40, Me.txtTrack2,
            Me.Label39, Me.txtID, Me.lblBatchNumber, Me.txtBatchNumber,
            Me.lblAsmachta, Me.txtAsmachta, Me.lblDepositDate, Me.txtDepositDate,
            Me.lblOrdinalRecord, Me.textBoxOrdinalRecord, Me.lblRaiseTimeout, Me.TextBoxRaiseTimeout,
            Me.lblAuthCodeManpik, Me.comboBoxAuthCodeManpik, Me.btnSaveMoreFieldsInRegistry, Me.lblIpayAmount,
            Me.TextBoxIpayAmount, Me.lblIpayCode, Me.TextBoxIpayCode, Me.lblIpayPercent,
            Me.TextBoxIpayPercent, Me.lblIpayNumber, Me.TextBoxIpayNumber, Me.lblAddendumSettlRequest,
            Me.textBoxAddendumSettlRequest, Me.lblAddendumSettlResponse, Me.textBoxAddendumSettlResponse, Me.grpExtraData,
            Me.GroupBoxFiles})
        Me.TabMoreFields.Text = "More Fields"
        Me.TabMoreFields.Tag = "More Fields"
        Me.TabPinPadConfiguration.Controls.AddRange(New Control() {Me.gpbPPConfiguration})
        Me.TabPinPadConfiguration.Text = "PinPad Configuration"
        Me.TabPinPadConfiguration.Tag = "PinPad Configuration"
        Me.TabGenericCommand.Controls.AddRange(New Control() {Me.gpbGenericCommand})
        Me.TabGenericCommand.Text = "Generic Command"
        Me.TabGenericCommand.Tag = "Generic Command"
        Me.TabSignature.Controls.AddRange(New Control() {Me.lblSignatureFilename, Me.txtSignatureFilename2, Me.btnBrowseSignatureFile2, Me.btnDisplaySignatureFile2,
            Me.btnClearSignatureDisplay2, Me.picSignature2, Me.LabelFinalNumberOfPoints})
        Me.TabSignature.Text = "Signature"
        Me.TabSignature.Tag = "Signature"
        Me.TabReceipts.Controls.AddRange(New Control() {Me.lblCustomerReceipt, Me.txtCustomerReceipt, Me.lblMerchantReceipt, Me.txtMerchantReceipt,
            Me.grpPrinter})
        Me.TabReceipts.Text = "Receipts"
        Me.TabReceipts.Tag = "Receipts"
        Me.TabDepositReport.Controls.AddRange(New Control() {Me.txtdepositReport})
        Me.TabDepositReport.Text = "Deposit Report"
        Me.TabDepositReport.Tag = "Deposit Report"
        Me.TabTransactions.Controls.AddRange(New Control() {Me.listBoxBase64, Me.btnClearTRANListView, Me.ButtonAddTranFromClipboard, Me.DataGridView1,
            Me.panelAdditionalInformationBottom})
        Me.TabTransactions.Text = "Transactions"
        Me.TabTransactions.Tag = "Transactions"
        Me.TabQaTests.Controls.AddRange(New Control() {Me.lsvTest, Me.lblTestName, Me.textBoxSaveRequestToTests, Me.buttonSaveRequestToTests,
            Me.ButtonGo9, Me.btnDelete, Me.btnQaEdit, Me.ButtonEditRequest,
            Me.lblQaError, Me.txtQARequest, Me.WebBrowser3, Me.txtQAResponse,
            Me.WebBrowser4})
        Me.TabQaTests.Text = "QA Tests"
        Me.TabQaTests.Tag = "QA Tests"
        Me.TabLog.Controls.AddRange(New Control() {Me.lstLog, Me.ButtonClearLog, Me.ButtonSaveLogToFile})
        Me.TabLog.Text = "Log"
        Me.TabLog.Tag = "Log"
        'Main tab
        Me.Label2.Location = New Point(8, 11)
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Function:"
        Me.cboFunctions.Location = New Point(75, 8)
        Me.cboFunctions.Size = New Size(230, 21)
        Me.ButtonGo1.Location = New Point(315, 5)
        Me.ButtonGo1.Size = New Size(90, 28)
        Me.ButtonGo1.Text = "Go"
        Me.btnBuildXmlOnly.Location = New Point(410, 5)
        Me.btnBuildXmlOnly.Size = New Size(90, 28)
        Me.btnBuildXmlOnly.Text = "Build XML"
        Me.CheckBoxEndlessCycle.Location = New Point(510, 10)
        Me.CheckBoxEndlessCycle.AutoSize = True
        Me.CheckBoxEndlessCycle.Text = "Loop"
        Me.TextBoxMaximumLoopCounter.Location = New Point(565, 8)
        Me.TextBoxMaximumLoopCounter.Size = New Size(45, 20)
        Me.TextBoxMaximumLoopCounter.Text = "Till"
        Me.TextBoxMaximumLoopCounter.Enabled = False
        Me.btnAbort.Location = New Point(615, 5)
        Me.btnAbort.Size = New Size(60, 28)
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.Visible = False
        Me.ButtonCardo.Location = New Point(680, 5)
        Me.ButtonCardo.Size = New Size(60, 28)
        Me.ButtonCardo.Text = "Cardo"
        Me.CheckBoxMonitor.Location = New Point(750, 10)
        Me.CheckBoxMonitor.AutoSize = True
        Me.CheckBoxMonitor.Text = "Monitor"
        Me.lblErrorHandler.Location = New Point(8, 40)
        Me.lblErrorHandler.Size = New Size(480, 20)
        Me.panelConnectedError.Controls.AddRange(New Control() {Me.lblConnectedError})
        Me.panelConnectedError.Location = New Point(500, 36)
        Me.panelConnectedError.Size = New Size(480, 28)
        Me.panelConnectedError.Visible = False
        Me.lblConnectedError.Location = New Point(4, 6)
        Me.lblConnectedError.AutoSize = True
        Me.lblConnectedError.Text = "Pin pad not connected"
        Me.panelCheckPinpadConnectionOnStarting.Controls.AddRange(New Control() {Me.lblCheckPinpadConnection})
        Me.panelCheckPinpadConnectionOnStarting.Location = New Point(8, 590)
        Me.panelCheckPinpadConnectionOnStarting.Size = New Size(480, 24)
        Me.lblCheckPinpadConnection.Location = New Point(4, 5)
        Me.lblCheckPinpadConnection.AutoSize = True
        Me.lblCheckPinpadConnection.Text = "Checking the pin pad connection..."
        Me.LabelAmount.Location = New Point(8, 73)
        Me.LabelAmount.AutoSize = True
        Me.LabelAmount.Text = "Amount"
        Me.txtAmount.Location = New Point(100, 70)
        Me.txtAmount.Size = New Size(100, 20)
        Me.labelStarsAmount.Location = New Point(8, 98)
        Me.labelStarsAmount.AutoSize = True
        Me.labelStarsAmount.Text = "Stars amount"
        Me.txtStarsAmount.Location = New Point(100, 95)
        Me.txtStarsAmount.Size = New Size(100, 20)
        Me.label_Cashback_Surcharge.Location = New Point(8, 123)
        Me.label_Cashback_Surcharge.AutoSize = True
        Me.label_Cashback_Surcharge.Text = "Cashback"
        Me.textBox_CashbackAmount_Surcharge.Location = New Point(100, 120)
        Me.textBox_CashbackAmount_Surcharge.Size = New Size(100, 20)
        Me.labelCurrency.Location = New Point(8, 148)
        Me.labelCurrency.AutoSize = True
        Me.labelCurrency.Text = "Currency"
        Me.lstCurrencyCodes.Location = New Point(100, 145)
        Me.lstCurrencyCodes.Size = New Size(140, 43)
        Me.label_TransactionType_Action.Location = New Point(8, 196)
        Me.label_TransactionType_Action.AutoSize = True
        Me.label_TransactionType_Action.Text = "Tran type"
        Me.listBox_TransactionType_Action.Location = New Point(100, 193)
        Me.listBox_TransactionType_Action.Size = New Size(140, 82)
        Me.lblCreditTerms.Location = New Point(8, 283)
        Me.lblCreditTerms.AutoSize = True
        Me.lblCreditTerms.Text = "Credit terms"
        Me.lstCreditTerms.Location = New Point(100, 280)
        Me.lstCreditTerms.Size = New Size(140, 69)
        Me.grpInstallments.Controls.AddRange(New Control() {Me.lblNoPayments, Me.txtNoPayments, Me.lblFirstPayment, Me.txtFirstPayment,
            Me.lblNotFirstPayment, Me.txtNotFirstPayment, Me.lblIndexPayment, Me.cmbIndexPayment})
        Me.grpInstallments.Location = New Point(8, 355)
        Me.grpInstallments.Size = New Size(235, 125)
        Me.grpInstallments.Text = "Installments"
        Me.grpInstallments.Tag = ""
        Me.lblNoPayments.Location = New Point(6, 22)
        Me.lblNoPayments.AutoSize = True
        Me.lblNoPayments.Text = "Payments"
        Me.txtNoPayments.Location = New Point(120, 19)
        Me.txtNoPayments.Size = New Size(100, 20)
        Me.lblFirstPayment.Location = New Point(6, 47)
        Me.lblFirstPayment.AutoSize = True
        Me.lblFirstPayment.Text = "First payment"
        Me.txtFirstPayment.Location = New Point(120, 44)
        Me.txtFirstPayment.Size = New Size(100, 20)
        Me.lblNotFirstPayment.Location = New Point(6, 72)
        Me.lblNotFirstPayment.AutoSize = True
        Me.lblNotFirstPayment.Text = "Other payments"
        Me.txtNotFirstPayment.Location = New Point(120, 69)
        Me.txtNotFirstPayment.Size = New Size(100, 20)
        Me.lblIndexPayment.Location = New Point(6, 97)
        Me.lblIndexPayment.AutoSize = True
        Me.lblIndexPayment.Text = "Index"
        Me.cmbIndexPayment.Location = New Point(120, 94)
        Me.cmbIndexPayment.Size = New Size(100, 21)
        Me.Panel7.Controls.AddRange(New Control() {Me.LabelContinueJ2, Me.ComboBoxContinueJ2, Me.CheckBoxSwitchSend})
        Me.Panel7.Location = New Point(8, 485)
        Me.Panel7.Size = New Size(235, 55)
        Me.LabelContinueJ2.Location = New Point(3, 6)
        Me.LabelContinueJ2.AutoSize = True
        Me.LabelContinueJ2.Text = "Continue J2"
        Me.ComboBoxContinueJ2.Location = New Point(90, 3)
        Me.ComboBoxContinueJ2.Size = New Size(140, 21)
        Me.ComboBoxContinueJ2.Items.AddRange(New Object() {"0 - None", "1 - Continue", "2 - Stop"})
        Me.CheckBoxSwitchSend.Location = New Point(3, 30)
        Me.CheckBoxSwitchSend.AutoSize = True
        Me.CheckBoxSwitchSend.Text = "Switch send"
        Me.lblJCodes.Location = New Point(250, 73)
        Me.lblJCodes.AutoSize = True
        Me.lblJCodes.Text = "J code"
        Me.lstJCodes.Location = New Point(340, 70)
        Me.lstJCodes.Size = New Size(80, 121)
        Me.lblMti.Location = New Point(250, 228)
        Me.lblMti.AutoSize = True
        Me.lblMti.Text = "MTI"
        Me.comboBox_Mti_Language.Location = New Point(340, 225)
        Me.comboBox_Mti_Language.Size = New Size(150, 21)
        Me.lblPanEntryMode.Location = New Point(250, 253)
        Me.lblPanEntryMode.AutoSize = True
        Me.lblPanEntryMode.Text = "Entry mode"
        Me.comboBox_PanEntryMode_EntryMode.Location = New Point(340, 250)
        Me.comboBox_PanEntryMode_EntryMode.Size = New Size(150, 21)
        Me.lblPan.Location = New Point(250, 200)
        Me.lblPan.AutoSize = True
        Me.lblPan.Text = "PAN"
        Me.textBoxPanCardNumber.Location = New Point(340, 197)
        Me.textBoxPanCardNumber.Size = New Size(150, 20)
        Me.CheckBoxGetToken.Location = New Point(250, 277)
        Me.CheckBoxGetToken.AutoSize = True
        Me.CheckBoxGetToken.Text = "Get token"
        Me.chkAllowCardInsideBefore.Location = New Point(250, 300)
        Me.chkAllowCardInsideBefore.AutoSize = True
        Me.chkAllowCardInsideBefore.Text = "Card inside before"
        Me.chkAllowCardInsideAfter.Location = New Point(250, 323)
        Me.chkAllowCardInsideAfter.AutoSize = True
        Me.chkAllowCardInsideAfter.Text = "Card inside after"
        Me.chkSkipDoubleTranCheck.Location = New Point(250, 346)
        Me.chkSkipDoubleTranCheck.AutoSize = True
        Me.chkSkipDoubleTranCheck.Text = "Skip double tran check"
        Me.grpConnection.Controls.AddRange(New Control() {Me.Label6, Me.ComboBoxEnableSerialPorts, Me.btnRefreshSerialPorts, Me.lblSerialPortComment,
            Me.lblDeviceType, Me.cboDeviceType, Me.lblSerialPortSpeed, Me.cboSerialPortSpeed,
            Me.lblIPAddress, Me.txtIPAddress, Me.lblTCPPortNumber, Me.txtTCPPortNumber,
            Me.btnXmlViewer})
        Me.grpConnection.Location = New Point(250, 370)
        Me.grpConnection.Size = New Size(240, 190)
        Me.grpConnection.Text = "Connection"
        Me.Label6.Location = New Point(6, 22)
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Port"
        Me.ComboBoxEnableSerialPorts.Location = New Point(70, 19)
        Me.ComboBoxEnableSerialPorts.Size = New Size(100, 21)
        Me.btnRefreshSerialPorts.Location = New Point(174, 18)
        Me.btnRefreshSerialPorts.Size = New Size(60, 23)
        Me.btnRefreshSerialPorts.Text = "Refresh"
        Me.lblSerialPortComment.Location = New Point(6, 45)
        Me.lblSerialPortComment.Size = New Size(228, 16)
        Me.lblSerialPortComment.Text = ""
        Me.lblDeviceType.Location = New Point(6, 68)
        Me.lblDeviceType.AutoSize = True
        Me.lblDeviceType.Text = "Device"
        Me.cboDeviceType.Location = New Point(70, 65)
        Me.cboDeviceType.Size = New Size(100, 21)
        Me.lblSerialPortSpeed.Location = New Point(6, 95)
        Me.lblSerialPortSpeed.AutoSize = True
        Me.lblSerialPortSpeed.Text = "Speed"
        Me.cboSerialPortSpeed.Location = New Point(70, 92)
        Me.cboSerialPortSpeed.Size = New Size(100, 21)
        Me.lblIPAddress.Location = New Point(6, 122)
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Text = "IP address"
        Me.txtIPAddress.Location = New Point(70, 119)
        Me.txtIPAddress.Size = New Size(110, 20)
        Me.lblTCPPortNumber.Location = New Point(6, 149)
        Me.lblTCPPortNumber.AutoSize = True
        Me.lblTCPPortNumber.Text = "TCP port"
        Me.txtTCPPortNumber.Location = New Point(70, 146)
        Me.txtTCPPortNumber.Size = New Size(60, 20)
        Me.btnXmlViewer.Location = New Point(140, 145)
        Me.btnXmlViewer.Size = New Size(90, 23)
        Me.btnXmlViewer.Text = "XML Viewer"
        Me.lblRequestXML.Location = New Point(500, 73)
        Me.lblRequestXML.AutoSize = True
        Me.lblRequestXML.Text = "Request XML"
        Me.CheckBoxRequestAsciiMode.Location = New Point(600, 71)
        Me.CheckBoxRequestAsciiMode.AutoSize = True
        Me.CheckBoxRequestAsciiMode.Text = "ASCII"
        Me.ButtonRunXml.Location = New Point(700, 67)
        Me.ButtonRunXml.Size = New Size(90, 23)
        Me.ButtonRunXml.Text = "Run XML"
        Me.PanelWebBrowser1.Controls.AddRange(New Control() {Me.WebBrowser1})
        Me.PanelWebBrowser1.Location = New Point(500, 94)
        Me.PanelWebBrowser1.Size = New Size(480, 230)
        Me.WebBrowser1.Dock = DockStyle.Fill
        Me.txtRequestXML.Location = New Point(500, 94)
        Me.txtRequestXML.Size = New Size(480, 230)
        Me.txtRequestXML.Multiline = True
        Me.txtRequestXML.ScrollBars = ScrollBars.Both
        Me.lblResponseXML.Location = New Point(500, 335)
        Me.lblResponseXML.AutoSize = True
        Me.lblResponseXML.Text = "Response XML"
        Me.buttonClearResponseXml.Location = New Point(700, 329)
        Me.buttonClearResponseXml.Size = New Size(90, 23)
        Me.buttonClearResponseXml.Text = "Clear"
        Me.PanelWebBrowser2.Controls.AddRange(New Control() {Me.WebBrowser2})
        Me.PanelWebBrowser2.Location = New Point(500, 356)
        Me.PanelWebBrowser2.Size = New Size(480, 230)
        Me.WebBrowser2.Dock = DockStyle.Fill
        Me.txtResponse.Location = New Point(500, 356)
        Me.txtResponse.Size = New Size(480, 230)
        Me.txtResponse.Multiline = True
        Me.txtResponse.ScrollBars = ScrollBars.Both
        'Simple tab
        Me.lblSimpleAmount.Location = New Point(8, 11)
        Me.lblSimpleAmount.AutoSize = True
        Me.lblSimpleAmount.Text = "Amount"
        Me.txtSimpleAmount.Location = New Point(80, 8)
        Me.txtSimpleAmount.Size = New Size(100, 20)
        Me.ButtonGo8.Location = New Point(190, 5)
        Me.ButtonGo8.Size = New Size(90, 28)
        Me.ButtonGo8.Text = "Go"
        Me.lblSimpleTranType.Location = New Point(8, 45)
        Me.lblSimpleTranType.AutoSize = True
        Me.lblSimpleTranType.Text = "Tran type"
        Me.lstSimpleTranType.Location = New Point(80, 42)
        Me.lstSimpleTranType.Size = New Size(150, 43)
        Me.grpSimpleGenericCommand.Controls.AddRange(New Control() {Me.cboSubCommand_2, Me.labelAddressForPing_2, Me.txtAddressForPing_2})
        Me.grpSimpleGenericCommand.Location = New Point(8, 95)
        Me.grpSimpleGenericCommand.Size = New Size(280, 80)
        Me.grpSimpleGenericCommand.Text = "Generic command"
        Me.cboSubCommand_2.Location = New Point(8, 20)
        Me.cboSubCommand_2.Size = New Size(200, 21)
        Me.cboSubCommand_2.Items.AddRange(New Object() {"Reset", "Ping Address", "Print Last Receipt", "Clear Batch"})
        Me.labelAddressForPing_2.Location = New Point(8, 50)
        Me.labelAddressForPing_2.AutoSize = True
        Me.labelAddressForPing_2.Text = "Ping address"
        Me.txtAddressForPing_2.Location = New Point(100, 47)
        Me.txtAddressForPing_2.Size = New Size(170, 20)
        Me.grpSimplePinPadConfiguration.Controls.AddRange(New Control() {Me.CheckBoxSetPinPadConfiguration2, Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2, Me.chkEnableTranSteps_2, Me.chkMustTranSteps_2,
            Me.txtTranStepsAddress_2})
        Me.grpSimplePinPadConfiguration.Location = New Point(8, 185)
        Me.grpSimplePinPadConfiguration.Size = New Size(280, 145)
        Me.grpSimplePinPadConfiguration.Text = "PinPad configuration"
        Me.CheckBoxSetPinPadConfiguration2.Location = New Point(8, 20)
        Me.CheckBoxSetPinPadConfiguration2.AutoSize = True
        Me.CheckBoxSetPinPadConfiguration2.Text = "Set configuration"
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2.Location = New Point(8, 43)
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2.AutoSize = True
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId2.Text = "Get without terminal id"
        Me.chkEnableTranSteps_2.Location = New Point(8, 66)
        Me.chkEnableTranSteps_2.AutoSize = True
        Me.chkEnableTranSteps_2.Text = "Enable tran steps"
        Me.chkMustTranSteps_2.Location = New Point(8, 89)
        Me.chkMustTranSteps_2.AutoSize = True
        Me.chkMustTranSteps_2.Text = "Must tran steps"
        Me.txtTranStepsAddress_2.Location = New Point(8, 114)
        Me.txtTranStepsAddress_2.Size = New Size(260, 20)
        Me.txtSimpleRequest.Location = New Point(300, 8)
        Me.txtSimpleRequest.Size = New Size(330, 280)
        Me.txtSimpleRequest.Multiline = True
        Me.txtSimpleRequest.ScrollBars = ScrollBars.Both
        Me.WebBrowser5.Location = New Point(640, 8)
        Me.WebBrowser5.Size = New Size(340, 280)
        Me.txtSimpleResponse.Location = New Point(300, 300)
        Me.txtSimpleResponse.Size = New Size(330, 290)
        Me.txtSimpleResponse.Multiline = True
        Me.txtSimpleResponse.ScrollBars = ScrollBars.Both
        Me.WebBrowser6.Location = New Point(640, 300)
        Me.WebBrowser6.Size = New Size(340, 290)
        'More Fields tab
        Me.lblTermNo.Location = New Point(8, 13)
        Me.lblTermNo.AutoSize = True
        Me.lblTermNo.Text = "Terminal no"
        Me.txtTermNo.Location = New Point(130, 10)
        Me.txtTermNo.Size = New Size(200, 20)
        Me.txtTermNo.Text = "001"
        Me.lblXField.Location = New Point(8, 39)
        Me.lblXField.AutoSize = True
        Me.lblXField.Text = "X field"
        Me.txtXField.Location = New Point(130, 36)
        Me.txtXField.Size = New Size(200, 20)
        Me.lblAuthorizationNumber.Location = New Point(8, 65)
        Me.lblAuthorizationNumber.AutoSize = True
        Me.lblAuthorizationNumber.Text = "Authorization no"
        Me.txtAuthorizationNumber.Location = New Point(130, 62)
        Me.txtAuthorizationNumber.Size = New Size(200, 20)
        Me.lblTransactionId.Location = New Point(8, 91)
        Me.lblTransactionId.AutoSize = True
        Me.lblTransactionId.Text = "Transaction id"
        Me.txtTransactionId.Location = New Point(130, 88)
        Me.txtTransactionId.Size = New Size(200, 20)
        Me.lblCardNumber.Location = New Point(8, 117)
        Me.lblCardNumber.AutoSize = True
        Me.lblCardNumber.Text = "Card number"
        Me.txtCardNumber.Location = New Point(130, 114)
        Me.txtCardNumber.Size = New Size(200, 20)
        Me.Label40.Location = New Point(8, 143)
        Me.Label40.AutoSize = True
        Me.Label40.Text = "Track2"
        Me.txtTrack2.Location = New Point(130, 140)
        Me.txtTrack2.Size = New Size(200, 20)
        Me.Label39.Location = New Point(8, 169)
        Me.Label39.AutoSize = True
        Me.Label39.Text = "ID"
        Me.txtID.Location = New Point(130, 166)
        Me.txtID.Size = New Size(200, 20)
        Me.lblBatchNumber.Location = New Point(8, 195)
        Me.lblBatchNumber.AutoSize = True
        Me.lblBatchNumber.Text = "Batch number"
        Me.txtBatchNumber.Location = New Point(130, 192)
        Me.txtBatchNumber.Size = New Size(200, 20)
        Me.lblAsmachta.Location = New Point(8, 221)
        Me.lblAsmachta.AutoSize = True
        Me.lblAsmachta.Text = "Asmachta"
        Me.txtAsmachta.Location = New Point(130, 218)
        Me.txtAsmachta.Size = New Size(200, 20)
        Me.lblDepositDate.Location = New Point(8, 247)
        Me.lblDepositDate.AutoSize = True
        Me.lblDepositDate.Text = "Deposit date"
        Me.txtDepositDate.Location = New Point(130, 244)
        Me.txtDepositDate.Size = New Size(200, 20)
        Me.lblOrdinalRecord.Location = New Point(8, 273)
        Me.lblOrdinalRecord.AutoSize = True
        Me.lblOrdinalRecord.Text = "Ordinal record"
        Me.textBoxOrdinalRecord.Location = New Point(130, 270)
        Me.textBoxOrdinalRecord.Size = New Size(200, 20)
        Me.lblRaiseTimeout.Location = New Point(8, 299)
        Me.lblRaiseTimeout.AutoSize = True
        Me.lblRaiseTimeout.Text = "Raise timeout"
        Me.TextBoxRaiseTimeout.Location = New Point(130, 296)
        Me.TextBoxRaiseTimeout.Size = New Size(200, 20)
        Me.lblAuthCodeManpik.Location = New Point(8, 325)
        Me.lblAuthCodeManpik.AutoSize = True
        Me.lblAuthCodeManpik.Text = "Auth code manpik"
        Me.comboBoxAuthCodeManpik.Location = New Point(130, 322)
        Me.comboBoxAuthCodeManpik.Size = New Size(60, 21)
        Me.comboBoxAuthCodeManpik.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7"})
        Me.btnSaveMoreFieldsInRegistry.Location = New Point(130, 355)
        Me.btnSaveMoreFieldsInRegistry.Size = New Size(140, 25)
        Me.btnSaveMoreFieldsInRegistry.Text = "Save in registry"
        Me.lblIpayAmount.Location = New Point(380, 13)
        Me.lblIpayAmount.AutoSize = True
        Me.lblIpayAmount.Text = "Ipay amount"
        Me.TextBoxIpayAmount.Location = New Point(500, 10)
        Me.TextBoxIpayAmount.Size = New Size(200, 20)
        Me.lblIpayCode.Location = New Point(380, 39)
        Me.lblIpayCode.AutoSize = True
        Me.lblIpayCode.Text = "Ipay code"
        Me.TextBoxIpayCode.Location = New Point(500, 36)
        Me.TextBoxIpayCode.Size = New Size(200, 20)
        Me.lblIpayPercent.Location = New Point(380, 65)
        Me.lblIpayPercent.AutoSize = True
        Me.lblIpayPercent.Text = "Ipay percent"
        Me.TextBoxIpayPercent.Location = New Point(500, 62)
        Me.TextBoxIpayPercent.Size = New Size(200, 20)
        Me.lblIpayNumber.Location = New Point(380, 91)
        Me.lblIpayNumber.AutoSize = True
        Me.lblIpayNumber.Text = "Ipay number"
        Me.TextBoxIpayNumber.Location = New Point(500, 88)
        Me.TextBoxIpayNumber.Size = New Size(200, 20)
        Me.lblAddendumSettlRequest.Location = New Point(380, 117)
        Me.lblAddendumSettlRequest.AutoSize = True
        Me.lblAddendumSettlRequest.Text = "Addendum request"
        Me.textBoxAddendumSettlRequest.Location = New Point(500, 114)
        Me.textBoxAddendumSettlRequest.Size = New Size(470, 20)
        Me.lblAddendumSettlResponse.Location = New Point(380, 143)
        Me.lblAddendumSettlResponse.AutoSize = True
        Me.lblAddendumSettlResponse.Text = "Addendum response"
        Me.textBoxAddendumSettlResponse.Location = New Point(500, 140)
        Me.textBoxAddendumSettlResponse.Size = New Size(470, 20)
        Me.grpExtraData.Controls.AddRange(New Control() {Me.lblFileNumber, Me.txtFileNumber, Me.lblCurrentRecord, Me.txtCurrentRecord,
            Me.lblRecordsPerRequest, Me.txtRecordsPerRequest, Me.lblAddOnData, Me.txtAddOnData})
        Me.grpExtraData.Location = New Point(380, 170)
        Me.grpExtraData.Size = New Size(320, 130)
        Me.grpExtraData.Text = "Extra data"
        Me.lblFileNumber.Location = New Point(6, 22)
        Me.lblFileNumber.AutoSize = True
        Me.lblFileNumber.Text = "File number"
        Me.txtFileNumber.Location = New Point(150, 19)
        Me.txtFileNumber.Size = New Size(120, 20)
        Me.lblCurrentRecord.Location = New Point(6, 48)
        Me.lblCurrentRecord.AutoSize = True
        Me.lblCurrentRecord.Text = "Current record"
        Me.txtCurrentRecord.Location = New Point(150, 45)
        Me.txtCurrentRecord.Size = New Size(120, 20)
        Me.lblRecordsPerRequest.Location = New Point(6, 74)
        Me.lblRecordsPerRequest.AutoSize = True
        Me.lblRecordsPerRequest.Text = "Records per request"
        Me.txtRecordsPerRequest.Location = New Point(150, 71)
        Me.txtRecordsPerRequest.Size = New Size(120, 20)
        Me.lblAddOnData.Location = New Point(6, 100)
        Me.lblAddOnData.AutoSize = True
        Me.lblAddOnData.Text = "Add-on data"
        Me.txtAddOnData.Location = New Point(150, 97)
        Me.txtAddOnData.Size = New Size(120, 20)
        Me.GroupBoxFiles.Controls.AddRange(New Control() {Me.lblFetchFileFullPath, Me.txtFetchFileFullPath, Me.btnDeleteFetchedFile, Me.lblRetrieveFileName,
            Me.comboBox_RetrieveFileName_ServiceId, Me.lblBlockSize, Me.TextBoxBlockSize, Me.lblBlockNumber,
            Me.TextBoxBlockNumber, Me.lblFullFilePath, Me.txtFullFilePath, Me.btnSelectFileImage,
            Me.LabelJpeg, Me.TextBoxJpeg, Me.LabelSig, Me.TextBoxSig})
        Me.GroupBoxFiles.Location = New Point(380, 310)
        Me.GroupBoxFiles.Size = New Size(600, 185)
        Me.GroupBoxFiles.Text = "Files"
        Me.lblFetchFileFullPath.Location = New Point(6, 22)
        Me.lblFetchFileFullPath.AutoSize = True
        Me.lblFetchFileFullPath.Text = "Tran file"
        Me.txtFetchFileFullPath.Location = New Point(110, 19)
        Me.txtFetchFileFullPath.Size = New Size(380, 20)
        Me.btnDeleteFetchedFile.Location = New Point(500, 18)
        Me.btnDeleteFetchedFile.Size = New Size(90, 23)
        Me.btnDeleteFetchedFile.Text = "Delete"
        Me.lblRetrieveFileName.Location = New Point(6, 49)
        Me.lblRetrieveFileName.AutoSize = True
        Me.lblRetrieveFileName.Text = "Retrieve file"
        Me.comboBox_RetrieveFileName_ServiceId.Location = New Point(110, 46)
        Me.comboBox_RetrieveFileName_ServiceId.Size = New Size(180, 21)
        Me.lblBlockSize.Location = New Point(6, 76)
        Me.lblBlockSize.AutoSize = True
        Me.lblBlockSize.Text = "Block size"
        Me.TextBoxBlockSize.Location = New Point(110, 73)
        Me.TextBoxBlockSize.Size = New Size(60, 20)
        Me.TextBoxBlockSize.Text = "1024"
        Me.lblBlockNumber.Location = New Point(190, 76)
        Me.lblBlockNumber.AutoSize = True
        Me.lblBlockNumber.Text = "Block number"
        Me.TextBoxBlockNumber.Location = New Point(290, 73)
        Me.TextBoxBlockNumber.Size = New Size(60, 20)
        Me.TextBoxBlockNumber.Text = "1"
        Me.lblFullFilePath.Location = New Point(6, 103)
        Me.lblFullFilePath.AutoSize = True
        Me.lblFullFilePath.Text = "Image file"
        Me.txtFullFilePath.Location = New Point(110, 100)
        Me.txtFullFilePath.Size = New Size(380, 20)
        Me.btnSelectFileImage.Location = New Point(500, 99)
        Me.btnSelectFileImage.Size = New Size(90, 23)
        Me.btnSelectFileImage.Text = "Browse"
        Me.LabelJpeg.Location = New Point(6, 130)
        Me.LabelJpeg.AutoSize = True
        Me.LabelJpeg.Text = "JPEG"
        Me.TextBoxJpeg.Location = New Point(110, 127)
        Me.TextBoxJpeg.Size = New Size(380, 20)
        Me.LabelSig.Location = New Point(6, 157)
        Me.LabelSig.AutoSize = True
        Me.LabelSig.Text = "SIG"
        Me.TextBoxSig.Location = New Point(110, 154)
        Me.TextBoxSig.Size = New Size(380, 20)
        'PinPad Configuration tab
        Me.gpbPPConfiguration.Controls.AddRange(New Control() {Me.CheckBoxSetPinPadConfiguration1, Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1, Me.PPConfigurationPanel})
        Me.gpbPPConfiguration.Location = New Point(8, 8)
        Me.gpbPPConfiguration.Size = New Size(600, 260)
        Me.gpbPPConfiguration.Text = "PinPad configuration"
        Me.CheckBoxSetPinPadConfiguration1.Location = New Point(10, 20)
        Me.CheckBoxSetPinPadConfiguration1.AutoSize = True
        Me.CheckBoxSetPinPadConfiguration1.Text = "Set configuration"
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Location = New Point(200, 20)
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1.AutoSize = True
        Me.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Text = "Get configuration without terminal id"
        Me.PPConfigurationPanel.Controls.AddRange(New Control() {Me.lblShvaTime, Me.txtShvaTime, Me.lblShvaTimerType, Me.cboShvaTimerType,
            Me.chkIdleSwipe, Me.txtIdleSwipeAddress, Me.chkSmartSwipe, Me.chkBlockDoubleTrans,
            Me.chkAccessControl, Me.chkUseFullPAN, Me.chkCardInside, Me.CheckBoxPinpadLock,
            Me.CheckBoxBlockAutoSwitchBatchDelete, Me.chkEnableTranSteps, Me.chkMustTranSteps, Me.lblTranStepsAddress,
            Me.txtTranStepsAddress})
        Me.PPConfigurationPanel.Location = New Point(10, 45)
        Me.PPConfigurationPanel.Size = New Size(580, 205)
        Me.lblShvaTime.Location = New Point(5, 8)
        Me.lblShvaTime.AutoSize = True
        Me.lblShvaTime.Text = "Shva time"
        Me.txtShvaTime.Location = New Point(130, 5)
        Me.txtShvaTime.Size = New Size(80, 20)
        Me.lblShvaTimerType.Location = New Point(230, 8)
        Me.lblShvaTimerType.AutoSize = True
        Me.lblShvaTimerType.Text = "Timer type"
        Me.cboShvaTimerType.Location = New Point(310, 5)
        Me.cboShvaTimerType.Size = New Size(120, 21)
        Me.chkIdleSwipe.Location = New Point(5, 35)
        Me.chkIdleSwipe.AutoSize = True
        Me.chkIdleSwipe.Text = "Idle swipe"
        Me.txtIdleSwipeAddress.Location = New Point(130, 33)
        Me.txtIdleSwipeAddress.Size = New Size(250, 20)
        Me.chkSmartSwipe.Location = New Point(5, 62)
        Me.chkSmartSwipe.AutoSize = True
        Me.chkSmartSwipe.Text = "Smart swipe"
        Me.chkBlockDoubleTrans.Location = New Point(200, 62)
        Me.chkBlockDoubleTrans.AutoSize = True
        Me.chkBlockDoubleTrans.Text = "Block double tran"
        Me.chkAccessControl.Location = New Point(395, 62)
        Me.chkAccessControl.AutoSize = True
        Me.chkAccessControl.Text = "Access control"
        Me.chkUseFullPAN.Location = New Point(5, 87)
        Me.chkUseFullPAN.AutoSize = True
        Me.chkUseFullPAN.Text = "Full PAN"
        Me.chkCardInside.Location = New Point(200, 87)
        Me.chkCardInside.AutoSize = True
        Me.chkCardInside.Text = "Card inside"
        Me.CheckBoxPinpadLock.Location = New Point(395, 87)
        Me.CheckBoxPinpadLock.AutoSize = True
        Me.CheckBoxPinpadLock.Text = "Pin pad lock"
        Me.CheckBoxBlockAutoSwitchBatchDelete.Location = New Point(5, 112)
        Me.CheckBoxBlockAutoSwitchBatchDelete.AutoSize = True
        Me.CheckBoxBlockAutoSwitchBatchDelete.Text = "Block auto switch batch delete"
        Me.chkEnableTranSteps.Location = New Point(5, 140)
        Me.chkEnableTranSteps.AutoSize = True
        Me.chkEnableTranSteps.Text = "Enable tran steps"
        Me.chkMustTranSteps.Location = New Point(200, 140)
        Me.chkMustTranSteps.AutoSize = True
        Me.chkMustTranSteps.Text = "Must tran steps"
        Me.lblTranStepsAddress.Location = New Point(5, 171)
        Me.lblTranStepsAddress.AutoSize = True
        Me.lblTranStepsAddress.Text = "Tran steps address"
        Me.txtTranStepsAddress.Location = New Point(130, 168)
        Me.txtTranStepsAddress.Size = New Size(250, 20)
        'Generic Command tab
        Me.gpbGenericCommand.Controls.AddRange(New Control() {Me.lblSubCommand, Me.cboSubCommand, Me.labelAddressForPing, Me.txtAddressForPing})
        Me.gpbGenericCommand.Location = New Point(8, 8)
        Me.gpbGenericCommand.Size = New Size(400, 90)
        Me.gpbGenericCommand.Text = "Generic command"
        Me.lblSubCommand.Location = New Point(10, 25)
        Me.lblSubCommand.AutoSize = True
        Me.lblSubCommand.Text = "Sub command"
        Me.cboSubCommand.Location = New Point(110, 22)
        Me.cboSubCommand.Size = New Size(200, 21)
        Me.cboSubCommand.Items.AddRange(New Object() {"Reset", "Ping Address", "Print Last Receipt", "Clear Batch"})
        Me.labelAddressForPing.Location = New Point(10, 55)
        Me.labelAddressForPing.AutoSize = True
        Me.labelAddressForPing.Text = "Ping address"
        Me.txtAddressForPing.Location = New Point(110, 52)
        Me.txtAddressForPing.Size = New Size(200, 20)
        'Signature tab
        Me.lblSignatureFilename.Location = New Point(8, 11)
        Me.lblSignatureFilename.AutoSize = True
        Me.lblSignatureFilename.Text = "Signature file"
        Me.txtSignatureFilename2.Location = New Point(100, 8)
        Me.txtSignatureFilename2.Size = New Size(400, 20)
        Me.btnBrowseSignatureFile2.Location = New Point(510, 7)
        Me.btnBrowseSignatureFile2.Size = New Size(80, 23)
        Me.btnBrowseSignatureFile2.Text = "Browse"
        Me.btnDisplaySignatureFile2.Location = New Point(595, 7)
        Me.btnDisplaySignatureFile2.Size = New Size(80, 23)
        Me.btnDisplaySignatureFile2.Text = "Display"
        Me.btnClearSignatureDisplay2.Location = New Point(680, 7)
        Me.btnClearSignatureDisplay2.Size = New Size(80, 23)
        Me.btnClearSignatureDisplay2.Text = "Clear"
        Me.picSignature2.Location = New Point(8, 40)
        Me.picSignature2.Size = New Size(600, 300)
        Me.LabelFinalNumberOfPoints.Location = New Point(8, 350)
        Me.LabelFinalNumberOfPoints.AutoSize = True
        Me.LabelFinalNumberOfPoints.Text = ""
        'Receipts tab
        Me.lblCustomerReceipt.Location = New Point(8, 8)
        Me.lblCustomerReceipt.AutoSize = True
        Me.lblCustomerReceipt.Text = "Customer receipt"
        Me.txtCustomerReceipt.Location = New Point(8, 28)
        Me.txtCustomerReceipt.Size = New Size(380, 400)
        Me.lblMerchantReceipt.Location = New Point(400, 8)
        Me.lblMerchantReceipt.AutoSize = True
        Me.lblMerchantReceipt.Text = "Merchant receipt"
        Me.txtMerchantReceipt.Location = New Point(400, 28)
        Me.txtMerchantReceipt.Size = New Size(380, 400)
        Me.grpPrinter.Controls.AddRange(New Control() {Me.TextBoxLine1, Me.ComboBoxAlign1, Me.TextBoxLine2, Me.ComboBoxAlign2,
            Me.TextBoxLine3, Me.ComboBoxAlign3, Me.TextBoxLine4, Me.ComboBoxAlign4,
            Me.btnPrint})
        Me.grpPrinter.Location = New Point(8, 440)
        Me.grpPrinter.Size = New Size(772, 135)
        Me.grpPrinter.Text = "Printer"
        Me.TextBoxLine1.Location = New Point(10, 20)
        Me.TextBoxLine1.Size = New Size(500, 20)
        Me.ComboBoxAlign1.Tag = "1"
        Me.ComboBoxAlign1.Location = New Point(520, 20)
        Me.ComboBoxAlign1.Size = New Size(100, 21)
        Me.ComboBoxAlign1.Items.AddRange(New Object() {"Left", "Right", "Left", "Center"})
        Me.TextBoxLine2.Location = New Point(10, 47)
        Me.TextBoxLine2.Size = New Size(500, 20)
        Me.ComboBoxAlign2.Tag = "2"
        Me.ComboBoxAlign2.Location = New Point(520, 47)
        Me.ComboBoxAlign2.Size = New Size(100, 21)
        Me.ComboBoxAlign2.Items.AddRange(New Object() {"Left", "Right", "Left", "Center"})
        Me.TextBoxLine3.Location = New Point(10, 74)
        Me.TextBoxLine3.Size = New Size(500, 20)
        Me.ComboBoxAlign3.Tag = "3"
        Me.ComboBoxAlign3.Location = New Point(520, 74)
        Me.ComboBoxAlign3.Size = New Size(100, 21)
        Me.ComboBoxAlign3.Items.AddRange(New Object() {"Left", "Right", "Left", "Center"})
        Me.TextBoxLine4.Location = New Point(10, 101)
        Me.TextBoxLine4.Size = New Size(500, 20)
        Me.ComboBoxAlign4.Tag = "4"
        Me.ComboBoxAlign4.Location = New Point(520, 101)
        Me.ComboBoxAlign4.Size = New Size(100, 21)
        Me.ComboBoxAlign4.Items.AddRange(New Object() {"Left", "Right", "Left", "Center"})
        Me.btnPrint.Location = New Point(640, 19)
        Me.btnPrint.Size = New Size(100, 25)
        Me.btnPrint.Text = "Print"
        'Deposit Report tab
        Me.txtdepositReport.Dock = DockStyle.Fill
        'Transactions tab
        Me.listBoxBase64.Location = New Point(8, 8)
        Me.listBoxBase64.Size = New Size(300, 251)
        Me.btnClearTRANListView.Location = New Point(8, 265)
        Me.btnClearTRANListView.Size = New Size(90, 25)
        Me.btnClearTRANListView.Text = "Clear"
        Me.ButtonAddTranFromClipboard.Location = New Point(105, 265)
        Me.ButtonAddTranFromClipboard.Size = New Size(140, 25)
        Me.ButtonAddTranFromClipboard.Text = "Add from clipboard"
        Me.DataGridView1.Location = New Point(320, 8)
        Me.DataGridView1.Size = New Size(660, 400)
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ReadOnly = True
        Me.panelAdditionalInformationBottom.Controls.AddRange(New Control() {Me.listBoxInterpretation, Me.buttonCopyToClipboard})
        Me.panelAdditionalInformationBottom.Location = New Point(320, 415)
        Me.panelAdditionalInformationBottom.Size = New Size(660, 180)
        Me.listBoxInterpretation.Location = New Point(0, 0)
        Me.listBoxInterpretation.Size = New Size(560, 173)
        Me.buttonCopyToClipboard.Location = New Point(570, 5)
        Me.buttonCopyToClipboard.Size = New Size(85, 25)
        Me.buttonCopyToClipboard.Text = "Copy"
        'QA Tests tab
        Me.lsvTest.Location = New Point(8, 8)
        Me.lsvTest.Size = New Size(480, 300)
        Me.lsvTest.AllowUserToAddRows = False
        Me.lsvTest.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.lsvTest.MultiSelect = True
        Me.lblTestName.Location = New Point(8, 318)
        Me.lblTestName.AutoSize = True
        Me.lblTestName.Text = "Test name"
        Me.textBoxSaveRequestToTests.Location = New Point(80, 315)
        Me.textBoxSaveRequestToTests.Size = New Size(250, 20)
        Me.buttonSaveRequestToTests.Location = New Point(340, 313)
        Me.buttonSaveRequestToTests.Size = New Size(100, 25)
        Me.buttonSaveRequestToTests.Text = "Save test"
        Me.ButtonGo9.Location = New Point(8, 345)
        Me.ButtonGo9.Size = New Size(90, 28)
        Me.ButtonGo9.Text = "Run"
        Me.btnDelete.Location = New Point(105, 345)
        Me.btnDelete.Size = New Size(90, 28)
        Me.btnDelete.Text = "Delete"
        Me.btnQaEdit.Location = New Point(202, 345)
        Me.btnQaEdit.Size = New Size(90, 28)
        Me.btnQaEdit.Text = "Rename"
        Me.ButtonEditRequest.Location = New Point(299, 345)
        Me.ButtonEditRequest.Size = New Size(90, 28)
        Me.ButtonEditRequest.Text = "Edit file"
        Me.lblQaError.Location = New Point(8, 380)
        Me.lblQaError.Size = New Size(480, 40)
        Me.lblQaError.Text = ""
        Me.txtQARequest.Location = New Point(500, 8)
        Me.txtQARequest.Size = New Size(230, 290)
        Me.txtQARequest.Multiline = True
        Me.txtQARequest.ScrollBars = ScrollBars.Both
        Me.WebBrowser3.Location = New Point(740, 8)
        Me.WebBrowser3.Size = New Size(240, 290)
        Me.txtQAResponse.Location = New Point(500, 305)
        Me.txtQAResponse.Size = New Size(230, 290)
        Me.txtQAResponse.Multiline = True
        Me.txtQAResponse.ScrollBars = ScrollBars.Both
        Me.WebBrowser4.Location = New Point(740, 305)
        Me.WebBrowser4.Size = New Size(240, 290)
        'Log tab
        Me.lstLog.Location = New Point(8, 8)
        Me.lstLog.Size = New Size(970, 550)
        Me.lstLog.SelectionMode = SelectionMode.MultiExtended
        Me.ButtonClearLog.Location = New Point(8, 565)
        Me.ButtonClearLog.Size = New Size(90, 25)
        Me.ButtonClearLog.Text = "Clear"
        Me.ButtonSaveLogToFile.Location = New Point(105, 565)
        Me.ButtonSaveLogToFile.Size = New Size(110, 25)
        Me.ButtonSaveLogToFile.Text = "Save to file"
        'Menu, status strip and components
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem.Text = "File"
        Me.OptionsToolStripMenuItem.Text = "Options"
        Me.ExitToolStripMenuItem1.Text = "Exit"
        Me.ServiceToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.StartToolStripMenuItem, Me.StopToolStripMenuItem})
        Me.ServiceToolStripMenuItem.Text = "Service"
        Me.StartToolStripMenuItem.Text = "Start"
        Me.StopToolStripMenuItem.Text = "Stop"
        Me.HistoryToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.LastTransactionToolStripMenuItem})
        Me.HistoryToolStripMenuItem.Text = "History"
        Me.LastTransactionToolStripMenuItem.Text = "Last Transaction"
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.SwipeListenerToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Text = "Tools"
        Me.SwipeListenerToolStripMenuItem.Text = "Swipe Listener"
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Text = "Help"
        Me.AboutToolStripMenuItem.Text = "About"
        Me.StatusBarProgressBar.Minimum = 0
        Me.StatusBarProgressBar.Maximum = 100
        Me.ContextMenuStrip1.Items.AddRange(New ToolStripItem() {Me.RunToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.RenameToolStripMenuItem})
        Me.RunToolStripMenuItem.Text = "Run"
        Me.DeleteToolStripMenuItem.Text = "Delete"
        Me.RenameToolStripMenuItem.Text = "Rename"
        Me.ContextMenuStripNotify.Items.AddRange(New ToolStripItem() {Me.RestoreToolStripMenuItem})
        Me.RestoreToolStripMenuItem.Text = "Restore"
        Me.NotifyIcon.ContextMenuStrip = Me.ContextMenuStripNotify
        Me.NotifyIcon.Text = "SmartRetailTester"
        'FrmMain
        Me.ClientSize = New Size(1000, 700)
        Me.Controls.AddRange(New Control() {Me.MyTabControl, Me.MyStatusStrip, Me.MyMenuStrip})
        Me.MainMenuStrip = Me.MyMenuStrip
        Me.Name = "FrmMain"
        Me.Text = "SmartRetailTester"
        CType(Me.picSignature2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lsvTest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyMenuStrip.ResumeLayout(False)
        Me.MyMenuStrip.PerformLayout()
        Me.MyTabControl.ResumeLayout(False)
        Me.MyStatusStrip.ResumeLayout(False)
        Me.MyStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MyMenuStrip As MenuStrip
    Friend WithEvents MyTabControl As TabControl
    Friend WithEvents MyStatusStrip As StatusStrip
    Friend WithEvents TabMain As TabPage
    Friend WithEvents TabSimple As TabPage
    Friend WithEvents TabMoreFields As TabPage
    Friend WithEvents TabPinPadConfiguration As TabPage
    Friend WithEvents TabGenericCommand As TabPage
    Friend WithEvents TabSignature As TabPage
    Friend WithEvents TabReceipts As TabPage
    Friend WithEvents TabDepositReport As TabPage
    Friend WithEvents TabTransactions As TabPage
    Friend WithEvents TabQaTests As TabPage
    Friend WithEvents TabLog As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents CheckBoxEndlessCycle As CheckBox
    Friend WithEvents TextBoxMaximumLoopCounter As TextBox
    Friend WithEvents btnAbort As Button
    Friend WithEvents lblConnectedError As Label
    Friend WithEvents panelCheckPinpadConnectionOnStarting As Panel
    Friend WithEvents lblCheckPinpadConnection As Label
    Friend WithEvents LabelAmount As Label
    Friend WithEvents txtAmount As TextBox
    Friend WithEvents labelStarsAmount As Label
    Friend WithEvents txtStarsAmount As TextBox
    Friend WithEvents label_Cashback_Surcharge As Label
    Friend WithEvents textBox_CashbackAmount_Surcharge As TextBox
    Friend WithEvents labelCurrency As Label
    Friend WithEvents lstCurrencyCodes As ListBox
    Friend WithEvents label_TransactionType_Action As Label
    Friend WithEvents listBox_TransactionType_Action As ListBox
    Friend WithEvents lblCreditTerms As Label
    Friend WithEvents lstCreditTerms As ListBox
    Friend WithEvents grpInstallments As GroupBox
    Friend WithEvents lblNoPayments As Label
    Friend WithEvents txtNoPayments As TextBox
    Friend WithEvents lblFirstPayment As Label
    Friend WithEvents txtFirstPayment As TextBox
    Friend WithEvents lblNotFirstPayment As Label
    Friend WithEvents txtNotFirstPayment As TextBox
    Friend WithEvents lblIndexPayment As Label
    Friend WithEvents CheckBoxSwitchSend As CheckBox
    Friend WithEvents lblJCodes As Label
    Friend WithEvents lblMti As Label
    Friend WithEvents lblPanEntryMode As Label
    Friend WithEvents comboBox_PanEntryMode_EntryMode As ComboBox
    Friend WithEvents lblPan As Label
    Friend WithEvents chkSkipDoubleTranCheck As CheckBox
    Friend WithEvents grpConnection As GroupBox
    Friend WithEvents btnRefreshSerialPorts As Button
    Friend WithEvents lblSerialPortComment As Label
    Friend WithEvents lblDeviceType As Label
    Friend WithEvents cboDeviceType As ComboBox
    Friend WithEvents lblSerialPortSpeed As Label
    Friend WithEvents cboSerialPortSpeed As ComboBox
    Friend WithEvents lblIPAddress As Label
    Friend WithEvents txtIPAddress As TextBox
    Friend WithEvents lblTCPPortNumber As Label
    Friend WithEvents txtTCPPortNumber As TextBox
    Friend WithEvents btnXmlViewer As Button
    Friend WithEvents lblRequestXML As Label
    Friend WithEvents lblResponseXML As Label
    Friend WithEvents buttonClearResponseXml As Button
    Friend WithEvents PanelWebBrowser2 As Panel
    Friend WithEvents WebBrowser2 As WebBrowser
    Friend WithEvents lblSimpleAmount As Label
    Friend WithEvents txtSimpleAmount As TextBox
    Friend WithEvents ButtonGo8 As Button
    Friend WithEvents lblSimpleTranType As Label
    Friend WithEvents lstSimpleTranType As ListBox
    Friend WithEvents grpSimpleGenericCommand As GroupBox
    Friend WithEvents labelAddressForPing_2 As Label
    Friend WithEvents txtAddressForPing_2 As TextBox
    Friend WithEvents grpSimplePinPadConfiguration As GroupBox
    Friend WithEvents txtSimpleRequest As TextBox
    Friend WithEvents WebBrowser5 As WebBrowser
    Friend WithEvents txtSimpleResponse As TextBox
    Friend WithEvents WebBrowser6 As WebBrowser
    Friend WithEvents lblTermNo As Label
    Friend WithEvents txtTermNo As TextBox
    Friend WithEvents lblXField As Label
    Friend WithEvents txtXField As TextBox
    Friend WithEvents lblAuthorizationNumber As Label
    Friend WithEvents txtAuthorizationNumber As TextBox
    Friend WithEvents lblTransactionId As Label
    Friend WithEvents txtTransactionId As TextBox
    Friend WithEvents lblCardNumber As Label
    Friend WithEvents txtCardNumber As TextBox
    Friend WithEvents lblBatchNumber As Label
    Friend WithEvents txtBatchNumber As TextBox
    Friend WithEvents lblAsmachta As Label
    Friend WithEvents txtAsmachta As TextBox
    Friend WithEvents lblDepositDate As Label
    Friend WithEvents txtDepositDate As TextBox
    Friend WithEvents lblOrdinalRecord As Label
    Friend WithEvents textBoxOrdinalRecord As TextBox
    Friend WithEvents lblRaiseTimeout As Label
    Friend WithEvents TextBoxRaiseTimeout As TextBox
    Friend WithEvents lblAuthCodeManpik As Label
    Friend WithEvents comboBoxAuthCodeManpik As ComboBox
    Friend WithEvents btnSaveMoreFieldsInRegistry As Button
    Friend WithEvents lblIpayAmount As Label
    Friend WithEvents TextBoxIpayAmount As TextBox
    Friend WithEvents lblIpayCode As Label
    Friend WithEvents TextBoxIpayCode As TextBox
    Friend WithEvents lblIpayPercent As Label
    Friend WithEvents TextBoxIpayPercent As TextBox
    Friend WithEvents lblIpayNumber As Label
    Friend WithEvents TextBoxIpayNumber As TextBox
    Friend WithEvents lblAddendumSettlRequest As Label
    Friend WithEvents textBoxAddendumSettlRequest As TextBox
    Friend WithEvents lblAddendumSettlResponse As Label
    Friend WithEvents grpExtraData As GroupBox
    Friend WithEvents lblFileNumber As Label
    Friend WithEvents txtFileNumber As TextBox
    Friend WithEvents lblCurrentRecord As Label
    Friend WithEvents txtCurrentRecord As TextBox
    Friend WithEvents lblRecordsPerRequest As Label
    Friend WithEvents txtRecordsPerRequest As TextBox
    Friend WithEvents lblAddOnData As Label
    Friend WithEvents txtAddOnData As TextBox
    Friend WithEvents lblFetchFileFullPath As Label
    Friend WithEvents txtFetchFileFullPath As TextBox
    Friend WithEvents btnDeleteFetchedFile As Button
    Friend WithEvents lblRetrieveFileName As Label
    Friend WithEvents comboBox_RetrieveFileName_ServiceId As ComboBox
    Friend WithEvents lblBlockSize As Label
    Friend WithEvents TextBoxBlockSize As TextBox
    Friend WithEvents lblBlockNumber As Label
    Friend WithEvents lblFullFilePath As Label
    Friend WithEvents txtFullFilePath As TextBox
    Friend WithEvents btnSelectFileImage As Button
    Friend WithEvents gpbPPConfiguration As GroupBox
    Friend WithEvents PPConfigurationPanel As Panel
    Friend WithEvents lblShvaTime As Label
    Friend WithEvents txtShvaTime As TextBox
    Friend WithEvents lblShvaTimerType As Label
    Friend WithEvents chkIdleSwipe As CheckBox
    Friend WithEvents txtIdleSwipeAddress As TextBox
    Friend WithEvents chkSmartSwipe As CheckBox
    Friend WithEvents chkBlockDoubleTrans As CheckBox
    Friend WithEvents chkAccessControl As CheckBox
    Friend WithEvents chkUseFullPAN As CheckBox
    Friend WithEvents chkCardInside As CheckBox
    Friend WithEvents CheckBoxPinpadLock As CheckBox
    Friend WithEvents CheckBoxBlockAutoSwitchBatchDelete As CheckBox
    Friend WithEvents chkMustTranSteps As CheckBox
    Friend WithEvents lblTranStepsAddress As Label
    Friend WithEvents gpbGenericCommand As GroupBox
    Friend WithEvents lblSubCommand As Label
    Friend WithEvents labelAddressForPing As Label
    Friend WithEvents txtAddressForPing As TextBox
    Friend WithEvents lblSignatureFilename As Label
    Friend WithEvents btnBrowseSignatureFile2 As Button
    Friend WithEvents btnDisplaySignatureFile2 As Button
    Friend WithEvents lblCustomerReceipt As Label
    Friend WithEvents txtCustomerReceipt As RichTextBox
    Friend WithEvents lblMerchantReceipt As Label
    Friend WithEvents txtMerchantReceipt As RichTextBox
    Friend WithEvents grpPrinter As GroupBox
    Friend WithEvents ComboBoxAlign1 As ComboBox
    Friend WithEvents ComboBoxAlign2 As ComboBox
    Friend WithEvents ComboBoxAlign3 As ComboBox
    Friend WithEvents ComboBoxAlign4 As ComboBox
    Friend WithEvents btnPrint As Button
    Friend WithEvents txtdepositReport As RichTextBox
    Friend WithEvents listBoxBase64 As ListBox
    Friend WithEvents btnClearTRANListView As Button
    Friend WithEvents ButtonAddTranFromClipboard As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents panelAdditionalInformationBottom As Panel
    Friend WithEvents listBoxInterpretation As ListBox
    Friend WithEvents buttonCopyToClipboard As Button
    Friend WithEvents lsvTest As DataGridView
    Friend WithEvents lblTestName As Label
    Friend WithEvents textBoxSaveRequestToTests As TextBox
    Friend WithEvents buttonSaveRequestToTests As Button
    Friend WithEvents ButtonGo9 As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnQaEdit As Button
    Friend WithEvents ButtonEditRequest As Button
    Friend WithEvents lblQaError As Label
    Friend WithEvents txtQARequest As TextBox
    Friend WithEvents WebBrowser3 As WebBrowser
    Friend WithEvents txtQAResponse As TextBox
    Friend WithEvents WebBrowser4 As WebBrowser
    Friend WithEvents ButtonClearLog As Button
    Friend WithEvents ButtonSaveLogToFile As Button
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ServiceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HistoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LastTransactionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SwipeListenerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusBarTerminalId As ToolStripStatusLabel
    Friend WithEvents StatusBarInterface As ToolStripStatusLabel
    Friend WithEvents StatusBarDevice As ToolStripStatusLabel
    Friend WithEvents StatusBarLog As ToolStripStatusLabel
    Friend WithEvents StatusBarWithMonitor As ToolStripStatusLabel
    Friend WithEvents StatusBarProgressBar As ToolStripProgressBar
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents RunToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStripNotify As ContextMenuStrip
    Friend WithEvents RestoreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
End Class
End Namespace
