Imports System.Net
Imports System.Net.Sockets
Imports SmartRetailTester.Classes.RegistryClasses

' The options and the windows the menus open. Each test puts the options back (USB, no TCP
' steps, no swipe listener) through the dialog.
Public Class SettingsTests
    ''' <summary>
    ''' These flags reach protected instance members through reflection. Here they are used to raise
    ''' OnKeyDown on the list box.
    ''' </summary>
    Private Const Hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Options As CGeneralOptions
        Get
            ' This returns the in-memory options held by the registry manager, unlike Saved, which
            ' reads the registry again.
            Return Classes.Globals.RegistryManager.GeneralOptions
        End Get
    End Property

    ' File > Options: fill changes the boxes, then the dialog closes with result.
    Private Shared Sub EditOptions(result As DialogResult, fill As Action(Of FrmGeneralSettings))
        ' The catcher has to be set up before the menu click that shows the dialog. fill then runs
        ' on the open dialog, which is closed with result.
        CloseNextDialog(result, Sub(f) fill(DirectCast(f, FrmGeneralSettings)))
        Main.OptionsToolStripMenuItem.PerformClick()
    End Sub

    Private Shared Sub PutOptionsBack()
        EditOptions(DialogResult.OK, Sub(s)
                                         ' Index 0 is USB, as the checks after PutOptionsBack
                                         ' confirm with "USB Settings".
                                         s.cboInterfaceType.SelectedIndex = 0
                                         s.chkIsTcpEnabled.Checked = False
                                         ' Empty swipe-listener and service-name boxes leave those
                                         ' features unset for the next test.
                                         s.txtIdleSwipeListener.Text = ""
                                         s.txtServiceName.Text = ""
                                     End Sub)
    End Sub

    ' The text of the next message box.
    Private Shared Function NextMessage() As Func(Of String)
        Dim seen = CloseNextDialog()
        ' seen collects the texts of dialogs shown later. The function reads the last one when
        ' called, so it must be called after the click.
        Return Function() seen.LastOrDefault()
    End Function

    Private Shared Function Saved() As CGeneralOptions
        ' This loads a new object from the registry, so it shows what was saved, not what the
        ' dialog left in memory.
        Dim fresh As New CGeneralOptions
        fresh.LoadAllOptionsFromRegistry()
        Return fresh
    End Function

    <Fact>
    Public Sub OptionsSaveTheInterfaceAndShowItsSettings()
        Run(Sub()
                Try
                    ' The dialog's list index, the interface, the group's title.
                    For Each t In {Tuple.Create(1, CEnums.EnuInterface.HTTP, "HTTP"), Tuple.Create(2, CEnums.EnuInterface.TCP, "TCP"),
                                   Tuple.Create(4, CEnums.EnuInterface.SSocket, "Socket")}
                        ' The ports are 24001, 24002 and 24004, different on each pass, so a value
                        ' left by the previous pass cannot satisfy the checks.
                        Dim port = 24000 + t.Item1
                        EditOptions(DialogResult.OK, Sub(s)
                                                         s.cboInterfaceType.SelectedIndex = t.Item1
                                                         s.txtPOSIPAddress.Text = "10.0.0." & t.Item1
                                                         s.txtTCPPortNumber.Text = port.ToString()
                                                     End Sub)
                        Dim fresh = Saved()
                        Assert.Equal(t.Item2, fresh.InterfaceType)
                        Assert.Equal("10.0.0." & t.Item1, fresh.POSIPAddress)
                        Assert.Equal(port, fresh.TCPPortNumber)
                        ' The group title comes from Item3. For example, index 4 gives "Socket
                        ' Settings".
                        Assert.Equal(t.Item3 & " Settings", Main.grpConnection.Text)
                        ' Network interfaces disable the serial-port list and show the saved
                        ' address and port in the Main tab's boxes.
                        Assert.False(Main.ComboBoxEnableSerialPorts.Enabled)
                        Assert.True(Main.txtIPAddress.Enabled)
                        Assert.Equal("10.0.0." & t.Item1, Main.txtIPAddress.Text)
                        Assert.Equal(port.ToString(), Main.txtTCPPortNumber.Text)
                    Next

                    ' Index 3 is WS. It uses no address or port, so the serial list and both
                    ' network boxes are disabled and emptied.
                    EditOptions(DialogResult.OK, Sub(s) s.cboInterfaceType.SelectedIndex = 3)
                    Assert.Equal(CEnums.EnuInterface.WS, Saved().InterfaceType)
                    Assert.Equal("WS Settings", Main.grpConnection.Text)
                    Assert.False(Main.ComboBoxEnableSerialPorts.Enabled Or Main.txtIPAddress.Enabled Or Main.txtTCPPortNumber.Enabled)
                    Assert.Equal("", Main.txtIPAddress.Text & Main.txtTCPPortNumber.Text)

                    ' Cancel keeps the options, the registry and the window as they were.
                    EditOptions(DialogResult.Cancel, Sub(s)
                                                         s.cboInterfaceType.SelectedIndex = 1
                                                         s.txtPOSIPAddress.Text = "10.9.9.9"
                                                     End Sub)
                    Assert.Equal(CEnums.EnuInterface.WS, Options.InterfaceType)
                    Assert.Equal("10.0.0.4", Options.POSIPAddress)
                    Assert.Equal("10.0.0.4", Saved().POSIPAddress)
                    Assert.Equal("WS Settings", Main.grpConnection.Text)

                    ' Over the web service a transaction takes the track 2 typed in the card dialog.
                    Main.txtTrack2.Text = ""
                    ' txtTrack2 was cleared above, so Track2 can only come from this dialog, which
                    ' is filled and accepted during the sale.
                    CloseNextDialog(DialogResult.OK, Sub(f) DirectCast(f, FrmCreditCard).txtTrack2.Text = "4580000000000001=3012")
                    Sale("100")
                    Assert.Equal("4580000000000001=3012", Classes.Globals.FunctionInput.Track2)
                Finally
                    ' The options are reset in Finally so that a failed check still leaves USB for
                    ' later tests.
                    PutOptionsBack()
                End Try
                ' After the reset the registry holds USB, the serial list is enabled again and the
                ' IP box is disabled.
                Assert.Equal(CEnums.EnuInterface.USB, Saved().InterfaceType)
                Assert.Equal("USB Settings", Main.grpConnection.Text)
                Assert.True(Main.ComboBoxEnableSerialPorts.Enabled)
                Assert.False(Main.txtIPAddress.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub XmlViewerShowsTheRequestAndItsHttpRequest()
        Run(Sub()
                Try
                    EditOptions(DialogResult.OK, Sub(s)
                                                     ' Index 1 is HTTP. The address and port chosen here
                                                     ' must show up in the Host header below.
                                                     s.cboInterfaceType.SelectedIndex = 1
                                                     s.txtPOSIPAddress.Text = "127.0.0.1"
                                                     s.txtTCPPortNumber.Text = "24321"
                                                 End Sub)
                    Main.MyTabControl.SelectedIndex = 0
                    ' The viewer is opened before the run so that it receives the request built by
                    ' the run.
                    Main.btnXmlViewer.PerformClick()
                    RunFunction(CEnums.Functions.PerformingTransaction)
                    Dim viewer = Main.XmlViewer
                    Dim xml = Main.txtRequestXML.Text
                    Assert.Contains("<Command>1</Command>", xml)
                    Assert.Equal(xml, viewer.txtXML.Text)
                    Dim http = viewer.txtHttpRequest.Text
                    ' The HTTP text is the request line, then Host from the options, then headers,
                    ' then a blank line, then the XML body. Content-Length is the body's UTF-8
                    ' byte count, not its character count.
                    Assert.StartsWith("POST / HTTP/1.1" & vbCrLf & "Host: 127.0.0.1:24321" & vbCrLf, http)
                    Assert.Contains("Content-Length: " & Text.Encoding.UTF8.GetByteCount(xml) & vbCrLf, http)
                    Assert.EndsWith(vbCrLf & vbCrLf & xml, http)
                    viewer.Close()
                Finally
                    PutOptionsBack()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub GoWithTcpStepsListsTheStepsInTheStepsWindow()
        Run(Sub()
                Try
                    EditOptions(DialogResult.OK, Sub(s) s.chkIsTcpEnabled.Checked = True)
                    Main.MyTabControl.SelectedIndex = 0
                    RunFunction(CEnums.Functions.PerformingTransaction)
                    ' The first steps window is kept here so the test can check below that the
                    ' second Go disposed it.
                    Dim first = Classes.Globals.steps
                    ' A second Go closes the first window and lists its own steps in a new one.
                    RunFunction(CEnums.Functions.PerformingTransaction)
                    ' Pending window messages are processed so that the close of the first window
                    ' is complete before it is checked.
                    Application.DoEvents()
                    Assert.True(first.IsDisposed)
                    Assert.True(Classes.Globals.steps.Visible)
                    Assert.Equal({"Step 1", "Step 2", "Step 3", "Step 4"}, Classes.Globals.steps.lstSteps.Items.Cast(Of String)())
                    Classes.Globals.steps.Close()
                Finally
                    ' The step delegate is reset to Nothing before the options are restored, so a
                    ' step handler from this test does not reach later ones.
                    EvtetecPayment.PaymentLibrary.myDelegatesNew.stepProperty = Nothing
                    PutOptionsBack()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub SwipeListenerListsTheLinesSentToItsAddress()
        Run(Sub()
                ' With the address option empty, as every test leaves it, the server cannot start
                ' and a message box says so.
                Dim message = NextMessage()
                Main.SwipeListenerToolStripMenuItem.PerformClick()
                Assert.StartsWith("Can't Start Server.", message())

                ' Binding to port 0 lets the system choose a free port. It is released here and
                ' given to the listener through the options.
                Dim free As New TcpListener(IPAddress.Loopback, 0)
                free.Start()
                Dim port = DirectCast(free.LocalEndpoint, IPEndPoint).Port
                free.Stop()
                Dim window As SwipeListener = Nothing
                Try
                    EditOptions(DialogResult.OK, Sub(s) s.txtIdleSwipeListener.Text = "127.0.0.1:" & port)
                    Main.SwipeListenerToolStripMenuItem.PerformClick()
                    ' Single also checks that exactly one SwipeListener window is open.
                    window = Application.OpenForms.OfType(Of SwipeListener)().Single()
                    ' Disposing the writer and then the client flushes the line and closes the
                    ' connection.
                    Using client As New TcpClient("127.0.0.1", port), writer As New StreamWriter(client.GetStream())
                        writer.WriteLine("4580000000000001=30121010000000000000")
                    End Using
                    Dim deadline = Now.AddSeconds(10)
                    ' The line reaches the list through the message loop, so the test pumps events
                    ' every 20 ms until an item appears or 10 seconds pass.
                    While window.lstSwipes.Items.Count = 0 AndAlso Now < deadline
                        Application.DoEvents()
                        Threading.Thread.Sleep(20)
                    End While
                    Assert.Equal({"4580000000000001=30121010000000000000"}, window.lstSwipes.Items.Cast(Of String)())
                Finally
                    window?.Close()
                    PutOptionsBack()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ServiceStartAndStopReportTheServiceManagersAnswer()
        Run(Sub()
                ' Load enables Start in service mode (the INI's WithEvtetecPaymentService);
                ' Options' OK does it again from that setting.
                EvtetecPayment.GlobalObject.WithEvtetecPaymentService = True
                Try
                    ' A service that does not exist makes both Start and Stop report the service
                    ' manager's not-found text.
                    EditOptions(DialogResult.OK, Sub(s) s.txtServiceName.Text = "SmartRetailTesterNoSuchService")
                    Assert.True(Main.StartToolStripMenuItem.Enabled)
                    For Each item In {Main.StartToolStripMenuItem, Main.StopToolStripMenuItem}
                        ' A new catcher is set up for each item before its click.
                        Dim message = NextMessage()
                        item.PerformClick()
                        Assert.Equal("Service SmartRetailTesterNoSuchService was not found on this computer", message())
                    Next
                Finally
                    EvtetecPayment.GlobalObject.WithEvtetecPaymentService = False
                    PutOptionsBack()
                End Try
                ' With the flag back to False, the OK in PutOptionsBack disables Start.
                Assert.False(Main.StartToolStripMenuItem.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersion()
        Run(Sub()
                Dim seen = CloseNextDialog()
                Main.AboutToolStripMenuItem.PerformClick()
                ' The expected version is read from FrmMain's assembly, so the check follows
                ' whatever version is built.
                Assert.Contains("SmartRetailTester " & GetType(FrmMain).Assembly.GetName().Version.ToString(), seen)
            End Sub)
    End Sub

    <Fact>
    Public Sub PortListAndFetchedFileButtons()
        Run(Sub()
                ' A port whose device is not a supported one is flagged.
                Main.MyTabControl.SelectedIndex = 0
                ' The two ports differ only in their descriptions, and the comment label follows
                ' the one that is selected.
                Dim sagem As New cSerialPort With {.COMPortNumber = 7, .COMPortString = "COM7", .Description = "COM7 - SAGEM"}
                Dim other As New cSerialPort With {.COMPortNumber = 8, .COMPortString = "COM8", .Description = "COM8 - Modem"}
                Main.ComboBoxEnableSerialPorts.Items.AddRange({sagem, other})
                Main.ComboBoxEnableSerialPorts.SelectedItem = other
                Assert.Equal("Device not supported!", Main.lblSerialPortComment.Text)
                Main.ComboBoxEnableSerialPorts.SelectedItem = sagem
                Assert.Equal("", Main.lblSerialPortComment.Text)
                ' Refresh lists only what the system reports (here nothing: Mono has no WMI).
                Main.btnRefreshSerialPorts.PerformClick()
                ' Refresh replaces the list, so the items added by hand are gone.
                Assert.DoesNotContain(sagem, Main.ComboBoxEnableSerialPorts.Items.Cast(Of Object)())
                Assert.DoesNotContain(other, Main.ComboBoxEnableSerialPorts.Items.Cast(Of Object)())

                ' A new GUID in the name keeps the file from clashing with other runs.
                Dim fetched = Path.Combine(Path.GetTempPath(), "SettingsTests-" & Guid.NewGuid().ToString("N") & ".txt")
                File.WriteAllText(fetched, "records")
                Main.MyTabControl.SelectedTab = Main.TabMoreFields
                Try
                    Main.txtFetchFileFullPath.Text = fetched
                    ' The button deletes the file named in the path box and reports it by its full
                    ' path.
                    Main.btnDeleteFetchedFile.PerformClick()
                    Assert.False(File.Exists(fetched))
                    Assert.Equal("File " & fetched & " deleted", Main.lblErrorHandler.Text)
                Finally
                    ' The delete runs again in case the button failed. The path box is then set
                    ' back to the configured TranFileName.
                    File.Delete(fetched)
                    Main.txtFetchFileFullPath.Text = Options.TranFileName
                    Main.MyTabControl.SelectedIndex = 0
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub LogCopySaveAndClear()
        Run(Sub()
                Dim saved = Path.Combine(Path.GetTempPath(), "SettingsTests-" & Guid.NewGuid().ToString("N") & ".txt")
                Main.MyTabControl.SelectedTab = Main.TabLog
                Try
                    ' AddToLog splits the text at vbCr, so the last item is "second line". The
                    ' item before it is read back rather than spelled out, because it holds the
                    ' first line in the form the log gives it.
                    Main.AddToLog("first line" & vbCr & "second line")
                    Dim last = Main.lstLog.Items.Count - 1
                    Main.lstLog.ClearSelected()
                    Main.lstLog.SelectedIndices.Add(last - 1)
                    Main.lstLog.SelectedIndices.Add(last)
                    ' Ctrl+C as the list box raises it.
                    GetType(Control).GetMethod("OnKeyDown", Hidden).Invoke(Main.lstLog, {New KeyEventArgs(Keys.Control Or Keys.C)})
                    ' The copy joins the selected items, each followed by Environment.NewLine.
                    Assert.Equal(Main.lstLog.Items(last - 1) & Environment.NewLine & "second line" & Environment.NewLine, Clipboard.GetText())

                    ' Save: type the name into the dialog and press its Save button.
                    CloseNextDialog(DialogResult.OK, Sub(f)
                                                         ' The name box is taken to be the first combo box
                                                         ' that is not a drop-down list.
                                                         f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = saved
                                                         ' The dialog's AcceptButton is its Save button, so
                                                         ' clicking it saves under the name typed above.
                                                         DirectCast(f.AcceptButton, Button).PerformClick()
                                                     End Sub)
                    Try
                        Main.ButtonSaveLogToFile.PerformClick()
                    Catch ex As ComponentModel.Win32Exception
                        ' Opening the .txt afterwards fails where no program is set for .txt files.
                    End Try
                    ' The saved file must equal every log item, each followed by
                    ' Environment.NewLine.
                    Assert.Equal(String.Concat(Main.lstLog.Items.Cast(Of String)().Select(Function(l) l & Environment.NewLine)), File.ReadAllText(saved))

                    Main.ButtonClearLog.PerformClick()
                    Assert.Empty(Main.lstLog.Items)
                    ' After the log is cleared, both the Clear and Save buttons are disabled.
                    Assert.False(Main.ButtonClearLog.Enabled Or Main.ButtonSaveLogToFile.Enabled)
                Finally
                    File.Delete(saved)
                    Main.MyTabControl.SelectedIndex = 0
                End Try
            End Sub)
    End Sub
End Class
