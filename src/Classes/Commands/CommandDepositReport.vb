' Requests a deposit report for a session and date and turns the reply into text lines shown in
' Opener.txtdepositReport. Execute fills the shared Request, logs it through GetXml and sends it
' through the given RequestTreatment. It then runs this class's ParseResponseXml followed by the
' inherited XmlParse. ExecuteXml does the same from ready-made XML using the instance's own _deal.
' Each step returns a result code, and the first one that is not ErrorCode.Succeeded ends the
' call.
Imports System.Text
Imports System.Xml.Linq
Imports System.Xml
Imports EvtetecPayment

Namespace Classes.Commands
    Public Class CommandDepositReport
        Inherits Classes.XML.CXmlCommand
        Implements Interfaces.ICommand
        Private _pFunctionInput As CFunctionInput
        Private ReadOnly _deal As New RequestTreatment
        Private _input As New Request
        Private _output As New GlobalObject
        Sub New()
            CommandInit(_deal, _input)
        End Sub
        Public Overrides Function BuildRequestXml() As Integer
            Return 20006
        End Function

        Public Function IsSupported() As Boolean Implements Interfaces.ICommand.IsSupported
            Return True
        End Function

        Public Function Execute(ByRef deal As RequestTreatment) _
            As Integer Implements Interfaces.ICommand.Execute
            CommandInit(deal, _input)
            _pFunctionInput = FunctionInput
            _input.TerminalId = UtilsLib.UtilsL.ConfigIniValue(UtilsLib.UtilsL.ConfigIniType.TerminalID, "")
            _input.TermNo = _pFunctionInput.TermNo
            _input.RequestId = Now.ToString("yyyyMMddHHmmss")
            _input.SessionNumber = _pFunctionInput.Asmachta 'String
            _input.Date = _pFunctionInput.DepositDate
            Opener.AddToLog(GetXml(), True)
            Dim rc As Integer
            Try
                ' In build-only mode the request has already been logged and displayed by GetXml,
                ' and 0 is returned without sending.
                If _pFunctionInput.IsBuildXmlOnly Then Return 0
                rc = deal.PerformingTransactionObj(_input, _output)
            Catch ex As Exception
                Opener.AddToLog(ex.Message, True)
                rc = ErrorCode.CoreGeneralError
            End Try
            If rc <> ErrorCode.Succeeded Then Return rc

            ResponseXML = _output.Xml
            rc = ParseResponseXml()
            If rc = ErrorCode.Succeeded Then
                rc = XmlParse()
            End If
            Return rc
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

        Public Function GetXml() As String Implements Interfaces.ICommand.GetXml
            Dim request As String = _input.GetXml()
            Opener.txtRequestXML.Text = request
            Return request
        End Function

        Public Overrides Function ParseResponseXml() As Integer
            ' The raw response is logged before parsing, so it is visible even when parsing fails.
            Opener.AddToLog($"XML Response is {ResponseXML}", True)
            Try
                Dim xml As XElement = XElement.Parse(ResponseXML)
                ' ResultCode is only stored here, not checked, so parsing continues whatever value
                ' arrives; a non-numeric value makes CType throw and the method returns
                ' CoreParseError.
                Dim element As XElement = xml.Element("ResultCode")
                If element IsNot Nothing Then
                    ResultCode = CType(element.Value, Integer)
                End If


                ' When the DepositReport element is absent, the DepositReport property and its
                ' text box keep their earlier contents.
                element = xml.Element("DepositReport")
                If element IsNot Nothing Then
                    Dim depositReportsb As StringBuilder = New StringBuilder()
                    Dim deparr = element.Elements("Line")
                    ' Each Line child becomes one text line after HebrewReverse, in document
                    ' order; e.g. three Line elements give three lines each ending in a line
                    ' break, and no Line elements give an empty report.
                    For line As Integer = 0 To deparr.Count() - 1
                        depositReportsb.AppendLine(HebrewReverse(deparr.ElementAtOrDefault(line).Value))
                    Next

                    DepositReport = depositReportsb.ToString()
                    Opener.txtdepositReport.Text = DepositReport
                End If


                Return ErrorCode.Succeeded
            Catch ex As Exception
                ' Any failure, including malformed XML, returns CoreParseError; values set before
                ' the failure keep their new contents.
                Return ErrorCode.CoreParseError
            End Try
        End Function
    End Class

End Namespace
