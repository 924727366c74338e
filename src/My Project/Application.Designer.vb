Namespace My
    ''' <summary>
    ''' The start: makes the main window, hands it to Globals.Opener and runs it.
    ''' </summary>
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Global.SmartRetailTester.Classes.Globals.Opener = New Global.SmartRetailTester.Forms.FrmMain()
            Me.MainForm = Global.SmartRetailTester.Classes.Globals.Opener
        End Sub
    End Class
End Namespace
