''' <summary>
''' Checks that the main window comes up with its expected tabs, function list, default function,
''' terminal number and status bar texts. It then builds a second window with one ini setting
''' changed and expects that window's error label to be filled.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowLoadsFully()
        Run(Sub()
                Dim tabs = Main.MyTabControl.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()
                ' The whole list is compared in order, so adding, renaming or moving a tab breaks
                ' this test.
                Assert.Equal({"Main", "Simple", "More Fields", "PinPad Configuration", "Generic Command", "Signature", "Receipts", "Deposit Report", "Transactions", "QA Tests", "Log"}, tabs)
                Assert.True(Main.cboFunctions.Items.Count > 1)
                Assert.Equal(CEnums.Functions.PerformingTransaction, Main.cboFunctions.SelectedItem)
                Assert.Equal("001", Main.txtTermNo.Text)
                Assert.Equal("Terminal ID: 0882013", Main.StatusBarTerminalId.Text)
                Assert.Equal("Interface: Direct PCL", Main.StatusBarInterface.Text)
                Assert.Equal("Device: iCT", Main.StatusBarDevice.Text)

                ' A load step that fails is shown, not passed over in silence.
                WithIni("WithEvtetecPaymentService", "yes", Sub()
                                                               ' A separate FrmMain is built inside the WithIni
                                                               ' block so the shared Main keeps its loaded state.
                                                               ' Show runs the form's Load event, and Hide takes
                                                               ' the window away again.
                                                               Dim second As New FrmMain()
                                                               second.Show()
                                                               second.Hide()
                                                               Assert.NotEqual("", second.lblErrorHandler.Text)
                                                           End Sub)
            End Sub)
    End Sub
End Class
