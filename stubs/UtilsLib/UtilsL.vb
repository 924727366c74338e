' Stand-in for the maker's UtilsLib library: the INI reader and the string helpers that the
' program calls, written from their callers.
Imports System.IO

Namespace UtilsLib
    Public Class UtilsL

        Public Enum ConfigIniType
            WithEvtetecPaymentService
            UsbComPortNo
            SerialPort
            TerminalId
            EVENABLE_TRANSTEPS
            BaudPort
            LogEnabled
            POSIPAddress
            ANSTimeout
            XField
            OtherFullFilePath
            Printer
            EvtetecPathOutput
            Flows
            GeneralPath
            Timeout
            DebugMode
            ''' <summary>Read only by the pin pad stand-in: the Track2 of its card.</summary>
            StandInTrack2
        End Enum

        ''' <summary>
        ''' Reads SmartRetailTester.ini in the program's folder (beside this library) on every call. Returns the value of
        ''' the key named like the ConfigIniType member, or value when it is absent or empty.
        ''' </summary>
        Public Shared Function ConfigIniValue(t As ConfigIniType, Optional value As String = "") As String
            Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(UtilsL).Assembly.Location), "SmartRetailTester.ini")
            If Not File.Exists(path) Then Return value
            Dim key As String = t.ToString()
            For Each line As String In File.ReadAllLines(path)
                Dim pos As Integer = line.IndexOf("="c)
                If pos > 0 AndAlso String.Equals(line.Substring(0, pos).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Dim found As String = line.Substring(pos + 1).Trim()
                    Return If(found = "", value, found)
                End If
            Next
            Return value
        End Function

        ''' <summary>
        ''' The leading whole number of a string or object, as Val reads it; 0 for none.
        ''' </summary>
        Public Shared Function NumberString(x As Object) As Integer
            If x Is Nothing OrElse IsDBNull(x) Then Return 0
            Dim text As String = x.ToString().Trim()
            Dim digits As Integer = 0
            If text.StartsWith("-") Then digits = 1
            While digits < text.Length AndAlso Char.IsDigit(text(digits))
                digits += 1
            End While
            Dim result As Integer
            Integer.TryParse(text.Substring(0, digits), result)
            Return result
        End Function

        ''' <summary>
        ''' The text after the first startTag up to the next endTag; "" when either is missing.
        ''' </summary>
        Public Shared Function GetStringBetweenTwoStrings(text As String, startTag As String, endTag As String) As String
            If String.IsNullOrEmpty(text) Then Return ""
            Dim start As Integer = text.IndexOf(startTag, StringComparison.Ordinal)
            If start < 0 Then Return ""
            start += startTag.Length
            Dim finish As Integer = text.IndexOf(endTag, start, StringComparison.Ordinal)
            If finish < 0 Then Return ""
            Return text.Substring(start, finish - start)
        End Function

    End Class
End Namespace
