' Stand-in for the maker's EvtetecISO library: an ISO 8583:1987 parser and packer, written from its callers.
Imports System.Text

Namespace EvtetecISO
    Public Class Iso8583

        ' Field table: "No[-Last] Format Name". Format is a fixed length in characters ("6"),
        ' a variable length with ASCII length digits ("LL19", "LLL999": max length), or a
        ' binary field of that many bytes ("B8").
        Private Const TableText As String = "1 B8 Secondary bitmap
2 LL19 Primary account number
3 6 Processing code
4 12 Amount, transaction
5 12 Amount, settlement
6 12 Amount, cardholder billing
7 10 Transmission date and time
8 8 Amount, cardholder billing fee
9 8 Conversion rate, settlement
10 8 Conversion rate, cardholder billing
11 6 System trace audit number
12 6 Time, local transaction
13 4 Date, local transaction
14 4 Date, expiration
15 4 Date, settlement
16 4 Date, conversion
17 4 Date, capture
18 4 Merchant type
19 3 Acquiring institution country code
20 3 PAN extended, country code
21 3 Forwarding institution country code
22 3 Point of service entry mode
23 3 Card sequence number
24 3 Network international identifier
25 2 Point of service condition code
26 2 Point of service PIN capture code
27 1 Authorization id response length
28 9 Amount, transaction fee
29 9 Amount, settlement fee
30 9 Amount, transaction processing fee
31 9 Amount, settlement processing fee
32 LL11 Acquiring institution id code
33 LL11 Forwarding institution id code
34 LL28 PAN extended
35 LL37 Track 2 data
36 LLL104 Track 3 data
37 12 Retrieval reference number
38 6 Authorization id response
39 2 Response code
40 3 Service restriction code
41 8 Card acceptor terminal id
42 15 Card acceptor id code
43 40 Card acceptor name/location
44 LL25 Additional response data
45 LL76 Track 1 data
46 LLL999 Additional data - ISO
47 LLL999 Additional data - national
48 LLL999 Additional data - private
49 3 Currency code, transaction
50 3 Currency code, settlement
51 3 Currency code, cardholder billing
52 B8 PIN data
53 16 Security related control information
54 LLL120 Additional amounts
55 LLL999 ICC data
56 LLL999 Reserved ISO
57-60 LLL999 Reserved national
61-63 LLL999 Reserved private
64 B8 Message authentication code
65 B1 Bitmap, extended
66 1 Settlement code
67 2 Extended payment code
68 3 Receiving institution country code
69 3 Settlement institution country code
70 3 Network management information code
71 4 Message number
72 4 Message number, last
73 6 Date, action
74 10 Credits, number
75 10 Credits, reversal number
76 10 Debits, number
77 10 Debits, reversal number
78 10 Transfer, number
79 10 Transfer, reversal number
80 10 Inquiries, number
81 10 Authorizations, number
82 12 Credits, processing fee amount
83 12 Credits, transaction fee amount
84 12 Debits, processing fee amount
85 12 Debits, transaction fee amount
86 16 Credits, amount
87 16 Credits, reversal amount
88 16 Debits, amount
89 16 Debits, reversal amount
90 42 Original data elements
91 1 File update code
92 2 File security code
93 5 Response indicator
94 7 Service indicator
95 42 Replacement amounts
96 B8 Message security code
97 17 Amount, net settlement
98 25 Payee
99 LL11 Settlement institution id code
100 LL11 Receiving institution id code
101 LL17 File name
102 LL28 Account identification 1
103 LL28 Account identification 2
104 LLL999 Transaction description
105-111 LLL999 Reserved ISO
112-119 LLL999 Reserved national
120-127 LLL999 Reserved private
128 B8 Message authentication code"

        Private Class FieldDef
            Public Name As String
            Public Length As Integer    ' fixed length, or the maximum for LL/LLL
            Public Prefix As Integer    ' 0, 2 or 3 length digits
            Public Binary As Boolean
        End Class

        Private Shared ReadOnly Defs As FieldDef() = BuildTable()

        Private Shared Function BuildTable() As FieldDef()
            Dim t(128) As FieldDef
            For Each line In TableText.Replace(vbCr, "").Split(ChrW(10))
                Dim parts = line.Split(New Char() {" "c}, 3)
                Dim range = parts(0).Split("-"c)
                Dim f = parts(1)
                Dim d As New FieldDef With {.Name = parts(2)}
                If f.StartsWith("LLL") Then
                    d.Prefix = 3
                ElseIf f.StartsWith("LL") Then
                    d.Prefix = 2
                ElseIf f.StartsWith("B") Then
                    d.Binary = True
                    f = f.Substring(1)
                End If
                d.Length = CInt(f.Substring(d.Prefix))
                For no = CInt(range(0)) To CInt(range(range.Length - 1))
                    t(no) = d
                Next
            Next
            Return t
        End Function

        ''' <summary>The table's name of a field, "" for a number outside 1..128.</summary>
        Public Shared Function FieldName(no As Integer) As String
            If no < 1 OrElse no > 128 Then Return ""
            Return Defs(no).Name
        End Function

        ''' <summary>
        ''' Parses one message given as the hex of its bytes: row 0 the MTI, row 1 the bitmap(s),
        ''' then one row per present field with its data bytes as hex. Throws FormatException on
        ''' data that is not a valid message.
        ''' </summary>
        Public Function BeforeParse(hex As String) As List(Of IsoField)
            Dim b = HexToBytes(hex)
            If b.Length < 12 Then Throw New FormatException($"Message too short: {b.Length} bytes.")
            Dim mti = Encoding.ASCII.GetString(b, 0, 4)
            If Not IsDigits(mti) Then Throw New FormatException($"Bad MTI: {ToHex(b, 0, 4)}.")
            Dim bitmapLength = If((b(4) And &H80) <> 0, 16, 8)
            If b.Length < 4 + bitmapLength Then Throw New FormatException("Message too short for its secondary bitmap.")

            Dim rows As New List(Of IsoField) From {
                New IsoField With {.No = 0, .Name = "MTI", .Value = mti},
                New IsoField With {.No = 1, .Name = "Bitmap", .Value = ToHex(b, 4, bitmapLength)}
            }
            Dim pos = 4 + bitmapLength
            For no = 2 To bitmapLength * 8
                If (b(4 + (no - 1) \ 8) And (&H80 >> ((no - 1) Mod 8))) = 0 Then Continue For
                Dim d = Defs(no)
                Dim length = d.Length
                If d.Prefix > 0 Then
                    If pos + d.Prefix > b.Length Then Throw New FormatException($"Field {no}: message ends in its length.")
                    Dim digits = Encoding.ASCII.GetString(b, pos, d.Prefix)
                    If Not IsDigits(digits) Then Throw New FormatException($"Field {no}: bad length digits {ToHex(b, pos, d.Prefix)}.")
                    length = CInt(digits)
                    If length > d.Length Then Throw New FormatException($"Field {no}: length {length} over its maximum {d.Length}.")
                    pos += d.Prefix
                End If
                If pos + length > b.Length Then Throw New FormatException($"Field {no}: truncated, {length} bytes needed, {b.Length - pos} left.")
                rows.Add(New IsoField With {.No = no, .Name = d.Name, .Value = ToHex(b, pos, length)})
                pos += length
            Next
            If pos <> b.Length Then Throw New FormatException($"Extra data after the last field: {b.Length - pos} bytes.")
            Return rows
        End Function

        ''' <summary>
        ''' Builds a message: each value is the field's ASCII text (fixed fields at their length),
        ''' LL/LLL lengths as ASCII digits, a secondary bitmap when a field over 64 is present.
        ''' </summary>
        Public Shared Function Pack(mti As String, fields As SortedDictionary(Of Integer, String)) As Byte()
            If mti Is Nothing OrElse mti.Length <> 4 OrElse Not IsDigits(mti) Then Throw New ArgumentException($"Bad MTI '{mti}'.")
            Dim bitmap(If(fields.Keys.Any(Function(k) k > 64), 15, 7)) As Byte
            If bitmap.Length = 16 Then bitmap(0) = &H80
            Dim body As New List(Of Byte)
            For Each kv In fields
                If kv.Key < 2 OrElse kv.Key > 128 Then Throw New ArgumentException($"No field {kv.Key}.")
                Dim d = Defs(kv.Key)
                Dim data = Encoding.ASCII.GetBytes(If(kv.Value, ""))
                If d.Prefix = 0 AndAlso data.Length <> d.Length Then Throw New ArgumentException($"Field {kv.Key} must be {d.Length} long.")
                If data.Length > d.Length Then Throw New ArgumentException($"Field {kv.Key} is longer than {d.Length}.")
                If d.Prefix > 0 Then body.AddRange(Encoding.ASCII.GetBytes(data.Length.ToString().PadLeft(d.Prefix, "0"c)))
                body.AddRange(data)
                bitmap((kv.Key - 1) \ 8) = bitmap((kv.Key - 1) \ 8) Or CByte(&H80 >> ((kv.Key - 1) Mod 8))
            Next
            Return Encoding.ASCII.GetBytes(mti).Concat(bitmap).Concat(body).ToArray()
        End Function

        Private Shared Function IsDigits(s As String) As Boolean
            Return s.Length > 0 AndAlso s.All(Function(c) c >= "0"c AndAlso c <= "9"c)
        End Function

        Private Shared Function HexToBytes(hex As String) As Byte()
            If hex Is Nothing OrElse hex.Length Mod 2 <> 0 Then Throw New FormatException("Odd number of hex digits.")
            Dim b(hex.Length \ 2 - 1) As Byte
            For i = 0 To b.Length - 1
                If Not Uri.IsHexDigit(hex(i * 2)) OrElse Not Uri.IsHexDigit(hex(i * 2 + 1)) Then Throw New FormatException("Not valid hex.")
                b(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            Return b
        End Function

        Private Shared Function ToHex(b As Byte(), start As Integer, count As Integer) As String
            Dim sb As New StringBuilder(count * 2)
            For i = start To start + count - 1
                sb.Append(b(i).ToString("X2"))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function HexToAscii(hex As String) As String
            Return Encoding.ASCII.GetString(HexToBytes(hex))
        End Function

        ''' <summary>Field 59 as text.</summary>
        Public Class MessageSpecs
            Public ReadOnly Property Parsing As String
            Public Sub New(hex As String)
                Parsing = "Message Specs: " & HexToAscii(hex)
            End Sub
        End Class

        ''' <summary>Field 60 as text.</summary>
        Public Class AshReason
            Public ReadOnly Property Parsing As String
            Public Sub New(hex As String)
                Parsing = "Ash Reason: " & HexToAscii(hex)
            End Sub
        End Class

        ''' <summary>Field 61 as text.</summary>
        Public Class PosData
            Public ReadOnly Property Parsing As String
            Public Sub New(hex As String)
                Parsing = "POS Data: " & HexToAscii(hex)
            End Sub
        End Class

        ''' <summary>Field 90 (42 digits) by its standard layout.</summary>
        Public Class OriginalData
            Public ReadOnly Property Parsing As String
            Public Sub New(hex As String)
                Dim t = HexToAscii(hex)
                If t.Length <> 42 Then
                    Parsing = $"Original Data: {t} (not 42 digits)"
                    Return
                End If
                Parsing = String.Join(vbCrLf,
                    "Original MTI: " & t.Substring(0, 4),
                    "Original STAN: " & t.Substring(4, 6),
                    "Original transmission date-time: " & t.Substring(10, 10),
                    "Acquiring institution id: " & t.Substring(20, 11),
                    "Forwarding institution id: " & t.Substring(31, 11))
            End Sub
        End Class

    End Class
End Namespace
