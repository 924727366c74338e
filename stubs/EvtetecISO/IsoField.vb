' Stand-in for the maker's EvtetecISO library: one parsed ISO 8583 field, as a grid row.
Namespace EvtetecISO
    Public Class IsoField
        ' The grid binds these by position and reads the "No" and "Value" columns by name.
        Public Property No As Integer
        Public Property Name As String
        Public Property Value As String
    End Class
End Namespace
