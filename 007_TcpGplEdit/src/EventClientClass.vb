' Runs a background thread that keeps a TCP connection to port 1403 of the given address and reads
' a byte stream of framed event messages. Each message is decoded into a GPLEventObj, and batches
' of them are delivered through GplEvent on the UI thread of the supplied form. Received bytes
' pile up in a buffer. FindEvent locates each complete frame, DecodeMessage splits it into fields,
' and QueueEvent merges it into a pending list. That list is raised at once when no batch window
' is open, and otherwise is held until PollEvent finds the 100 ms window expired.
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class EventClientClass

    Public Const MaxOutputLines As Integer = 2100

    ''' <summary>
    ''' Size set as the socket receive buffer; the read array in ClientEventThread is declared with
    ''' this as its upper bound, so it holds one byte more.
    ''' </summary>
    Private Const bufferSize As Integer = 4096
    Dim evClient As TcpClient
    Dim evSocket As Socket
    Dim ipAddress As String
    Dim isEvents As Boolean
    Dim bEnabled As Boolean
    Dim ClientThread As Thread 'client thread
    Dim eventForm As System.Windows.Forms.Form

    ''' <summary>
    ''' Never assigned, so it keeps the default Date value and marks that no batch window is open.
    ''' </summary>
    Private NullTime As Date
    ''' <summary>
    ''' End of the current 100 ms batch window, or NullTime when none is open.
    ''' </summary>
    Private eventListTime As Date
    ''' <summary>
    ''' Events waiting for delivery, at most one per event code because QueueEvent merges them;
    ''' Nothing when none are pending.
    ''' </summary>
    Private eventList As ArrayList

    ''' <summary>
    ''' Framing bytes: each message sits between an l_angle E_char r_angle start tag and an l_angle
    ''' slash E_char r_angle end tag, with L_char tags around a length and S_char tags around status
    ''' text.
    ''' </summary>
    Private Const l_angle As Byte = 60
    Private Const r_angle As Byte = 62
    Private Const slash As Byte = 47
    Private Const E_char As Byte = 69
    Private Const L_char As Byte = 76
    Private Const S_char As Byte = 83

    ''' <summary>
    ''' Raised on the form's UI thread with a batch list that the class no longer references
    ''' afterwards.
    ''' </summary>
    Event GplEvent(ByVal e As ArrayList)

    Public Sub New(ByVal IpAddress As String, ByVal evForm As System.Windows.Forms.Form)
        Me.ipAddress = IpAddress
        eventForm = evForm
    End Sub
    Private Delegate Sub RaiseMainEventDelegate(ByVal e As ArrayList)

    Public Sub StartClientThread()
        ClientThread = New Thread(AddressOf ClientEventThread)
        ClientThread.Name = "GPLEvents"
        ClientThread.Priority = ThreadPriority.BelowNormal
        ' Set before Start so the receive loop does not exit on its first check.
        bEnabled = True
        ClientThread.Start()
    End Sub

    Public Sub StopClientThread()
        ' The receive loop checks this each time Receive returns, which happens within about the
        ' 100 ms timeout, so Join normally succeeds well inside the 5 s.
        bEnabled = False
        If ClientThread IsNot Nothing Then
            If Not ClientThread.Join(5000) Then
                ClientThread.Interrupt()
                ClientThread.Abort()
                Console.WriteLine("Aborting Event Thread")
            End If
        End If
        ' DisConnect leaves isEvents set, so clearing it here lets a later StartClientThread
        ' connect again.
        isEvents = False
    End Sub


    Public ReadOnly Property isConnected As Boolean
        Get
            If evSocket Is Nothing OrElse Not evSocket.Connected Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Drops the pending output entry so its gathered text is not delivered with the next batch;
    ''' stopping after one removal keeps the index valid, and QueueEvent leaves only one entry per
    ''' code.
    ''' </summary>
    Public Sub ClearOutput()
        Dim i As Integer
        Dim m As GPLEventObj

        If eventList Is Nothing Then
            Exit Sub
        End If
        For i = 0 To eventList.Count - 1
            m = eventList(i)
            If m.EventCode = GPLEventObj.GPLEvents.EventOutput Then
                eventList.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    Private Function ConnectEvents(ByVal IpAddress As String, ByVal Port As Integer) As Boolean
        ' Starting GPL Event
        Try

            ' An open connection is reused; the receive loop and StopClientThread clear isEvents
            ' to force a new one.
            If Not isEvents Then
                evClient = New TcpClient
                evSocket = evClient.Client
                evSocket.NoDelay = True
                Communications.GplSetConnection(evClient)
                evSocket.ReceiveBufferSize = bufferSize
                ' Receive then fails with a timeout at least every 100 ms, so the loop can run
                ' PollEvent and see bEnabled while idle.
                evSocket.ReceiveTimeout = 100
                Dim ipA As System.Net.IPAddress = System.Net.IPAddress.Parse(IpAddress)
                evSocket.Connect(ipA, Port)

                isEvents = True
            End If

        Catch ex As Exception

            ' The client is closed before the error goes up to ClientEventThread, which logs it
            ' and ends the thread.
            isEvents = False
            evClient.Close()
            Throw ex
        End Try
        Return isEvents
    End Function

    Private Function DisConnect() As Boolean

        Try
            If evClient IsNot Nothing Then
                evClient.Close()
                Communications.GplClearConnection(evClient)
                evClient = Nothing
            End If

        Catch ex As Exception
            isEvents = False
        End Try
    End Function


    Private Sub DoRaiseMainEvent(ByVal e As ArrayList)
        RaiseEvent GplEvent(e)
    End Sub

    ''' <summary>
    ''' Invoke waits for the handlers to finish, so the client thread reads nothing until they
    ''' return; with no form the batch is dropped.
    ''' </summary>
    Private Sub RaiseMainEvent(ByVal e As ArrayList)
        If eventForm Is Nothing Then
            Return
        End If
        Dim params(0) As Object
        params(0) = e
        eventForm.Invoke(New RaiseMainEventDelegate(AddressOf DoRaiseMainEvent), params)
    End Sub


    ''' <summary>
    ''' The newest earlier entry with the same code is removed, and for output events its text is
    ''' put in front of the new text. Output therefore concatenates in arrival order, while other
    ''' codes keep only their latest state.
    ''' </summary>
    Private Sub QueueEvent(ByVal nMess As GPLEventObj)
        If eventList Is Nothing Then
            eventList = New ArrayList
        Else
            Dim code As GPLEventObj.GPLEvents
            Dim oldLevel As Integer
            code = nMess.EventCode
            oldLevel = eventList.Count
            For i = oldLevel - 1 To 0 Step -1
                Dim m As GPLEventObj = eventList(i)
                If code = m.EventCode Then
                    If code = GPLEventObj.GPLEvents.EventOutput Then
                        nMess.EventData = m.EventData & nMess.EventData
                    End If
                    eventList.RemoveAt(i)
                    Exit For
                End If
            Next
        End If
        eventList.Add(nMess)
        ' With no window open the batch is raised now and a 100 ms window opens. Example: events
        ' at 0, 30 and 60 ms give one raise at 0 ms, then one holding the last two once PollEvent
        ' runs after 100 ms.
        If eventListTime = NullTime OrElse eventList.Count > 1000 Then
            RaiseMainEvent(eventList)
            ' The raised list now belongs to the handler, so a fresh list is started instead of
            ' reusing this one.
            eventList = Nothing
            eventListTime = Date.Now.AddMilliseconds(100)
        End If

    End Sub

    Private Sub PollEvent()
        ' Closes an expired window and flushes what gathered inside it, so the next event goes out
        ' at once.
        If eventListTime <> NullTime AndAlso Date.Now > eventListTime Then
            eventListTime = NullTime
            If eventList IsNot Nothing Then
                RaiseMainEvent(eventList)
                eventList = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans arr from sindex for a complete frame. On success stt is 0, sindex points just past the
    ''' start tag and eindex at the l_angle of the end tag. If the buffer ends before a frame
    ''' completes, stt is 1 and both indexes are left unchanged; a malformed length tag throws.
    ''' </summary>
    Private Shared Sub FindEvent(ByRef arr As Byte(), ByRef sindex As Integer, ByRef eindex As Integer, ByRef stt As Integer)
        Dim ln As Integer
        Dim olds As Integer
        Dim i As Integer

        ln = arr.Length
        i = sindex - 1
        Do
            i = Array.IndexOf(Of Byte)(arr, l_angle, i + 1)
            If i < 0 Then Exit Do
            If i + 2 >= ln Then Exit Do
            If arr(i + 1) = E_char AndAlso arr(i + 2) = r_angle Then
                ' Found a beginning of a response class
                i += 3
                olds = i
                i = Array.IndexOf(Of Byte)(arr, l_angle, i)
                If i >= 0 Then
                    If i + 3 >= ln Then Exit Do
                    ' A length tag follows the start tag. Its digits give the byte count of the
                    ' data after the closing length tag, and that data is skipped so l_angle bytes
                    ' inside it are not taken as tags.
                    If arr(i + 1) = L_char AndAlso arr(i + 2) = r_angle Then
                        ' Possibly Found response class
                        Dim dLen As Integer
                        Dim dStart As Integer = i + 3
                        i = Array.IndexOf(Of Byte)(arr, l_angle, dStart)
                        If i < 0 Then Exit Do
                        If i + 4 >= ln Then Exit Do
                        If arr(i + 1) = slash AndAlso arr(i + 2) = L_char AndAlso arr(i + 3) = r_angle Then
                            ' Possibly Found Response Class
                            dLen = Encoding.UTF8.GetString(arr, dStart, i - dStart)
                            If dLen > 0 Then
                                ' Example: the closing length tag at i = 20 with digits 5 gives 5
                                ' + 20 + 4 = 29, the first byte after the data.
                                dLen = dLen + i + 4
                                If dLen >= ln Then Exit Do
                                i = Array.IndexOf(Of Byte)(arr, l_angle, dLen)
                                If i < 0 OrElse i + 3 >= ln Then
                                    Exit Do
                                End If
                            Else
                                GoTo FOUNDERR
                            End If
                        Else
                            GoTo FOUNDERR
                        End If
                    End If
                    ' Walks l_angle bytes up to the end tag; reaching the buffer end means the
                    ' frame is still arriving.
                    Do While arr(i + 1) <> slash OrElse arr(i + 2) <> E_char OrElse arr(i + 3) <> r_angle
                        i = Array.IndexOf(Of Byte)(arr, l_angle, i + 1)
                        If i < 0 OrElse i + 3 >= ln Then
                            stt = 1
                            Exit Sub
                        End If
                    Loop
                    sindex = olds
                    eindex = i
                    stt = 0
                    Exit Sub
                End If
            Else
                Continue Do
            End If
            Exit Do
        Loop
        stt = 1
        Exit Sub
FOUNDERR:
        Throw New Exception("EventClient Class: Message Parsing Error")
    End Sub

    ''' <summary>
    ''' Reconnects after the peer closes. Any other exception, including a failed connect, is logged
    ''' and ends the thread.
    ''' </summary>
    Private Sub ClientEventThread()
        Dim obuff As Byte() = Nothing
        Dim arr(bufferSize) As Byte
        Dim len As Integer
        Try

            Do
                If ConnectEvents(ipAddress, 1403) Then
                    ' Partial bytes and pending events from the previous connection are discarded.
                    Array.Resize(obuff, 0)
                    eventList = Nothing
                    eventListTime = NullTime
                    Do

                        Try
                            evSocket.Blocking = True
                            len = evSocket.Receive(arr)
                        Catch ex As SocketException
                            Select Case ex.ErrorCode
                                Case 10060 ' timeout
                                Case 10035 'WouldBlock assumed
                                Case Else
                                    Throw ex
                            End Select
                            len = -1 ' return if times out or would block
                        End Try
                        If Not bEnabled Then
                            ' Exit Try leaves both loops and falls through to DisConnect.
                            Exit Try
                        End If
                        PollEvent()

                        If len < 0 Then
                            Continue Do
                        End If
                        ' Zero bytes means the peer closed the connection: it is closed here too, so
                        ' ConnectEvents opens a new one.
                        If len = 0 Then
                            DisConnect()
                            ' DisConnect leaves isEvents set when it succeeds; clearing it is what
                            ' makes ConnectEvents build a new client.
                            isEvents = False
                            Exit Do
                        End If
                        ' obuff holds bytes not yet consumed by a complete frame; new data is
                        ' appended after them.
                        Dim sofs As Integer = obuff.Length
                        Array.Resize(obuff, sofs + len)
                        Array.Copy(arr, 0, obuff, sofs, len)
                        Dim sindex As Integer = 0
                        Dim eindex As Integer
                        Dim stt As Integer
                        FindEvent(obuff, sindex, eindex, stt)
                        If stt <= 0 Then
                            Do
                                Dim nMess As GPLEventObj
                                nMess = DecodeMessage(obuff, sindex, eindex)
                                QueueEvent(nMess)
                                ' Moves past the four-byte end tag to where the next search
                                ' starts.
                                sindex = eindex + 4
                                FindEvent(obuff, sindex, eindex, stt)
                            Loop While stt = 0
                            ' Moves the unconsumed tail to the front; while no frame completes,
                            ' obuff keeps growing.
                            len = obuff.Length - sindex
                            Array.Copy(obuff, sindex, obuff, 0, len)
                            Array.Resize(obuff, len)
                        End If
                    Loop
                Else
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            Console.WriteLine("ClientEventThread: " & ex.Message)
        End Try
        DisConnect()
    End Sub

    ''' <summary>
    ''' Decodes the frame body between spos and epos, where text before the first tag is
    ''' code,thread. A length-tag body carries data whose size the tag gives, a status-tag body
    ''' carries code,string, and a body with no tag yields only the code from its first byte.
    ''' </summary>
    Private Function DecodeMessage(ByRef msg() As Byte, ByVal spos As Integer, ByVal epos As Integer) As GPLEventObj
        Dim e As New GPLEventObj
        Dim evstart As Integer = -1
        Dim evend As Integer = -1
        Dim evtxtstart As Integer = -1
        Dim evtxtend As Integer = -1
        Dim i, len As Integer

        i = Array.IndexOf(Of Byte)(msg, l_angle, spos, epos - spos)
        If i >= 0 Then
            If i + 3 > epos Then GoTo BADMESSAGE
            Select Case msg(i + 1)
                Case L_char
                    If msg(i + 2) <> r_angle Then GoTo BADMESSAGE
                    evstart = i
                    i = Array.IndexOf(Of Byte)(msg, l_angle, i + 1, epos - i)
                    If i < 0 OrElse i + 3 > epos OrElse Not (msg(i + 1) = slash AndAlso msg(i + 2) = L_char AndAlso msg(i + 3) = r_angle) Then
                        GoTo BADMESSAGE
                    End If
                    evend = i
                Case S_char
                    ' The status tags are eight and nine bytes long, and only their first, second
                    ' and last bytes are checked.
                    If i + 7 > epos OrElse msg(i + 7) <> r_angle Then GoTo BADMESSAGE
                    evtxtstart = i
                    i = Array.IndexOf(Of Byte)(msg, l_angle, i + 1, epos - i)
                    If i < 0 OrElse i + 8 > epos OrElse Not (msg(i + 1) = slash AndAlso msg(i + 2) = S_char AndAlso msg(i + 8) = r_angle) Then
                        GoTo BADMESSAGE
                    End If
                    evtxtend = i
                Case Else
                    GoTo BADMESSAGE

            End Select
        End If


        If evtxtstart >= 0 Then
            len = evtxtstart - spos
            Dim code As String = Encoding.UTF8.GetString(msg, spos, len)
            ' Code and status fields take text by implicit conversion, so non-numeric text throws;
            ' status text after a second comma is not kept.
            Dim svals() As String = code.Split(",")
            e.EventCode = svals(0)
            e.EventThread = svals(1)
            ' Example: a status open tag at 10 and a close tag at 30 give 30 - 10 - 8 = 12 bytes
            ' of status starting at 18.
            len = evtxtend - evtxtstart - 8
            Dim s2 As String = Encoding.UTF8.GetString(msg, evtxtstart + 8, len)
            svals = s2.Split(",")
            e.StatusCode = svals(0)
            e.StatusString = svals(1)
        ElseIf evstart >= 0 Then
            Dim s1 As String
            len = evstart - spos
            s1 = Encoding.UTF8.GetString(msg, spos, len)
            Dim svals() As String = s1.Split(",")
            e.EventCode = svals(0)
            e.EventThread = svals(1)
            ' Example: header 3,7 at offsets 0 to 2 puts the length tag at 3, its digits 5 at 6
            ' and the closing tag at 7. 7 - 3 - 3 = 1 digit byte, and the data is the 5 bytes from
            ' 11.
            len = evend - evstart - 3
            len = Encoding.UTF8.GetString(msg, evstart + 3, len)
            Dim s2 As String = Encoding.UTF8.GetString(msg, evend + 4, len)
            e.EventData = s2
        Else
            ' Only the first byte is read, so the code must be a single digit.
            e.EventCode = Encoding.UTF8.GetString(msg, spos, 1)
        End If

        Return e
BADMESSAGE:
        Throw New Exception("EventClient Class: Message Format Error")

    End Function


End Class


''' <summary>
''' One decoded event: the status form fills StatusCode and StatusString, the length form fills
''' EventData, and both fill EventThread.
''' </summary>
Public Class GPLEventObj
    Public StatusString As String
    Public StatusCode As Integer
    Public EventCode As GPLEvents
    Public EventThread As String
    Public EventData As String
    Public EventValid As Boolean = False
    ''' <summary>
    ''' Matched against the numeric text of each message's code field by implicit conversion.
    ''' </summary>
    Enum GPLEvents
        EventPowerState = 0
        EventThreadState = 1
        EventErrorStatus = 2
        EventOutput = 3
    End Enum

End Class
