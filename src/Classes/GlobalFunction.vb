Imports System.ComponentModel
Imports System.Text

Namespace Classes
    ''' <summary>
    ''' Text helpers for Hebrew receipt lines and enum descriptions.
    ''' </summary>
    Public Module GlobalFunction

        Public Function IsHebrew(text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            For Each c As Char In text
                If c >= ChrW(&H590) AndAlso c <= ChrW(&H5FF) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Turns a line received in visual order back into logical order. The whole line is
        ''' reversed (Hebrew letters, spaces and punctuation move with it, brackets are mirrored),
        ''' then each run of Latin letters and digits is reversed again so it reads left to right.
        ''' A run keeps . , : / - between two of its characters, and a space between two of them
        ''' when one side is a Latin letter. Example: "10.00 :םוכס" gives "סכום: 10.00".
        ''' </summary>
        Public Function HebrewReverse(line As String) As String
            If Not IsHebrew(line) Then Return line
            Dim chars As Char() = line.ToCharArray()
            Array.Reverse(chars)
            Dim sb As New StringBuilder(chars.Length)
            Dim i As Integer = 0
            While i < chars.Length
                If IsLtr(chars(i)) Then
                    Dim j As Integer = i
                    While j + 1 < chars.Length AndAlso (IsLtr(chars(j + 1)) OrElse
                          (j + 2 < chars.Length AndAlso IsJoiner(chars(j), chars(j + 1), chars(j + 2))))
                        j += 1
                    End While
                    For k As Integer = j To i Step -1
                        sb.Append(chars(k))
                    Next
                    i = j + 1
                Else
                    sb.Append(Mirror(chars(i)))
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        Private Function IsLtr(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) AndAlso Not IsHebrew(c.ToString())
        End Function

        ' A separator that stays inside a Latin/digit run: "10.00", "12/05", "Visa Card".
        Private Function IsJoiner(before As Char, c As Char, after As Char) As Boolean
            If Not (IsLtr(before) AndAlso IsLtr(after)) Then Return False
            If ".,:/-".IndexOf(c) >= 0 Then Return True
            Return c = " "c AndAlso (Char.IsLetter(before) OrElse Char.IsLetter(after))
        End Function

        Private Function Mirror(c As Char) As Char
            Dim i As Integer = "()[]{}<>".IndexOf(c)
            If i < 0 Then Return c
            Return ")(][}{><"(i)
        End Function

        ''' <summary>
        ''' The value's DescriptionAttribute text, else its name.
        ''' </summary>
        Public Function GetDescription(value As [Enum]) As String
            Dim field = value.GetType().GetField(value.ToString())
            If field IsNot Nothing Then
                Dim attrs = CType(field.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
                If attrs.Length > 0 Then Return attrs(0).Description
            End If
            Return value.ToString()
        End Function

    End Module
End Namespace
