Imports SmartRetailTester.Classes

Namespace Forms
''' <summary>
''' Shows the result code, status and ash status of a failed request with their descriptions.
''' </summary>
Public Class FormErrorResultCode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Codes appear in the fixed order ResultCode, Status, AshStatus, one line each. When all three
    ''' are empty or "0", the label stays empty.
    ''' </summary>
    Public Sub New(resultCode As String, status As String, ashStatus As String)
        InitializeComponent()
        Dim lines As New List(Of String)
        AddCode(lines, "ResultCode", resultCode)
        AddCode(lines, "Status", status)
        AddCode(lines, "AshStatus", ashStatus)
        lblDescription.Text = String.Join(vbCrLf, lines)
    End Sub

    ' One line per code other than "0", e.g. "ResultCode 10020: <description>".
    Private Shared Sub AddCode(lines As List(Of String), title As String, code As String)
        ' Empty codes and "0" add no line, e.g. a status of "0" is left out.
        If String.IsNullOrEmpty(code) OrElse code = "0" Then Return
        Dim description As String = ""
        ' A non-numeric code such as "E1" is listed with an empty description. A numeric one takes
        ' its text from the dictionary lookup, which falls back to "Unknown error".
        If IsNumeric(code) Then description = Globals.ErrorHandler.GetResultDescription(CInt(code))
        lines.Add(String.Format("{0} {1}: {2}", title, code, description))
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(12, 12)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(400, 80)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(312, 100)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 25)
        Me.btnOK.Text = "OK"
        '
        'FormErrorResultCode
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(424, 137)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormErrorResultCode"
        Me.Text = "Error"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
