' Fetches a data file for one terminal number. Execute fills the shared Request with a fresh
' RequestId, the configured TerminalId and the caller's TermNo, then logs and displays it. It
' sends the request through the given RequestTreatment and, on success, runs the inherited
' ParseResponseXml and XmlParse in order. BuildRequestXml is a separate path that writes a Request
' element as indented XML into RequestXML from base-class values. ExecuteXml sends caller-supplied
' XML through the instance's own _deal.
Imports System.IO
Imports System.Text
Imports EvtetecPayment
Imports System.Xml

Namespace Classes.Commands

    Public Class CommandFetchDataFilePcl
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand

        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _globalObj As New GlobalObject
        Private _pFunctionInput As CFunctionInput
        Sub New()
            CommandInit(_deal, _input)
        End Sub


        Public Function GetXml() As String Implements Interfaces.ICommand.GetXml
            Dim request As String = _input.GetXml()
            Opener.txtRequestXML.Text = request
            Return request
        End Function

        Public Function IsSupported() As Boolean Implements Interfaces.ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) _
            As Integer Implements Interfaces.ICommand.Execute
            CommandInit(deal, _input)
            _pFunctionInput = FunctionInput
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' Build-only mode returns 0 once the request XML is logged and displayed, without
                ' a send.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                rc = deal.PerformingTransactionObj(_input, _globalObj)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = _globalObj.Xml
            rc = ParseResponseXml()
            ' XmlParse runs only when ParseResponseXml reports success; otherwise that code is
            ' returned as is.
            If rc = ErrorCode.Succeeded Then rc = XmlParse()
            Return rc
        End Function

        Public Overrides Function BuildRequestXml() As Integer
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            Dim sb As StringBuilder = New StringBuilder
            ' No XML declaration and four-space indentation, so RequestXML starts directly with
            ' the Request element.
            settings.OmitXmlDeclaration = True
            settings.Indent = True
            settings.IndentChars = ("    ")
            Using writer As XmlWriter = XmlWriter.Create(sb, settings)
                writer.WriteStartElement("Request")
                writer.WriteElementString("Command", Command)
                writer.WriteElementString("TerminalId", TerminalId)
                ' Reads _pFunctionInput, which only Execute assigns, so calling this before
                ' Execute raises a NullReferenceException that is not caught here.
                writer.WriteElementString("TermNo", _pFunctionInput.TermNo)
                writer.WriteElementString("RequestId", RequestId)
                writer.WriteEndElement()
            End Using
            ' The method returns 0 whenever it completes; an exception from the writer propagates
            ' to the caller.
            RequestXML = sb.ToString()
            Return 0
        End Function

        Public Function ExecuteXml(ByVal xml As String) As Integer Implements Interfaces.ICommand.ExecuteXml
            Dim rc As Integer
            Dim response = ""
            Try
                If _input Is Nothing Then
                    _input = New Request
                End If
                rc = _deal.PerformingTransactionXml(xml, response)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            ' A failed or throwing send returns before ResponseXML is touched.
            If rc <> ErrorCode.Succeeded Then Return rc
            ResponseXML = response
            rc = ParseResponseXml()
            If rc = ErrorCode.Succeeded Then
                rc = XmlParse()
            End If
            Return rc
        End Function
    End Class

End Namespace
