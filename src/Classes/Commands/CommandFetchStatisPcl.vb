' Requests data for a terminal starting at a given record. Execute copies CurrentRecord, TermNo
' and the configured TerminalId into the shared Request, then logs and shows it. It sends the
' request through the given RequestTreatment, runs the reply through the inherited
' ParseResponseXml and XmlParse in order, and displays it only when both succeed. BuildRequestXml
' writes a Request element as indented XML into RequestXML from base-class values. ExecuteXml
' sends caller-supplied XML through the instance's own _deal.
Imports EvtetecPayment

Namespace Classes.Commands

    Public Class CommandFetchStatisPcl
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _globalObj As New GlobalObject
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
            ' D2 pads to at least two digits: 3 becomes "03", 12 stays "12", and 123 stays "123".
            _input.CurrentRecord = _pFunctionInput.CurrentRecord.ToString("D2")
            ' A new stamp is taken on every call, so a reused _input does not send an old ID.
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' Build-only mode returns 0 after the request is logged and displayed, before any
                ' send.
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
            ' A parse failure is returned before XmlParse runs and before the response is
            ' displayed.
            If Not rc = ErrorCode.Succeeded Then
                Return rc
            End If
            rc = XmlParse()
            If rc = ErrorCode.Succeeded Then
                Opener.txtResponse.Text = ResponseXML
            End If
            Return rc
        End Function

        Public Overrides Function BuildRequestXml() As Integer
            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
            settings.OmitXmlDeclaration = True
            settings.Indent = True
            settings.IndentChars = ("    ")
            Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, settings)
                writer.WriteStartElement("Request")
                writer.WriteElementString("Command", Command)
                writer.WriteElementString("TerminalId", TerminalId)
                ' Timeout comes from the base TimeoutInSeconds, and CurrentRecord is written as
                ' the fixed string "00", whatever value Execute sends.
                writer.WriteElementString("Timeout", TimeoutInSeconds.ToString())
                ' Reads _pFunctionInput, which is set only in Execute, so Execute must have run
                ' before this method.
                writer.WriteElementString("TermNo", _pFunctionInput.TermNo)
                writer.WriteElementString("CurrentRecord", 0.ToString("00"))
                writer.WriteElementString("RequestId", RequestId)
                writer.WriteEndElement()
            End Using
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
            ' A failed or throwing send returns its code before ResponseXML changes.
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
