' Sets up the main tester window. On load it clears the output fields and fills the lookup
' controls and the port list. It then reads options from the registry and the config values, and
' decides whether to use the payment service or a direct USB or serial port; in some cases it
' fires the first Go click by itself. Port discovery merges three WMI queries with
' SerialPort.GetPortNames into a dictionary keyed by COM number, and that dictionary feeds the
' port combo box. The known-device names must be added before the ports are populated, because USB
' hubs are matched against them. The status strip is rebuilt from config values and the selected
' device type.
Imports System.Management
Imports SmartRetailTester.Classes.APIFunctions
Imports SmartRetailTester.Classes.Serialization
Imports SmartRetailTester.Classes.Globals
Imports SmartRetailTester.Classes.Globals.RegistryManager
Imports SmartRetailTester.Classes.RegistryClasses
Imports SmartRetailTester.Classes
Imports SmartRetailTester.Classes.Util
Imports UtilsLib
Imports UtilsLib.UtilsL
Imports EvtetecISO
Imports EvtetecPayment
Imports System.ServiceModel
Imports System.IO.Ports
Imports System.Reflection
Imports BarcodeLib
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Forms

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboSubCommand As System.Windows.Forms.ComboBox
    Friend WithEvents txtTrack2 As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxGetToken As CheckBox
    Friend WithEvents ToolStripStatusLabelProgress As ToolStripStatusLabel
    Friend WithEvents CheckBoxMonitor As CheckBox
    Friend WithEvents Panel7 As Panel
    Friend WithEvents ComboBoxContinueJ2 As ComboBox
    Friend WithEvents LabelContinueJ2 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents ComboBoxEnableSerialPorts As ComboBox
    Friend WithEvents ButtonCardo As Button
    Friend WithEvents GroupBoxFiles As GroupBox
    Friend WithEvents TextBoxJpeg As TextBox
    Friend WithEvents LabelJpeg As Label
    Friend WithEvents LabelSig As Label
    Friend WithEvents TextBoxSig As TextBox

#Region "Local Const, Declaration and Properties"

    ' Fields
    Private Shared ReadOnly FontCourierNew As Font = New Font("Courier New", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))

    Public Property XmlViewer As FrmXmlViewer
        Get
            Return _mFrmXmlViewer
        End Get
        Set(vFrmXmlViewer As FrmXmlViewer)
            _mFrmXmlViewer = vFrmXmlViewer
        End Set
    End Property

    ''' <summary>
    ''' Keyed by COM port number. PopulatePortsCombobox never clears it, so entries build up across
    ''' refreshes, and each call removes at most one port that has gone away.
    ''' </summary>
    Private ReadOnly Property SerialPortsDictionary As Dictionary(Of Integer, cSerialPort)
        Get
            Return _mDictSerialPorts
        End Get
    End Property

    ''' <summary>
    ''' Set to True by the Exit menu handler just before Close is called.
    ''' </summary>
    Private Property FinalExit As Boolean
        Get
            Return _mBFinalExit
        End Get
        Set(vValue As Boolean)
            _mBFinalExit = vValue
        End Set
    End Property

    ''' <summary>
    ''' True only while PopulatePortsCombobox rebuilds the port list, including the
    ''' SelectedIndexChanged that its final selection raises. The Finally block resets it even when
    ''' population fails.
    ''' </summary>
    Private Property DuringPopulation As Boolean
        Get
            Return _mBDuringPopulation
        End Get
        Set(vValue As Boolean)
            _mBDuringPopulation = vValue
        End Set
    End Property

    ''' <summary>
    ''' Holds upper-case name fragments that are compared with USB hub captions. Every call to
    ''' PopulateKnownDevicesCollection adds them again.
    ''' </summary>
    Private ReadOnly Property KnownDevicesCollection As Collection
        Get
            Return _mColKnownDevices
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt on every port population. It is a 1-based Collection of PnP captions followed by
    ''' matching USB hub captions, in query order.
    ''' </summary>
    Private Property ConnectedDevices As Collection 'of connected USB devices

    Public Property HiddenPages As Dictionary(Of Integer, TabPage)

    Public Property ResultCode As String

    Public Property ResultDescription As String

    Protected Overridable Property Amount As String

    Protected Overridable Property UseEvtetecPerformCommand As Boolean

    Friend StatusRename As Integer
    Private LoopCounter As Integer
    ''' <summary>
    ''' Position and size of ButtonGo1 as recorded at load.
    ''' </summary>
    Private _buttonGo1Left, _buttonGo1Top, _buttonGo1Height, _buttonGo1Width As Integer
    Private _clicks As Integer
    Private _result As Integer
    Private _mBDuringPopulation As Boolean

#End Region

    ''' <summary>
    ''' Shows the waiting message centred over the main window, or hides it.
    ''' </summary>
    Public Sub PublicMessageFormShow(show As Boolean)
        If show Then
            PublicMessageForm.StartPosition = FormStartPosition.Manual
            ' Centres the message form with integer division. For example, with the main form at
            ' X=100 and 800 wide and the message form 300 wide, X = 100 + 250 = 350.
            PublicMessageForm.Location = New Point(Location.X + (Width - PublicMessageForm.Width) \ 2, Location.Y + (Height - PublicMessageForm.Height) \ 2)
            PublicMessageForm.Show(Me)
        Else
            PublicMessageForm.Hide()
        End If
    End Sub

    Private Sub btn_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCardo.MouseEnter
        ButtonMouseEnter(sender, 1)
    End Sub

    Private Sub btn_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCardo.MouseLeave
        ButtonMouseLeave(sender)
    End Sub

    Private Sub checkBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxGetToken.MouseEnter, CheckBoxMonitor.MouseEnter
        CheckBoxMouseEnter(sender)
    End Sub

    Private Sub checkBox_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxGetToken.MouseLeave, CheckBoxMonitor.MouseLeave
        CheckBoxMouseLeave(sender)
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any exception skips the rest of the load steps, but the waiting message is still hidden
        ' afterwards.
        Try
            GeneralOptions.SmartSignature = False
            txtRequestXML.Text = ""

            ClearOutputFields()

            PopulateKnownDevicesCollection()
            PopulateControls()
            PopulatePortsCombobox()

            ' A registry failure is reported, but loading carries on with whatever options are
            ' already set.
            Try
                GeneralOptions.LoadAllOptionsFromRegistry()
            Catch ex As Exception
                ShowErrorHandler("Error reading general options from the registry")
            End Try

            UpdateControls()
            UpdateControlsOnTabMoreFields()

            ' CBool throws on an empty or non-numeric value. The outer Catch then skips every later
            ' load step, leaving _onLoad unchanged, and shows the error.
            EvtetecPayment.GlobalObject.WithEvtetecPaymentService = CBool(ConfigIniValue(ConfigIniType.WithEvtetecPaymentService, ""))

            If EvtetecPayment.GlobalObject.WithEvtetecPaymentService Then
                EvtetecPayment.GlobalObject.UsbComPortNo = "0"
                ' The return value is discarded; the call is made only for its effect on the
                ' serial port setting.
                ConfigIniValue(ConfigIniType.SerialPort, "0")
            Else
                EvtetecPayment.GlobalObject.UsbComPortNo = ConfigIniValue(ConfigIniType.UsbComPortNo, "")
            End If

            StartToolStripMenuItem.Enabled = EvtetecPayment.GlobalObject.WithEvtetecPaymentService

            UpdateStatusStrip()
            InitializeLsvTest()
            Amount = txtAmount.Text
            ' txtTermNo still holds its designer value here, because "001" is assigned later.
            txtXField.Text = ConfigIniValue(ConfigIniType.TerminalId, "") & txtTermNo.Text & Now.ToString("yyMMddHHmmss")
            DisableTabPages()
            ' Sizes the drop-down to item height times item count, so every entry shows without a
            ' scrollbar; for example, 15 px × 6 items = 90 px.
            comboBoxAuthCodeManpik.DropDownHeight = comboBoxAuthCodeManpik.ItemHeight * comboBoxAuthCodeManpik.Items.Count
            _buttonGo1Left = ButtonGo1.Left
            _buttonGo1Top = ButtonGo1.Top
            _buttonGo1Height = ButtonGo1.Height
            _buttonGo1Width = ButtonGo1.Width
            Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            Command13Response()
            ' Transaction steps are on only when the value is exactly "1". The monitor box mirrors
            ' this and is enabled only when checked, so while steps are off it cannot be switched
            ' on.
            Me.chkEnableTranSteps.Checked = ConfigIniValue(ConfigIniType.EVENABLE_TRANSTEPS, "") = "1"
            Me.CheckBoxMonitor.Checked = Me.chkEnableTranSteps.Checked
            Me.CheckBoxMonitor.Enabled = Me.CheckBoxMonitor.Checked
            Me.ComboBoxContinueJ2.SelectedIndex = 0
            Me.Refresh()
            ' The service flag and port are worked out again. This time UsbComPortNo is reset to
            ' "0" before branching, so in service mode both it and the serial setting end up "0".
            EvtetecPayment.GlobalObject.WithEvtetecPaymentService = CBool(ConfigIniValue(ConfigIniType.WithEvtetecPaymentService, ""))
            EvtetecPayment.GlobalObject.UsbComPortNo = "0"

            If EvtetecPayment.GlobalObject.WithEvtetecPaymentService Then
                ConfigIniValue(ConfigIniType.SerialPort, "0")
                EvtetecPayment.GlobalObject.UsbComPortNo = "0"
            Else
                EvtetecPayment.GlobalObject.UsbComPortNo = ConfigIniValue(ConfigIniType.UsbComPortNo, "")
            End If

            ' Go is clicked automatically in service mode, or when both the USB port and the
            ' serial port settings are "0". With the service off and UsbComPortNo "3", no click
            ' happens.
            If EvtetecPayment.GlobalObject.WithEvtetecPaymentService Or (EvtetecPayment.GlobalObject.UsbComPortNo = "0" AndAlso ConfigIniValue(ConfigIniType.SerialPort, "") = "0") Then
                btnGo_Click(ButtonGo1, Nothing)
            End If

            ' _onLoad is still set during the automatic Go click above, and is cleared only if
            ' every earlier step succeeded.
            _onLoad = False
            txtTermNo.Text = "001"
            txtTermNo.Visible = True
            TextBoxRaiseTimeout.Text = "2"
            TextBoxRaiseTimeout.Visible = True
            txtRequestXML.Text = ""
            WebBrowser1.Visible = False
            panelCheckPinpadConnectionOnStarting.Visible = False
            cboFunctions.DropDownHeight = cboFunctions.ItemHeight * cboFunctions.Items.Count
            ' Needs at least two entries in cboFunctions; otherwise this throws and the outer
            ' Catch reports it.
            cboFunctions.SelectedIndex = 1
        Catch ex As Exception
            ShowErrorHandler(ex.Message)
        End Try
        ' Outside the Try, so the waiting message is hidden whether loading succeeded or failed.
        PublicMessageFormShow(False)
    End Sub

    Private Sub UpdateStatusStrip()

        StatusBarTerminalId.Text = "Terminal ID: " & ConfigIniValue(ConfigIniType.TerminalId, "")
        Dim strInterface As String
        ' Here service mode is recognised only by the exact text "1", whereas the load code
        ' converts the same value with CBool.
        If ConfigIniValue(ConfigIniType.WithEvtetecPaymentService, "") = "1" Then
            ConfigIniValue(ConfigIniType.SerialPort, "0")
            ConfigIniValue(ConfigIniType.UsbComPortNo, "0")
            strInterface = "EvtetecPaymentService"
        Else
            strInterface = "Direct PCL"
            Dim strComPort As String = ConfigIniValue(ConfigIniType.UsbComPortNo, "")
            ' A non-zero USB port wins. Otherwise a non-zero serial port is shown as port, colon,
            ' baud and slash, for example "2:9600/". Otherwise the text stays "Direct PCL".
            If strComPort <> "0" Then
                strInterface = "Direct USB Port: " & strComPort
            Else
                If ConfigIniValue(ConfigIniType.SerialPort, "") <> "0" Then
                    strInterface = ConfigIniValue(ConfigIniType.SerialPort, "") & ":" & ConfigIniValue(ConfigIniType.BaudPort, "") & "/"
                End If
            End If
        End If
        StatusBarInterface.Text = "Interface: " & strInterface

        ' If no device type is selected, selDevice is Nothing and reading Description throws.
        ' During load, that exception ends up in the outer Catch.
        Dim selDevice As CDeviceType = cboDeviceType.SelectedItem
        StatusBarDevice.Text = "Device: " & selDevice.Description

        If ConfigIniValue(ConfigIniType.LogEnabled, "") = "1" Then
            StatusBarLog.Text = "Log Enabled"
        Else
            StatusBarLog.Text = "Log Disabled"
        End If
        If CheckBoxMonitor.Checked Then
            StatusBarWithMonitor.Text = "With Monitor"
        Else
            StatusBarWithMonitor.Text = "Without Monitor"
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
        My.Forms.FrmAboutBox.ShowDialog()
    End Sub

    Private Function PopulatePortsCombobox() As Integer
        ' Stays -1 until after the loop below, so the last item added is the one selected.
        Dim iWmiLocIndex As Integer = -1
        Dim iLocIndex As Integer = 0
        Dim ncount As Integer = 0
        Dim iItemIndex As Integer = -1
        DuringPopulation = True
        Try
            ComboBoxEnableSerialPorts.Items.Clear()
            ConnectedDevices = New Collection

            'Find all Com ports as installed in the 'device manager'.
            Using searcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_PnPEntity WHERE DeviceID like '%(COM%'")
                For Each port As ManagementObject In searcher.Get()
                    ConnectedDevices.Add(CType(port("Caption"), String))
                Next
            End Using

            'find the physical devices installed on the USB ports.
            Dim searchDevices = New ManagementObjectSearcher("SELECT * FROM Win32_USBHUB")
            Dim arrPorts() As String = Nothing
            arrPorts = SerialPort.GetPortNames

            For Each port As ManagementObject In searchDevices.Get()
                For Each device As String In KnownDevicesCollection
                    ' Exit For stops at the first matching fragment, so each hub is added at most
                    ' once even if the known-device list holds duplicates.
                    If port("Caption").ToString.ToUpper.Contains(device) Then 'NOTE: Win32_USBHUB only contains active devices!
                        ConnectedDevices.Add(port("Caption").ToString())
                        Exit For
                    End If
                Next
            Next

            'Find all Com ports as installed to the system.
            searchDevices = New ManagementObjectSearcher("SELECT * FROM WIN32_SERIALPORT")
            For Each Port As ManagementObject In searchDevices.Get()
                If Port("Caption").ToString.Contains("(COM") Then
                    Dim newPort As New cSerialPort
                    ' A DeviceID such as "COM3" gives Substring(3) = "3", so the key is 3. An
                    ' existing key is never overwritten.
                    ncount = CInt(Port("DeviceID").ToString.Substring(3))
                    newPort.COMPortNumber = ncount
                    newPort.COMPortString = CStr(Port("DeviceID"))
                    newPort.Description = newPort.COMPortString & " - " & Port("Description").ToString
                    If Not SerialPortsDictionary.ContainsKey(newPort.COMPortNumber) Then SerialPortsDictionary.Add(newPort.COMPortNumber, newPort)
                End If
            Next

            'Add also in the dictionary those which are not serial and not determined ones...
            For Each port As String In arrPorts
                ' Ports reported by the OS but not yet in the dictionary take their description
                ' from ConnectedDevices purely by position. The first such port gets caption 1
                ' (iLocIndex 0 + 1, since Collection is 1-based), the next gets caption 2, and so
                ' on. Once the captions run out, "Unknown Device!" is used.
                ncount = CInt(port.Substring(3))
                If SerialPortsDictionary.ContainsKey(ncount) Then Continue For
                Dim strDevice As String

                If ConnectedDevices.Count > iLocIndex Then
                    strDevice = CStr(ConnectedDevices(iLocIndex + 1))
                Else
                    strDevice = "Unknown Device!"
                End If
                Dim newPort As New cSerialPort
                newPort.COMPortNumber = ncount
                newPort.COMPortString = "COM" & ncount
                newPort.Description = newPort.COMPortString & " - " & strDevice
                newPort.IsUnknownDevice = True
                SerialPortsDictionary.Add(newPort.COMPortNumber, newPort)
                iLocIndex += 1
            Next

            ' Finds the first dictionary entry whose COM string is no longer among the OS port
            ' names. If none is found, key stays 0, and Dictionary.Remove with a missing key
            ' returns False without throwing.
            Dim key As Integer
            For Each itm As KeyValuePair(Of Integer, cSerialPort) In SerialPortsDictionary
                If Not arrPorts.Contains(itm.Value.COMPortString) Then
                    key = itm.Key
                    Exit For
                End If
            Next

            SerialPortsDictionary.Remove(key)

            For Each port As cSerialPort In SerialPortsDictionary.Values
                ' Items.Add returns the new item's index, so after the loop iItemIndex holds the
                ' last index, or -1 if the dictionary is empty.
                iItemIndex = ComboBoxEnableSerialPorts.Items.Add(port)
            Next

            ' With the dictionary empty, both indexes stay -1 and the Else branch finds no items,
            ' so nothing is selected.
            If iWmiLocIndex = -1 Then iWmiLocIndex = iItemIndex

            If iWmiLocIndex <> -1 Then
                ComboBoxEnableSerialPorts.SelectedIndex = iWmiLocIndex
            Else
                If ComboBoxEnableSerialPorts.Items.Count > 0 Then
                    ComboBoxEnableSerialPorts.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            ' Population errors go to the log rather than a message box, and the combo may be left
            ' partly filled.
            AddToLog(ex.Message, True)
        Finally
            DuringPopulation = False
        End Try
        ' Returns the COM number parsed in the last loop that ran, or 0 if no port was seen.
        Return ncount
    End Function

    Private Sub btnRefreshSerialPorts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshSerialPorts.Click
        PopulatePortsCombobox()
    End Sub

    Private Sub ComboBoxEnableSerialPorts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxEnableSerialPorts.SelectedIndexChanged
        CboPortsSelectedIndexChanged()
    End Sub

    ''' <summary>
    ''' Returns 0 in every case.
    ''' </summary>
    Private Function PopulateKnownDevicesCollection() As Integer
        KnownDevicesCollection.Add("INGENICO")
        KnownDevicesCollection.Add("SAGEM")
        KnownDevicesCollection.Add("IPP")
        KnownDevicesCollection.Add("IST")
        KnownDevicesCollection.Add("TELIUM")
        Return 0
    End Function

    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RestoreToolStripMenuItem.Click
        ' Hides the tray icon and shows the window again; the double-click handler below does the
        ' same.
        NotifyIcon.Visible = False
        Me.Visible = True
    End Sub

    Private Sub NotifyIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        NotifyIcon.Visible = False
        Me.Visible = True
    End Sub

    Private Sub CloseEverything()
        Close()
    End Sub

    ''' <summary>
    ''' The populate results are not checked, so this always returns 0.
    ''' </summary>
    Private Function PopulateControls() As Integer
        PopulateCreditTermsListbox()
        PopulateCurrencyCodesListbox()
        PopulateFunctionsCombobox()
        PopulatePanEntryModeCombobox()
        PopulateRetrieveFileCombobox()
        PopulateTransactionTypesListbox()
        PopulateJCodesListbox()
        PopulateDeviceTypeCombobox()
        PopulateSerialPortSpeedCombobox()
        PopulateMti()
        PopulateIndexPayment()
        PopulateShvaTimerType()
        PopulateSubCommand()
        Return 0
    End Function

    Private Sub ExitToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
        ' FinalExit is already True by the time Close runs.
        FinalExit = True
        CloseEverything()
    End Sub

End Class
End Namespace
