''' <summary>
''' Drives the shared main form through whole transactions by setting its controls and clicking its
''' buttons. It then reads the request and response XML boxes, the receipts, the log list and the
''' error label to check what was sent and what came back. Most tests start with Sale to have a
''' known last transaction. Several tests restore combo boxes, tabs, amounts or the enabled state in
''' Finally blocks so later tests see the defaults again. CloseNextDialog is called before the click
''' that raises a dialog, and its result holds the texts that dialog showed.
''' </summary>
Public Class TransactionTests
    <Fact>
    Public Sub GoShowsRequestResponseAndReceipts()
        Run(Sub()
                Sale("1234")
                Assert.Equal("1", Tag(Main.txtRequestXML.Text, "Command"))
                Assert.Equal("1234", Tag(Main.txtRequestXML.Text, "Amount"))
                Assert.Equal("0", Tag(Main.txtResponse.Text, "ResultCode"))
                Assert.Equal("1234", Tag(Main.txtResponse.Text, "Amount"))
                Assert.NotEqual("", Main.txtTransactionId.Text)
                ' The transaction id box must hold the same Uid that the response carries.
                Assert.Equal(Main.txtTransactionId.Text, Tag(Main.txtResponse.Text, "Uid"))
                Assert.Contains("CUSTOMER COPY", Main.txtCustomerReceipt.Text)
                ' The amount is sent in minor units and printed with two decimals, so 1234 becomes
                ' 12.34.
                Assert.Contains("Amount 12.34", Main.txtCustomerReceipt.Text)
                Assert.Contains("MERCHANT COPY", Main.txtMerchantReceipt.Text)
                Assert.Contains("Amount 12.34", Main.txtMerchantReceipt.Text)
                Assert.Equal("", Main.lblErrorHandler.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelCarriesOriginalAndIsRefusedTheSecondTime()
        Run(Sub()
                Try
                    Sale("777")
                    Dim uid = Main.txtTransactionId.Text
                    Dim dateTime = Tag(Main.txtResponse.Text, "DateTime")
                    ' Switching the Mti combo to Cancel makes the next Go send a cancel that
                    ' carries the original sale's data.
                    Main.comboBox_Mti_Language.SelectedValue = CEnums.Mti.Cancel
                    Main.ButtonGo1.PerformClick()
                    Dim request = Main.txtRequestXML.Text
                    Assert.Equal("400", Tag(request, "Mti"))
                    Assert.Equal(uid, Tag(request, "OriginalUid"))
                    ' The sale's DateTime is split in two: its first four characters become
                    ' OriginalTranDate and the remainder becomes OriginalTranTime.
                    Assert.Equal(dateTime.Substring(0, 4), Tag(request, "OriginalTranDate"))
                    Assert.Equal(dateTime.Substring(4), Tag(request, "OriginalTranTime"))
                    Assert.Equal("777", Tag(request, "OriginalAmount"))
                    Assert.Equal("0", Tag(Main.txtResponse.Text, "ResultCode"))

                    ' The dialog catcher is armed before the click, because the refused second
                    ' cancel raises a dialog.
                    Dim dialog = CloseNextDialog()
                    Main.ButtonGo1.PerformClick()
                    Assert.Equal(uid, Tag(Main.txtRequestXML.Text, "OriginalUid"))
                    Assert.Equal("10020", Tag(Main.txtResponse.Text, "ResultCode"))
                    ' The dialog text must show both the 10020 code and its message, and the error
                    ' label shows the message alone.
                    Assert.Contains(dialog, Function(t) t.Contains("10020") AndAlso t.Contains("Original transaction not found"))
                    Assert.Equal("Original transaction not found", Main.lblErrorHandler.Text)
                Finally
                    ' Restoring Regular in Finally keeps a failed assertion from leaving later Go
                    ' clicks sending cancels.
                    Main.comboBox_Mti_Language.SelectedValue = CEnums.Mti.Regular
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub LastTransactionMenuShowsTheLastOne()
        Run(Sub()
                Sale("4321")
                Dim uid = Main.txtTransactionId.Text
                Dim dialog = CloseNextDialog()
                Main.LastTransactionToolStripMenuItem.PerformClick()
                ' The first dialog text is the title, and a later text holds the Uid and raw
                ' amount of the sale just made.
                Assert.Equal("Last Transaction", dialog.FirstOrDefault())
                Assert.Contains(dialog, Function(t) t.Contains("Uid: " & uid) AndAlso t.Contains("Amount: 4321"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SimpleTabRunsATransactionAndRefusesANonNumber()
        Run(Sub()
                Try
                    Main.MyTabControl.SelectedTab = Main.TabSimple
                    Main.txtSimpleAmount.Text = "555"
                    Main.ButtonGo8.PerformClick()
                    ' The Simple tab has its own request and response boxes, separate from the
                    ' Main tab's.
                    Assert.Equal("555", Tag(Main.txtSimpleRequest.Text, "Amount"))
                    Assert.Equal("0", Tag(Main.txtSimpleResponse.Text, "ResultCode"))
                    Assert.Equal("555", Tag(Main.txtSimpleResponse.Text, "Amount"))

                    Dim response = Main.txtSimpleResponse.Text
                    Main.MyTabControl.SelectedTab = Main.TabSimple
                    Main.txtSimpleAmount.Text = "12a"
                    ' A non-numeric amount such as 12a raises a dialog with the expected refusal
                    ' message.
                    Dim message = CloseNextDialog()
                    Main.ButtonGo8.PerformClick()
                    Assert.Contains("סכום עסקה לשידור לא תקין", message)
                    ' The Simple response box is unchanged, so nothing was sent for the bad
                    ' amount.
                    Assert.Equal(response, Main.txtSimpleResponse.Text)
                Finally
                    Main.txtSimpleAmount.Text = "100"
                    Main.MyTabControl.SelectedTab = Main.TabMain
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub BuildXmlOnlySendsNothingAndRunXmlSendsTheBoxAsGiven()
        Run(Sub()
                Sale("100")
                Dim lastUid = Main.txtTransactionId.Text
                Main.txtAmount.Text = "2468"
                ' Build XML only fills the request box but leaves the response and transaction id
                ' empty.
                Main.btnBuildXmlOnly.PerformClick()
                Assert.Equal("2468", Tag(Main.txtRequestXML.Text, "Amount"))
                Assert.Equal("", Main.txtResponse.Text)
                Assert.Equal("", Main.txtTransactionId.Text)

                ' The journal's last entry is still the sale before: the build sent nothing.
                Main.txtRequestXML.Text = "<Request><Command>4</Command><XField>LAST</XField></Request>"
                Main.ButtonRunXml.PerformClick()
                Assert.Equal("4", Tag(Main.txtResponse.Text, "Command"))
                ' Command 4 with XField LAST reads the journal's last entry, which must still be
                ' the 100 sale.
                Assert.Equal(lastUid, Tag(Main.txtResponse.Text, "Uid"))

                Dim response = Main.txtResponse.Text
                Main.txtRequestXML.Text = "<Request>4</Request>  "
                Main.ButtonRunXml.PerformClick()
                ' The response box is unchanged after this request, so the earlier response stays
                ' shown.
                Assert.Equal(response, Main.txtResponse.Text)

                ' A request that does not parse is refused as such, whichever function is picked.
                Dim functions = [Enum].GetValues(GetType(CEnums.Functions)).Cast(Of CEnums.Functions)().Skip(1).ToList()
                Dim shown As New List(Of String)
                For Each f In functions
                    Main.cboFunctions.SelectedItem = f
                    ' The label is cleared first so each entry in shown reflects only its own run.
                    Main.lblErrorHandler.Text = ""
                    Main.txtRequestXML.Text = "<Request><Command>1</Command>"
                    Main.ButtonRunXml.PerformClick()
                    shown.Add(f & ": " & Main.lblErrorHandler.Text)
                Next
                Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                ' Every function must report the same parse error. Each expected string is built
                ' the same way as the entries in shown.
                Assert.Equal(functions.Select(Function(f) f & ": Response parse error"), shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub EndlessCycleRunsTheGivenCount()
        Run(Sub()
                ' Counts the log lines holding an XML response, one per completed send.
                Dim responses = Function() Main.lstLog.Items.Cast(Of Object)().Count(Function(i) i.ToString().Contains("XML Response is"))
                Try
                    Main.MyTabControl.SelectedTab = Main.TabMain
                    Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                    Main.txtAmount.Text = "300"
                    Main.lstLog.Items.Clear()
                    Main.CheckBoxEndlessCycle.Checked = True
                    ' With the endless cycle on and a maximum of 3, Go sends three times. The
                    ' counter box counts down to 0 and the form ends enabled.
                    Main.TextBoxMaximumLoopCounter.Text = "3"
                    Main.ButtonGo1.PerformClick()
                    Assert.Equal(3, responses())
                    Assert.Equal("0", Main.TextBoxMaximumLoopCounter.Text)
                    Assert.True(Main.Enabled)
                Finally
                    Main.CheckBoxEndlessCycle.Checked = False
                    Main.Enabled = True
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ZeroTimeoutOrAnAmountThatIsNoNumberIsRefusedBeforeSending()
        Run(Sub()
                Sale("200")
                Dim response = Main.txtResponse.Text
                ' With Timeout at 0 the click is refused before sending, so the response of the
                ' 200 sale stays in the box.
                WithIni("Timeout", "0", Sub() Main.ButtonGo1.PerformClick())
                Assert.Equal("Timeout setting must be greater than zero", Main.lblErrorHandler.Text)
                Assert.Equal(response, Main.txtResponse.Text)

                ' 12a fails the amount check, so the same earlier response must still be shown.
                Sale("12a")
                Assert.Equal("Invalid input field", Main.lblErrorHandler.Text)
                Assert.Equal(response, Main.txtResponse.Text)
            End Sub)
    End Sub
End Class
