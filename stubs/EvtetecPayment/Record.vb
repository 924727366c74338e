' Stand-in for the maker's payment library: record decoding helpers, written from their callers.

Namespace EvtetecPayment
    Public Class Record
        Public Shared Function DecodeBase64(s As String) As Byte()
            Return Convert.FromBase64String(s)
        End Function
    End Class

    Public Class Iso8583
        ''' <summary>One ISO 8583 message as "No Name: Value" lines, MTI first.</summary>
        Public Shared Function Parse(data As Byte()) As List(Of String)
            Dim hex As String = BitConverter.ToString(data).Replace("-", "")
            Return New EvtetecISO.Iso8583().BeforeParse(hex).Select(Function(f) $"{f.No} {f.Name}: {f.Value}").ToList()
        End Function
    End Class
End Namespace
