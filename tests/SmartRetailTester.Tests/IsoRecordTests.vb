Imports System.Text

''' <summary>The Transactions tab: the tran file's records listed and decoded as ISO 8583.</summary>
Public Class IsoRecordTests
    ' A 0200 record as the terminal sends it: PAN 4580000000000001, amount 12.34, currency 376.
    Private Const Sale As String = "MDIwMHA4AAAOgIAAMTY0NTgwMDAwMDAwMDAwMDAxMDAwMDAwMDAwMDAwMDAxMjM0MDAwMDAxMDExMTAwMTIxNjAwMDAwMDAwMDAwMTAwMDAwMTAwMDA4ODIwMTMzNzY="

    <Fact>
    Public Sub FetchTranFileListsTheRecordsAndSelectingOneFillsTheGrid()
        Run(Sub()
                ' Two sales and no cancel; mine(1) is the record of the 7102 sale. Tab 8 holds the
                ' record list and the grid.
                Dim mine = TransactAndFetch({"7101", "7102"}, False)
                Main.MyTabControl.SelectedIndex = 8
                Main.listBoxBase64.SelectedItem = mine(1)
                Assert.Equal({"No.", "Field Name", "Field Value"}, Main.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
                Dim rows = Grid()
                ' The grid is keyed by field number: 0 is the MTI, 1 the bitmap as 16 hex digits
                ' (8 bytes).
                Assert.Equal("MTI", rows(0)(0)) : Assert.Equal("0200", rows(0)(1))
                Assert.Equal("Bitmap", rows(1)(0)) : Assert.Equal(16, rows(1)(1).Length)
                Assert.Equal(Hex(_pan), rows(2)(1))
                ' Values other than the MTI and bitmap are shown as the hex of their ASCII digits:
                ' the amount 7102 padded to "000000007102" becomes "303030303030303037313032".
                Assert.Equal(Hex("000000007102"), rows(4)(1))
                Assert.Equal(Hex("376"), rows(49)(1))
                ' The values of the fields the interpretation knows are highlighted.
                Dim marked As New List(Of Integer)
                ' Reading FormattedValue raises CellFormatting for each row, so this handler,
                ' attached only for that read, collects the row indices painted Aqua.
                Dim look As DataGridViewCellFormattingEventHandler = Sub(s, e) If e.CellStyle.BackColor = Drawing.Color.Aqua Then marked.Add(e.RowIndex)
                AddHandler Main.DataGridView1.CellFormatting, look
                Dim values = Main.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(2).FormattedValue).ToList()
                RemoveHandler Main.DataGridView1.CellFormatting, look
                ' Row indices are turned into field numbers through the No cell, so only the MTI's
                ' neighbour field 1 and fields 37, 38 and 39 are highlighted.
                Assert.Equal({1, 37, 38, 39}, marked.Select(Function(i) CInt(Main.DataGridView1("No", i).Value)))
                ' Back to the first tab, as later tests expect.
                Main.MyTabControl.SelectedIndex = 0
            End Sub)
    End Sub

    <Fact>
    Public Sub EnteringARowInterpretsItAndCopyPutsTheTextOnTheClipboard()
        Run(Sub()
                ' One sale and then a cancel of it; mine(1) is the cancel, whose MTI is 0400.
                Dim mine = TransactAndFetch({"7201"}, True)
                Main.MyTabControl.SelectedIndex = 8
                Main.listBoxBase64.SelectedItem = mine(1)
                Assert.Equal("0400", Grid()(0)(1))
                Assert.Equal({"Field 1 - Secondary bitmap", "Field 2 - Primary account number"}, Interpret(1).Take(2))
                Assert.Contains("Field 90 - Original data elements", Interpret(1))
                ' Field 37 is the cancel's STAN padded to 12 digits, and field 38 the STAN itself;
                ' _stans(0) is the sale's STAN and _stans(1) the cancel's.
                Assert.Equal({_stans(1).PadLeft(12, "0"c)}, Interpret(37))
                Assert.Equal({_stans(1)}, Interpret(38))
                Assert.Equal({"00"}, Interpret(39))
                ' Field 90 names the original sale: its MTI 0200 and the sale's STAN.
                Assert.Equal({"Original MTI: 0200", "Original STAN: " & _stans(0)}, Interpret(90).Take(2))
                Clipboard.Clear()
                Main.buttonCopyToClipboard.PerformClick()
                ' The Copy button runs while row 90 is still current from the line above, so the
                ' clipboard must hold its interpretation lines joined by CRLF.
                Assert.Equal(String.Join(vbCrLf, Interpret(90)), Clipboard.GetText())
                Main.MyTabControl.SelectedIndex = 0
            End Sub)
    End Sub

    <Fact>
    Public Sub AddFromClipboardListsARecordRejectsOtherTextAndClearEmptiesAll()
        Run(Sub()
                Main.MyTabControl.SelectedIndex = 8
                ' The list is cleared first so index 0 is the pasted record.
                Main.btnClearTRANListView.PerformClick()
                Clipboard.SetText(Sale)
                Main.ButtonAddTranFromClipboard.PerformClick()
                Assert.Equal({Sale}, Main.listBoxBase64.Items.Cast(Of String))
                Main.listBoxBase64.SelectedIndex = 0
                ' The sample's amount 12.34 appears as field 4, "000000001234", in hex.
                Assert.Equal(Hex("000000001234"), Grid()(4)(1))
                Clipboard.SetText("short text")
                Main.ButtonAddTranFromClipboard.PerformClick()
                ' Short text is not added and shows no dialog.
                Assert.Equal(1, Main.listBoxBase64.Items.Count)
                Clipboard.SetText("This text is no ISO 8583 record")
                Main.ButtonAddTranFromClipboard.PerformClick()
                ' The longer text is listed; the error box appears only when it is selected, so
                ' the watcher is armed between adding and selecting.
                Dim shown = CloseNextDialog()
                Main.listBoxBase64.SelectedIndex = 1
                Assert.Contains(shown, Function(t) t.Contains("Ensure that the record is a valid ISO8583."))
                ' A record that fails to decode leaves the grid empty.
                Assert.Equal(0, Main.DataGridView1.Rows.Count)
                Main.listBoxBase64.SelectedIndex = 0
                Main.btnClearTRANListView.PerformClick()
                Assert.Equal(0, Main.listBoxBase64.Items.Count)
                Assert.Equal(0, Main.DataGridView1.Rows.Count)
                Main.MyTabControl.SelectedIndex = 0
            End Sub)
    End Sub

    <Fact>
    Public Sub RecordsPerRequestIsBroughtIntoRangeWhenLeft()
        Run(Sub()
                Main.MyTabControl.SelectedIndex = 0
                Main.cboFunctions.SelectedItem = CEnums.Functions.FetchTranFile
                Dim results As New List(Of String)
                ' The box is brought into range when focus leaves it: 9 gives 5, 0 gives 1, 3
                ' stays, and non-numeric text gives 1.
                For Each typed In {"9", "0", "3", "x"}
                    Main.txtRecordsPerRequest.Text = typed
                    Main.ActiveControl = Main.txtRecordsPerRequest
                    Main.ActiveControl = Main.txtCurrentRecord
                    results.Add(Main.txtRecordsPerRequest.Text)
                Next
                Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                Assert.Equal({"5", "1", "3", "1"}, results)
            End Sub)
    End Sub

    ''' <summary>
    ''' _pan holds the last transaction's PAN, and _stans the last six characters of each
    ''' transaction's Uid, in order.
    ''' </summary>
    Private _pan As String
    Private ReadOnly _stans As New List(Of String)

    ' Sales of the amounts (and a cancel of the last one), then the tran file fetched 5 records a
    ' request from record 0 until the journal's end; returns these transactions' records.
    Private Function TransactAndFetch(amounts As String(), cancel As Boolean) As List(Of String)
        Main.MyTabControl.SelectedIndex = 8
        Main.btnClearTRANListView.PerformClick()
        Main.MyTabControl.SelectedIndex = 0
        Dim keys As New List(Of String)
        ' The last amount is repeated once when a cancel is asked for.
        For Each amount In amounts.Concat(If(cancel, {amounts.Last()}, {}))
            Main.txtAmount.Text = amount
            ' Only on that extra pass does the key count equal the amounts' count. For {"7201"}
            ' with cancel: pass 1 has 0 keys and is Regular, pass 2 has 1 key and is Cancel.
            If keys.Count = amounts.Length Then Main.comboBox_Mti_Language.SelectedValue = CEnums.Mti.Cancel
            RunFunction(CEnums.Functions.PerformingTransaction)
            _pan = UtilsLib.UtilsL.GetStringBetweenTwoStrings(Main.txtResponse.Text, "<Pan>", "<")
            _stans.Add(Right(UtilsLib.UtilsL.GetStringBetweenTwoStrings(Main.txtResponse.Text, "<Uid>", "<"), 6))
            ' The key is the amount padded to 12 digits followed by the STAN, so a record matches
            ' only when these sit side by side in its ASCII text.
            keys.Add(amount.PadLeft(12, "0"c) & _stans.Last())
        Next
        ' Index 0 puts the MTI list back to its first entry for later tests.
        Main.comboBox_Mti_Language.SelectedIndex = 0
        Main.cboFunctions.SelectedItem = CEnums.Functions.FetchTranFile
        Main.txtRecordsPerRequest.Text = "5"
        Dim records As New List(Of String)
        Dim current = 0
        ' Asks 5 records a request from record 0, stepping by 5 until the answer's
        ' TotalNumberOfRecords: a total of 12 asks at 0, 5 and 10. The loop runs at least once.
        Do
            Main.txtCurrentRecord.Text = current.ToString()
            Main.ButtonGo1.PerformClick()
            records.AddRange(Main.listBoxBase64.Items.Cast(Of String))
            current += 5
        Loop While current < CInt(UtilsLib.UtilsL.GetStringBetweenTwoStrings(Main.txtResponse.Text, "<TotalNumberOfRecords>", "<"))
        Main.txtCurrentRecord.Text = "0"
        Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
        ' Each key maps to the first record whose text contains it; First throws when none does,
        ' which fails the test.
        Return keys.Select(Function(k) records.First(Function(r) Ascii(r).Contains(k))).ToList()
    End Function

    ' The grid's rows by field number: name and value.
    Private Function Grid() As Dictionary(Of Integer, String())
        ' ToDictionary throws if two rows carry the same field number.
        Return Main.DataGridView1.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CInt(r.Cells("No").Value),
            Function(r) {CStr(r.Cells("Name").Value), CStr(r.Cells("Value").Value)})
    End Function

    ' Enters the row of the field (its first cell: Mono's grid fails to paint once scrolled
    ' sideways and emptied) and returns the interpretation's lines.
    Private Function Interpret(no As Integer) As String()
        Dim row = Main.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("No").Value) = no)
        ' Setting the current cell enters the row, which fills the interpretation list read on the
        ' next line.
        Main.DataGridView1.CurrentCell = row.Cells(0)
        Return Main.listBoxInterpretation.Items.Cast(Of String).ToArray()
    End Function

    Private Function Hex(text As String) As String
        ' Each ASCII byte becomes two upper-case hex digits: "12" gives "3132".
        Return String.Concat(Encoding.ASCII.GetBytes(text).Select(Function(x) x.ToString("X2")))
    End Function

    Private Function Ascii(base64 As String) As String
        ' Decodes the Base64 record to ASCII so the amount and STAN key can be searched.
        Return Encoding.ASCII.GetString(Convert.FromBase64String(base64))
    End Function
End Class
