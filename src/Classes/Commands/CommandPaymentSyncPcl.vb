' Builds a synchronous payment request as XML from the function input and the last stored
' transaction, sends raw XML through a RequestTreatment, and parses the reply into a result code,
' a transaction id and two receipts. BuildRequestXml writes RequestXML. ExecuteXml sends a given
' XML string, then calls ParseResponseXml and, only if that returned 0, the base XmlParse.
' ParseResponseXml fills the base command's properties and mirrors them into the form's text
' boxes. BuildRequestXml reads _pFunctionInput, so that field has to be set before it is called.
Imports System.Text
Imports System.Xml
Imports EvtetecPayment
Imports SmartRetailTester.Interfaces
Imports SmartRetailTester.Classes.XML
Imports SmartRetailTester.Classes.Commands

Namespace Classes.Commands
    Partial Public Class CommandPaymentSyncPcl
        Inherits CXmlCommand
        Implements ICommand


        Private _pFunctionInput As CFunctionInput
        ''' <summary>
        ''' PCL Deal instance
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _deal As New RequestTreatment()

        ''' <summary>
        ''' Input object
        ''' </summary>
        ''' <remarks></remarks>
        Private _input As New Request()

        ''' <summary>
        ''' Output object
        ''' </summary>
        ''' <remarks></remarks>
        Private _output As New GlobalObject()

        ''' <summary>
        '''  Gets or sets the Timer instance for Callback mode
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared _timer As System.Timers.Timer

        Dim _property As System.ComponentModel.PropertyDescriptor


        ''' <summary>
        ''' Command constructor
        ''' </summary>
        Public Sub New()
            ' Binds this instance's own _deal and _input through Globals.CommandInit; ExecuteXml
            ' later sends through this same _deal.
            Globals.CommandInit(_deal, _input)
        End Sub

        ''' <summary>
        ''' Returns the request that was sent for PCL, in XML format
        ''' </summary>
        Public Function GetXml() As String Implements ICommand.GetXml
            ' Serializes the Request object and also copies the text into the request text box, so
            ' every call updates the form as a side effect.
            Dim xmlStr As String = _input.GetXml()

            Globals.Opener.txtRequestXML.Text = xmlStr

            Return xmlStr
        End Function

        'EDC-Y availability
        Public Function IsSupported() As Boolean Implements ICommand.IsSupported
            Return True
        End Function

        Private Function GetPropertyValue(value As String, [property] As String) As String
            Dim info As System.Reflection.PropertyInfo = value.[GetType]().GetProperty([property])
            Return CType(info.GetValue(value, Nothing), String)
        End Function

        Public Overrides Function BuildRequestXml() As Integer
            Dim settings As New XmlWriterSettings()
            Dim str As New StringBuilder()
            ' With no declaration and a four-space indent, RequestXML starts directly with the
            ' Request element on its first line.
            settings.OmitXmlDeclaration = True
            settings.Indent = True
            settings.IndentChars = "    "
            Dim w As XmlWriter = XmlWriter.Create(str, settings)

            Try
                w.WriteStartElement("Request")

                w.WriteElementString("Command", Command)
                w.WriteElementString("TerminalId", TerminalId)
                w.WriteElementString("Timeout", TimeoutInSeconds.ToString())
                w.WriteElementString("TermNo", _pFunctionInput.TermNo) ' usually 1001, 1000 in case of refresh

                ' Starting third party mandatory fields -------------------------
                w.WriteElementString("TranType", _pFunctionInput.TransactionType)
                ' Amount and Pan come from the base command's own properties, while the other
                ' mandatory fields come from the function input.
                w.WriteElementString("Amount", Amount)
                w.WriteElementString("Currency", _pFunctionInput.CurrencyCode)
                w.WriteElementString("Pan", Pan)
                w.WriteElementString("CreditTerms", _pFunctionInput.CreditTerm)
                w.WriteElementString("Mti", _pFunctionInput.Mti)
                w.WriteElementString("ParameterJ", _pFunctionInput.J)

                ' The four installment elements are written only when NoPayments is above zero;
                ' with a count of 0 or less the request carries none of them.
                If _pFunctionInput.NoPayments > 0 Then
                    w.WriteElementString("FirstPayment", _pFunctionInput.FirstPayment)
                    w.WriteElementString("NotFirstPayment", _pFunctionInput.NotFirstPayment)
                    w.WriteElementString("NoPayments", _pFunctionInput.NoPayments)
                    w.WriteElementString("IndexPayment", _pFunctionInput.IndexPayment)
                End If

                ' Ending third party mandatory fields ---------------------------

                If ((_pFunctionInput.Mti = CEnums.Mti.Cancel)) Then
                    ' For a cancel MTI the original transaction is read from Globals.LastTrans, so
                    ' a transaction has to be stored there beforehand.
                    w.WriteElementString("OriginalUid", Globals.LastTrans.Uid)
                    ' DateTime is split at index 4. For a stored value of 01311245 the date
                    ' element gets 0131 and the time element gets 1245. A value shorter than four
                    ' characters throws here, and the exception leaves the method after the
                    ' Finally runs.
                    w.WriteElementString("OriginalTranDate", Globals.LastTrans.DateTime.Substring(0, 4))
                    w.WriteElementString("OriginalTranTime", Globals.LastTrans.DateTime.Substring(4))
                    w.WriteElementString("OriginalAmount", Globals.LastTrans.Amount)
                    ' OriginalAuthNum is written only if at least one authorization number is
                    ' present. It prefers AuthManpikNo and falls back to AuthSolekNo when
                    ' AuthManpikNo is empty.
                    If ((Not String.IsNullOrEmpty(Globals.LastTrans.AuthManpikNo)) OrElse (Not String.IsNullOrEmpty(Globals.LastTrans.AuthSolekNo))) Then
                        w.WriteElementString("OriginalAuthNum", IIf(String.IsNullOrEmpty(Globals.LastTrans.AuthManpikNo), Globals.LastTrans.AuthSolekNo, Globals.LastTrans.AuthManpikNo))
                    End If
                    w.WriteElementString("OriginalAuthorizationCodeManpik", Globals.LastTrans.AuthCodeManpik)
                End If

                w.WriteEndElement()
            Finally
                ' Disposing the writer flushes its remaining output into the StringBuilder, so the
                ' string is read only after this Finally. The Finally also runs when a write
                ' throws, and that exception still propagates.
                If Not w Is Nothing Then
                    w.Dispose()
                End If
            End Try

            RequestXML = str.ToString()

            Return 0
        End Function

        ''' <summary>
        ''' Sends the caller's XML unchanged through _deal and receives the raw reply in result; any
        ''' exception from the send is logged and mapped to CoreGeneralError.
        ''' </summary>
        Public Function ExecuteXml(xml As String) As Integer Implements ICommand.ExecuteXml
            Dim result As String = ""
            Dim err As Integer
            'Send the XML message and Wait for reply
            Try
                If _input Is Nothing Then
                    _input = New Request()
                End If
                err = _deal.PerformingTransactionXml(xml, result)
            Catch ex As Exception
                Globals.Opener.AddToLog(ex.Message, True)
                err = ErrorCode.CoreGeneralError
            End Try
            If err <> 0 Then Return err

            ResponseXML = result

            ' An empty or missing reply returns 10053 before any parsing; ParseResponseXml repeats
            ' the same check for callers that reach it directly.
            If String.IsNullOrEmpty(ResponseXML) Then
                Return 10053
            End If

            err = ParseResponseXml()
            If err = 0 Then
                err = XmlParse()
            End If

            Return err
        End Function

        ''' <summary>
        ''' Reads the optional ResultCode, Uid and receipt elements under the reply's root. An
        ''' absent element leaves the matching property and text box as they were. Any exception,
        ''' such as malformed XML or a non-numeric ResultCode, returns CoreParseError, but values
        ''' assigned before the failure are kept.
        ''' </summary>
        Public Overrides Function ParseResponseXml() As Integer
            If String.IsNullOrEmpty(ResponseXML) Then
                Return 10053
            End If

            ' The raw reply is logged before parsing, so it appears in the log even when parsing
            ' fails.
            Globals.Opener.AddToLog(String.Format("XML Response is {0}", ResponseXML), True)
            Try
                Dim doc As XElement = XElement.Parse(ResponseXML)

                ' Get the common things: Result Code (applicable), Transaction ID (can be missing), Receipt (can be missing)
                Dim element As XElement = doc.Element("ResultCode")
                If element IsNot Nothing Then
                    ResultCode = CType(element.Value, Integer)
                End If

                element = doc.Element("Uid")
                If element IsNot Nothing Then
                    TransactionId = element.Value
                    Globals.Opener.txtTransactionId.Text = TransactionId
                End If

                element = doc.Element("ReceiptCustomer")
                If element IsNot Nothing Then
                    Dim receiptBuilder = New StringBuilder()
                    Dim lines As IEnumerable(Of XElement) = element.Elements("Line")
                    ' Each Line child becomes one receipt line, in document order, after passing
                    ' through GlobalFunction.HebrewReverse; AppendLine adds a line break after
                    ' every line, the last one included.
                    For i As Integer = 0 To lines.Count() - 1
                        receiptBuilder.AppendLine(GlobalFunction.HebrewReverse(lines(i).Value))
                    Next
                    CustomerReceipt = receiptBuilder.ToString()
                    Globals.Opener.txtCustomerReceipt.Text = CustomerReceipt
                End If

                element = doc.Element("ReceiptMerchant")
                If element IsNot Nothing Then
                    Dim receiptBuilder = New StringBuilder()

                    Dim lines As IEnumerable(Of XElement) = element.Elements("Line")
                    ' The merchant receipt is built the same way as the customer receipt, from its
                    ' own Line children.
                    For i As Integer = 0 To lines.Count() - 1
                        receiptBuilder.AppendLine(GlobalFunction.HebrewReverse(lines(i).Value))
                    Next
                    MerchantReceipt = receiptBuilder.ToString()
                    Globals.Opener.txtMerchantReceipt.Text = MerchantReceipt
                End If

                Return 0

            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
        End Function
    End Class
End Namespace
