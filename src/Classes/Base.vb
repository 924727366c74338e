Imports System.Text

Namespace Classes
    ''' <summary>
    ''' A field's hex as its ASCII text (fields 37, 38 and 39).
    ''' </summary>
    Public Class Base

        Public ReadOnly Property Parsing As String

        Public Sub New(data As String)
            Dim bytes(data.Length \ 2 - 1) As Byte
            For i = 0 To bytes.Length - 1
                bytes(i) = Convert.ToByte(data.Substring(i * 2, 2), 16)
            Next
            Parsing = Encoding.ASCII.GetString(bytes)
        End Sub

    End Class
End Namespace
