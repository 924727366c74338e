Imports System.Drawing

''' <summary>The Signature tab, the receipt printer and Hebrew receipts and reports.</summary>
Public Class SignaturePrintTests
    Private Shared ReadOnly Dir As String = Path.Combine(Folder, "SignaturePrintTests")

    Private Shared Function TotalPoints() As Integer
        Return CInt(Val(Main.LabelFinalNumberOfPoints.Text.Replace("Total Points No:", "")))
    End Function

    Private Shared Function Lines(box As Control) As String()
        Return box.Text.Split({vbCrLf, vbLf}, StringSplitOptions.None)
    End Function

    ' Runs the request XML as given through the Main tab's Run XML with the function selected.
    Private Shared Sub RunXml(code As CEnums.Functions, xml As String)
        Main.MyTabControl.SelectedIndex = 0
        Main.cboFunctions.SelectedItem = code
        Main.txtRequestXML.Text = xml
        Main.ButtonRunXml.PerformClick()
    End Sub

    <Fact>
    Public Sub SignatureFileIsDrawnCountedClearedAndAMissingFileChangesNothing()
        Run(Sub()
                Directory.CreateDirectory(Dir)
                Dim sig = Path.Combine(Dir, "Two.Sig")
                ' Two strokes, 5 points: a line at y 10 and one at y 60; the pen lifts between them.
                File.WriteAllText(sig, "10,10" & vbCrLf & "60,10" & vbCrLf & "110,10" & vbCrLf & vbCrLf & "10,60" & vbCrLf & "110,60" & vbCrLf)
                File.Delete(Path.ChangeExtension(sig, ".jpg"))
                Dim tab = Main.MyTabControl.SelectedIndex
                Main.MyTabControl.SelectedIndex = 5
                Dim before = TotalPoints()

                ' Browse: type the name in the open dialog and press its Open button.
                CloseNextDialog(DialogResult.OK, Sub(f)
                                                     f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "Signature.Sig").Text = sig
                                                     f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                                 End Sub)
                Main.btnBrowseSignatureFile2.PerformClick()
                Assert.Equal(sig, Main.txtSignatureFilename2.Text)
                Assert.True(File.Exists(Path.ChangeExtension(sig, ".jpg")))
                Dim shown = New Bitmap(Main.picSignature2.Image)
                Assert.Equal(New Size(120, 70), shown.Size)           ' points' extent plus a margin of 10
                Assert.True(shown.GetPixel(60, 10).R < 128)           ' first stroke
                Assert.True(shown.GetPixel(60, 60).R < 128)           ' second stroke
                Assert.True(shown.GetPixel(60, 35).R > 200)           ' no line where the pen was lifted
                Assert.Equal(before + 5, TotalPoints())

                Main.btnDisplaySignatureFile2.PerformClick()
                Assert.Equal(before + 10, TotalPoints())
                Dim picture = Main.picSignature2.Image

                ' A missing file and a file without points leave the picture and the total as they were.
                Dim empty = Path.Combine(Dir, "Empty.Sig")
                File.WriteAllText(empty, vbCrLf)
                For Each name In {Path.Combine(Dir, "Missing.Sig"), empty}
                    Main.txtSignatureFilename2.Text = name
                    Main.btnDisplaySignatureFile2.PerformClick()
                    Assert.Same(picture, Main.picSignature2.Image)
                    Assert.Equal(before + 10, TotalPoints())
                Next

                Main.btnClearSignatureDisplay2.PerformClick()
                Assert.Null(Main.picSignature2.Image)
                Main.txtSignatureFilename2.Text = ""
                Main.MyTabControl.SelectedIndex = tab
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintWritesTheEscPosPageToThePrinterSetting()
        Run(Sub()
                Directory.CreateDirectory(Dir)
                Dim printer = Path.Combine(Dir, "printer.out")
                File.Delete(printer)
                Dim tab = Main.MyTabControl.SelectedIndex
                Main.MyTabControl.SelectedIndex = 6
                WithIni("Printer", printer, Sub() Main.btnPrint.PerformClick())
                Main.MyTabControl.SelectedIndex = tab
                Dim expected As New List(Of Byte) From {&H1B, &H40, &H1C, &H70, 1, 0}   ' init, stored logo
                expected.AddRange({&H1B, &H45, 0, &HA})                                  ' blank line
                expected.AddRange({&H1B, &H61, 1, &H1B, &H21, 1, &H1B, &H45, 0, &HA})    ' the (one, empty) row: centred, small
                expected.AddRange({&H1B, &H61, 1, &H1B, &H45, 0})                        ' centred "Gnome"
                expected.AddRange(System.Text.Encoding.ASCII.GetBytes("Gnome" & vbLf))
                expected.AddRange({&H1D, &H56, 66, 0})                                   ' cut
                Assert.Equal(expected.ToArray(), File.ReadAllBytes(printer))
            End Sub)
    End Sub

    <Fact>
    Public Sub HebrewReceiptAndReportReadInOrderAndTurnTheirTabsRightToLeft()
        Run(Sub()
                Dim tab = Main.MyTabControl.SelectedIndex
                Dim func = Main.cboFunctions.SelectedItem
                ' The stand-in prints the request's credit terms as given (visual order) in a receipt line.
                RunXml(CEnums.Functions.PerformingTransaction,
                       "<Request><Command>1</Command><Amount>100</Amount><TranType>01</TranType><CreditTerms>םימולשת 3</CreditTerms></Request>")
                For Each box In {Main.txtCustomerReceipt, Main.txtMerchantReceipt}
                    Assert.Contains("3 תשלומים Tran type 01 Credit terms", Lines(box))
                    Assert.Contains("Amount 1.00 (376)", Lines(box))             ' a Latin line stays as it is
                Next
                Main.MyTabControl.SelectedIndex = 6
                Assert.Equal(RightToLeft.Yes, Main.txtCustomerReceipt.RightToLeft)
                Assert.Equal(RightToLeft.Yes, Main.txtMerchantReceipt.RightToLeft)

                RunXml(CEnums.Functions.DepositReport, "<Request><Command>14</Command><SessionNumber>ןושאר</SessionNumber><Date>0101</Date></Request>")
                Assert.Equal({"DEPOSIT REPORT", "ראשון Session", "Date 0101"}, Lines(Main.txtdepositReport).Take(3))
                Main.MyTabControl.SelectedIndex = 7
                Assert.Equal(RightToLeft.Yes, Main.txtdepositReport.RightToLeft)

                ' Latin text turns them back.
                RunXml(CEnums.Functions.PerformingTransaction, "<Request><Command>1</Command><Amount>100</Amount><TranType>01</TranType></Request>")
                Main.MyTabControl.SelectedIndex = 6
                Assert.Equal(RightToLeft.No, Main.txtCustomerReceipt.RightToLeft)
                Assert.Equal(RightToLeft.No, Main.txtMerchantReceipt.RightToLeft)
                RunXml(CEnums.Functions.DepositReport, "<Request><Command>14</Command><SessionNumber>7</SessionNumber><Date>0101</Date></Request>")
                Main.MyTabControl.SelectedIndex = 7
                Assert.Equal(RightToLeft.No, Main.txtdepositReport.RightToLeft)

                Main.MyTabControl.SelectedIndex = 0
                Main.cboFunctions.SelectedItem = func
                Main.MyTabControl.SelectedIndex = tab
            End Sub)
    End Sub

    ' Visual order back to reading order: brackets mirror, numbers and dates keep . , : / - inside,
    ' a sign before a number stays outside it, two numbers apart keep their own order.
    <Theory>
    <InlineData("(12/05) ךיראת", "תאריך (12/05)")>
    <InlineData("10.00- :םוכס", "סכום: -10.00")>
    <InlineData("34 12 :םירפסמ", "מספרים: 12 34")>
    Public Sub HebrewReverseRules(visual As String, reading As String)
        Assert.Equal(reading, GlobalFunction.HebrewReverse(visual))
    End Sub
End Class
