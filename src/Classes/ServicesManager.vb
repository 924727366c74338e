Imports System.ServiceProcess

Namespace Classes
    ''' <summary>
    ''' Starts and stops a Windows service by name; a failure gives the exception's message, and
    ''' where the system has no service manager, that the service was not found.
    ''' </summary>
    Public Class ServicesManager
        Private Shared ReadOnly WaitTime As TimeSpan = TimeSpan.FromSeconds(10)

        Public Shared Function StartService(name As String) As String
            Try
                Using sc As New ServiceController(name)
                    sc.Start()
                    sc.WaitForStatus(ServiceControllerStatus.Running, WaitTime)
                End Using
                Return "Service " & name & " started"
            Catch ex As NotImplementedException
                Return NotFound(name)
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        Public Shared Function StopService(name As String) As String
            Try
                Using sc As New ServiceController(name)
                    sc.Stop()
                    sc.WaitForStatus(ServiceControllerStatus.Stopped, WaitTime)
                End Using
                Return "Service " & name & " stopped"
            Catch ex As NotImplementedException
                Return NotFound(name)
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ' Mono has no service manager outside Windows, so no service of any name can be found there.
        Private Shared Function NotFound(name As String) As String
            Return "Service " & name & " was not found on this computer"
        End Function
    End Class
End Namespace
