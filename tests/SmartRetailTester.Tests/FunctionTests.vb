''' <summary>The functions of the list other than the transaction, each run through the main window.</summary>
Public Class FunctionTests
    ''' <summary>A value of the response's totals of one currency.</summary>
    Private Shared Function Totals(currency As String, name As String) As String
        ' Parses the response box as XML and picks the CurrencyTotal whose Currency equals the
        ' argument; Single throws when none or several match, so a missing or doubled currency
        ' fails the test instead of picking one.
        Return XElement.Parse(Main.txtResponse.Text).Descendants("CurrencyTotal").
            Single(Function(t) t.Element("Currency").Value = currency).Element(name).Value
    End Function

    <Fact>
    Public Sub CommunicationTestSendsTheTickedChecks()
        Run(Sub()
                Try
                    ' The watcher is armed before the function runs because the dialog is modal:
                    ' its timer fires inside the dialog's loop, ticks only Shva and TMS, records
                    ' the dialog's texts into seen and closes it with OK.
                    Dim seen = CloseNextDialog(DialogResult.OK, Sub(f)
                                                                    Dim d = DirectCast(f, CheckPinPadCommunicationForm)
                                                                    For Each c In {d.chkShva, d.chkSwitch, d.chkEvtetecHost, d.chkTms, d.chkCertServer, d.chkReportServer}
                                                                        c.Checked = c Is d.chkShva OrElse c Is d.chkTms
                                                                    Next
                                                                End Sub)
                    RunFunction(CEnums.Functions.CommunicationTest)
                    ' The title or one of the dialog's labels must hold this text, as captured
                    ' before the dialog was closed.
                    Assert.Contains("Communication Test", seen)
                    Dim req = Main.txtRequestXML.Text, res = Main.txtResponse.Text
                    Assert.Equal("1", Tag(req, "CheckShva"))
                    Assert.Equal("1", Tag(req, "CheckTMS"))
                    ' Unticked checks are still sent, as 0.
                    Assert.Equal("0", Tag(req, "CheckSwitch"))
                    Assert.Equal("0", Tag(res, "ShvaStatus"))
                    Assert.Equal("0", Tag(res, "TMSStatus"))
                    ' Only ticked checks get a status in the answer, so the Switch status element
                    ' is absent and Tag returns Nothing.
                    Assert.Null(Tag(res, "SwitchStatus"))
                Finally
                    ' Every test shares the one main window, so each puts the transaction function
                    ' back for the tests that follow.
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub GenericCommandSendsTheAddressOnlyForPing()
        Run(Sub()
                Try
                    Main.cboFunctions.SelectedItem = CEnums.Functions.GenericCommand
                    Main.cboSubCommand.SelectedItem = "Ping Address"
                    Main.txtAddressForPing.Text = "10.1.2.3"
                    Main.ButtonGo1.PerformClick()
                    ' Ping Address is subcommand 2, and its address appears both in the request
                    ' and in the answer.
                    Assert.Equal("2", Tag(Main.txtRequestXML.Text, "SubCommand"))
                    Assert.Equal("10.1.2.3", Tag(Main.txtRequestXML.Text, "Address"))
                    Assert.Equal("10.1.2.3", Tag(Main.txtResponse.Text, "Address"))
                    ' The box keeps its text, greyed out, when another subcommand is picked.
                    Main.cboSubCommand.SelectedItem = "Reset"
                    Main.ButtonGo1.PerformClick()
                    ' Reset is subcommand 1, and no Address element is sent even though the box
                    ' still holds the address.
                    Assert.Equal("1", Tag(Main.txtRequestXML.Text, "SubCommand"))
                    Assert.Null(Tag(Main.txtRequestXML.Text, "Address"))
                Finally
                    ' The subcommand, the address and the function are all reset so no later test
                    ' sends them.
                    Main.cboSubCommand.SelectedIndex = 0
                    Main.txtAddressForPing.Text = ""
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub TransactionQueryReturnsTheLastTransaction()
        Run(Sub()
                Try
                    Sale("1500")
                    Dim uid = Tag(Main.txtResponse.Text, "Uid")
                    RunFunction(CEnums.Functions.TransactionQuery)
                    ' The query asks for the last transaction through XField, and the answer must
                    ' carry the Uid and amount of the sale just made.
                    Assert.Equal("LAST", Tag(Main.txtRequestXML.Text, "XField"))
                    Assert.Equal(uid, Tag(Main.txtResponse.Text, "Uid"))
                    Assert.Equal("1500", Tag(Main.txtResponse.Text, "Amount"))
                Finally
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub SwipeReturnsTheCard()
        Run(Sub()
                Try
                    WithIni("StandInTrack2", "4111222233334444=29121010000000000000", Sub() RunFunction(CEnums.Functions.Swipe))
                    Assert.Equal("4111222233334444=29121010000000000000", Tag(Main.txtResponse.Text, "Track2"))
                    ' The Pan is the Track2 text before "=": "4111222233334444=2912…" gives
                    ' "4111222233334444".
                    Assert.Equal("4111222233334444", Tag(Main.txtResponse.Text, "Pan"))
                Finally
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub PinPadConfigurationSetThenGet()
        Run(Sub()
                ' The get writes the answer to this file in the program's folder; Finally deletes
                ' it so no later run reads stale values.
                Dim file = Path.Combine(Folder, "PinpadConfiguration.Response")
                Dim boxes = {Main.chkIdleSwipe, Main.chkSmartSwipe, Main.chkMustTranSteps, Main.chkEnableTranSteps}
                Try
                    ' Picking the function clears the set box and ShvaTime, so it comes first.
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PinPadConfiguration
                    ' With the set box ticked, the four boxes go out as Enable/Must elements of
                    ' "1", and ShvaTime and both addresses as typed.
                    Main.CheckBoxSetPinPadConfiguration1.Checked = True
                    Main.txtShvaTime.Text = "0330"
                    Array.ForEach(boxes, Sub(c) c.Checked = True)
                    Main.txtIdleSwipeAddress.Text = "10.0.0.7:5000"
                    Main.txtTranStepsAddress.Text = "10.0.0.8:6000"
                    Main.ButtonGo1.PerformClick()
                    Dim req = Main.txtRequestXML.Text
                    Assert.Equal("0330", Tag(req, "ShvaTime"))
                    Assert.Equal("10.0.0.7:5000", Tag(req, "IdleSwipeAddress"))
                    Assert.Equal("10.0.0.8:6000", Tag(req, "TranStepsAddress"))
                    For Each name In {"EnableIdleSwipe", "EnableSmartSwipe", "EnableTranSteps", "MustTranSteps"}
                        Assert.Equal("1", Tag(req, name))
                    Next

                    ' A get: the answer reloads the boxes through PinpadConfiguration.Response.
                    Main.CheckBoxSetPinPadConfiguration1.Checked = False
                    ' The boxes and ShvaTime are emptied before the get, so the later asserts show
                    ' they were refilled from the answer rather than kept.
                    Main.txtShvaTime.Text = ""
                    Array.ForEach(boxes, Sub(c) c.Checked = False)
                    Main.ButtonGo1.PerformClick()
                    ' An empty ShvaTime box sends no ShvaTime element, so the request is a get.
                    Assert.Null(Tag(Main.txtRequestXML.Text, "ShvaTime"))
                    Assert.Equal("0882013", Tag(Main.txtRequestXML.Text, "TerminalId"))
                    Assert.Equal("10.0.0.7:5000", Tag(Main.txtResponse.Text, "IdleSwipeAddress"))
                    ' The answer saved to the file holds the ShvaTime set by the first press.
                    Assert.Contains("<ShvaTime>0330</ShvaTime>", IO.File.ReadAllText(file))
                    Assert.Equal("0330", Main.txtShvaTime.Text)
                    Assert.All(boxes, Sub(c) Assert.True(c.Checked, c.Name))
                    Assert.Equal("10.0.0.8:6000", Main.txtTranStepsAddress.Text)

                    Main.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked = True
                    Main.ButtonGo1.PerformClick()
                    ' With this box ticked the get omits TerminalId, yet the answer still returns
                    ' the values set earlier.
                    Assert.Null(Tag(Main.txtRequestXML.Text, "TerminalId"))
                    Assert.Equal("0330", Tag(Main.txtResponse.Text, "ShvaTime"))
                    Assert.Equal("1", Tag(Main.txtResponse.Text, "EnableSmartSwipe"))
                Finally
                    ' The window's boxes outlive this test, so they are unticked and the response
                    ' file is removed.
                    Main.CheckBoxGetPinPadConfigurationWithoutTerminalId1.Checked = False
                    IO.File.Delete(file)
                    Array.ForEach(boxes, Sub(c) c.Checked = False)
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub FetchesReturnTheJournalTotals()
        Run(Sub()
                Try
                    Sale("1000")
                    Dim currency = Tag(Main.txtResponse.Text, "Currency")
                    RunFunction(CEnums.Functions.FetchJenrFile)
                    ' The journal fetch, made right after a sale, gives the baseline count and
                    ' total for that sale's currency.
                    Dim count = CInt(Totals(currency, "Count")), total = CLng(Totals(currency, "Total"))
                    Sale("250")
                    ' Each of these functions must report the journal with the extra 250 sale: a
                    ' baseline of Count 4 and Total 9000 expects 5 and 9250.
                    For Each f In {CEnums.Functions.FetchTotalFile, CEnums.Functions.FetchDataFile, CEnums.Functions.FetchStatisFile,
                                   CEnums.Functions.TransmitTransactionsToShva}
                        Main.cboFunctions.SelectedItem = f
                        Main.txtCurrentRecord.Text = "3"
                        Main.ButtonGo1.PerformClick()
                        ' The request's Command is the function's number in the enum.
                        Assert.Equal(CStr(CInt(f)), Tag(Main.txtRequestXML.Text, "Command"))
                        ' The typed CurrentRecord "3" is sent only by the statistics fetch, padded
                        ' to "03"; the other three functions leave it out.
                        Assert.Equal(If(f = CEnums.Functions.FetchStatisFile, "03", Nothing), Tag(Main.txtRequestXML.Text, "CurrentRecord"))
                        Assert.Equal(CStr(count + 1), Totals(currency, "Count"))
                        Assert.Equal(CStr(total + 250), Totals(currency, "Total"))
                    Next
                    ' TransmitTransactionsToShva is the last in the loop, so this reads its
                    ' answer, which must count every journal transaction as transmitted.
                    Assert.Equal(CStr(count + 1), Totals(currency, "TransmittedCount"))
                Finally
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub RetrieveFileAsksBlockAfterBlock()
        Run(Sub()
                Try
                    ' The pin pad's log must pass one block (1024 bytes): eight swipes write it.
                    For i = 1 To 8
                        RunFunction(CEnums.Functions.Swipe)
                    Next
                    Main.cboFunctions.SelectedItem = CEnums.Functions.RetrieveFile
                    ' Only log lines added by this press are searched, starting from this count.
                    Dim before = Main.lstLog.Items.Count
                    Main.ButtonGo1.PerformClick()
                    Assert.Equal("1", Tag(Main.txtRequestXML.Text, "BlockNumber"))
                    ' Eight swipes push the log past one block, so the first block is followed by
                    ' more.
                    Assert.Equal("Yes", Tag(Main.txtResponse.Text, "MoreBlocks"))
                    Dim log = Main.lstLog.Items.Cast(Of Object)().Skip(before).Select(Function(o) o.ToString())
                    ' A log line must show the processed record together with its RequestId.
                    Assert.Contains(log, Function(l) l.Contains("Record After processing - ") AndAlso l.Contains(" RequestId "))
                    ' The window keeps its place between presses, so a second Go asks for block 2.
                    Main.ButtonGo1.PerformClick()
                    Assert.Equal("2", Tag(Main.txtRequestXML.Text, "BlockNumber"))
                Finally
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub DepositReportShowsTheReport()
        Run(Sub()
                Try
                    Main.cboFunctions.SelectedItem = CEnums.Functions.DepositReport
                    Main.txtAsmachta.Text = "77"
                    Main.txtDepositDate.Text = "01/02/2025"
                    Main.ButtonGo1.PerformClick()
                    ' The deposit number box fills SessionNumber and the date box fills Date,
                    ' passed through unchanged.
                    Assert.Equal("77", Tag(Main.txtRequestXML.Text, "SessionNumber"))
                    Assert.Equal("01/02/2025", Tag(Main.txtRequestXML.Text, "Date"))
                    Dim lines = Main.txtdepositReport.Lines
                    Assert.Equal("DEPOSIT REPORT", lines(0))
                    ' Assert.Contains on the lines matches a whole line, so each of these must be
                    ' a line of its own.
                    Assert.Contains("Session 77", lines)
                    Assert.Contains("Date 01/02/2025", lines)
                Finally
                    ' The boxes are emptied so later deposit requests don't send these values.
                    Main.txtAsmachta.Text = ""
                    Main.txtDepositDate.Text = ""
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                End Try
            End Sub)
    End Sub
End Class
