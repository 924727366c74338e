Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO

Namespace Classes
    ''' <summary>
    ''' Draws a vector signature file (.Sig: "x,y" lines, a blank line lifting the pen) and saves it
    ''' as a JPEG beside it.
    ''' </summary>
    Public Class CVectorSignature
        ''' <summary>
        ''' A white border of this many pixels on each side, so the image is twice this wider and
        ''' taller than the drawn points.
        ''' </summary>
        Private Const Margin As Integer = 10
        Private ReadOnly _fileName As String

        Public Property JpegFilename As String
        Public Property NumberOfPoints As Integer

        Public Sub New(fileName As String)
            _fileName = fileName
        End Sub

        ''' <summary>0 on success; -1 for a missing file or one without points.</summary>
        Public Function ConvertSignFileToJpegVb() As Integer
            ' Cleared first, so a call that fails leaves 0 rather than the count from an earlier
            ' file.
            NumberOfPoints = 0
            If String.IsNullOrEmpty(_fileName) OrElse Not File.Exists(_fileName) Then Return -1

            Dim strokes As New List(Of List(Of PointF))
            Dim stroke As New List(Of PointF)
            For Each line In File.ReadAllLines(_fileName)
                Dim parts = line.Split(","c)
                Dim x, y As Single
                ' A line is a point only when it has exactly two comma parts, each an
                ' invariant-culture number: "12.5, 40" is read, while "12,5,40" and text lines are
                ' skipped without ending the stroke.
                If parts.Length = 2 AndAlso
                   Single.TryParse(parts(0).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso
                   Single.TryParse(parts(1).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then
                    stroke.Add(New PointF(x, y))
                ElseIf line.Trim() = "" AndAlso stroke.Count > 0 Then
                    strokes.Add(stroke)
                    stroke = New List(Of PointF)
                End If
            Next
            ' Keeps the last stroke when the file does not end with a blank line.
            If stroke.Count > 0 Then strokes.Add(stroke)

            Dim all = strokes.SelectMany(Function(s) s).ToList()
            If all.Count = 0 Then Return -1
            Dim minX = all.Min(Function(p) p.X), minY = all.Min(Function(p) p.Y)
            ' Points with X from 5 to 105.3 give Ceiling(100.3) = 101, plus 20, so a width of 121.
            Dim width = CInt(Math.Ceiling(all.Max(Function(p) p.X) - minX)) + 2 * Margin
            Dim height = CInt(Math.Ceiling(all.Max(Function(p) p.Y) - minY)) + 2 * Margin

            Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Black, 2)
                g.Clear(Color.White)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                For Each s In strokes
                    ' Shifts each point so that the smallest X and Y land on the margin.
                    Dim pts = s.Select(Function(p) New PointF(p.X - minX + Margin, p.Y - minY + Margin)).ToArray()
                    ' DrawLines needs two or more points, so a stroke of one point is drawn as a
                    ' 2×2 dot.
                    If pts.Length = 1 Then
                        g.FillRectangle(Brushes.Black, pts(0).X - 1, pts(0).Y - 1, 2, 2)
                    Else
                        g.DrawLines(pen, pts)
                    End If
                Next
                ' Same folder and name with a .jpg extension; an existing file of that name is
                ' overwritten.
                JpegFilename = Path.ChangeExtension(_fileName, ".jpg")
                bmp.Save(JpegFilename, ImageFormat.Jpeg)
            End Using
            ' Set only after the image is saved, so an exception in drawing or saving leaves 0.
            NumberOfPoints = all.Count
            Return 0
        End Function
    End Class
End Namespace
