' Stand-in for the maker's payment library: sends requests to the pin pad (here its in-memory stand-in).

Namespace EvtetecPayment
    Public Class RequestTreatment
        ''' <summary>Sends the request; fills output.Xml and output.Response. 0 when an answer came.</summary>
        Public Function PerformingTransactionObj(request As Request, output As GlobalObject) As Integer
            Dim answer As String = PinPadStandIn.Answer(XElement.Parse(request.GetXml()))
            output.Xml = answer
            Dim doc As XElement = XElement.Parse(answer)
            output.Response = New Response With {
                .ResultCode = CStr(doc.Element("ResultCode")),
                .Record = doc.Elements("Record").Select(Function(r) r.Value).ToList()}
            Return ErrorCode.Succeeded
        End Function

        ''' <summary>Sends the XML as given; CoreParseError when it does not parse.</summary>
        Public Function PerformingTransactionXml(xml As String, ByRef response As String) As Integer
            Dim request As XElement
            Try
                request = XElement.Parse(xml)
            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
            response = PinPadStandIn.Answer(request)
            Return ErrorCode.Succeeded
        End Function

        Public Sub OnEcrClosing()
            ' Nothing to release: the stand-in holds no connection.
        End Sub
    End Class
End Namespace
