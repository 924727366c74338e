Imports EvtetecPayment
Imports SmartRetailTester.Interfaces

Namespace Classes.Commands
    Partial Public Class CommandPaymentSyncPcl

        ''' <summary>
        ''' Fills the request from the input under the names BuildRequestXml writes, sends it and
        ''' shows the response. A cancel carries the last transaction's Original* fields, and an
        ''' approved transaction becomes the last transaction. A declined one returns its result
        ''' code.
        ''' </summary>
        Public Function Execute(ByRef deal As RequestTreatment) As Integer Implements ICommand.Execute
            Globals.CommandInit(deal, _input)
            ' Read again on each run, so the command uses whatever inputs the window placed in
            ' Globals.FunctionInput before calling Execute.
            _pFunctionInput = Globals.FunctionInput

            ' Stamped to the second, so two requests within the same second get the same id.
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalId, "")
            _input.TimeoutInSeconds = _pFunctionInput.TimeoutInSeconds
            _input.TermNo = _pFunctionInput.TermNo
            _input.TranType = _pFunctionInput.TransactionType
            _input.Amount = _pFunctionInput.Amount
            _input.Currency = _pFunctionInput.CurrencyCode
            _input.Pan = _pFunctionInput.Pan
            _input.CreditTerms = _pFunctionInput.CreditTerm
            _input.Mti = _pFunctionInput.Mti
            _input.ParameterJ = _pFunctionInput.J

            ' _input lives as long as the command, so the optional fields are cleared when unused.
            Dim installments As Boolean = _pFunctionInput.NoPayments > 0
            ' With NoPayments 3 and FirstPayment 1000 the fields become "1000" and "3"; with
            ' NoPayments 0 all four are cleared.
            _input.FirstPayment = If(installments, _pFunctionInput.FirstPayment.ToString(), "")
            _input.NotFirstPayment = If(installments, _pFunctionInput.NotFirstPayment.ToString(), "")
            _input.NoPayments = If(installments, _pFunctionInput.NoPayments.ToString(), "")
            ' Sent as the enum's number, so ConsumerPriceIndex goes as "1".
            _input.IndexPayment = If(installments, CInt(_pFunctionInput.IndexPayment).ToString(), "")

            ' Only Mti 400 counts as a cancel; 420 and 100 send the Original* fields empty.
            Dim cancel As Boolean = _pFunctionInput.Mti = CEnums.Mti.Cancel
            With Globals.LastTrans
                _input.OriginalUid = If(cancel, .Uid, "")
                ' LastTrans.DateTime is split after its fourth character, so "0312154500" gives
                ' date "0312" and time "154500"; on a cancel it must hold at least four
                ' characters, because Substring is called here outside the Try and its exception
                ' goes up to the caller.
                _input.OriginalTranDate = If(cancel, .DateTime.Substring(0, 4), "")
                _input.OriginalTranTime = If(cancel, .DateTime.Substring(4), "")
                _input.OriginalAmount = If(cancel, .Amount, "")
                ' The Manpik authorization number is sent when present, else the Solek one.
                _input.OriginalAuthNum = If(cancel, If(String.IsNullOrEmpty(.AuthManpikNo), .AuthSolekNo, .AuthManpikNo), "")
                _input.OriginalAuthorizationCodeManpik = If(cancel, .AuthCodeManpik, "")
            End With

            Globals.Opener.ClearOutputFields()
            Globals.Opener.AddToLog(GetXml(), True)

            Dim err As Integer
            Try
                ' Returning here still leaves the request in the log, sends nothing and leaves
                ' LastTrans as it was.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                err = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            If err <> 0 Then Return err

            ResponseXML = _output.Xml
            err = ParseResponseXml()
            If err = 0 Then err = XmlParse()
            If err <> 0 Then Return err
            ' A declined transaction is returned here, before LastTrans is touched, so LastTrans
            ' still holds the previous approved transaction.
            If ResultCode <> 0 Then Return ResultCode

            ' A cancel never replaces LastTrans, so a second cancel would again carry the same
            ' original transaction.
            If Not cancel Then
                Dim doc As XElement = XElement.Parse(ResponseXML)
                With Globals.LastTrans
                    ' A missing element leaves the matching field Nothing, and the summary text
                    ' shows an empty value for it.
                    .Uid = doc.Element("Uid")?.Value
                    .DateTime = doc.Element("DateTime")?.Value
                    .Amount = doc.Element("Amount")?.Value
                    .AuthManpikNo = doc.Element("AuthManpikNo")?.Value
                    .AuthSolekNo = doc.Element("AuthSolekNo")?.Value
                    .AuthCodeManpik = doc.Element("AuthCodeManpik")?.Value
                    Globals.LastTransString = "Uid: " & .Uid & vbCrLf & "DateTime: " & .DateTime & vbCrLf &
                        "Amount: " & .Amount & vbCrLf & "AuthManpikNo: " & .AuthManpikNo & vbCrLf &
                        "AuthSolekNo: " & .AuthSolekNo & vbCrLf & "AuthCodeManpik: " & .AuthCodeManpik
                End With
            End If
            Return 0
        End Function
    End Class
End Namespace
