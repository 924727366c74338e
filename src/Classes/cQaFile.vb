Imports System.IO
Imports System.Xml

Namespace Classes
    ''' <summary>
    ''' The QA tests file (Qa.XML): &lt;SmartRetailTesterQA&gt; with NumberOfTests, LastID,
    ''' FileVersion and &lt;Test&gt; elements of ID, Description and Request. The file is read
    ''' afresh on every call; IDs are compared trimmed. The changing calls return 0 on success.
    ''' </summary>
    Public Class cQaFile
        Private ReadOnly _path As String
        Private ReadOnly _grid As DataGridView

        Public Sub New(path As String, Optional grid As DataGridView = Nothing)
            _path = path
            _grid = grid
        End Sub

        Private Function LoadDoc() As XmlDocument
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.PreserveWhitespace = True
            doc.Load(_path)
            Return doc
        End Function

        Private Shared Function FindTest(doc As XmlDocument, id As String) As XmlElement
            If id Is Nothing Then Return Nothing
            For Each test As XmlElement In doc.SelectNodes("/SmartRetailTesterQA/Test")
                Dim idNode = test.SelectSingleNode("ID")
                If idNode IsNot Nothing AndAlso idNode.InnerText.Trim() = id.Trim() Then Return test
            Next
            Return Nothing
        End Function

        ''' <summary>Adds one grid row (ID, Description) per test.</summary>
        Public Sub ParseQaFile()
            If _grid Is Nothing OrElse Not File.Exists(_path) Then Return
            Dim doc As XmlDocument
            Try
                doc = LoadDoc()
            Catch ex As Exception
                Return
            End Try
            For Each test As XmlElement In doc.SelectNodes("/SmartRetailTesterQA/Test")
                Dim idNode = test.SelectSingleNode("ID")
                Dim descNode = test.SelectSingleNode("Description")
                ' The cells are filled before the row is added: Mono's Rows.Add(values) adds the row
                ' (raising SelectionChanged, whose handler reads the ID) before setting them.
                Dim row As New DataGridViewRow()
                row.CreateCells(_grid, If(idNode Is Nothing, "", idNode.InnerText.Trim()),
                                If(descNode Is Nothing, "", descNode.InnerText))
                _grid.Rows.Add(row)
            Next
        End Sub

        ''' <summary>The test's Request element as indented XML text, "" if none.</summary>
        Public Function GetTestRequestXML(id As String) As String
            Try
                Dim test = FindTest(LoadDoc(), id)
                If test Is Nothing Then Return ""
                Dim request = test.SelectSingleNode("Request")
                If request Is Nothing Then Return ""
                Return XElement.Parse(request.OuterXml).ToString()
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function DeleteRequestXML(id As String) As Integer
            Try
                Dim doc = LoadDoc()
                Dim test = FindTest(doc, id)
                If test Is Nothing Then Return 1
                Dim parent = test.ParentNode
                ' The whitespace before the test goes with it, so blank lines do not pile up.
                Dim previous = test.PreviousSibling
                If previous IsNot Nothing AndAlso previous.NodeType = XmlNodeType.Whitespace Then parent.RemoveChild(previous)
                parent.RemoveChild(test)
                Dim count = doc.SelectSingleNode("/SmartRetailTesterQA/NumberOfTests")
                If count IsNot Nothing Then count.InnerText = doc.SelectNodes("/SmartRetailTesterQA/Test").Count.ToString()
                doc.Save(_path)
                Return 0
            Catch ex As Exception
                Return -1
            End Try
        End Function

        Public Function RenameRequestXMLDescription(id As String, description As String) As Integer
            Try
                Dim doc = LoadDoc()
                Dim test = FindTest(doc, id)
                If test Is Nothing Then Return 1
                Dim desc = test.SelectSingleNode("Description")
                If desc Is Nothing Then
                    desc = doc.CreateElement("Description")
                    test.InsertAfter(desc, test.SelectSingleNode("ID"))
                End If
                desc.InnerText = If(description, "")
                doc.Save(_path)
                Return 0
            Catch ex As Exception
                Return -1
            End Try
        End Function
    End Class
End Namespace
