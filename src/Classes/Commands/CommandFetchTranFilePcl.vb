' Fetches transaction records from a file in pages. Execute copies FileNo, CurrentRecord,
' RecordsPerRequest and TermNo into the shared Request, logs it and calls GetTranFile. GetTranFile
' clears the record views, sends through the instance's _deal and lists each returned record on
' Opener. The result code and its description are then shown on Opener. On success, this class's
' ParseResponseXml logs paging values and decodes the first Record, and the inherited XmlParse
' follows. ExecuteXml sends caller-supplied XML through _deal with the same parse order.
Imports EvtetecPayment
Imports System.Xml
Imports System.Xml.Linq


Namespace Classes.Commands
    Public Class CommandFetchTranFilePcl
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _output As New GlobalObject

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
            _pFunctionInput = FunctionInput
            CommandInit(deal, _input)
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            _input.FileNo = _pFunctionInput.FileNo
            _input.CurrentRecord = _pFunctionInput.CurrentRecord
            _input.RecordsPerRequest = _pFunctionInput.RecordsPerRequest
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            Opener.ClearOutputFields()
            Opener.AddToLog(GetXml(), True)
            ' rc is the library result of GetTranFile, or CoreGeneralError when it throws.
            Dim rc As Short
            Try
                ' Build-only mode returns 0 without a send, leaving Opener's result fields as they
                ' were.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                ' GetTranFile sends through this instance's _deal, not the deal argument, which
                ' only reaches CommandInit.
                rc = GetTranFile()
                ResponseXML = _output.Xml
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            ' Code and description are shown for success and failure alike, including
            ' CoreGeneralError after an exception.
            Opener.ResultCode = rc
            Opener.ResultDescription = ErrorHandler.GetResultDescription(rc)
            If rc <> ErrorCode.Succeeded Then
                Return rc
            End If
            ResponseXML = _output.Xml
            rc = ParseResponseXml()
            If rc = ErrorCode.Succeeded Then
                rc = XmlParse()
            End If
            Return rc
        End Function

        Public Overrides Function BuildRequestXml() As Integer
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
            If rc <> ErrorCode.Succeeded Then Return rc
            ResponseXML = response
            rc = ParseResponseXml()
            If rc = ErrorCode.Succeeded Then
                rc = XmlParse()
            End If
            Return rc
        End Function

        Public Overrides Function ParseResponseXml() As Integer
            Opener.AddToLog(String.Format("XML Response is {0}", ResponseXML), True)
            Try
                Dim xml As XElement = XElement.Parse(ResponseXML)
                Dim element As XElement = xml.Element("ResultCode")
                If element IsNot Nothing Then
                    ' The value is stored and parsing continues whatever it is; a non-numeric
                    ' value throws and yields CoreParseError.
                    ResultCode = CType(element.Value, Integer)
                End If
                ' RecordFrom, RecordTo and TotalNumberOfRecords are only logged, each one when
                ' present.
                element = xml.Element("RecordFrom")
                If element IsNot Nothing Then
                    Opener.AddToLog($"RecordFrom - {element.Value}", True)
                End If
                element = xml.Element("RecordTo")
                If element IsNot Nothing Then
                    Opener.AddToLog($"RecordTo - {element.Value}", True)
                End If
                element = xml.Element("TotalNumberOfRecords")
                If element IsNot Nothing Then
                    Opener.AddToLog($"Total Number Of Records - {element.Value}", True)
                End If
                ' Element returns only the first Record child, so just that one is decoded and
                ' logged here, while GetTranFile lists every record from the object response.
                element = xml.Element("Record")
                If element IsNot Nothing Then
                    Opener.AddToLog($"Record before processing - {element.Value}", True)
                    ' The text is decoded to bytes and handed to Iso8583.Parse; an exception from
                    ' either step, or from indexing an empty result, returns CoreParseError.
                    Dim data() As Byte = EvtetecPayment.Record.DecodeBase64(element.Value)

                    Dim parser = EvtetecPayment.Iso8583.Parse(data)
                    If parser IsNot Nothing Then
                        Opener.AddToLog($"Record After processing - {parser(0)}", True)
                    End If

                End If
                Return ErrorCode.Succeeded
            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
        End Function
        Private Function GetTranFile() As Integer
            ' Convert.ToInt16 limits CurrentRecord to -32768 through 32767; e.g. 40000 throws
            ' OverflowException, which Execute catches and turns into CoreGeneralError.
            Dim currRecord As Short = Convert.ToInt16(_input.CurrentRecord)
            Opener.listBoxBase64.Text = String.Empty
            ' Earlier Base64 text and grid rows are cleared before the send, so a failed request
            ' leaves them empty.
            Opener.DataGridView1.DataSource = Nothing : Opener.DataGridView1.Refresh()
            _input.CurrentRecord = currRecord
            Dim rc = _deal.PerformingTransactionObj(_input, _output)
            Opener.txtResponse.Text = _output.Xml
            ' Records are listed only when the response ResultCode is the string "0" and Record is
            ' present, each passed to AddToListTranBox in the order returned.
            If (_output.Response.ResultCode = "0" AndAlso _output.Response.Record IsNot Nothing) Then
                For Each record As String In _output.Response.Record
                    Opener.AddToListTranBox(record)
                Next
            End If
            Return rc
        End Function
    End Class

End Namespace
