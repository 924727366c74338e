Imports System.IO
Imports EvtetecPayment
Imports UtilsLib

Namespace Classes
    ''' <summary>
    ''' State shared by the main window and the commands.
    ''' </summary>
    Public Module Globals
        Public Opener As Forms.FrmMain
        Public FunctionInput As CFunctionInput
        Public steps As Forms.FrmSteps
        Public myDelegates As MyDelegates
        Public renameForm As Forms.FrmRename
        Public AshraitPCIDll As New CAshraitPCIDll
        Public HTTPRequest As New CHTTPRequest
        Public LastTrans As New CLastTrans
        Public LastTransString As String = ""
        Public BuildXmlButton As Boolean

        ''' <summary>
        ''' Sets the request's command number from the function being run.
        ''' </summary>
        Public Sub CommandInit(deal As RequestTreatment, input As Request)
            If FunctionInput IsNot Nothing Then
                input.Command = CInt(FunctionInput.ApiFunctionCode).ToString()
            End If
        End Sub

        ''' <summary>
        ''' Adds the line to the main window's log and, when LogEnabled is "1", to the log file.
        ''' </summary>
        Public Sub DllLog(text As String)
            Opener?.AddToLog(text, True)
            If UtilsL.ConfigIniValue(UtilsL.ConfigIniType.LogEnabled) = "1" Then
                Dim logFile As String = Path.Combine(UtilsL.ConfigIniValue(UtilsL.ConfigIniType.GeneralPath), "SmartRetailTester.log")
                File.AppendAllText(logFile, Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & text & Environment.NewLine)
            End If
        End Sub

        Public Class RegistryManager
            Public Shared GeneralOptions As New RegistryClasses.CGeneralOptions
        End Class

        Public Class ErrorHandler
            Public Shared Function GetResultDescription(code As Integer) As String
                Return DictionaryHelp.GetText("ResultCode" & code, "Unknown error")
            End Function

            Public Shared Sub HandleError(code As Integer)
                Opener.ShowErrorHandler(GetResultDescription(code) & " (Error code " & code & ")")
            End Sub
        End Class

        ''' <summary>
        ''' The connection settings handed to the PCL library.
        ''' </summary>
        Public Class CAshraitPCIDll
            Public SerialPortNumber As Short
            Public SerialPortSpeedCode As Short
            Public TerminalId As String
            Public TimeoutInSeconds As Short
            Public TcpPortNumber As Integer
        End Class

        ''' <summary>
        ''' The settings of the HTTP interface, and the HTTP request that carries a request's XML.
        ''' </summary>
        Public Class CHTTPRequest
            Public TerminalId As String
            Public TimeoutInSeconds As Short
            Public TerminalIpAddress As String
            Public TerminalTcpPortNumber As Integer

            Public Function BuildRequest(xml As String) As String
                Return "POST / HTTP/1.1" & vbCrLf &
                       "Host: " & TerminalIpAddress & ":" & TerminalTcpPortNumber & vbCrLf &
                       "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                       "Content-Length: " & Text.Encoding.UTF8.GetByteCount(xml) & vbCrLf & vbCrLf & xml
            End Function
        End Class

        ''' <summary>
        ''' The last approved transaction, which a cancel refers to.
        ''' </summary>
        Public Class CLastTrans
            Public Uid As String = ""
            Public DateTime As String = ""
            Public Amount As String = ""
            Public AuthManpikNo As String = ""
            Public AuthSolekNo As String = ""
            Public AuthCodeManpik As String = ""
        End Class
    End Module
End Namespace
