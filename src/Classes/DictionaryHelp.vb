Imports System.IO
Imports System.Text.RegularExpressions

Namespace Classes
    ''' <summary>
    ''' Descriptions of codes (ResultCode10053, Command1, Mti400 ...) from DictionaryHelp.txt
    ''' (Key=Text lines) in the program's folder, read once.
    ''' </summary>
    Public Class DictionaryHelp
        Private Shared _items As Dictionary(Of String, String)
        Private Shared ReadOnly Lock As New Object()
        Private Shared ReadOnly SimpleElement As New Regex("<([A-Za-z_][\w.\-]*)(\s[^<>]*)?>\s*([^<]*?)\s*</\1\s*>")

        Private Shared ReadOnly Property Items As Dictionary(Of String, String)
            Get
                SyncLock Lock
                    If _items Is Nothing Then
                        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        Dim fileName = Path.Combine(Path.GetDirectoryName(GetType(DictionaryHelp).Assembly.Location), "DictionaryHelp.txt")
                        If File.Exists(fileName) Then
                            For Each line In File.ReadAllLines(fileName)
                                Dim i = line.IndexOf("="c)
                                If i > 0 Then d(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
                            Next
                        End If
                        _items = d
                    End If
                    Return _items
                End SyncLock
            End Get
        End Property

        Public Shared Function GetText(key As String, defaultValue As String) As String
            Dim text As String = Nothing
            If key IsNot Nothing AndAlso Items.TryGetValue(key.Trim(), text) Then Return text
            Return defaultValue
        End Function

        ''' <summary>
        ''' Adds &lt;!-- text --&gt; after each element whose name and value form a key, e.g.
        ''' &lt;Command&gt;1&lt;/Command&gt; gets the text of Command1. Other text is left as it is;
        ''' XML that does not parse is returned unchanged.
        ''' </summary>
        Public Shared Function AddCommentsToXml(xml As String) As String
            If String.IsNullOrEmpty(xml) Then Return xml
            Try
                XDocument.Parse(xml)
            Catch ex As Exception
                Return xml
            End Try
            Return SimpleElement.Replace(xml,
                Function(m As Match)
                    Dim text = GetText(m.Groups(1).Value & m.Groups(3).Value, "")
                    If text = "" Then Return m.Value
                    Return m.Value & "<!-- " & text.Replace("--", "- -").TrimEnd("-"c) & " -->"
                End Function)
        End Function
    End Class
End Namespace
