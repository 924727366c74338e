Imports SmartRetailTester.Classes

Namespace Forms
''' <summary>
''' Chooses which hosts the communication test checks. Closing with OK writes the boxes back into Input.
''' </summary>
Public Class CheckPinPadCommunicationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The function input given to New (the same object).
    ''' </summary>
    Public Property Input As CFunctionInput

    ''' <summary>
    ''' The boxes start from the input's current flags. The same object is kept so that closing with
    ''' OK changes it in place for the caller.
    ''' </summary>
    Public Sub New(input As CFunctionInput)
        InitializeComponent()
        Me.Input = input
        chkShva.Checked = input.CheckShva
        chkSwitch.Checked = input.CheckSwitch
        chkEvtetecHost.Checked = input.CheckEvtetecHost
        chkTms.Checked = input.CheckTms
        chkCertServer.Checked = input.CheckCertServer
        chkReportServer.Checked = input.CheckReportServer
    End Sub

    Private Sub CheckPinPadCommunicationForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' DialogResult is OK only through btnOK. Cancel, Escape or the close box leave every flag
        ' on Input untouched.
        If DialogResult <> DialogResult.OK Then Return
        Input.CheckShva = chkShva.Checked
        Input.CheckSwitch = chkSwitch.Checked
        Input.CheckEvtetecHost = chkEvtetecHost.Checked
        Input.CheckTms = chkTms.Checked
        Input.CheckCertServer = chkCertServer.Checked
        Input.CheckReportServer = chkReportServer.Checked
    End Sub

    Private Sub InitializeComponent()
        Me.chkShva = New System.Windows.Forms.CheckBox()
        Me.chkSwitch = New System.Windows.Forms.CheckBox()
        Me.chkEvtetecHost = New System.Windows.Forms.CheckBox()
        Me.chkTms = New System.Windows.Forms.CheckBox()
        Me.chkCertServer = New System.Windows.Forms.CheckBox()
        Me.chkReportServer = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkShva
        '
        Me.chkShva.Location = New System.Drawing.Point(12, 12)
        Me.chkShva.Name = "chkShva"
        Me.chkShva.Size = New System.Drawing.Size(200, 20)
        Me.chkShva.Text = "Shva"
        '
        'chkSwitch
        '
        Me.chkSwitch.Location = New System.Drawing.Point(12, 38)
        Me.chkSwitch.Name = "chkSwitch"
        Me.chkSwitch.Size = New System.Drawing.Size(200, 20)
        Me.chkSwitch.Text = "Switch"
        '
        'chkEvtetecHost
        '
        Me.chkEvtetecHost.Location = New System.Drawing.Point(12, 64)
        Me.chkEvtetecHost.Name = "chkEvtetecHost"
        Me.chkEvtetecHost.Size = New System.Drawing.Size(200, 20)
        Me.chkEvtetecHost.Text = "Evtetec Host"
        '
        'chkTms
        '
        Me.chkTms.Location = New System.Drawing.Point(12, 90)
        Me.chkTms.Name = "chkTms"
        Me.chkTms.Size = New System.Drawing.Size(200, 20)
        Me.chkTms.Text = "TMS"
        '
        'chkCertServer
        '
        Me.chkCertServer.Location = New System.Drawing.Point(12, 116)
        Me.chkCertServer.Name = "chkCertServer"
        Me.chkCertServer.Size = New System.Drawing.Size(200, 20)
        Me.chkCertServer.Text = "Certificate Server"
        '
        'chkReportServer
        '
        Me.chkReportServer.Location = New System.Drawing.Point(12, 142)
        Me.chkReportServer.Name = "chkReportServer"
        Me.chkReportServer.Size = New System.Drawing.Size(200, 20)
        Me.chkReportServer.Text = "Report Server"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(12, 175)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(95, 25)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(117, 175)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 25)
        Me.btnCancel.Text = "Cancel"
        '
        'CheckPinPadCommunicationForm
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(224, 212)
        Me.Controls.Add(Me.chkShva)
        Me.Controls.Add(Me.chkSwitch)
        Me.Controls.Add(Me.chkEvtetecHost)
        Me.Controls.Add(Me.chkTms)
        Me.Controls.Add(Me.chkCertServer)
        Me.Controls.Add(Me.chkReportServer)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckPinPadCommunicationForm"
        Me.Text = "Communication Test"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Each box pairs with one CFunctionInput flag, read in New and written back on closing.
    ''' </summary>
    Friend WithEvents chkShva As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwitch As System.Windows.Forms.CheckBox
    Friend WithEvents chkEvtetecHost As System.Windows.Forms.CheckBox
    Friend WithEvents chkTms As System.Windows.Forms.CheckBox
    Friend WithEvents chkCertServer As System.Windows.Forms.CheckBox
    Friend WithEvents chkReportServer As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
