Imports EvtetecPayment

Namespace Classes.APIFunctions
    ''' <summary>
    ''' Runs the selected command, with the waiting message shown meanwhile.
    ''' </summary>
    Public Class CApiFunction
        Private _deal As New RequestTreatment

        ''' <summary>
        ''' Sends qaXml as given when it is set, else lets the command build its request.
        ''' </summary>
        Public Function ExecuteApiFunction(input As CFunctionInput, qaXml As String) As Integer
            Dim rc As Integer
            Globals.Opener.PublicMessageFormShow(True)
            Try
                If String.IsNullOrEmpty(qaXml) Then
                    rc = input.Command.Execute(_deal)
                Else
                    rc = input.Command.ExecuteXml(qaXml)
                End If
            Catch ex As Exception
                Globals.DllLog(ex.Message)
                rc = ErrorCode.CoreGeneralError
            Finally
                Globals.Opener.PublicMessageFormShow(False)
            End Try
            Dim requestXml As String = Globals.Opener.txtRequestXML.Text
            Globals.Opener.DisplayXmlOnXmlViewer(requestXml)
            Globals.Opener.DisplayHTTPRequestOnXmlViewer(Globals.HTTPRequest.BuildRequest(requestXml))
            Return rc
        End Function
    End Class
End Namespace
