' Stand-in for the pin pad device: answers each request in memory, for the life of the process.
Imports System.Globalization
Imports System.Text

Namespace EvtetecPayment
    ''' <summary>
    ''' A plain in-memory pin pad. It answers by the request's Command number with a Response
    ''' holding Command, RequestId, TerminalId, TermNo, ResultCode and the command's fields.
    ''' Result codes: 0 ok, 10010 unknown command, 10020 transaction not in the journal.
    ''' </summary>
    Friend Class PinPadStandIn
        Private Const UnknownCommand As Integer = 10010
        Private Const NotInJournal As Integer = 10020
        Private Const Steps As Integer = 4

        Private Class Entry
            Public Uid, Mti, TranType, CreditTerms, ParameterJ, Currency, Pan, PanEntryMode, XField As String
            Public AuthManpikNo, AuthSolekNo, AuthCodeManpik As String
            Public Amount As Long
            Public Stan As Integer
            Public Time As DateTime
            Public Original As Entry
            Public Cancelled, Transmitted As Boolean
        End Class

        Private Shared ReadOnly _journal As New List(Of Entry)
        Private Shared ReadOnly _log As New StringBuilder()
        Private Shared ReadOnly _config As New Dictionary(Of String, String)
        Private Shared _stan As Integer

        ' Configuration: request element name -> answer element name (as Command13Response reads).
        Private Shared ReadOnly ConfigNames As String(,) = {
            {"ShvaTime", "ShvaTime"}, {"EnableIdleSwipe", "EnableIdleSwipe"}, {"IdleSwipeAddress", "IdleSwipeAddress"},
            {"EnableSmartSwipe", "EnableSmartSwipe"}, {"BlockDoubleTrans", "BlockDoubleTrans"},
            {"AccessControl", "AccessControl"}, {"PinpadLock", "PinpadLock"}, {"CardInside", "CardInside"},
            {"BlockAutoSwitchBatchDelete", "BlockAutoSwitchBatchDelete"}, {"MustTranSteps", "MustTransSteps"},
            {"EnableFullPAN", "EnableFullPan"}, {"EnableTranSteps", "EnableTransSteps"},
            {"TranStepsAddress", "TransStepsAddress"}}

        Friend Shared Function Answer(request As XElement) As String
            Dim command As String = V(request, "Command")
            Dim res As New XElement("Response",
                New XElement("Command", command),
                New XElement("RequestId", V(request, "RequestId")),
                New XElement("TerminalId", If(V(request, "TerminalId") <> "", V(request, "TerminalId"),
                    UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, ""))),
                New XElement("TermNo", V(request, "TermNo")),
                New XElement("ResultCode", 0))
            Dim code As Integer
            Select Case command
                Case "1" : code = Transaction(request, res)
                Case "2" : code = CommunicationTest(request, res)
                Case "3" : res.Add(New XElement("SubCommand", V(request, "SubCommand")),
                                   New XElement("Address", V(request, "Address")),
                                   New XElement("Result", "OK"))
                Case "4" : code = Query(request, res)
                Case "5" : res.Add(New XElement("Track2", CardTrack2()), New XElement("Pan", CardPan()))
                Case "6", "7", "8", "10", "12" : Totals(command = "8", res)
                Case "9" : TranFile(request, res)
                Case "11" : RetrieveFile(request, res)
                Case "13" : Configuration(request, res)
                Case "14" : DepositReport(request, res)
                Case Else : code = UnknownCommand
            End Select
            res.Element("ResultCode").Value = code.ToString()
            _log.AppendLine($"{Now:yyyy-MM-dd HH:mm:ss} Command {command} RequestId {V(request, "RequestId")} ResultCode {code}")
            Return EvtetecPayment.Request.ToText(res)
        End Function

        Private Shared Function V(e As XElement, name As String) As String
            Dim x As XElement = e.Element(name)
            Return If(x Is Nothing, "", x.Value.Trim())
        End Function

        Private Shared Function CardTrack2() As String
            Return UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.StandInTrack2, "4580000000000001=30121010000000000000")
        End Function

        Private Shared Function CardPan() As String
            Return CardTrack2().Split("="c)(0)
        End Function

        Private Shared Function IsCancel(mti As String) As Boolean
            Return mti = "400" OrElse mti = "420"
        End Function

        ' Command 1: a sale, or a cancel (Mti 400) of the journal entry named by OriginalUid.
        Private Shared Function Transaction(req As XElement, res As XElement) As Integer
            Dim del As Func(Of Integer, Boolean, Object) = myDelegatesNew.stepProperty
            If del IsNot Nothing Then
                For i As Integer = 1 To Steps
                    del(i, False)
                Next
            End If
            Dim e As New Entry With {.Mti = If(V(req, "Mti") = "", "100", V(req, "Mti")), .TranType = V(req, "TranType"),
                .CreditTerms = V(req, "CreditTerms"), .ParameterJ = V(req, "ParameterJ"), .XField = V(req, "XField")}
            If IsCancel(e.Mti) Then
                Dim orig As Entry = _journal.FirstOrDefault(Function(x) x.Uid = V(req, "OriginalUid") AndAlso Not IsCancel(x.Mti) AndAlso Not x.Cancelled)
                If orig Is Nothing Then Return NotInJournal
                orig.Cancelled = True
                e.Original = orig
                e.Amount = orig.Amount : e.Currency = orig.Currency : e.Pan = orig.Pan : e.PanEntryMode = orig.PanEntryMode
            Else
                Long.TryParse(V(req, "Amount"), e.Amount)
                e.Currency = If(V(req, "Currency") = "", "376", V(req, "Currency"))
                ' A typed Pan (entry mode 0, manual) wins over the card's (2, swiped).
                e.Pan = If(V(req, "Pan") <> "", V(req, "Pan"), CardPan())
                e.PanEntryMode = If(V(req, "Pan") <> "", "0", "2")
            End If
            _stan += 1
            e.Stan = _stan
            e.Time = Now
            e.Uid = e.Time.ToString("yyMMddHHmmss") & e.Stan.ToString("D6")
            e.AuthManpikNo = "1" & e.Stan.ToString("D6")
            e.AuthSolekNo = "2" & e.Stan.ToString("D6")
            e.AuthCodeManpik = "1"
            _journal.Add(e)
            res.Add(EntryFields(e))
            res.Add(Receipt("ReceiptCustomer", "CUSTOMER COPY", e), Receipt("ReceiptMerchant", "MERCHANT COPY", e))
            Return 0
        End Function

        Private Shared Function EntryFields(e As Entry) As XElement()
            Return {New XElement("Uid", e.Uid), New XElement("DateTime", e.Time.ToString("MMddHHmmss")),
                New XElement("Amount", e.Amount), New XElement("Currency", e.Currency), New XElement("TranType", e.TranType),
                New XElement("CreditTerms", e.CreditTerms), New XElement("Mti", e.Mti), New XElement("ParameterJ", e.ParameterJ),
                New XElement("Pan", e.Pan), New XElement("PanEntryMode", e.PanEntryMode),
                New XElement("AuthManpikNo", e.AuthManpikNo), New XElement("AuthSolekNo", e.AuthSolekNo),
                New XElement("AuthCodeManpik", e.AuthCodeManpik)}
        End Function

        Private Shared Function Money(amount As Long) As String
            Return (amount / 100D).ToString("0.00", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Receipt(name As String, title As String, e As Entry) As XElement
            Dim masked As String = If(e.Pan.Length > 4, New String("*"c, e.Pan.Length - 4) & e.Pan.Substring(e.Pan.Length - 4), e.Pan)
            Dim lines As String() = {title, If(IsCancel(e.Mti), "CANCEL", "SALE"), $"Date {e.Time:dd/MM HH:mm:ss}",
                $"Card {masked}", $"Amount {Money(e.Amount)} ({e.Currency})", $"Tran type {e.TranType} Credit terms {e.CreditTerms}",
                $"Auth {e.AuthManpikNo} Code {e.AuthCodeManpik}", $"Uid {e.Uid}"}
            Return New XElement(name, lines.Select(Function(l) New XElement("Line", l)))
        End Function

        ' Command 2: one status (0 = reached) per link asked for.
        Private Shared Function CommunicationTest(req As XElement, res As XElement) As Integer
            For Each link In {"Shva", "Switch", "EvtetecHost", "TMS", "CertServer", "ReportServer"}
                If V(req, "Check" & link) = "1" Then res.Add(New XElement(link & "Status", 0))
            Next
            Return 0
        End Function

        ' Command 4: XField "LAST" is the last entry; any other XField is the entry sent with it.
        Private Shared Function Query(req As XElement, res As XElement) As Integer
            Dim x As String = V(req, "XField")
            Dim e As Entry = If(x = "LAST", _journal.LastOrDefault(), _journal.LastOrDefault(Function(j) j.XField = x))
            If e Is Nothing Then Return NotInJournal
            res.Add(EntryFields(e))
            Return 0
        End Function

        ' Commands 6, 7, 8, 10, 12: count and net total per currency; 8 first marks all transmitted.
        Private Shared Sub Totals(transmit As Boolean, res As XElement)
            If transmit Then _journal.ForEach(Sub(e) e.Transmitted = True)
            res.Add(New XElement("Totals", _journal.GroupBy(Function(e) e.Currency).Select(Function(g) New XElement("CurrencyTotal",
                New XElement("Currency", g.Key), New XElement("Count", g.Count()), New XElement("Total", NetTotal(g)),
                New XElement("CancelCount", g.Count(Function(e) IsCancel(e.Mti))),
                New XElement("TransmittedCount", g.Count(Function(e) e.Transmitted))))))
        End Sub

        Private Shared Function NetTotal(entries As IEnumerable(Of Entry)) As Long
            Return entries.Sum(Function(e) If(IsCancel(e.Mti), -e.Amount, e.Amount))
        End Function

        ' Command 9: journal entries from CurrentRecord (0-based), at most RecordsPerRequest (0 = all),
        ' each an ISO 8583 message in base64. RecordTo is the index after the last one sent.
        Private Shared Sub TranFile(req As XElement, res As XElement)
            Dim start As Integer = Math.Max(0, UtilsLib.UtilsL.NumberString(V(req, "CurrentRecord")))
            Dim count As Integer = UtilsLib.UtilsL.NumberString(V(req, "RecordsPerRequest"))
            Dim slice As List(Of Entry) = _journal.Skip(start).Take(If(count > 0, count, _journal.Count)).ToList()
            res.Add(New XElement("RecordFrom", start), New XElement("RecordTo", start + slice.Count),
                New XElement("TotalNumberOfRecords", _journal.Count))
            For Each e In slice
                res.Add(New XElement("Record", Convert.ToBase64String(IsoMessage(e, V(req, "TerminalId")))))
            Next
        End Sub

        Private Shared Function IsoMessage(e As Entry, terminalId As String) As Byte()
            Dim fields As New SortedDictionary(Of Integer, String) From {
                {2, e.Pan}, {3, "000000"}, {4, e.Amount.ToString("D12")}, {11, e.Stan.ToString("D6")},
                {12, e.Time.ToString("HHmmss")}, {13, e.Time.ToString("MMdd")}, {37, e.Stan.ToString("D12")},
                {38, e.AuthManpikNo.Substring(1)}, {39, "00"}, {41, Right(terminalId.PadLeft(8, "0"c), 8)},
                {49, Right(e.Currency.PadLeft(3, "0"c), 3)}}
            If e.Original IsNot Nothing Then
                Dim o As Entry = e.Original
                fields(90) = "0200" & o.Stan.ToString("D6") & o.Time.ToString("MMddHHmmss") & New String("0"c, 22)
            End If
            Return EvtetecISO.Iso8583.Pack("0" & If(IsCancel(e.Mti), e.Mti, "200"), fields)
        End Function

        ' Command 11: block BlockNumber (1-based) of BlockSize bytes of the log text as UTF-16.
        Private Shared Sub RetrieveFile(req As XElement, res As XElement)
            Dim data As Byte() = Encoding.Unicode.GetBytes(_log.ToString())
            Dim size As Integer = UtilsLib.UtilsL.NumberString(V(req, "BlockSize"))
            If size <= 0 Then size = 1024
            Dim first As Long = CLng(Math.Max(1, UtilsLib.UtilsL.NumberString(V(req, "BlockNumber"))) - 1) * size
            Dim block As Byte() = data.Skip(CInt(Math.Min(first, data.Length))).Take(size).ToArray()
            res.Add(New XElement("FileName", V(req, "FileName")), New XElement("BlockNumber", V(req, "BlockNumber")),
                New XElement("Base64", "Yes"), New XElement("BlockData", Convert.ToBase64String(block)),
                New XElement("MoreBlocks", If(first + size < data.Length, "Yes", "No")))
        End Sub

        ' Command 13: stores the settings the request carries, answers with all stored ones.
        Private Shared Sub Configuration(req As XElement, res As XElement)
            For i As Integer = 0 To ConfigNames.GetLength(0) - 1
                If req.Element(ConfigNames(i, 0)) IsNot Nothing Then _config(ConfigNames(i, 1)) = V(req, ConfigNames(i, 0))
                Dim value As String = Nothing
                _config.TryGetValue(ConfigNames(i, 1), value)
                res.Add(New XElement(ConfigNames(i, 1), If(value, If(ConfigNames(i, 1).EndsWith("Address") OrElse ConfigNames(i, 1) = "ShvaTime", "", "0"))))
            Next
        End Sub

        ' Command 14: report lines for the session and date with the journal's totals.
        Private Shared Sub DepositReport(req As XElement, res As XElement)
            Dim lines As New List(Of String) From {"DEPOSIT REPORT", $"Session {V(req, "SessionNumber")}", $"Date {V(req, "Date")}"}
            For Each g In _journal.GroupBy(Function(e) e.Currency)
                lines.Add($"Currency {g.Key}: {g.Count()} transactions, total {Money(NetTotal(g))}")
            Next
            lines.Add($"Total transactions {_journal.Count}")
            res.Add(New XElement("DepositReport", lines.Select(Function(l) New XElement("Line", l))))
        End Sub
    End Class
End Namespace
