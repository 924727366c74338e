' Provides a dialog that renames a test's description in the QA XML file, then reloads the opener
' form's tests and reports the outcome on the opener's error label. The Id property must be set
' before Rename is clicked, because it selects the entry to change.
Imports SmartRetailTester.Classes
Namespace Forms
Public Class FrmRename
    Public Property Id As String
    Private ReadOnly _pQaFile
    Public Sub New()
        ' The QA file is located through the Flows configuration value, with "Qa.XML" passed
        ' along, and is created before the controls are initialized.
        _pQaFile = New cQaFile(UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.Flows, "Qa.XML"))
        InitializeComponent()
    End Sub
#Region " Button Commands "
    Private Sub btnRenameCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameCancel.Click
        ' Cancel disposes the form without touching the QA file or the opener.
        Dispose(True)
    End Sub
    Private Sub btn_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.MouseEnter, btnRenameCancel.MouseEnter
        Util.ButtonMouseEnter(sender, 1)
    End Sub

    Private Sub btn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.MouseLeave, btnRenameCancel.MouseLeave
        Util.ButtonMouseLeave(sender)
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        ' A status of 0 means success and any other value is reported as failure. LoadTest runs in
        ' either case, and the dialog then disposes itself.
        Globals.Opener.StatusRename = _pQaFile.RenameRequestXMLDescription(Id, txtRename.Text)
        Globals.Opener.LoadTest()
        If Globals.Opener.StatusRename = 0 Then Globals.Opener.lblErrorHandler.Text = "Rename Succeded" Else Globals.Opener.lblErrorHandler.Text = "Rename Not Succeded"
        Me.Dispose(True)

    End Sub
#End Region
End Class
End Namespace
