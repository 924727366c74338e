Imports EvtetecPayment

Namespace Classes.XML
    ''' <summary>
    ''' The base of the commands: the request and response XML and the fields read from them.
    ''' </summary>
    Public MustInherit Class CXmlCommand
        Public Property ResponseXML As String
        Public Property RequestXML As String
        Public Property TransactionId As String
        Public Property CustomerReceipt As String
        Public Property MerchantReceipt As String
        Public Property DepositReport As String
        Public Property TerminalId As String
        Public Property RequestId As String
        Public Property Amount As String
        Public Property Pan As String
        Public Property Command As String
        Public Property ResultCode As Integer
        Public Property TimeoutInSeconds As Integer

        Public MustOverride Function BuildRequestXml() As Integer

        ''' <summary>
        ''' Reads ResultCode from the response. 10053 for an empty response, 20022 for one that
        ''' does not parse.
        ''' </summary>
        Public Overridable Function ParseResponseXml() As Integer
            If String.IsNullOrEmpty(ResponseXML) Then
                Return 10053
            End If
            Globals.Opener.AddToLog(String.Format("XML Response is {0}", ResponseXML), True)
            Try
                Dim element As XElement = XElement.Parse(ResponseXML).Element("ResultCode")
                If element IsNot Nothing Then
                    ResultCode = CInt(element.Value)
                End If
                Return 0
            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
        End Function

        ''' <summary>
        ''' Shows the response on the main window. 20022 when it can't be shown.
        ''' </summary>
        Public Function XmlParse() As Integer
            Try
                Globals.Opener.Show_INT_OT(ResponseXML)
            Catch ex As Exception
                Return ErrorCode.CoreParseError
            End Try
            Globals.Opener.txtResponse.Text = ResponseXML
            Return 0
        End Function
    End Class
End Namespace
