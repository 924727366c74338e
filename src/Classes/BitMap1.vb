Namespace Classes
    ''' <summary>
    ''' Lists the fields an ISO 8583 bitmap (16 or 32 hex digits) marks as present.
    ''' </summary>
    Public Class BitMap1

        Public ReadOnly Property Parsing As String

        Public Sub New(data As String)
            Dim lines As New List(Of String)
            ' Bit 1 is the first (high) bit of the first hex digit.
            For i = 0 To data.Length * 4 - 1
                Dim nibble = Convert.ToInt32(data.Substring(i \ 4, 1), 16)
                If (nibble And (8 >> (i Mod 4))) <> 0 Then
                    lines.Add($"Field {i + 1} - {EvtetecISO.Iso8583.FieldName(i + 1)}")
                End If
            Next
            Parsing = String.Join(vbCrLf, lines)
        End Sub

    End Class
End Namespace
