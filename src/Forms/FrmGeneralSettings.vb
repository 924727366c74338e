Imports SmartRetailTester.Classes
Imports SmartRetailTester.Classes.RegistryClasses

Namespace Forms
''' <summary>
''' Edits the general options. FrmMain uses the default instance:
''' FrmGeneralSettings.ShowDialog(Globals.RegistryManager.GeneralOptions).
''' </summary>
Public Class FrmGeneralSettings
    Inherits System.Windows.Forms.Form

    ' The interfaces in the order of cboInterfaceType's items.
    Private Shared ReadOnly InterfaceValues As CEnums.EnuInterface() = {
        CEnums.EnuInterface.USB, CEnums.EnuInterface.HTTP, CEnums.EnuInterface.TCP,
        CEnums.EnuInterface.WS, CEnums.EnuInterface.SSocket}

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows the options modally. OK writes the controls back, saves the options in the registry
    ''' and returns Ok; anything else leaves the options as they were and returns Cancel.
    ''' </summary>
    Public Overloads Function ShowDialog(options As CGeneralOptions) As MsgBoxResult
        ' IndexOf gives -1 for an interface missing from InterfaceValues; Math.Max turns that into
        ' item 0, USB.
        cboInterfaceType.SelectedIndex = Math.Max(0, Array.IndexOf(InterfaceValues, options.InterfaceType))
        txtPOSIPAddress.Text = options.POSIPAddress
        txtTCPPortNumber.Text = options.TCPPortNumber.ToString()
        chkIsTcpEnabled.Checked = options.IsTcpEnabled
        txtIdleSwipeListener.Text = options.IdleSwipeListener
        txtServiceName.Text = options.EvtetecPaymentServiceName
        chkAutoBuildUserDataField.Checked = options.AutoBuildUserDataField
        chkForceSerialPortNumber.Checked = options.ForceSerialPortNumber
        txtSerialPortNumber.Text = options.SerialPortNumber.ToString()
        txtTranFileName.Text = options.TranFileName

        ' The options object is changed only after OK, so Cancel or the close box leaves both it
        ' and the registry as they were.
        If MyBase.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return MsgBoxResult.Cancel

        ' A SelectedIndex of -1 maps to USB. InterfaceValues must stay in the same order as the
        ' combo's items.
        options.InterfaceType = InterfaceValues(Math.Max(0, cboInterfaceType.SelectedIndex))
        options.POSIPAddress = txtPOSIPAddress.Text
        ' Val reads the leading number and ignores the rest: "8080x" gives 8080, "abc" gives 0,
        ' and "8080.7" is rounded by CInt to 8081.
        options.TCPPortNumber = CInt(Val(txtTCPPortNumber.Text))
        options.IsTcpEnabled = chkIsTcpEnabled.Checked
        options.IdleSwipeListener = txtIdleSwipeListener.Text
        options.EvtetecPaymentServiceName = txtServiceName.Text
        options.AutoBuildUserDataField = chkAutoBuildUserDataField.Checked
        options.ForceSerialPortNumber = chkForceSerialPortNumber.Checked
        options.SerialPortNumber = CInt(Val(txtSerialPortNumber.Text))
        options.TranFileName = txtTranFileName.Text
        ' Every member is saved, including those this form does not show, which keep their current
        ' values.
        options.SaveAllOptionsInRegistry()
        Return MsgBoxResult.Ok
    End Function

    Private Sub InitializeComponent()
        Me.lblInterfaceType = New System.Windows.Forms.Label()
        Me.cboInterfaceType = New System.Windows.Forms.ComboBox()
        Me.lblPOSIPAddress = New System.Windows.Forms.Label()
        Me.txtPOSIPAddress = New System.Windows.Forms.TextBox()
        Me.lblTCPPortNumber = New System.Windows.Forms.Label()
        Me.txtTCPPortNumber = New System.Windows.Forms.TextBox()
        Me.chkIsTcpEnabled = New System.Windows.Forms.CheckBox()
        Me.lblIdleSwipeListener = New System.Windows.Forms.Label()
        Me.txtIdleSwipeListener = New System.Windows.Forms.TextBox()
        Me.lblServiceName = New System.Windows.Forms.Label()
        Me.txtServiceName = New System.Windows.Forms.TextBox()
        Me.chkAutoBuildUserDataField = New System.Windows.Forms.CheckBox()
        Me.chkForceSerialPortNumber = New System.Windows.Forms.CheckBox()
        Me.lblSerialPortNumber = New System.Windows.Forms.Label()
        Me.txtSerialPortNumber = New System.Windows.Forms.TextBox()
        Me.lblTranFileName = New System.Windows.Forms.Label()
        Me.txtTranFileName = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInterfaceType
        '
        Me.lblInterfaceType.Location = New System.Drawing.Point(12, 15)
        Me.lblInterfaceType.Name = "lblInterfaceType"
        Me.lblInterfaceType.Size = New System.Drawing.Size(170, 20)
        Me.lblInterfaceType.Text = "Interface Type"
        '
        'cboInterfaceType
        '
        Me.cboInterfaceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInterfaceType.Items.AddRange(New Object() {"USB", "HTTP", "TCP", "WS", "Socket"})
        Me.cboInterfaceType.Location = New System.Drawing.Point(190, 12)
        Me.cboInterfaceType.Name = "cboInterfaceType"
        Me.cboInterfaceType.Size = New System.Drawing.Size(200, 21)
        '
        'lblPOSIPAddress
        '
        Me.lblPOSIPAddress.Location = New System.Drawing.Point(12, 45)
        Me.lblPOSIPAddress.Name = "lblPOSIPAddress"
        Me.lblPOSIPAddress.Size = New System.Drawing.Size(170, 20)
        Me.lblPOSIPAddress.Text = "POS IP Address"
        '
        'txtPOSIPAddress
        '
        Me.txtPOSIPAddress.Location = New System.Drawing.Point(190, 42)
        Me.txtPOSIPAddress.Name = "txtPOSIPAddress"
        Me.txtPOSIPAddress.Size = New System.Drawing.Size(200, 20)
        '
        'lblTCPPortNumber
        '
        Me.lblTCPPortNumber.Location = New System.Drawing.Point(12, 75)
        Me.lblTCPPortNumber.Name = "lblTCPPortNumber"
        Me.lblTCPPortNumber.Size = New System.Drawing.Size(170, 20)
        Me.lblTCPPortNumber.Text = "TCP Port Number"
        '
        'txtTCPPortNumber
        '
        Me.txtTCPPortNumber.Location = New System.Drawing.Point(190, 72)
        Me.txtTCPPortNumber.Name = "txtTCPPortNumber"
        Me.txtTCPPortNumber.Size = New System.Drawing.Size(200, 20)
        '
        'chkIsTcpEnabled
        '
        Me.chkIsTcpEnabled.Location = New System.Drawing.Point(12, 102)
        Me.chkIsTcpEnabled.Name = "chkIsTcpEnabled"
        Me.chkIsTcpEnabled.Size = New System.Drawing.Size(378, 20)
        Me.chkIsTcpEnabled.Text = "TCP steps"
        '
        'lblIdleSwipeListener
        '
        Me.lblIdleSwipeListener.Location = New System.Drawing.Point(12, 135)
        Me.lblIdleSwipeListener.Name = "lblIdleSwipeListener"
        Me.lblIdleSwipeListener.Size = New System.Drawing.Size(170, 20)
        Me.lblIdleSwipeListener.Text = "Idle Swipe Listener"
        '
        'txtIdleSwipeListener
        '
        Me.txtIdleSwipeListener.Location = New System.Drawing.Point(190, 132)
        Me.txtIdleSwipeListener.Name = "txtIdleSwipeListener"
        Me.txtIdleSwipeListener.Size = New System.Drawing.Size(200, 20)
        '
        'lblServiceName
        '
        Me.lblServiceName.Location = New System.Drawing.Point(12, 165)
        Me.lblServiceName.Name = "lblServiceName"
        Me.lblServiceName.Size = New System.Drawing.Size(170, 20)
        Me.lblServiceName.Text = "Payment Service Name"
        '
        'txtServiceName
        '
        Me.txtServiceName.Location = New System.Drawing.Point(190, 162)
        Me.txtServiceName.Name = "txtServiceName"
        Me.txtServiceName.Size = New System.Drawing.Size(200, 20)
        '
        'chkAutoBuildUserDataField
        '
        Me.chkAutoBuildUserDataField.Location = New System.Drawing.Point(12, 192)
        Me.chkAutoBuildUserDataField.Name = "chkAutoBuildUserDataField"
        Me.chkAutoBuildUserDataField.Size = New System.Drawing.Size(378, 20)
        Me.chkAutoBuildUserDataField.Text = "Auto Build User Data Field"
        '
        'chkForceSerialPortNumber
        '
        Me.chkForceSerialPortNumber.Location = New System.Drawing.Point(12, 222)
        Me.chkForceSerialPortNumber.Name = "chkForceSerialPortNumber"
        Me.chkForceSerialPortNumber.Size = New System.Drawing.Size(378, 20)
        Me.chkForceSerialPortNumber.Text = "Force Serial Port Number"
        '
        'lblSerialPortNumber
        '
        Me.lblSerialPortNumber.Location = New System.Drawing.Point(12, 255)
        Me.lblSerialPortNumber.Name = "lblSerialPortNumber"
        Me.lblSerialPortNumber.Size = New System.Drawing.Size(170, 20)
        Me.lblSerialPortNumber.Text = "Serial Port Number"
        '
        'txtSerialPortNumber
        '
        Me.txtSerialPortNumber.Location = New System.Drawing.Point(190, 252)
        Me.txtSerialPortNumber.Name = "txtSerialPortNumber"
        Me.txtSerialPortNumber.Size = New System.Drawing.Size(200, 20)
        '
        'lblTranFileName
        '
        Me.lblTranFileName.Location = New System.Drawing.Point(12, 285)
        Me.lblTranFileName.Name = "lblTranFileName"
        Me.lblTranFileName.Size = New System.Drawing.Size(170, 20)
        Me.lblTranFileName.Text = "Tran File Name"
        '
        'txtTranFileName
        '
        Me.txtTranFileName.Location = New System.Drawing.Point(190, 282)
        Me.txtTranFileName.Name = "txtTranFileName"
        Me.txtTranFileName.Size = New System.Drawing.Size(200, 20)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(184, 320)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(290, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 25)
        Me.btnCancel.Text = "Cancel"
        '
        'FrmGeneralSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(404, 357)
        Me.Controls.Add(Me.lblInterfaceType)
        Me.Controls.Add(Me.cboInterfaceType)
        Me.Controls.Add(Me.lblPOSIPAddress)
        Me.Controls.Add(Me.txtPOSIPAddress)
        Me.Controls.Add(Me.lblTCPPortNumber)
        Me.Controls.Add(Me.txtTCPPortNumber)
        Me.Controls.Add(Me.chkIsTcpEnabled)
        Me.Controls.Add(Me.lblIdleSwipeListener)
        Me.Controls.Add(Me.txtIdleSwipeListener)
        Me.Controls.Add(Me.lblServiceName)
        Me.Controls.Add(Me.txtServiceName)
        Me.Controls.Add(Me.chkAutoBuildUserDataField)
        Me.Controls.Add(Me.chkForceSerialPortNumber)
        Me.Controls.Add(Me.lblSerialPortNumber)
        Me.Controls.Add(Me.txtSerialPortNumber)
        Me.Controls.Add(Me.lblTranFileName)
        Me.Controls.Add(Me.txtTranFileName)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGeneralSettings"
        Me.Text = "General Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Created and placed in InitializeComponent. ShowDialog fills these controls from the options
    ''' and reads them back on OK.
    ''' </summary>
    Friend WithEvents lblInterfaceType As System.Windows.Forms.Label
    Friend WithEvents cboInterfaceType As System.Windows.Forms.ComboBox
    Friend WithEvents lblPOSIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtPOSIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblTCPPortNumber As System.Windows.Forms.Label
    Friend WithEvents txtTCPPortNumber As System.Windows.Forms.TextBox
    Friend WithEvents chkIsTcpEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblIdleSwipeListener As System.Windows.Forms.Label
    Friend WithEvents txtIdleSwipeListener As System.Windows.Forms.TextBox
    Friend WithEvents lblServiceName As System.Windows.Forms.Label
    Friend WithEvents txtServiceName As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoBuildUserDataField As System.Windows.Forms.CheckBox
    Friend WithEvents chkForceSerialPortNumber As System.Windows.Forms.CheckBox
    Friend WithEvents lblSerialPortNumber As System.Windows.Forms.Label
    Friend WithEvents txtSerialPortNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblTranFileName As System.Windows.Forms.Label
    Friend WithEvents txtTranFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
