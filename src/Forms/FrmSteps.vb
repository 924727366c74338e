Namespace Forms
''' <summary>
''' Lists the transaction steps the payment library reports while a transaction runs.
''' </summary>
Public Class FrmSteps
    Inherits System.Windows.Forms.Form

    Public Sub New(address As System.Net.IPAddress, port As Integer)
        InitializeComponent()
        Me.Text = String.Format("Steps {0}:{1}", address, port)
    End Sub

    ''' <summary>
    ''' Adds "Step n", with " abort" when abort is "True". Calls from other threads are posted to
    ''' the UI thread with BeginInvoke, so a UI thread waiting on the library cannot deadlock.
    ''' </summary>
    Public Sub UpdateTextBox(stepNo As String, abort As String)
        Dim line As String = "Step " & stepNo
        If abort = "True" Then line &= " abort"
        AddLine(line)
    End Sub

    Public Sub UpdateTextBox()
        AddLine("Step")
    End Sub

    Private Sub AddLine(line As String)
        If IsDisposed Then Return
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf AddLine), line)
            Return
        End If
        lstSteps.Items.Add(line)
    End Sub

    Private Sub InitializeComponent()
        Me.lstSteps = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lstSteps
        '
        Me.lstSteps.Location = New System.Drawing.Point(12, 12)
        Me.lstSteps.Name = "lstSteps"
        Me.lstSteps.Size = New System.Drawing.Size(300, 250)
        '
        'FrmSteps
        '
        Me.ClientSize = New System.Drawing.Size(324, 274)
        Me.Controls.Add(Me.lstSteps)
        Me.Name = "FrmSteps"
        Me.Text = "Steps"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lstSteps As System.Windows.Forms.ListBox
End Class
End Namespace
