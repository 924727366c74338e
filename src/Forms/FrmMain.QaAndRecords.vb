' Handles the main form's events for the QA test list, the Catseye J-code and entry-mode options,
' the request and response XML previews, and a viewer for base64 ISO 8583 records. Test rows in
' lsvTest are read, renamed and deleted through _pQaFile, keyed by the first cell's value, while
' the second cell holds the editable description. Request text changes feed preview files built by
' PrepareWebBrowserFile, and response boxes are reset by writing "x" and then an empty string so
' their TextChanged handlers always run again. Pasted base64 records are turned into hex, parsed
' by Iso8583.BeforeParse into DataGridView1, and some fields are expanded into
' listBoxInterpretation, with the text kept in _parsing for the clipboard.
Imports SmartRetailTester.Classes
Imports System.Text
Imports EvtetecISO.Iso8583
Imports System.IO

Namespace Forms
Partial Public Class FrmMain
    Inherits Form

#Region "QA"

    ''' <summary>
    ''' Deletes selected tests by their first-cell key through _pQaFile, where a result of 0 means
    ''' success. A failure is reported and the loop moves on to the next selected row, but the first
    ''' success clears the three request boxes and leaves the method.
    ''' </summary>
    Private Sub DeleteQa()
        If (lsvTest.SelectedRows.Count > 0) Then

            For Each row As DataGridViewRow In lsvTest.SelectedRows
                Dim result As Integer = _pQaFile.DeleteRequestXML(row.Cells.Item(0).Value.ToString)
                If result = 0 Then
                    ShowErrorHandler("Test " + row.Cells.Item(0).Value.ToString + " deleted")
                    txtQARequest.Text = String.Empty
                    txtRequestXML.Text = String.Empty
                    txtSimpleRequest.Text = String.Empty
                    ' Returning here leaves any later selected rows untouched.
                    Return
                Else
                    ShowErrorHandler("Test " + row.Cells.Item(0).Value.ToString + " not deleted")
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rename path that a committed edit of the description column reaches through
    ''' lsvTest_CellValueChanged.
    ''' </summary>
    Private Sub btnQaEdit_Click(sender As Object, e As EventArgs) Handles btnQaEdit.Click

        RenameQa()
    End Sub

    ''' <summary>
    ''' Replaces two known connection messages with a hint for the user. The condition matches
    ''' either the exact empty-response text or any text containing "10053". Setting Text inside its
    ''' own TextChanged raises this handler once more, but the new text matches neither condition,
    ''' so it stops there. lblQaError then mirrors whatever text remains.
    ''' </summary>
    Private Sub lblErrorHandler_TextChanged(sender As Object, e As EventArgs) Handles lblErrorHandler.TextChanged

        If lblErrorHandler.Text = "Pinpad returned empty response" Or lblErrorHandler.Text.Contains("10053") Then
            lblErrorHandler.Text = "Pinpad not connected or does not return response. Try to hit ""Yellow"" + ""#"" buttons on terminal and then ""Go"" again."
            panelConnectedError.Visible = _onLoad
        End If
        lblQaError.Text = lblErrorHandler.Text
    End Sub

    ''' <summary>
    ''' A right-click selects only the row under the cursor and opens ContextMenuStrip1 there, as
    ''' long as that row's key cell holds a value. A double-click ends any cell edit.
    ''' </summary>
    Private Sub Lsv_MouseDown(sender As Object, e As MouseEventArgs) Handles lsvTest.MouseDown
        If e.Button = MouseButtons.Right Then

            ' HitTest gives RowIndex -1 over headers or empty space, which the check below filters
            ' out.
            Dim HTI As DataGridView.HitTestInfo = lsvTest.HitTest(e.X, e.Y)
            lsvTest.ClearSelection()

            If HTI.RowIndex > -1 Then

                'this is the subitem at the mouse coordinates
                If Not lsvTest.Rows(HTI.RowIndex).Cells(0).Value Is Nothing Then

                    lsvTest.Rows(HTI.RowIndex).Selected = True
                    ' e.Location is relative to the grid, so it is converted to screen
                    ' coordinates, which ContextMenuStrip.Show expects here.
                    Dim m = lsvTest.PointToScreen(e.Location)
                    ContextMenuStrip1.Show(m)
                End If
            End If
        End If
        If (e.Clicks = 2) Then
            ' Needs a current row and a current cell; the current cell is assigned to itself
            ' before editing ends.
            Dim dgvCell As DataGridViewCell = lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(lsvTest.CurrentCell.ColumnIndex)

            lsvTest.CurrentCell = dgvCell

            ' Casting -1 to the flags enum sets every bit, so all error contexts are passed
            ' together.
            lsvTest.EndEdit(CType(-1, DataGridViewDataErrorContexts)) 'Exit edit mode
        End If
    End Sub

    ''' <summary>
    ''' Loads the request XML of each selected row by its key. Each non-empty request overwrites the
    ''' boxes, so the last one read stays shown. The Go, Delete, Edit and Edit Request buttons all
    ''' share one enabled state: on when any row is selected.
    ''' </summary>
    Private Sub lsvTest_SelectionChanged(sender As Object, e As EventArgs) Handles lsvTest.SelectionChanged
        If lsvTest.SelectedRows.Count > 0 Then
            txtResponse.Text = String.Empty
            txtQAResponse.Text = String.Empty
            For index01 As Integer = 0 To lsvTest.SelectedRows.Count - 1
                If lsvTest.SelectedRows.Item(0).Index < lsvTest.Rows.Count Then
                    Dim request As String = _pQaFile.GetTestRequestXML(lsvTest.SelectedRows.Item(index01).Cells.Item(0).Value.ToString)
                    If request <> String.Empty Then
                        txtQARequest.Text = request
                        WebBrowser3.Url = PrepareWebBrowserFile(_filenameRequestQaXml, txtQARequest.Text)
                        ' Writing "x" and then an empty string makes TextChanged fire even if the
                        ' box was already empty, so txtQAResponse_TextChanged hides the response
                        ' preview for the new request.
                        txtQAResponse.Text = "x"
                        txtQAResponse.Text = String.Empty
                        ' Only when a tab after the first is active is the request also copied to
                        ' the main request box. Its HTML panel is then shown unless ASCII mode is
                        ' checked.
                        If (MyTabControl.SelectedIndex > 0) Then
                            txtRequestXML.Text = request
                            WebBrowser1.Url = PrepareWebBrowserFile(_filenameRequestXml, txtRequestXML.Text)
                            PanelWebBrowser1.Visible = Not CheckBoxRequestAsciiMode.Checked
                        End If

                    End If
                End If
            Next
            ButtonGo9.Enabled = True
        Else
            ButtonGo9.Enabled = False
        End If
        btnDelete.Enabled = ButtonGo9.Enabled
        btnQaEdit.Enabled = ButtonGo9.Enabled
        ButtonEditRequest.Enabled = ButtonGo9.Enabled
    End Sub

    ''' <summary>
    ''' Implements click-to-rename. _rowindex remembers the last clicked row and _clicks counts
    ''' repeat clicks on it. Example: the first click on row 3 finds a different _rowindex, resets
    ''' the count and stores 3. A second click on row 3 makes _clicks 1 and starts editing the
    ''' description cell. A third click makes it 2, resets it to 0, commits the edit and renames.
    ''' </summary>
    Private Sub lsvTest_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles lsvTest.CellClick
        lsvTest.ClearSelection()

        If (e.RowIndex > -1) Then
            lsvTest.Rows(e.RowIndex).Selected = True
            If _rowindex = lsvTest.CurrentRow.Index Then

                _clicks += 1
                If _clicks = 1 Then
                    Dim dgvCell01 As DataGridViewCell = lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(1)
                    lsvTest.CurrentCell = dgvCell01
                    lsvTest.BeginEdit(True)
                End If

                If _clicks = 2 Then

                    _clicks = 0
                    lsvTest.EndEdit(DataGridViewDataErrorContexts.Commit)

                    Dim dgvCell As DataGridViewCell = lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(lsvTest.CurrentCell.ColumnIndex)
                    lsvTest.CurrentCell = dgvCell
                    ' Saves the new description under the row's key. The status is kept on the
                    ' form in Classes.Globals.Opener, LoadTest reloads the list, and 0 is reported
                    ' as success.
                    Classes.Globals.Opener.StatusRename = _pQaFile.RenameRequestXMLDescription(lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(0).Value.ToString, dgvCell.Value.ToString())

                    Classes.Globals.Opener.LoadTest()
                    If Classes.Globals.Opener.StatusRename = 0 Then
                        Classes.Globals.Opener.lblErrorHandler.Text = "Rename Succeded"
                    Else
                        Classes.Globals.Opener.lblErrorHandler.Text = "Rename not Succeded"
                    End If

                End If

            Else
                _clicks = 0
                ' A click on another row restarts the count, and the row index is then stored
                ' again below.
                _rowindex = -1
            End If
            _rowindex = e.RowIndex
        End If

    End Sub

    ''' <summary>
    ''' On the description column, Tab starts editing instead of moving focus, and Enter commits and
    ''' renames like a third click. e.Handled stops the grid's default key handling.
    ''' </summary>
    Private Sub lsvTest_KeyDown(sender As Object, e As KeyEventArgs) Handles lsvTest.KeyDown

        If e.KeyCode = Keys.Tab And lsvTest.CurrentCell.ColumnIndex = 1 Then
            e.Handled = True

            Dim dgvCell As DataGridViewCell = lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(lsvTest.CurrentCell.ColumnIndex)
            lsvTest.CurrentCell = dgvCell

            lsvTest.BeginEdit(True)
        End If

        If e.KeyCode = Keys.Enter And lsvTest.CurrentCell.ColumnIndex = 1 Then
            e.Handled = True

            lsvTest.EndEdit(DataGridViewDataErrorContexts.Commit)

            Dim dgvCell As DataGridViewCell = lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(lsvTest.CurrentCell.ColumnIndex)
            lsvTest.CurrentCell = dgvCell
            ' Same rename and status path as in lsvTest_CellClick.
            Classes.Globals.Opener.StatusRename = _pQaFile.RenameRequestXMLDescription(lsvTest.Rows(lsvTest.CurrentRow.Index).Cells(0).Value.ToString, dgvCell.Value.ToString())
            Classes.Globals.Opener.LoadTest()
            If Classes.Globals.Opener.StatusRename = 0 Then
                Classes.Globals.Opener.lblErrorHandler.Text = "Rename Succeded"
            Else
                Classes.Globals.Opener.lblErrorHandler.Text = "Rename not Succeded"
            End If
        End If
    End Sub

#End Region

#Region "Catseye"

#Region "JCodes"

    ''' <summary>
    ''' Get Token is enabled only when the function is PerformingTransaction and the item at index 1
    ''' is chosen. Otherwise the PAN box is cleared. Index 1 disables the "before" card option and
    ''' index 3 disables the "after" one. Only index 3 enables the continue-J2 controls. Disabled
    ''' Switch Send and Get Token boxes are unchecked, so they never stay checked unseen.
    ''' </summary>
    Private Sub lstJCodes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstJCodes.SelectedIndexChanged

        If cboFunctions.SelectedItem <> Classes.CEnums.Functions.PerformingTransaction Then
            textBoxPanCardNumber.Text = ""
            CheckBoxGetToken.Enabled = False
        Else
            CheckBoxGetToken.Enabled = (lstJCodes.SelectedIndex = 1)
        End If

        chkAllowCardInsideBefore.Enabled = (lstJCodes.SelectedIndex <> 1) ' after J5
        chkAllowCardInsideAfter.Enabled = (lstJCodes.SelectedIndex <> 3) ' after J7
        ComboBoxContinueJ2.Enabled = (lstJCodes.SelectedIndex = 3)
        CheckBoxSwitchSend.Enabled = ComboBoxContinueJ2.Enabled
        LabelContinueJ2.Enabled = ComboBoxContinueJ2.Enabled

        If lstJCodes.SelectedIndex <> 3 Then CheckBoxSwitchSend.Checked = False

        If CheckBoxGetToken.Enabled = False Then CheckBoxGetToken.Checked = False

    End Sub

#End Region

#Region "Pan Entry Mode"

    Private Sub cmbPanEntryMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboBox_PanEntryMode_EntryMode.SelectedIndexChanged
        ' SelectedValue is cast to the entry-mode enum, and the result is kept in a field that
        ' other code can read.
        _cmbPanEntryModeEntryModeSelectedValue = CType(comboBox_PanEntryMode_EntryMode.SelectedValue, CEnums.Enu_PanEntryMode_EntryMode)
    End Sub
#End Region

#End Region

#Region "Request"
    Private Sub textBoxSaveRequestToTests_TextChanged(sender As Object, e As EventArgs) Handles textBoxSaveRequestToTests.TextChanged
        ' Saving needs both a name and request XML.
        buttonSaveRequestToTests.Enabled = Not (textBoxSaveRequestToTests.Text.Trim() = "" OrElse txtRequestXML.Text.Trim = "")
    End Sub

#End Region

    ''' <summary>
    ''' Writes each log item on its own line using its ToString text, then opens the saved file with
    ''' the shell's default program. The Using block closes and flushes the writer before the file
    ''' is opened.
    ''' </summary>
    Private Sub ButtonSaveLogToFile_Click(sender As Object, e As EventArgs) Handles ButtonSaveLogToFile.Click

        SaveFileDialog1.Filter = "Text Files (*.txt)|*.txt"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Using sw As StreamWriter = New StreamWriter(SaveFileDialog1.FileName)
                For Each item In lstLog.Items
                    sw.WriteLine(item)
                Next
            End Using
            If System.IO.File.Exists(SaveFileDialog1.FileName) Then
                System.Diagnostics.Process.Start(SaveFileDialog1.FileName)
            End If
        End If
    End Sub

    Private Sub lsvTest_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles lsvTest.CellValueChanged
        ' Only edits to the description column lead to a rename.
        If (e.ColumnIndex = 1) Then RenameQa()
    End Sub

    Private Sub ButtonEditRequest_Click(sender As Object, e As EventArgs) Handles ButtonEditRequest.Click
        ' Opens the QA XML file with the program the shell associates with it.
        System.Diagnostics.Process.Start(_pathQaXml)
    End Sub

    Private Sub CheckBoxRequestAsciiMode_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRequestAsciiMode.CheckedChanged
        ' ASCII mode hides the HTML preview panel, leaving the plain text box.
        PanelWebBrowser1.Visible = Not CheckBoxRequestAsciiMode.Checked
    End Sub

    ''' <summary>
    ''' ResponseReady with no argument checks txtSimpleResponse. When that holds a full response,
    ''' the QA request preview is rebuilt and the QA response box is reset with the same "x" step.
    ''' </summary>
    Private Sub txtQARequest_TextChanged(sender As Object, e As EventArgs) Handles txtQARequest.TextChanged

        If (ResponseReady()) Then
            WebBrowser3.Url = PrepareWebBrowserFile(_filenameRequestQaXml, txtQARequest.Text)
            txtQAResponse.Text = "x"
            txtQAResponse.Text = ""
        End If
    End Sub

    Private Sub txtQAResponse_TextChanged(sender As Object, e As EventArgs) Handles txtQAResponse.TextChanged
        ' The QA response preview is shown only once the text holds a closing response tag.
        If (ResponseReady(txtQAResponse)) Then
            WebBrowser4.Visible = True
            WebBrowser4.Url = PrepareWebBrowserFile(_filenameResponseQaXml, txtQAResponse.Text)
        Else
            WebBrowser4.Visible = False
        End If

    End Sub

    Private Sub txtSimpleRequest_TextChanged(sender As Object, e As EventArgs) Handles txtSimpleRequest.TextChanged
        ' The preview is built only once "</Request>" appears after position 0. It also shows
        ' ButtonGo1 and clears the simple response so its preview hides.
        If txtSimpleRequest.Text.IndexOf("</Request>", StringComparison.Ordinal) > 0 Then
            Dim uri = PrepareWebBrowserFile(_filenameRequestSimpleXml, txtSimpleRequest.Text)
            WebBrowser5.Url = uri

            ButtonGo1.Visible = True

            txtSimpleResponse.Text = "x"
            txtSimpleResponse.Text = ""
        End If
    End Sub

    Private Sub txtSimpleResponse_TextChanged(sender As Object, e As EventArgs) Handles txtSimpleResponse.TextChanged
        ' Visibility and content both follow ResponseReady on txtSimpleResponse.
        WebBrowser6.Visible = ResponseReady()
        If WebBrowser6.Visible Then WebBrowser6.Url = PrepareWebBrowserFile(_filenameResponseSimpleXml, txtSimpleResponse.Text)
    End Sub

    Private Function ResponseReady(Optional box As TextBox = Nothing) As Boolean
        ' Either closing tag marks a complete response; the check is made on the box given, else
        ' on txtSimpleResponse.
        box = If(box, txtSimpleResponse)
        ' Either closing tag must appear after position 0. Example: "<Response>ok</Response>"
        ' finds the tag at 12 and returns True, while text with neither tag returns False. Or
        ' evaluates both searches.
        Return box.Text.IndexOf("</EMV_Output>", StringComparison.Ordinal) > 0 Or box.Text.IndexOf("</Response>", StringComparison.Ordinal) > 0
    End Function

    ''' <summary>
    ''' Worked values: "7" becomes "5", "0" or empty becomes "1", and "3" is left unchanged.
    ''' </summary>
    Private Sub txtRecordsPerRequest_Leave(sender As Object, e As EventArgs) Handles txtRecordsPerRequest.Leave

        Dim data As String = txtRecordsPerRequest.Text.Trim
        ' Both checks use the value read before either assignment, which keeps the count between 1
        ' and 5. Text that is no number counts as 0.
        If (Val(data) > 5) Then
            txtRecordsPerRequest.Text = "5"
        End If
        If (Val(data) < 1) Then
            txtRecordsPerRequest.Text = "1"
        End If

    End Sub

    ''' <summary>
    ''' One digit filter shared by nine numeric boxes; setting Handled drops the key. Backspace
    ''' always passes. Other control characters such as Ctrl+V pass too, and pasted text never goes
    ''' through KeyPress.
    ''' </summary>
    Private Sub txtEditDigit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAmount.KeyPress, txtSimpleAmount.KeyPress, txtStarsAmount.KeyPress, txtCurrentRecord.KeyPress, txtRecordsPerRequest.KeyPress, txtFileNumber.KeyPress, textBoxOrdinalRecord.KeyPress, TextBoxBlockSize.KeyPress, TextBoxMaximumLoopCounter.KeyPress

        'This event occur when enter characters into textBox.
        'Allowed only digit and control charater
        If e.KeyChar <> vbBack Then
            e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
        End If
    End Sub

    Private Sub txtID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtID.KeyPress
        ' Keys.D0 to Keys.D9 have the codes 48 to 57, which are the characters "0" to "9", and
        ' Keys.Back is 8, the backspace character. Unlike the shared filter, every other control
        ' character is rejected here.
        If Asc(e.KeyChar) = Keys.Back Then
        ElseIf Asc(e.KeyChar) < Keys.D0 Or Asc(e.KeyChar) > Keys.D9 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears both the stored base64 records and the parsed field grid.
    ''' </summary>
    Private Sub btnClearTRANListView_Click(sender As Object, e As EventArgs) Handles btnClearTRANListView.Click

        listBoxBase64.Items.Clear()
        DataGridView1.DataSource = Nothing

        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' Decodes the selected base64 record to bytes and then to uppercase hex, two digits per byte,
    ''' so byte 10 becomes "0A". That text goes to BeforeParse, and the returned fields are bound to
    ''' the grid. Any failure, such as a FormatException from bad base64 or a parser error, clears
    ''' the grid and shows the message.
    ''' </summary>
    Private Sub listBoxBase64_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listBoxBase64.SelectedIndexChanged

        If String.IsNullOrEmpty(listBoxBase64.Text) Then

            DataGridView1.DataSource = Nothing
            DataGridView1.Refresh()

        Else

            Try

                ' Decode the base64 string into binary data
                Dim binaryData As Byte() = Convert.FromBase64String(listBoxBase64.Text)

                ' Capacity is exactly two characters per byte.
                Dim sb As StringBuilder = New StringBuilder((binaryData.Length * 2))
                For i As Integer = 0 To binaryData.Length - 1
                    sb.AppendFormat("{0:X2}", binaryData(i))
                Next

                Dim ISOMessage As EvtetecISO.Iso8583 = New EvtetecISO.Iso8583

                Dim listofISOFields As List(Of EvtetecISO.IsoField)
                listofISOFields = ISOMessage.BeforeParse(sb.ToString())
                DataGridView1.DataSource = listofISOFields

                ' Styles the first three generated columns by position as number, name and value.
                ' Columns after index 2 keep their defaults.
                For columnIndex As Integer = 0 To DataGridView1.Columns.Count - 1
                    Select Case columnIndex
                        Case 0
                            DataGridView1.Columns(columnIndex).Resizable = DataGridViewTriState.False
                            DataGridView1.Columns(columnIndex).DefaultCellStyle.Font = FontCourierNew
                            DataGridView1.Columns(columnIndex).Width = 50
                            DataGridView1.Columns(columnIndex).HeaderText = "No."
                            DataGridView1.Columns(columnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case 1
                            DataGridView1.Columns(columnIndex).Resizable = DataGridViewTriState.False
                            DataGridView1.Columns(columnIndex).Width = 160
                            DataGridView1.Columns(columnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            DataGridView1.Columns(columnIndex).HeaderText = "Field Name"
                        Case 2
                            DataGridView1.Columns(columnIndex).Width = 500
                            DataGridView1.Columns(columnIndex).DefaultCellStyle.Font = FontCourierNew
                            DataGridView1.Columns(columnIndex).HeaderText = "Field Value"
                    End Select
                Next

            Catch ex As Exception
                ' There was a problem parsing the base64 data into the ISO field DataGrid
                DataGridView1.DataSource = Nothing
                MessageBox.Show(ex.Message + Environment.NewLine + "There was a problem loading the record into the DataGrid." + Environment.NewLine + "Ensure that the record is a valid ISO8583.")
            End Try

        End If
    End Sub

    Private Sub DataGridView1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' Row 0 is skipped. Value cells are tinted for exactly the field numbers that
        ' DataGridView1_CellEnter can expand, so both lists must change together.
        If e.RowIndex >= 1 AndAlso e.ColumnIndex = 2 Then
            Select Case UtilsLib.UtilsL.NumberString(DataGridView1("No", e.RowIndex).Value)
                Case 1, 37, 38, 39, 59, 60, 61, 90, 104, 111, 113, 118, 121, 122, 123, 126
                    e.CellStyle.BackColor = Color.Aqua
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Entering a cell chooses an interpreter by the field number in the "No" column and shows its
    ''' output line by line. _parsing is reset first, so fields with no interpreter leave the panel
    ''' disabled and give the copy button nothing to copy.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter

        If e.RowIndex > -1 Then


            listBoxInterpretation.Items.Clear()
            panelAdditionalInformationBottom.Enabled = False

            Dim numberString As Integer = UtilsLib.UtilsL.NumberString(DataGridView1("No", e.RowIndex).Value)
            Dim databuffer As String = (DataGridView1("Value", e.RowIndex).Value.ToString)

            _parsing = ""

            If numberString = 1 Then
                ' Field 1 goes to BitMap1, and fields 37 to 39 all share Base.
                Dim Field_BitMap As New Classes.BitMap1(databuffer)
                _parsing = Field_BitMap.Parsing
            End If

            If numberString = 37 Or numberString = 38 Or numberString = 39 Then
                Dim Field_Base As New Classes.Base(databuffer)
                _parsing = Field_Base.Parsing
            End If

            If numberString = 59 Then
                Dim Field_MessageSpecs As MessageSpecs = New MessageSpecs(databuffer)
                _parsing = Field_MessageSpecs.Parsing
            End If

            If numberString = 60 Then
                Dim Field_AshReason_Base As AshReason
                Field_AshReason_Base = New AshReason(databuffer)
                _parsing = Field_AshReason_Base.Parsing
            End If

            If numberString = 61 Then
                Dim Field_PosData_Base As PosData
                Field_PosData_Base = New PosData(databuffer)
                _parsing = Field_PosData_Base.Parsing
            End If

            If numberString = 90 Then
                Dim Field_OriginalData_Base As OriginalData
                Field_OriginalData_Base = New OriginalData(databuffer)
                _parsing = Field_OriginalData_Base.Parsing
            End If

            If numberString = 104 Then
                ' Fields 104, 111, 113, 118 and 121 to 126 are hex-encoded text, which is decoded
                ' with smart line breaks.
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If numberString = 111 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If numberString = 113 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If numberString = 118 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If numberString = 121 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If
            If numberString = 122 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If
            If numberString = 123 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If numberString = 126 Then
                _parsing = ConvertHex2Ascii(databuffer, True)
            End If

            If _parsing <> "" Then
                ' CRLF is turned into LF before splitting, so no listed line keeps a trailing
                ' carriage return.
                Dim arrLines As String() = _parsing.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
                For Each line In arrLines
                    listBoxInterpretation.Items.Add(line)
                Next
                panelAdditionalInformationBottom.Enabled = True
                listBoxInterpretation.Refresh()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns each pair of hex digits into one character. Example: "7B2261223A2262227D" gives
    ''' {"a":"b"}. Smart mode then puts braces on their own lines, breaks after "," between quoted
    ''' items, and puts a tab after ":" between quoted key and value. That gives "{", then
    ''' "a":&lt;tab&gt; "b", then "}". An exception, such as Substring failing on an odd-length
    ''' input, returns its message as the result.
    ''' </summary>
    Public Function ConvertHex2Ascii(hexString As String, smart As Boolean) As String

        Try

            Dim result As String = String.Empty
            For i = 0 To hexString.Length - 1 Step 2
                Dim strPart As String = hexString.Substring(i, 2)
                Dim ch As UInteger = Convert.ToUInt32(strPart, 16)
                ' Each value is at most FF, so every pair maps to a single character code from 0
                ' to 255.
                result += Convert.ToChar(ch)
            Next
            If smart Then
                result = result.Replace("{", vbLf + "{" + vbLf)
                result = result.Replace("}", vbLf + "}")
                result = result.Replace(""",""", """," + vbLf + """")
                result = result.Replace(""":""", """:" + vbTab + " """)
                ' Undoes the tab for the expirationDate key, keeping that pair on one unspaced
                ' line.
                result = result.Replace("""expirationDate"":" + vbTab + " """, """expirationDate"":""")
            End If

            ConvertHex2Ascii = result

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Sub buttonCopyToClipboard_Click(sender As Object, e As EventArgs) Handles buttonCopyToClipboard.Click

        ' Copies the last interpreted field text, if there is any.
        If Not String.IsNullOrEmpty(_parsing) Then Clipboard.SetText(_parsing)

    End Sub

    Private Sub CheckBoxEndlessCycle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEndlessCycle.CheckedChanged

        ' Checking the box enables a loop count that starts at 10. Unchecking disables it and
        ' shows "Till" instead of a number.
        TextBoxMaximumLoopCounter.Enabled = CheckBoxEndlessCycle.Checked
        If Not CheckBoxEndlessCycle.Checked Then TextBoxMaximumLoopCounter.Text = "Till" Else TextBoxMaximumLoopCounter.Text = "10"

    End Sub

    Private Sub TextBoxMaximumLoopCounter_Enter(sender As Object, e As EventArgs) Handles TextBoxMaximumLoopCounter.Enter
        ' Replaces the "Till" placeholder with a number before the user types, since the shared
        ' digit filter only accepts digits.
        If (TextBoxMaximumLoopCounter.Text = "Till") Then
            TextBoxMaximumLoopCounter.Text = "10"
        End If
    End Sub

    Private Sub MyTabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyTabControl.SelectedIndexChanged
        ' Tab 6 holds the two receipts and tab 7 the deposit report. Each box is set right-to-left
        ' when GlobalFunction.IsHebrew finds Hebrew in it, and the property is written only when
        ' it must change.
        If MyTabControl.SelectedIndex = 6 Then
            If GlobalFunction.IsHebrew(txtMerchantReceipt.Text) Then
                If txtMerchantReceipt.RightToLeft <> RightToLeft.Yes Then
                    txtMerchantReceipt.RightToLeft = RightToLeft.Yes
                End If
            Else
                If txtMerchantReceipt.RightToLeft = RightToLeft.Yes Then
                    txtMerchantReceipt.RightToLeft = RightToLeft.No
                End If
            End If
            If GlobalFunction.IsHebrew(txtCustomerReceipt.Text) Then
                If txtCustomerReceipt.RightToLeft <> RightToLeft.Yes Then
                    txtCustomerReceipt.RightToLeft = RightToLeft.Yes
                End If
            Else
                If txtCustomerReceipt.RightToLeft = RightToLeft.Yes Then
                    txtCustomerReceipt.RightToLeft = RightToLeft.No
                End If
            End If
        End If

        If MyTabControl.SelectedIndex = 7 Then
            If GlobalFunction.IsHebrew(txtdepositReport.Text) Then
                If txtdepositReport.RightToLeft <> RightToLeft.Yes Then
                    txtdepositReport.RightToLeft = RightToLeft.Yes
                End If
            Else
                If txtdepositReport.RightToLeft = RightToLeft.Yes Then
                    txtdepositReport.RightToLeft = RightToLeft.No
                End If
            End If
        End If
    End Sub

    Private Sub txtFetchFileFullPath_TextChanged(sender As Object, e As EventArgs) Handles txtFetchFileFullPath.TextChanged
        ' The delete button is enabled only while the path box holds non-blank text.
        btnDeleteFetchedFile.Enabled = Not txtFetchFileFullPath.Text.Trim() = ""
    End Sub

    Private Sub ButtonAddTranFromClipboard_Click(sender As Object, e As EventArgs) Handles ButtonAddTranFromClipboard.Click

        ' Only clipboard text longer than 16 characters is added. It is not checked as base64
        ' until it is selected.
        Dim clipboardText = Clipboard.GetText
        If Not String.IsNullOrEmpty(clipboardText) And clipboardText.Length > 16 Then
            listBoxBase64.Items.Add(clipboardText)
        End If

    End Sub

    Private Sub TextBoxBlockSize_Leave(sender As Object, e As EventArgs) Handles TextBoxBlockSize.Leave
        ' Text shorter than two characters, whether empty or a single digit, becomes "1024", and
        ' values above 7777 are capped. Examples: "5" becomes "1024", "9000" becomes "7777", and
        ' "2048" stays.
        If TextBoxBlockSize.Text.Length < 2 Then
            TextBoxBlockSize.Text = "1024"
        End If
        If Convert.ToInt32(TextBoxBlockSize.Text) > 7777 Then
            TextBoxBlockSize.Text = "7777"
        End If
    End Sub

    Private Sub lstCreditTerms_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCreditTerms.SelectedIndexChanged

        ' Installments are available only for credit-term indexes above 2. The group's Tag is "1"
        ' when it is enabled and empty when it is not.
        grpInstallments.Enabled = lstCreditTerms.SelectedIndex > 2
        If grpInstallments.Enabled Then
            grpInstallments.Tag = "1"
        Else
            grpInstallments.Tag = ""
        End If
    End Sub

End Class
End Namespace
