' Builds the main tester window's setup side: it fills the selection lists with enum-backed items,
' and pushes the chosen serial port, speed, terminal ID, timeout and network endpoint into the
' shared Globals payment objects. It also switches the connection controls by the registry's
' interface type, keeps an optional XML viewer window fed, writes a debug-only log, and handles
' closing. Cross-thread callers reach the UI through Invoke, and response text gathered in
' _strBuilder is shown only once a full EvtetecResponse element has arrived. The list-populating
' methods must run before PrepareAshraitPciDll, which reads the speed selection without a null
' check.
Imports System.IO
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Xml
Imports EvtetecPayment
Imports SmartRetailTester.Classes
Imports UtilsLib.UtilsL
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Drawing
Imports SmartRetailTester.Classes.APIFunctions
Imports System.Linq


Namespace Forms

    Partial Public Class FrmMain
        Inherits System.Windows.Forms.Form

#Region "Variables"


#Region "Public variables"

        ''' <summary>
        ''' Instance of the form FrmMessage
        ''' </summary>
        ''' <remarks></remarks>
        Private PublicMessageForm As New FrmMessage

#End Region

#Region "Private variables"

        Private _mColKnownDevices As New Collection()
        Private _mBFinalExit As Boolean = False
        Private _mDictSerialPorts As New Dictionary(Of Integer, cSerialPort)()
        Private _cmbPanEntryModeEntryModeSelectedValue As CEnums.Enu_PanEntryMode_EntryMode = CEnums.Enu_PanEntryMode_EntryMode.PinPad
        Private _onLoad As Boolean = True
        ''' <summary>
        ''' Read once when the form is built; the file paths below derive from it, and field
        ''' initializers run in declaration order, so this field must stay above them.
        ''' </summary>
        Private _generalPath As Object = ConfigIniValue(ConfigIniType.GeneralPath)
        ''' <summary>
        ''' GeneralPath with or without a closing separator gives its Tester folder.
        ''' </summary>
        Private _testerPath As Object = Path.Combine(CStr(_generalPath), "Tester\")
        ''' <summary>
        ''' Signature file sits in the Tester subfolder, not directly under the general path.
        ''' </summary>
        Private _lastSignFile As String = Path.Combine(CStr(_testerPath), "Signature.Sig")
        Private _pathQaXml As Object = Path.Combine(CStr(_generalPath), "Qa.XML")
        Private _pQaFile As New cQaFile(Path.Combine(CStr(_pathQaXml)), lsvTest)
        ''' <summary>
        ''' Request/response file pairs for the normal, QA and simple flows all live directly under
        ''' the general path.
        ''' </summary>
        Private _filenameRequestXml As String = Path.Combine(CStr(_generalPath), "Request.XML")
        Private _filenameResponseXml As String = Path.Combine(CStr(_generalPath), "Response.XML")
        Private _filenameRequestQaXml As String = Path.Combine(CStr(_generalPath), "RequestQA.XML")
        Private _filenameResponseQaXml As String = Path.Combine(CStr(_generalPath), "ResponseQA.XML")
        Private _filenameRequestSimpleXml As String = Path.Combine(CStr(_generalPath), "RequestSimple.XML")
        Private _filenameResponseSimpleXml As String = Path.Combine(CStr(_generalPath), "ResponseSimple.XML")
        Private _pinpadConfiguration As String = Path.Combine(CStr(_generalPath), "PinpadConfiguration.Response")
        ''' <summary>
        ''' Starts at -1, below any valid row index.
        ''' </summary>
        Private _rowindex As Integer = -1
        ''' <summary>
        ''' Shared buffer that UpdateList inspects; its text moves to txtResponse only once the
        ''' closing response tag is present, and the buffer is then cleared.
        ''' </summary>
        Private _strBuilder As New StringBuilder()
        ''' <summary>
        ''' WithEvents so that Handles clauses elsewhere in the class can attach to the API object's
        ''' events.
        ''' </summary>
        Friend WithEvents ApiFunctions As New CApiFunction()
        Private _functionInput As New CFunctionInput With {.IsBuildXmlOnly = False}
        Private _parsing As String = ""

#End Region

#End Region

        ''' <summary>
        ''' InitializeComponent must run first so the designer controls exist; HiddenPages starts
        ''' empty, keyed by an integer.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            HiddenPages = New Dictionary(Of Integer, TabPage)()
        End Sub

#Region "Controls initialization"


        ''' <summary>
        ''' Returns 0 on success or 20004 when the configured timeout is not positive. Port, speed
        ''' and terminal ID are applied before that check, so they stay set even on 20004, while
        ''' timeout and endpoints are set only on success. Example: Timeout "30" gives 30 seconds to
        ''' both the DLL and the HTTP request; a value above 32767 makes CShort throw
        ''' OverflowException.
        ''' </summary>
        Private Function PrepareAshraitPciDll() As Integer
            'Unselecting a serial port item throws a null reference execption beacuse of the serial port combobox changed event. note that this previously worked without delay or loading here to SelectedValue. we load into a cSerialPort variable and check if null or not in order to prevent ut.
            Dim item As cSerialPort = DirectCast(ComboBoxEnableSerialPorts.SelectedItem, cSerialPort) ''change made on 14/08/2014
            Dim itemSerialSpeed As CSerialPortSpeed = DirectCast(cboSerialPortSpeed.SelectedItem, CSerialPortSpeed)
            ' With no port selected the DLL keeps whatever port number it already had.
            If (item IsNot Nothing) Then
                Globals.AshraitPCIDll.SerialPortNumber = CShort(item.COMPortNumber)
            End If

            ' Requires a selected speed; PopulateSerialPortSpeedCombobox sets one (9600 by
            ' default).
            Globals.AshraitPCIDll.SerialPortSpeedCode = itemSerialSpeed.NumericCode()
            Globals.AshraitPCIDll.TerminalId = ConfigIniValue(ConfigIniType.TerminalId)
            Globals.HTTPRequest.TerminalId = Globals.AshraitPCIDll.TerminalId
            If NumberString(ConfigIniValue(ConfigIniType.Timeout)) <= 0 Then
                Return 20004
            Else
                ' The timeout is converted separately for the DLL and for the HTTP request, so
                ' both get the same value.
                Globals.AshraitPCIDll.TimeoutInSeconds = CShort(NumberString(ConfigIniValue(ConfigIniType.Timeout)))
                Globals.HTTPRequest.TimeoutInSeconds = CShort(NumberString(ConfigIniValue(ConfigIniType.Timeout)))
                ' The HTTP endpoint comes from the registry options, whereas the DLL's TCP port
                ' below is parsed from the text box.
                Globals.HTTPRequest.TerminalIpAddress = Globals.RegistryManager.GeneralOptions.POSIPAddress
                Globals.HTTPRequest.TerminalTcpPortNumber = Globals.RegistryManager.GeneralOptions.TCPPortNumber

                Globals.AshraitPCIDll.TcpPortNumber = NumberString(txtTCPPortNumber.Text)
            End If

            Return 0
        End Function

        ''' <summary>
        ''' Binds the combo to the enum's values, which GetValues orders by underlying value; index
        ''' 3 selects the fourth of them, so the enum needs at least four members or the assignment
        ''' throws ArgumentOutOfRangeException.
        ''' </summary>
        Private Function PopulateFunctionsCombobox() As Integer
            cboFunctions.Items.Clear()

            cboFunctions.DataSource = [Enum].GetValues(GetType(CEnums.Functions))

            cboFunctions.SelectedIndex = 3

            Return 0
        End Function


        ''' <summary>
        ''' Each item pairs an enum value with display text carrying its code. Every call attaches
        ''' the selection handler again, so calling this method twice makes that handler run twice
        ''' per change. An exception while adding is shown in a message box, and the first action
        ''' type is then selected.
        ''' </summary>
        Private Function PopulateTransactionTypesListbox() As Integer

            listBox_TransactionType_Action.Items.Clear()
            lstSimpleTranType.Items.Clear()
            Try
                lstSimpleTranType.Items.Add(New cTransactionType(CEnums.TransactionTypes.Debit, "Debit  : 01"))
                lstSimpleTranType.Items.Add(New cTransactionType(CEnums.TransactionTypes.Credit, "Credit : 53"))
                AddHandler lstSimpleTranType.SelectedIndexChanged, AddressOf lstSimpleTranType_SelectedIndexChanged

                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Debit, "Debit      : 01"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Discharge, "Discharge  : 02"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.ForcedDebit, "ForcedDebit: 03"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Cashback, "Cashback   : 06"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Cash, "Cash       : 07"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Balance, "Balanc     : 30"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Credit, "Credit     : 53"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Charge, "Charge     : 55"))
                listBox_TransactionType_Action.Items.Add(New cTransactionType(CEnums.TransactionTypes.Info, "Info       : 99"))


            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            listBox_TransactionType_Action.SelectedIndex = 0

            Return 0
        End Function

        ''' <summary>
        ''' Items.Add returns the new item's index; after Clear the first item is at 0, so Regular
        ''' becomes the default.
        ''' </summary>
        Private Function PopulateCreditTermsListbox() As Integer
            lstCreditTerms.Items.Clear()
            Dim iIndex As Integer = lstCreditTerms.Items.Add(New CCreditTerm(CEnums.EnuCreditTerms.CreditTermRegular, "Regular     : 1"))
            lstCreditTerms.Items.Add(New CCreditTerm(CEnums.EnuCreditTerms.CreditTermIsracredit, "IsraCredit  : 2"))
            lstCreditTerms.Items.Add(New CCreditTerm(CEnums.EnuCreditTerms.CreditTermImmediate, "Immediate   : 3"))
            lstCreditTerms.Items.Add(New CCreditTerm(CEnums.EnuCreditTerms.CreditTermCredit, "Credit      : 6"))
            lstCreditTerms.Items.Add(New CCreditTerm(CEnums.EnuCreditTerms.CreditTermInstallments, "Installments: 8"))
            lstCreditTerms.SelectedIndex = iIndex
            Return 0
        End Function

        ''' <summary>
        ''' Same pattern as the credit terms: the first entry, NIS, is selected by default.
        ''' </summary>
        Private Function PopulateCurrencyCodesListbox() As Integer
            lstCurrencyCodes.Items.Clear()
            Dim iIndex As Integer = lstCurrencyCodes.Items.Add(New CCurrencyCode(CEnums.EnuCurrencyCode.CurrencyCodeNIS, "NIS    : 376"))
            lstCurrencyCodes.Items.Add(New CCurrencyCode(CEnums.EnuCurrencyCode.CurrencyCodeDollar, "Dollar : 840"))
            lstCurrencyCodes.Items.Add(New CCurrencyCode(CEnums.EnuCurrencyCode.CurrencyCodeEuro, "Euro   : 978"))
            lstCurrencyCodes.SelectedIndex = iIndex
            Return 0
        End Function

        ''' <summary>
        ''' Binding the dictionary through a BindingSource with DisplayMember Value and ValueMember
        ''' Key makes SelectedValue return the enum key. Index 0 selects PinPad, matching the
        ''' initial value of _cmbPanEntryModeEntryModeSelectedValue.
        ''' </summary>
        Private Function PopulatePanEntryModeCombobox() As Integer
            comboBox_PanEntryMode_EntryMode.Items.Clear()

            comboBox_PanEntryMode_EntryMode.DisplayMember = "Value"
            comboBox_PanEntryMode_EntryMode.ValueMember = "Key"
            Dim dict As New Dictionary(Of CEnums.Enu_PanEntryMode_EntryMode, String)()
            dict.Add(CEnums.Enu_PanEntryMode_EntryMode.PinPad, "PinPad")
            dict.Add(CEnums.Enu_PanEntryMode_EntryMode.Phone, "Phone    : 50")
            dict.Add(CEnums.Enu_PanEntryMode_EntryMode.Signature, "Signature: 51")

            comboBox_PanEntryMode_EntryMode.DataSource = New BindingSource(dict, Nothing)
            comboBox_PanEntryMode_EntryMode.SelectedIndex = 0

            Return 0
        End Function

        ''' <summary>
        ''' Same Key/Value binding; each service ID is shown by its log file name, with the first
        ''' entry selected.
        ''' </summary>
        Private Function PopulateRetrieveFileCombobox() As Integer
            comboBox_RetrieveFileName_ServiceId.Items.Clear()

            comboBox_RetrieveFileName_ServiceId.DisplayMember = "Value"
            comboBox_RetrieveFileName_ServiceId.ValueMember = "Key"
            Dim dict As New Dictionary(Of CEnums.Enum_RetrieveFile_ServiceId, String)()
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.AshEmvLog_CashWithdrawal, "ASH_EMV.LOG")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.AshEmvLG0_DebitCharge, "ASH_EMV.LG0")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.EPA_LOG, "EPA.LOG")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.EPA_LG0, "EPA.LG0")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.CPA_LOG, "CPA.LOG")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.CPA_LG0, "CPA.LG0")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.SMART_RET_LOG, "SMART_RET.LOG")
            dict.Add(CEnums.Enum_RetrieveFile_ServiceId.SMART_RET_LG0, "SMART_RET.LG0")

            comboBox_RetrieveFileName_ServiceId.DataSource = New BindingSource(dict, Nothing)

            comboBox_RetrieveFileName_ServiceId.SelectedIndex = 0

            Return 0
        End Function

        Private Function PopulateJCodesListbox() As Integer
            lstJCodes.Items.Clear()
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J1, "J1"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J2, "J2"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J3, "J3"))
            ' J4 is added at index 3, and that index is kept so J4 becomes the default selection.
            Dim iIndex As Integer = lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J4, "J4"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J5, "J5"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J6, "J6"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J7, "J7"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J8, "J8"))
            lstJCodes.Items.Add(New cJCode(CEnums.EnuJCodes.J49, "J49"))
            lstJCodes.SelectedIndex = iIndex

            Return 0
        End Function


        ''' <summary>
        ''' iCT, added second at index 1, is the default device type.
        ''' </summary>
        Private Function PopulateDeviceTypeCombobox() As Integer
            cboDeviceType.Items.Clear()
            cboDeviceType.Items.Add(New CDeviceType(CEnums.EnuDeviceType.DeviceTypeiPP, "iPP"))
            Dim iIndex As Integer = cboDeviceType.Items.Add(New CDeviceType(CEnums.EnuDeviceType.DeviceTypeiCT, "iCT"))
            cboDeviceType.Items.Add(New CDeviceType(CEnums.EnuDeviceType.DeviceTypeiSC, "iSC"))
            cboDeviceType.Items.Add(New CDeviceType(CEnums.EnuDeviceType.DeviceTypeiWL, "iWL"))
            cboDeviceType.SelectedIndex = iIndex

            Return 0
        End Function

        ''' <summary>
        ''' 9600 is the default speed; PrepareAshraitPciDll turns the selected item into the DLL's
        ''' speed code.
        ''' </summary>
        Private Function PopulateSerialPortSpeedCombobox() As Integer
            cboSerialPortSpeed.Items.Clear()
            Dim iIndex As Integer = cboSerialPortSpeed.Items.Add(New CSerialPortSpeed(CEnums.EnuSerialPortSpeed.SerialSpeed9600, "9600"))
            cboSerialPortSpeed.Items.Add(New CSerialPortSpeed(CEnums.EnuSerialPortSpeed.SerialSpeed19200, "19200"))
            cboSerialPortSpeed.Items.Add(New CSerialPortSpeed(CEnums.EnuSerialPortSpeed.SerialSpeed38400, "38400"))
            cboSerialPortSpeed.Items.Add(New CSerialPortSpeed(CEnums.EnuSerialPortSpeed.SerialSpeed57600, "57600"))
            cboSerialPortSpeed.Items.Add(New CSerialPortSpeed(CEnums.EnuSerialPortSpeed.SerialSpeed115200, "115200"))
            cboSerialPortSpeed.SelectedIndex = iIndex

            Return 0
        End Function

#End Region

#Region "Controls Click Handling"

        Private Sub btnSelectFileImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFileImage.Click

        End Sub


        ''' <summary>
        ''' Sets up the connection group for the interface type stored in the registry. USB uses the
        ''' serial port list, with the IP and port boxes disabled. HTTP, TCP and Socket load the IP
        ''' and port from the registry, and WS disables and clears them. The XML viewer button is
        ''' set only for USB (off) and HTTP (on); the other types leave it as it was.
        ''' </summary>
        Private Sub UpdateControls()
            Select Case Globals.RegistryManager.GeneralOptions.InterfaceType
                Case CEnums.EnuInterface.USB
                    grpConnection.Text = "USB Settings"
                    lblSerialPortComment.Visible = True
                    txtIPAddress.Enabled = False
                    txtTCPPortNumber.Enabled = False
                    ' A forced port number locks the combo and names the port in the label;
                    ' otherwise the current selection is checked for support.
                    If Globals.RegistryManager.GeneralOptions.ForceSerialPortNumber Then
                        ComboBoxEnableSerialPorts.Enabled = False
                        lblSerialPortComment.Text = "Forcing serial port number " + Globals.RegistryManager.GeneralOptions.SerialPortNumber.ToString()
                    Else
                        ComboBoxEnableSerialPorts.Enabled = True
                        CboPortsSelectedIndexChanged()
                    End If

                    ' The refresh button follows the combo so ports cannot be rescanned while a
                    ' port number is forced.
                    btnRefreshSerialPorts.Enabled = ComboBoxEnableSerialPorts.Enabled
                    btnXmlViewer.Enabled = False
                Case CEnums.EnuInterface.HTTP
                    grpConnection.Text = "HTTP Settings"
                    ComboBoxEnableSerialPorts.Enabled = False
                    btnRefreshSerialPorts.Enabled = False
                    lblSerialPortComment.Visible = False
                    txtIPAddress.Enabled = True
                    txtTCPPortNumber.Enabled = True
                    txtIPAddress.Text = Globals.RegistryManager.GeneralOptions.POSIPAddress
                    txtTCPPortNumber.Text = CStr(Globals.RegistryManager.GeneralOptions.TCPPortNumber)
                    btnXmlViewer.Enabled = True
                Case CEnums.EnuInterface.TCP
                    grpConnection.Text = "TCP Settings"
                    ComboBoxEnableSerialPorts.Enabled = False
                    btnRefreshSerialPorts.Enabled = False
                    lblSerialPortComment.Visible = False
                    txtIPAddress.Enabled = True
                    txtTCPPortNumber.Enabled = True
                    txtIPAddress.Text = Globals.RegistryManager.GeneralOptions.POSIPAddress
                    txtTCPPortNumber.Text = CStr(Globals.RegistryManager.GeneralOptions.TCPPortNumber)
                Case CEnums.EnuInterface.WS
                    grpConnection.Text = "WS Settings"
                    ComboBoxEnableSerialPorts.Enabled = False
                    btnRefreshSerialPorts.Enabled = False
                    lblSerialPortComment.Visible = False
                    txtIPAddress.Enabled = False
                    txtTCPPortNumber.Enabled = False
                    txtIPAddress.Text = String.Empty
                    txtTCPPortNumber.Text = String.Empty
                Case CEnums.EnuInterface.SSocket
                    grpConnection.Text = "Socket Settings"
                    ComboBoxEnableSerialPorts.Enabled = False
                    btnRefreshSerialPorts.Enabled = False
                    lblSerialPortComment.Visible = False
                    txtIPAddress.Enabled = True
                    txtTCPPortNumber.Enabled = True
                    txtIPAddress.Text = Globals.RegistryManager.GeneralOptions.POSIPAddress
                    txtTCPPortNumber.Text = CStr(Globals.RegistryManager.GeneralOptions.TCPPortNumber)
            End Select
            'Read tran file from registry
            txtFetchFileFullPath.Text = Globals.RegistryManager.GeneralOptions.TranFileName
        End Sub

        ''' <summary>
        ''' Does nothing with no selection. Ingenico or unknown devices clear the label, and
        ''' anything else shows a red warning. Or evaluates both properties, not just the first.
        ''' </summary>
        Private Sub CboPortsSelectedIndexChanged()
            If (ComboBoxEnableSerialPorts.SelectedIndex < 0) Then
                Return
            End If

            Dim item As cSerialPort = DirectCast(ComboBoxEnableSerialPorts.Items(ComboBoxEnableSerialPorts.SelectedIndex), cSerialPort)
            If (item Is Nothing) Then
                Return
            End If

            If (item.IsIngenicoDevice Or item.IsUnknownDevice) Then
                lblSerialPortComment.Text = ""

            Else
                lblSerialPortComment.ForeColor = Color.Red
                lblSerialPortComment.Text = "Device not supported!"
            End If

        End Sub

        Private _mFrmXmlViewer As FrmXmlViewer = Nothing

        ''' <summary>
        ''' Creates a viewer when there is none or the old one was closed and disposed. It is shown,
        ''' owned by this form, only if its window handle does not exist yet, so clicking while it
        ''' is open does nothing.
        ''' </summary>
        Private Sub btnXmlViewer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnXmlViewer.Click

            If (XmlViewer Is Nothing) Then
                XmlViewer = New FrmXmlViewer()
            End If

            If (XmlViewer.IsDisposed) Then
                XmlViewer = New FrmXmlViewer()
            End If

            If (Not XmlViewer.IsHandleCreated) Then
                XmlViewer.Show(Me)
            End If

        End Sub

        ''' <summary>
        ''' The three guards ensure text is written only to a viewer that exists, is not disposed
        ''' and has a window; otherwise the XML is dropped without error.
        ''' </summary>
        Public Sub DisplayXmlOnXmlViewer(ByVal sXml As String)

            If (XmlViewer Is Nothing) Then
                Return
            End If
            If (XmlViewer.IsDisposed) Then
                Return
            End If
            If (Not XmlViewer.IsHandleCreated) Then
                Return
            End If

            XmlViewer.txtXML.Text = sXml
        End Sub

        ''' <summary>
        ''' Same guards as DisplayXmlOnXmlViewer, but this fills the HTTP request box.
        ''' </summary>
        Public Sub DisplayHTTPRequestOnXmlViewer(ByVal sHTTPRequest As String)

            If (XmlViewer Is Nothing) Then
                Return
            End If
            If (XmlViewer.IsDisposed) Then
                Return
            End If
            If (Not XmlViewer.IsHandleCreated) Then
                Return
            End If

            XmlViewer.txtHttpRequest.Text = sHTTPRequest

        End Sub


        ''' <summary>
        ''' A blank path or a missing file returns silently. A failed delete shows an error and
        ''' stops, and success is reported through the same ShowErrorHandler.
        ''' </summary>
        Private Sub btnDeleteTranFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteFetchedFile.Click
            If txtFetchFileFullPath.Text.Trim() = String.Empty Then
                Return
            End If

            Try
                If Not My.Computer.FileSystem.FileExists(txtFetchFileFullPath.Text) Then
                    Return
                End If
                My.Computer.FileSystem.DeleteFile(txtFetchFileFullPath.Text)
            Catch ex As Exception
                ShowErrorHandler("Error while deleting file " + txtFetchFileFullPath.Text)
                Return
            End Try
            ShowErrorHandler("File " + txtFetchFileFullPath.Text + " deleted")

        End Sub

#End Region

        ''' <summary>
        ''' Keeps the status strip in line with the chosen device type.
        ''' </summary>
        Private Sub cboDeviceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDeviceType.SelectedIndexChanged
            UpdateStatusStrip()
        End Sub

        ''' <summary>
        ''' Logs only when DebugMode is "1" and always returns 0. The list is emptied once it holds
        ''' more than 10000 lines. With a timestamp, the text is split on CR only, so only the first
        ''' piece gets the stamp and an LF stays at the start of the next piece: "&lt;stamp&gt;
        ''' Sent\r\nOK" gives "&lt;stamp&gt; Sent" and "\nOK". Without a timestamp the text is added
        ''' as one item, unsplit.
        ''' </summary>
        Public Function AddToLog(ByVal sLogLine As String, Optional ByVal bAddDateTimeStamp As Boolean = True) As Integer
            Dim sLog As String = String.Empty
            Dim sArrLogLines() As String

            If ConfigIniValue(ConfigIniType.DebugMode) <> "1" Then
                Return 0
            End If
            ButtonClearLog.Enabled = True
            ButtonSaveLogToFile.Enabled = True
            If (lstLog.Items.Count > 10000) Then
                lstLog.Items.Clear()
            End If

            If bAddDateTimeStamp Then
                Dim iLoopIndex As Integer
                Dim sNow As String = Format(Now, "dd/MM/yyyy HH:mm:ss")
                sLog = sNow + " " + sLogLine

                sArrLogLines = sLog.Split(ControlChars.Cr)
                For iLoopIndex = 0 To sArrLogLines.Count - 1
                    lstLog.Items.Add(sArrLogLines(iLoopIndex))
                Next
            Else
                sLog = sLogLine
                lstLog.Items.Add(sLog)
            End If

            Return 0
        End Function

        ''' <summary>
        ''' Called from other threads, it re-enters itself on the UI thread through Invoke, which
        ''' blocks the caller until the item is added.
        ''' </summary>
        Public Sub AddToListTranBox(record As String)

            ' Invoke the delegate if necessary
            If Me.InvokeRequired Then
                Invoke(New UpdateListDelegate(AddressOf AddToListTranBox), record)
                Return
            End If

            ' Modify UI
            Me.listBoxBase64.Items.Add(record)
        End Sub

        ''' <summary>
        ''' Marshals to the UI thread like AddToListTranBox. The ordinal search for the closing tag
        ''' means a partly received response stays in _strBuilder until the rest arrives.
        ''' </summary>
        Public Sub UpdateList(record As String)

            ' Invoke the delegate if necessary
            If Me.InvokeRequired Then
                Invoke(New Action(AddressOf UpdateList), record)
                Return
            End If

            ' Modify UI
            If _strBuilder.ToString().IndexOf("</EvtetecResponse>", StringComparison.Ordinal) > -1 Then
                Me.txtResponse.Text = _strBuilder.ToString()
                _strBuilder.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Clearing disables Clear and Save; AddToLog enables them again on the next logged line.
        ''' </summary>
        Private Sub btnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearLog.Click
            lstLog.Items.Clear()
            ButtonClearLog.Enabled = False
            ButtonSaveLogToFile.Enabled = False
        End Sub

        ''' <summary>
        ''' The value must lie within the progress bar's range or an exception is thrown. Refresh
        ''' repaints the strip at once, even while the UI thread is busy. There is no Invoke check,
        ''' so callers must already be on the UI thread.
        ''' </summary>
        Public Sub UpdateProgressBar(ByVal iPercent As Integer)
            Me.StatusBarProgressBar.Value = iPercent
            Me.MyStatusStrip.Refresh()

        End Sub


        ''' <summary>
        ''' Loads the Shva time and the idle-swipe block flag from the registry options.
        ''' </summary>
        Private Sub UpdateControlsOnTabMoreFields()
            txtShvaTime.Text = Globals.RegistryManager.GeneralOptions.ShvaTime
            chkIdleSwipe.Checked = Globals.RegistryManager.GeneralOptions.BlockIdleSwipe
        End Sub


        Private Sub btnSaveMoreFieldsInRegistry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMoreFieldsInRegistry.Click
        End Sub

        ''' <summary>
        ''' Finally makes sure the base Dispose and the End statement run even if disposing the
        ''' components throws; End then stops the whole application, not just this form.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
                End
            End Try
        End Sub


        ''' <summary>
        ''' A progress value of 44 or 45 cancels the close and bumps the value, so from 44 the first
        ''' two close attempts are refused (44 to 45, 45 to 46) and the third goes ahead. Otherwise
        ''' the payment layer is told the ECR is closing, and the base Dispose is called directly,
        ''' bypassing this class's override.
        ''' </summary>
        Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            If (StatusBarProgressBar.Value = 44) Or (StatusBarProgressBar.Value = 45) Then
                StatusBarProgressBar.Value = StatusBarProgressBar.Value + 1
                e.Cancel = True
            Else
                Dim reqTrt As New EvtetecPayment.RequestTreatment
                reqTrt.OnEcrClosing()
                MyBase.Dispose(True)
            End If
        End Sub

        Private Sub DisableTabPages()

            For Each objItem As Object In MyTabControl.TabPages
                ' Late-bound comparison: under VB string rules Nothing equals an empty string, so
                ' pages with no Tag or an empty one are removed.
                Dim bRemove As Boolean = objItem.Tag = String.Empty OrElse objItem.Tag = Nothing
                ' The Log tab is also removed unless DebugMode is "1", matching AddToLog, which
                ' writes only in debug mode.
                If objItem.Text = "Log" AndAlso ConfigIniValue(ConfigIniType.DebugMode) <> "1" Then
                    bRemove = True
                End If
                If bRemove Then
                    MyTabControl.TabPages.Remove(objItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only non-blank text updates Amount; clearing the box keeps the previous Amount.
        ''' </summary>
        Private Sub txtAmount_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtAmount.Leave
            If txtAmount.Text.Trim() <> String.Empty Then
                Amount = txtAmount.Text
            End If
        End Sub

    End Class
End Namespace
