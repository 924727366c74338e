Namespace Forms
''' <summary>
''' Shows the last request/response XML and the HTTP request text; FrmMain fills the boxes.
''' </summary>
Public Class FrmXmlViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only builds the layout; both boxes start empty, read-only and scrollable both ways.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblXML = New System.Windows.Forms.Label()
        Me.txtXML = New System.Windows.Forms.TextBox()
        Me.lblHttpRequest = New System.Windows.Forms.Label()
        Me.txtHttpRequest = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblXML
        '
        Me.lblXML.Location = New System.Drawing.Point(12, 9)
        Me.lblXML.Name = "lblXML"
        Me.lblXML.Size = New System.Drawing.Size(200, 20)
        Me.lblXML.Text = "XML"
        '
        'txtXML
        '
        Me.txtXML.Location = New System.Drawing.Point(12, 32)
        Me.txtXML.Multiline = True
        Me.txtXML.ReadOnly = True
        Me.txtXML.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtXML.Name = "txtXML"
        Me.txtXML.Size = New System.Drawing.Size(600, 300)
        '
        'lblHttpRequest
        '
        Me.lblHttpRequest.Location = New System.Drawing.Point(12, 342)
        Me.lblHttpRequest.Name = "lblHttpRequest"
        Me.lblHttpRequest.Size = New System.Drawing.Size(200, 20)
        Me.lblHttpRequest.Text = "HTTP Request"
        '
        'txtHttpRequest
        '
        Me.txtHttpRequest.Location = New System.Drawing.Point(12, 365)
        Me.txtHttpRequest.Multiline = True
        Me.txtHttpRequest.ReadOnly = True
        Me.txtHttpRequest.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtHttpRequest.Name = "txtHttpRequest"
        Me.txtHttpRequest.Size = New System.Drawing.Size(600, 150)
        '
        'FrmXmlViewer
        '
        Me.ClientSize = New System.Drawing.Size(624, 527)
        Me.Controls.Add(Me.lblXML)
        Me.Controls.Add(Me.txtXML)
        Me.Controls.Add(Me.lblHttpRequest)
        Me.Controls.Add(Me.txtHttpRequest)
        Me.Name = "FrmXmlViewer"
        Me.Text = "XML Viewer"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblXML As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend, so other code in this assembly can set the text after construction.
    ''' </summary>
    Friend WithEvents txtXML As System.Windows.Forms.TextBox
    Friend WithEvents lblHttpRequest As System.Windows.Forms.Label
    Friend WithEvents txtHttpRequest As System.Windows.Forms.TextBox
End Class
End Namespace
