Namespace Forms
''' <summary>
''' Asks for the card's Track2 (web-service interface).
''' </summary>
Public Class FrmCreditCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Track2 typed in, set when the form closes with OK; "" otherwise.
    ''' </summary>
    Public Property Track2 As String = ""

    ''' <summary>
    ''' Only layout is set up here; Track2 keeps its initial "" until the form closes with OK.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmCreditCard_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only btnOK sets DialogResult to OK, so closing any other way leaves Track2 as "".
        If DialogResult = DialogResult.OK Then Track2 = txtTrack2.Text
    End Sub

    Private Sub InitializeComponent()
        Me.lblTrack2 = New System.Windows.Forms.Label()
        Me.txtTrack2 = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTrack2
        '
        Me.lblTrack2.Location = New System.Drawing.Point(12, 15)
        Me.lblTrack2.Name = "lblTrack2"
        Me.lblTrack2.Size = New System.Drawing.Size(60, 20)
        Me.lblTrack2.Text = "Track2"
        '
        'txtTrack2
        '
        Me.txtTrack2.Location = New System.Drawing.Point(80, 12)
        Me.txtTrack2.Name = "txtTrack2"
        Me.txtTrack2.Size = New System.Drawing.Size(300, 20)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(280, 45)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.Text = "OK"
        '
        'FrmCreditCard
        '
        Me.AcceptButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(394, 82)
        Me.Controls.Add(Me.lblTrack2)
        Me.Controls.Add(Me.txtTrack2)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCreditCard"
        Me.Text = "Credit Card"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblTrack2 As System.Windows.Forms.Label
    Friend WithEvents txtTrack2 As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
