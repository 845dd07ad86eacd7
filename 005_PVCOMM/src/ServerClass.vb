Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

'''<summary>
''' The program's own TCP server, used by the vision server (PVCOMM) and the remote server.
''' Each line a client sends is raised as IncomingMessage, and the Response the handler sets is
''' sent back to that client. With MainForm set, the handlers run on its thread.
'''</summary>
Public Class ServerClass
    Public Shared TraceEnable As Boolean = False
    Public MainForm As System.Windows.Forms.Form

    Public Event IncomingMessage(ByVal Message As String, ByVal SenderIP As String, ByRef Response As String)
    Public Event DiagnosticMessage(ByVal Message As String)
    Public Event ConnectionClosed()

    Private svPort As Integer
    Private svListener As TcpListener
    Private svThread As Thread
    Private svClients As New ArrayList
    Private traceBuffer As New ArrayList

    '''<summary>
    ''' Creates the server for the port; StartNow starts it at once, otherwise StartServer does.
    '''</summary>
    Public Sub New(ByVal Port As Integer, ByVal StartNow As Boolean)
        svPort = Port
        If StartNow Then StartServer()
    End Sub

    '''<summary>
    ''' Listens on the port; throws when another program holds it.
    '''</summary>
    Public Sub StartServer()
        If svListener IsNot Nothing Then Exit Sub
        svListener = New TcpListener(IPAddress.Any, svPort)
        Try
            svListener.Start()
        Catch
            svListener = Nothing
            Throw
        End Try
        svThread = New Thread(AddressOf AcceptLoop)
        svThread.IsBackground = True
        svThread.Name = "ServerClass " & svPort
        svThread.Start()
        RaiseEvent DiagnosticMessage("Listening on port " & svPort)
    End Sub

    Public Sub StopServer()
        Dim l As TcpListener = svListener
        svListener = Nothing
        If l IsNot Nothing Then l.Stop()
        SyncLock svClients
            For Each c As TcpClient In svClients
                c.Close()
            Next
            svClients.Clear()
        End SyncLock
    End Sub

    Public Function GetTraceBuffer() As ArrayList
        SyncLock traceBuffer
            Return New ArrayList(traceBuffer)
        End SyncLock
    End Function

    Public Sub ClearTraceBuffer()
        SyncLock traceBuffer
            traceBuffer.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        Dim l As TcpListener = svListener
        Try
            Do
                Dim c As TcpClient = l.AcceptTcpClient()
                SyncLock svClients
                    svClients.Add(c)
                End SyncLock
                Dim t As New Thread(AddressOf ClientLoop)
                t.IsBackground = True
                t.Start(c)
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub ClientLoop(ByVal state As Object)
        Dim c As TcpClient = CType(state, TcpClient)
        Dim ip As String = CType(c.Client.RemoteEndPoint, IPEndPoint).Address.ToString
        RaiseEvent DiagnosticMessage("Connection from " & ip)
        Try
            Dim strm As NetworkStream = c.GetStream
            Dim rd As New StreamReader(strm, System.Text.Encoding.ASCII)
            Do
                Dim line As String = rd.ReadLine
                If line Is Nothing Then Exit Do
                Dim resp As String = ""
                Trace("<- " & ip & ": " & line & vbCrLf)
                OnMainForm(Sub() RaiseEvent IncomingMessage(line, ip, resp))
                If Not String.IsNullOrEmpty(resp) Then
                    Trace("-> " & resp)
                    Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(resp)
                    strm.Write(b, 0, b.Length)
                End If
            Loop
        Catch ex As Exception
            RaiseEvent DiagnosticMessage(ex.Message)
        End Try
        c.Close()
        SyncLock svClients
            svClients.Remove(c)
        End SyncLock
        RaiseEvent DiagnosticMessage("Connection closed " & ip)
        If svListener IsNot Nothing Then OnMainForm(Sub() RaiseEvent ConnectionClosed())
    End Sub

    Private Sub OnMainForm(ByVal work As System.Windows.Forms.MethodInvoker)
        Dim f As System.Windows.Forms.Form = MainForm
        If f IsNot Nothing AndAlso f.IsHandleCreated AndAlso f.InvokeRequired Then
            f.Invoke(work)
        Else
            work()
        End If
    End Sub

    Private Sub Trace(ByVal s As String)
        If Not TraceEnable Then Exit Sub
        SyncLock traceBuffer
            traceBuffer.Add(s)
        End SyncLock
    End Sub
End Class
