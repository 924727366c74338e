Namespace Forms
''' <summary>
''' Shows the program's name and version.
''' </summary>
Public Class FrmAboutBox
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        ' The program's own assembly: the entry assembly when the program runs, and still the
        ' program (not the host) when the form is shown from a test run.
        Dim name As System.Reflection.AssemblyName = GetType(FrmAboutBox).Assembly.GetName()
        lblNameVersion.Text = String.Format("{0} {1}", name.Name, name.Version)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.lblNameVersion = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblNameVersion
        '
        Me.lblNameVersion.Location = New System.Drawing.Point(12, 15)
        Me.lblNameVersion.Name = "lblNameVersion"
        Me.lblNameVersion.Size = New System.Drawing.Size(300, 20)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(212, 50)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.Text = "OK"
        '
        'FrmAboutBox
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(324, 87)
        Me.Controls.Add(Me.lblNameVersion)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAboutBox"
        Me.Text = "About"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblNameVersion As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
