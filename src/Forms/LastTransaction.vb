Namespace Forms
''' <summary>
''' Shows the text of the last approved transaction.
''' </summary>
Public Class LastTransaction
    Inherits System.Windows.Forms.Form

    Public Sub New(text As String)
        InitializeComponent()
        txtLastTransaction.Text = text
    End Sub

    ''' <summary>
    ''' Enter and Esc also click this button, since it is both AcceptButton and CancelButton; its OK
    ''' DialogResult closes a modal dialog, and Close also covers a modeless one.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.txtLastTransaction = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtLastTransaction
        '
        Me.txtLastTransaction.Location = New System.Drawing.Point(12, 12)
        Me.txtLastTransaction.Multiline = True
        Me.txtLastTransaction.ReadOnly = True
        Me.txtLastTransaction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLastTransaction.Name = "txtLastTransaction"
        Me.txtLastTransaction.Size = New System.Drawing.Size(400, 250)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(312, 270)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.Text = "OK"
        '
        'LastTransaction
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(424, 307)
        Me.Controls.Add(Me.txtLastTransaction)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LastTransaction"
        Me.Text = "Last Transaction"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents txtLastTransaction As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
