Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>The QA Tests tab: saving a request as a test, running, renaming, deleting and editing tests.</summary>
Public Class QaTests
    ''' <summary>
    ''' Every helper in this class reads or rewrites this one file under the shared Folder, so the
    ''' tests share it, and WithTests deletes it when each test ends.
    ''' </summary>
    Private Shared ReadOnly QaPath As String = Path.Combine(Folder, "Qa.XML")

    ''' <summary>Runs body on the QA tab with Qa.XML holding sale tests of these descriptions
    ''' (IDs 000001.., amounts 101, 202, ..); afterwards an empty Qa.XML and the Main tab.</summary>
    Private Shared Sub WithTests(descriptions As String(), body As Action)
        Run(Sub()
                ' Each test gets ID i+1, padded to six digits with spaces around it (so readers
                ' must Trim), and amount (i+1)*101. For example, the third description gets ID
                ' 000003 and amount 303, which the run test expects.
                Dim tests = String.Concat(descriptions.Select(Function(d, i) $"<Test><ID> {i + 1:000000} </ID> <Description>{d}</Description><Request><Command>1</Command><TermNo>001</TermNo><TranType>1</TranType><Amount>{(i + 1) * 101}</Amount><Currency>376</Currency><CreditTerms>1</CreditTerms><Mti>100</Mti></Request></Test>"))
                ' NumberOfTests and LastID come from the count, and the app derives the next saved
                ' ID from LastID. With one description, LastID is 000001 and the save test expects
                ' 000002.
                File.WriteAllText(QaPath, $"<?xml version=""1.0"" encoding=""utf-8""?><SmartRetailTesterQA><NumberOfTests>{descriptions.Length}</NumberOfTests><LastID>{descriptions.Length:000000}</LastID><FileVersion>4.3.1.0</FileVersion>{tests}</SmartRetailTesterQA>")
                Main.MyTabControl.SelectedIndex = 9
                ' LoadTest reads the file that was just written, so it has to come after
                ' WriteAllText.
                Main.LoadTest()
                Try
                    body()
                Finally
                    ' A rename dialog still open after a failing body is disposed here so it
                    ' cannot carry over into the next test.
                    If Classes.Globals.renameForm IsNot Nothing Then Classes.Globals.renameForm.Dispose()
                    File.Delete(QaPath)
                    ' Reloading after the delete resets the grid before the test switches back to
                    ' tab 0.
                    Main.LoadTest()
                    Main.MyTabControl.SelectedIndex = 0
                End Try
            End Sub)
    End Sub

    Private Shared Function FileTests() As Dictionary(Of String, String)
        ' Keys are the trimmed IDs and values are the raw descriptions. ToDictionary throws if the
        ' file holds the same ID twice.
        Return XDocument.Load(QaPath).Root.Elements("Test").ToDictionary(Function(t) t.Element("ID").Value.Trim(), Function(t) t.Element("Description").Value)
    End Function

    Private Shared Function GridTests() As Dictionary(Of String, String)
        ' Column 0 holds the ID and column 1 the description. The grid ID has to equal the trimmed
        ' file ID so that one key finds the same test in both dictionaries.
        Return Main.lsvTest.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
    End Function

    Private Shared Sub SelectRows(ParamArray rows As Integer())
        ' Clearing first makes the selection exactly the listed rows, not an addition to what the
        ' last action selected.
        Main.lsvTest.ClearSelection()
        For Each i In rows
            Main.lsvTest.Rows(i).Selected = True
        Next
    End Sub

    Private Shared Sub RaiseOnGrid(name As String, e As EventArgs)
        ' This calls the protected DataGridView handler through reflection, so the grid's own
        ' processing and the form's event handlers run as they would for real input. GetMethod
        ' looks up the name alone, so name must not be an overloaded method.
        GetType(DataGridView).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.lsvTest, {e})
    End Sub

    ''' <summary>Right-clicks the row (which selects it and opens ContextMenuStrip1) and clicks the
    ''' item; Mono's ToolStripItem.PerformClick does not raise the menu's ItemClicked.</summary>
    Private Shared Sub ContextMenu(row As Integer, item As ToolStripItem)
        ' This takes the rectangle of column 1 (the description) of the row. The 5-pixel offset
        ' puts the mouse-down inside the cell, not on its border.
        Dim cell = Main.lsvTest.GetCellDisplayRectangle(1, row, False)
        RaiseOnGrid("OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 5, cell.Y + 5, 0))
        ' The menu must already be open at this point, which shows the mouse-down handling of the
        ' form ran before the item is clicked.
        Assert.True(Main.ContextMenuStrip1.Visible)
        ' Raising OnItemClicked on the strip runs the form's ItemClicked handler with this item.
        ' That handler decides between Run and Rename.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.ContextMenuStrip1, {New ToolStripItemClickedEventArgs(item)})
        ' Closing the menu here keeps it from staying open into the steps that follow.
        Main.ContextMenuStrip1.Close()
    End Sub

    ''' <summary>The amounts of the responses logged while action runs.</summary>
    Private Shared Function AmountsSent(action As Action) As String()
        ' Only log items added after this count are scanned, so amounts from earlier runs in the
        ' same test are ignored.
        Dim before = Main.lstLog.Items.Count
        action()
        Dim logged = String.Join(vbLf, Main.lstLog.Items.Cast(Of Object)().Skip(before))
        Assert.Contains("<ResultCode>0</ResultCode>", Main.txtQAResponse.Text)
        ' Amounts come from every <Amount> in the new log lines and are sorted as strings, so the
        ' order of sending does not matter. For example, rows 0 and 1 give {"101", "202"}.
        Return Regex.Matches(logged, "<Amount>(\d+)</Amount>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).OrderBy(Function(a) a).ToArray()
    End Function

    <Fact>
    Public Sub SaveRequestAsTest_AppendsWithNextIdOrWantsAName()
        WithTests({"first"},
            Sub()
                ' The Main tab amount is kept here and put back after the click, so later tests
                ' see it unchanged.
                Dim amount = Main.txtAmount.Text
                Main.MyTabControl.SelectedIndex = 0
                Main.cboFunctions.SelectedItem = CEnums.Functions.PerformingTransaction
                Main.txtAmount.Text = "4321"
                ' Build XML only fills in the request. The unchanged count of "XML Response is"
                ' lines checked below shows that nothing was sent.
                Main.btnBuildXmlOnly.PerformClick()
                Main.MyTabControl.SelectedIndex = 9
                Main.textBoxSaveRequestToTests.Text = "sale 43.21 & <tip>"
                Dim responses = Main.lstLog.Items.Cast(Of Object)().Count(Function(x) x.ToString().Contains("XML Response is"))
                ' The dialog catcher is set up before the click, so the message box the save
                ' raises is closed and its text lands in msg.
                Dim msg = CloseNextDialog()
                Main.buttonSaveRequestToTests.PerformClick()
                Main.txtAmount.Text = amount

                Assert.Contains("sale 43.21 & <tip>", msg)
                Assert.Equal(responses, Main.lstLog.Items.Cast(Of Object)().Count(Function(x) x.ToString().Contains("XML Response is")))
                Dim root = XDocument.Load(QaPath).Root
                Dim saved = root.Elements("Test").Last()
                ' WithTests wrote LastID 000001, so the saved test takes the next ID.
                Assert.Equal("000002", saved.Element("ID").Value.Trim())
                ' The & and < in the name survive the XML round trip as escaped text and read back
                ' exactly.
                Assert.Equal("sale 43.21 & <tip>", saved.Element("Description").Value)
                Assert.Equal("4321", saved.Element("Request").Element("Amount").Value)
                Assert.Equal("000002", root.Element("LastID").Value)
                Assert.Equal("2", root.Element("NumberOfTests").Value)
                Assert.Equal({"first", "sale 43.21 & <tip>"}, GridTests().Values)
                Assert.True(Main.lsvTest.Rows(1).Selected)
                Assert.Equal(9, Main.MyTabControl.SelectedIndex)
                ' The name box is cleared after a save, and that is why the button reads as
                ' disabled just below.
                Assert.Equal("", Main.textBoxSaveRequestToTests.Text)

                ' Without a name the button is disabled; a person finds it enabled with an empty name only
                ' on a start whose Load runs no transaction (a COM port set in the INI): that state here.
                Assert.False(Main.buttonSaveRequestToTests.Enabled)
                ' Forcing Enabled lets PerformClick reach the handler's own empty-name check.
                Main.buttonSaveRequestToTests.Enabled = True
                ' Comparing the file text before and after shows that the rejected save writes
                ' nothing.
                Dim before = File.ReadAllText(QaPath)
                Main.buttonSaveRequestToTests.PerformClick()
                Assert.Equal("Cannot save test without name", Main.lblErrorHandler.Text)
                Assert.Equal(before, File.ReadAllText(QaPath))
            End Sub)
    End Sub

    <Fact>
    Public Sub RunSelectedTests_ByGoMenuAndDoubleClick_SendsEachAndShowsResponse()
        WithTests({"one", "two", "three"},
            Sub()
                ' Rows 0 and 1 carry amounts 101 and 202 from WithTests.
                SelectRows(0, 1)
                Assert.Equal({"101", "202"}, AmountsSent(Sub() Main.ButtonGo9.PerformClick()))
                ' Right-clicking row 2 selects it alone, so Run sends only 303.
                Assert.Equal({"303"}, AmountsSent(Sub() ContextMenu(2, Main.RunToolStripMenuItem)))
                SelectRows(1)
                ' Double-clicking runs only the selected row 1, whose amount is 202.
                Assert.Equal({"202"}, AmountsSent(Sub() RaiseOnGrid("OnDoubleClick", EventArgs.Empty)))

                ' The response view follows the QA box, whatever the Simple tab's box holds.
                Main.txtQAResponse.Text = ""
                Main.txtSimpleResponse.Text = ""
                ' Setting the QA box last, with the Simple box empty, shows that the browser view
                ' depends on the QA box alone.
                Main.txtQAResponse.Text = Main.txtResponse.Text
                Assert.True(Main.WebBrowser4.Visible)

                ' A test whose request was taken out of the file ends the run, and Go is put back.
                Dim doc = XDocument.Load(QaPath)
                ' The second test (ID 000002) keeps its grid row but loses its Request element.
                doc.Root.Elements("Test").ElementAt(1).Element("Request").Remove()
                doc.Save(QaPath)
                SelectRows(1)
                Main.ButtonGo9.PerformClick()
                ' The run stops at that row, and the check reads ButtonGo1's text.
                Assert.Equal("Go", Main.ButtonGo1.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub RenameTest_ByDialogMenuAndCellEdit()
        WithTests({"one", "two", "three"},
            Sub()
                ' After each rename, the file, the grid and the status label must all agree for
                ' that ID.
                Dim expect = Sub(id As String, text As String)
                                 Assert.Equal(text, FileTests()(id))
                                 Assert.Equal(text, GridTests()(id))
                                 Assert.Equal("Rename Succeded", Main.lblErrorHandler.Text)
                             End Sub
                ' renameForm must already be visible, so rename can only follow an action that
                ' opens it.
                Dim rename = Sub(text As String)
                                 Assert.True(Classes.Globals.renameForm.Visible)
                                 Classes.Globals.renameForm.txtRename.Text = text
                                 Classes.Globals.renameForm.btnRename.PerformClick()
                             End Sub

                SelectRows(0)
                ' The rename dialog opens with the selected row's description already filled in.
                Main.btnQaEdit.PerformClick()
                Assert.Equal("one", Classes.Globals.renameForm.txtRename.Text)
                rename("by dialog")
                expect("000001", "by dialog")

                ' The right-click selects row 1, so the dialog shows "two" and the rename goes to
                ' ID 000002.
                ContextMenu(1, Main.RenameToolStripMenuItem)
                Assert.Equal("two", Classes.Globals.renameForm.txtRename.Text)
                rename("by menu")
                expect("000002", "by menu")

                ' A click (which makes the cell current) selects the row, the next opens the description
                ' for editing, the third commits it.
                Main.lblErrorHandler.Text = ""
                For click = 1 To 3
                    Main.lsvTest.CurrentCell = Main.lsvTest.Rows(2).Cells(1)
                    ' Cell (1, 2) is the description of the third test, ID 000003.
                    RaiseOnGrid("OnCellClick", New DataGridViewCellEventArgs(1, 2))
                    ' On the second click the editing control exists, so its text is replaced
                    ' before the third click commits it.
                    If click = 2 Then Main.lsvTest.EditingControl.Text = "by cell"
                Next
                expect("000003", "by cell")
                ' None of the three rename paths changes the IDs or their order in the file.
                Assert.Equal({"000001", "000002", "000003"}, FileTests().Keys)
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteTest_RemovesItOrSaysNotDeleted()
        WithTests({"one", "two"},
            Sub()
                SelectRows(1)
                ' With row 1 selected, Delete removes ID 000002.
                Main.btnDelete.PerformClick()
                Assert.Equal("Test 000002 deleted", Main.lblErrorHandler.Text)
                Assert.Equal({"000001"}, FileTests().Keys)
                Assert.Equal({"000001"}, GridTests().Keys)
                ' NumberOfTests is rewritten to match what remains, here 1.
                Assert.Equal("1", XDocument.Load(QaPath).Root.Element("NumberOfTests").Value)

                ' The grid still lists a test that is gone from the file.
                Dim doc = XDocument.Load(QaPath)
                ' Removing every Test element leaves row 000001 in the grid with no match in the
                ' file.
                doc.Root.Elements("Test").Remove()
                doc.Save(QaPath)
                SelectRows(0)
                Main.btnDelete.PerformClick()
                Assert.Equal("Test 000001 not deleted", Main.lblErrorHandler.Text)
                ' Even though the delete reports failure, the grid reloads from the file and ends
                ' up empty.
                Assert.Empty(GridTests())
            End Sub)
    End Sub

    <Fact>
    Public Sub EditFile_StartsTheSystemHandler_NoneHereThrows()
        WithTests({"one"},
            Sub()
                SelectRows(0)
                ' Selecting a row is what enables this button.
                Assert.True(Main.ButtonEditRequest.Enabled)
                Dim before = File.ReadAllText(QaPath)
                ' Process.Start of Qa.XML, unguarded: with no program for the file it throws.
                Assert.IsType(Of Win32Exception)(Record.Exception(Sub() Main.ButtonEditRequest.PerformClick()))
                ' The failed start does not touch the file.
                Assert.Equal(before, File.ReadAllText(QaPath))
            End Sub)
    End Sub
End Class
