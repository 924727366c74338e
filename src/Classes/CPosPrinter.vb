Imports System.IO
Imports System.Text

Namespace Classes
    ''' <summary>
    ''' Collects ESC/POS bytes for the receipt printer; EndDoc writes them (after ESC @) to the
    ''' file or device path given as the printer's name.
    ''' </summary>
    Public Class CPosPrinter
        Private Const Esc As Byte = &H1B
        Private Const Gs As Byte = &H1D
        Private Const Fs As Byte = &H1C
        Private ReadOnly _printerName As String
        Private ReadOnly _bytes As New List(Of Byte)
        Private Shared ReadOnly TextEncoding As Encoding = GetTextEncoding()

        ''' <summary>Kept for the caller; the text is sent as given (the printer handles direction).</summary>
        Public Property RTL As Boolean
        Public Property Bold As Boolean

        Public Sub New(printerName As String)
            _printerName = printerName
        End Sub

        ' Windows-1255 (Hebrew) where the runtime has it, else UTF-8.
        Private Shared Function GetTextEncoding() As Encoding
            Try
                Return Encoding.GetEncoding(1255)
            Catch ex As Exception
                Return Encoding.UTF8
            End Try
        End Function

        ''' <summary>Prints the logo stored in the printer (FS p 1 0).</summary>
        Public Sub PrintLogo()
            _bytes.AddRange({Fs, CByte(&H70), CByte(1), CByte(0)})
        End Sub

        Public Sub WriteLine(text As String)
            _bytes.AddRange({Esc, CByte(&H45), CByte(If(Bold, 1, 0))})
            _bytes.AddRange(TextEncoding.GetBytes(If(text, "")))
            _bytes.Add(&HA)
        End Sub

        Public Sub AlignCenter()
            _bytes.AddRange({Esc, CByte(&H61), CByte(1)})
        End Sub

        Public Sub SmallFont()
            _bytes.AddRange({Esc, CByte(&H21), CByte(1)})
        End Sub

        Public Sub CutPaper()
            _bytes.AddRange({Gs, CByte(&H56), CByte(66), CByte(0)})
        End Sub

        Public Sub EndDoc()
            If String.IsNullOrEmpty(_printerName) Then Return
            Dim all As New List(Of Byte) From {Esc, CByte(&H40)}
            all.AddRange(_bytes)
            File.WriteAllBytes(_printerName, all.ToArray())
        End Sub
    End Class
End Namespace
