Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Forms
''' <summary>
''' Listens on a TCP address and port while shown and lists each line the clients send.
''' </summary>
Public Class SwipeListener
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created in the constructor, started in Shown and stopped in FormClosed; the accept loop uses
    ''' it from a background thread.
    ''' </summary>
    Private ReadOnly _listener As TcpListener

    Public Sub New(address As IPAddress, port As Integer)
        InitializeComponent()
        _listener = New TcpListener(address, port)
        Me.Text = String.Format("Swipe Listener {0}:{1}", address, port)
    End Sub

    Private Sub SwipeListener_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' The port is bound here, so a port in use or an address not on this machine fails
            ' here; the error is listed and no accept thread starts.
            _listener.Start()
        Catch ex As SocketException
            lstSwipes.Items.Add("Can't start: " & ex.Message)
            Return
        End Try
        ' AcceptTcpClient blocks, so accepting runs off the UI thread; as a background thread it
        ' won't keep the process alive.
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub SwipeListener_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stopping the listener ends the accept loop (AcceptTcpClient throws).
        _listener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                Dim client As TcpClient = _listener.AcceptTcpClient()
                ' Each client gets its own reader thread, so a client that stays connected doesn't
                ' stop others from being accepted.
                Dim t As New Thread(AddressOf ReadClient) With {.IsBackground = True}
                t.Start(client)
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    ' Reads one client's lines until it disconnects.
    Private Sub ReadClient(state As Object)
        Try
            Using client As TcpClient = DirectCast(state, TcpClient)
                Using reader As New StreamReader(client.GetStream())
                    ' ReadLine gives Nothing once the client closes its side, which ends the loop.
                    Dim line As String = reader.ReadLine()
                    While line IsNot Nothing
                        AddLine(line)
                        line = reader.ReadLine()
                    End While
                End Using
            End Using
        Catch ex As Exception
            ' The client went away or the form was closed.
        End Try
    End Sub

    Private Sub AddLine(line As String)
        ' Lines arriving after the form is disposed are dropped.
        If IsDisposed Then Return
        If InvokeRequired Then
            ' Reader threads land here; BeginInvoke reruns this method on the UI thread without
            ' waiting, so a reader never blocks on the UI.
            BeginInvoke(New Action(Of String)(AddressOf AddLine), line)
            Return
        End If
        lstSwipes.Items.Add(line)
    End Sub

    Private Sub InitializeComponent()
        Me.lstSwipes = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lstSwipes
        '
        Me.lstSwipes.Location = New System.Drawing.Point(12, 12)
        Me.lstSwipes.Name = "lstSwipes"
        Me.lstSwipes.Size = New System.Drawing.Size(400, 250)
        '
        'SwipeListener
        '
        Me.ClientSize = New System.Drawing.Size(424, 274)
        Me.Controls.Add(Me.lstSwipes)
        Me.Name = "SwipeListener"
        Me.Text = "Swipe Listener"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lstSwipes As System.Windows.Forms.ListBox
End Class
End Namespace
