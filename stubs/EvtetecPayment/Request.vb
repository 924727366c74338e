' Stand-in for the maker's payment library: the request object the commands fill, written from its callers.
Imports System.Reflection
Imports System.Text
Imports System.Xml

Namespace EvtetecPayment
    ''' <summary>
    ''' The request the commands fill. GetXml writes one element per property that is not empty,
    ''' in declaration order.
    ''' </summary>
    Public Class Request
        Public Property Command As String
        Public Property RequestId As String
        Public Property TermNo As String
        Public Property TerminalId As String
        Public Property TimeoutInSeconds As String
        Public Property SessionNumber As String
        Public Property [Date] As String
        Public Property FileNo As String
        Public Property CurrentRecord As String
        Public Property RecordsPerRequest As String
        Public Property CheckShva As String
        Public Property CheckSwitch As String
        Public Property CheckEvtetecHost As String
        Public Property CheckTMS As String
        Public Property CheckCertServer As String
        Public Property CheckReportServer As String
        Public Property ShvaTime As String
        Public Property ShvaTimerType As String
        Public Property EnableIdleSwipe As String
        Public Property IdleSwipeAddress As String
        Public Property EnableSmartSwipe As String
        Public Property BlockDoubleTrans As String
        Public Property AccessControl As String
        Public Property EnableFullPAN As String
        Public Property CardInside As String
        Public Property MustTranSteps As String
        Public Property EnableTranSteps As String
        Public Property TranStepsAddress As String
        Public Property BlockAutoSwitchBatchDelete As String
        Public Property PinpadLock As String
        Public Property SkipDoubleTranCheck As String
        Public Property SubCommand As String
        Public Property Address As String
        Public Property FileName As String
        Public Property BlockSize As String
        Public Property BlockNumber As String
        ' Transaction fields (commands 1 and 4).
        Public Property TranType As String
        Public Property Amount As String
        Public Property Currency As String
        Public Property Pan As String
        Public Property CreditTerms As String
        Public Property Mti As String
        Public Property ParameterJ As String
        Public Property FirstPayment As String
        Public Property NotFirstPayment As String
        Public Property NoPayments As String
        Public Property IndexPayment As String
        Public Property OriginalUid As String
        Public Property OriginalTranDate As String
        Public Property OriginalTranTime As String
        Public Property OriginalAmount As String
        Public Property OriginalAuthNum As String
        Public Property OriginalAuthorizationCodeManpik As String
        Public Property Track2 As String
        Public Property XField As String

        Public Function GetXml() As String
            Dim root As New XElement("Request")
            ' MetadataToken order is declaration order.
            For Each p As PropertyInfo In GetType(Request).GetProperties().OrderBy(Function(x) x.MetadataToken)
                Dim value As String = CStr(p.GetValue(Me, Nothing))
                If Not String.IsNullOrEmpty(value) Then root.Add(New XElement(p.Name, value))
            Next
            Return ToText(root)
        End Function

        ''' <summary>The element as text, indented by four spaces, without an XML declaration.</summary>
        Friend Shared Function ToText(e As XElement) As String
            Dim settings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True, .IndentChars = "    "}
            Dim sb As New StringBuilder()
            Using w As XmlWriter = XmlWriter.Create(sb, settings)
                e.WriteTo(w)
            End Using
            Return sb.ToString()
        End Function
    End Class
End Namespace
