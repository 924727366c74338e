' Defines a message form that repaints itself immediately once it loads.
Namespace Forms
Public Class FrmMessage

    Private Sub FrmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Refresh()
    End Sub

End Class
End Namespace
