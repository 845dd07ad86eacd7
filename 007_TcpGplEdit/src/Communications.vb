''' <summary>
''' Runs a text command session with a GPL controller over one TCP connection. Command methods build
''' an ASCII line ending in CRLF and write it through NetStrm. Except in SendCmdNoWait, they then
''' block in ReadMessageObject until the &lt;data&gt;…&lt;/status&gt; reply arrives, and
''' DecodeMessage splits it into data text and status. Helpers such as ThreadShow and
''' GetErrorMessages wrap SendCmd, GplShow or GplSet and parse that text into arrays on MessageObj
''' subclasses. Connect must come first; commands pause ComTimer during each exchange, and a failed
''' keep-alive write in its Tick latches ComTimedOut so CheckConnection throws on each later command
''' until Connect runs again.
''' </summary>
Public Class Communications

#Region "Private Variables"
    ''' <summary>
    ''' Nothing until Connect and again after DisConnect. IsConnected treats Nothing as not
    ''' connected, and every command checks that before touching NetStrm.
    ''' </summary>
    Private comClient As System.Net.Sockets.TcpClient
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread's message loop. Connect sets a 20000 ms
    ''' interval, and commands disable it while waiting for a reply and re-enable it afterwards.
    ''' </summary>
    Private WithEvents ComTimer As New Windows.Forms.Timer
    Private gplEventPort As Integer = 1402
    ''' <summary>
    ''' When True, outgoing command text and raw incoming replies are raised through
    ''' GplLogSendMessage and GplLogRecieveMessage. It is set through EnableMessageLogging.
    ''' </summary>
    Private IsLoggingEnabled As Boolean = False
    ''' <summary>
    ''' Set only by DataIdPut when the written ID falls outside its non-modifying ranges. Nothing in
    ''' this class clears it, so callers reset it through DataModified.
    ''' </summary>
    Private bDataModified As Boolean
    ''' <summary>
    ''' Recorded only after a successful Connect and cleared when Connect throws. DisConnect leaves
    ''' this and LastPort in place.
    ''' </summary>
    Private LastIPAddress As String = ""
    Private LastPort As Integer = 0
    ''' <summary>
    ''' Chooses what ComTimer_Tick does: write a CRLF ping when True, only log to the console when
    ''' False.
    ''' </summary>
    Private ComKeepAlive As Boolean = False
    ''' <summary>
    ''' Latched True by a failed keep-alive write. CheckConnection then throws for every command,
    ''' and only Connect resets it.
    ''' </summary>
    Private ComTimedOut As Boolean = False
    ''' <summary>
    ''' All writes go through NetStrm and all reads go through RdStrm, which wraps the client's
    ''' stream. Reading the stream directly would skip characters RdStrm has already buffered.
    ''' </summary>
    Private NetStrm As System.Net.Sockets.NetworkStream
    Private RdStrm As System.IO.StreamReader
    ''' <summary>
    ''' Created by ConnectEvent and reset to Nothing at the start of every Connect call. DisConnect
    ''' stops its thread but keeps the reference.
    ''' </summary>
    Public GplEvents As EventClientClass
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised after Connect succeeds and after each command exchange that completes without an
    ''' exception.
    ''' </summary>
    Public Event GplCommTransaction()
    ''' <summary>
    ''' Carries the outgoing text including its trailing CRLF. It is raised before the write, so it
    ''' appears even if the write then fails.
    ''' </summary>
    Public Event GplLogSendMessage(ByVal Message As String)
    ''' <summary>
    ''' Carries the raw reply from the &lt;data&gt; line through the &lt;/status&gt; line. It is
    ''' raised only when a reply was read and decoded without an exception.
    ''' </summary>
    Public Event GplLogRecieveMessage(ByVal Message As String)
    ''' <summary>
    ''' Raised after a communication failure has already closed the connection through DisConnect.
    ''' </summary>
    Public Event GplCommError()
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Selects the keyword that GplShow or GplSet puts in the command. A value with no case in a
    ''' method's Select leaves that method's keyword text empty.
    ''' </summary>
    Public Enum Switch
        Thread
        DIO
        Break
        NoBreak
        SysWatch
        Variable
        Stack
        StartupLog
        ErrorLog
    End Enum
    ''' <summary>
    ''' ThreadStep maps each flag to one option word; StepNext adds none.
    ''' </summary>
    Public Enum StepFlags
        StepNext
        StepInto
        StepOver
        StepOut
        StepNoError
    End Enum
    ''' <summary>
    ''' Positions of the fields in a single-thread ThreadShow reply after splitting on CR and comma.
    ''' Member order is field order, so inserting a member shifts every lookup.
    ''' </summary>
    Private Enum TMess
        ThreadName
        ThreadState
        StatusCode
        StatusString
        ProjectName
        ProcessName
        ProcessLine
        FileName
        FileLine
    End Enum
#End Region

#Region "Connect and Disconnect"
    ''' <summary>
    ''' Returns True at once, without reconnecting, when a connection is already open. Otherwise it
    ''' opens a new TcpClient with Nagle disabled and DontRoute set, connects synchronously, then
    ''' polls Connected up to 201 times at 100 ms intervals (about 20 s) before returning False. Any
    ''' exception clears the remembered address and port and is rethrown to the caller.
    ''' </summary>
    Public Function Connect(ByVal IpAddress As String, ByVal Port As Integer) As Boolean

        ' Drops the event client reference even when the existing connection is kept, so
        ' ConnectEvent must be called again to get one.
        GplEvents = Nothing

        Try
            Connect = IsConnected()
            If Connect = False Then

                ' Resets the keep-alive period to 20 s and clears the latched timeout, so commands
                ' stop throwing GPLMessageException.
                ComTimer.Interval = 20000
                ComTimedOut = False

                comClient = New System.Net.Sockets.TcpClient()
                ' NoDelay disables Nagle's algorithm, so short command lines are sent at once
                ' instead of being held for batching.
                comClient.NoDelay = True

                ' Socket options must be set before connecting. A failure here is only logged and
                ' does not stop the connection attempt.
                GplSetConnection(comClient)

                ' IPAddress.Parse accepts only numeric address text. A host name or malformed text
                ' throws FormatException, which the Catch below rethrows after clearing state.
                Dim tAddr As Net.IPAddress = Net.IPAddress.Parse(IpAddress)
                comClient.Connect(tAddr, Port)


                Dim i As Integer
                ' TcpClient.Connect has already blocked until it connected or threw, so this loop
                ' normally exits on its first pass.
                For i = 0 To 200
                    Connect = IsConnected()
                    If Connect = True Then
                        Exit For
                    End If
                    System.Threading.Thread.Sleep(100)
                Next

                If Connect = True Then
                    ' The reader is created once per connection and must be kept for the
                    ' connection's whole life, because it buffers bytes beyond the line it
                    ' returns.
                    NetStrm = comClient.GetStream
                    RdStrm = New System.IO.StreamReader(comClient.GetStream)
                    LastIPAddress = IpAddress
                    LastPort = Port

                    ' Starts the keep-alive count only once the streams exist, since Tick writes
                    ' to NetStrm.
                    ComTimer.Enabled = True

                    RaiseEvent GplCommTransaction()
                End If
            End If

        Catch ex As Exception
            LastIPAddress = ""
            LastPort = 0
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds and starts an event client for the given address only while the command link is up.
    ''' Otherwise it returns whatever GplEvents already holds, which is Nothing right after any
    ''' Connect.
    ''' </summary>
    Public Function ConnectEvent(ByVal IpAddress As String, ByVal evForm As Windows.Forms.Form) As EventClientClass

        If IsConnected() Then
            GplEvents = New EventClientClass(IpAddress, evForm)
            GplEvents.StartClientThread()
        End If

        Return (GplEvents)
    End Function

    ''' <summary>
    ''' Closes the client, waits briefly on its socket through GplClearConnection, and stops the
    ''' event client thread. Any exception is swallowed, so the keep-alive timer is still disabled
    ''' at the end. It is called from the failure paths of ReadMessageObject, DataIdPut, DataIdGet,
    ''' both RunProject overloads and ComTimer_Tick.
    ''' </summary>
    Public Function DisConnect() As Boolean

        Try
            If Not (comClient Is Nothing) Then

                comClient.Close()
                GplClearConnection(comClient)
                ' Setting comClient to Nothing is what makes IsConnected report False, so later
                ' commands throw "Not connected" rather than write to a closed stream.
                comClient = Nothing
            End If

            If GplEvents IsNot Nothing Then
                GplEvents.StopClientThread()
            End If


        Catch ex As Exception

        End Try

        ComTimer.Enabled = False
    End Function

    ''' <summary>
    ''' Passes the call through to the event client when one exists and does nothing before
    ''' ConnectEvent.
    ''' </summary>
    Public Sub ClearOutputEvents()
        If Not GplEvents Is Nothing Then
            GplEvents.ClearOutput()
        End If
    End Sub
#End Region

#Region "Send and Recieve from Communication Buffer"
    ''' <summary>
    ''' Checks for a latched timeout, then for an open connection, pauses the keep-alive timer,
    ''' writes OutData plus CRLF as ASCII, and reads one reply. An empty OutData sends a bare CRLF
    ''' and returns an empty MessageObj without reading. Communication errors during the read come
    ''' back as objValid False with status -999, while a malformed reply throws from DecodeMessage.
    ''' </summary>
    Public Function SendCmd(ByVal OutData As String) As MessageObj

        Dim inMessage As New MessageObj

        ' CheckConnection runs before the connection test, so a latched keep-alive timeout
        ' surfaces as GPLMessageException even though comClient is already Nothing.
        CheckConnection()

        If Not IsConnected() Then
            ' If not connected to the controller, throw an exception and immediately return
            Throw New Exception("Not Connected to Controller")
        End If

        ' Disable the keep alive timer
        ComTimer.Enabled = False

        Dim OutLine As String = OutData & vbCrLf
        ' ASCII encoding turns any non-ASCII character into '?', so command text must be plain
        ' ASCII.
        Dim OutBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(OutLine)

        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(OutData & vbCrLf)
        End If

        ' Send command through comm link
        NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

        inMessage = New MessageObj

        If OutData.Length > 0 Then
            inMessage = ReadMessageObject()
        End If
        ' Re-enabling after the reply restarts the 20 s count, so a keep-alive ping goes out only
        ' after that long without a command.
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

        Return inMessage

    End Function

    ''' <summary>
    ''' Same checks and write as SendCmd, but it never reads, and the returned MessageObj is always
    ''' empty. Any reply the controller sends stays unread, so the next ReadMessageObject meets it
    ''' first when it looks for a line containing &lt;data&gt;.
    ''' </summary>
    Public Function SendCmdNoWait(ByVal OutData As String) As MessageObj

        Dim inMessage As New MessageObj

        CheckConnection()

        If Not IsConnected() Then
            ' If not connected to the controller, throw an exception and immediately return
            Throw New Exception("Not Connected to Controller")
        End If

        ' Disable the keep alive timer
        ComTimer.Enabled = False

        Dim OutLine As String = OutData & vbCrLf
        Dim OutBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(OutLine)

        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(OutData & vbCrLf)
        End If

        ' Send command through comm link
        NetStrm.Flush()
        NetStrm.Write(OutBuffer, 0, OutBuffer.Length)
        inMessage = New MessageObj

        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

        Return inMessage

    End Function

    ''' <summary>
    ''' Sends "memory" and, on status 0, parses the second and third CR-separated lines of the data,
    ''' splitting each on commas and colons and taking fields 1 and 3. Size fields are lower-cased
    ''' and stripped of leading and trailing 'm' and 'b' before conversion, so "12.5MB" becomes
    ''' 12.5. A non-zero status returns only the status, and exceptions from SendCmd or from parsing
    ''' reach the caller.
    ''' </summary>
    Public Function GetMemoryStatus() As MemoryStatusObj

        Dim mStateMsg As String
        Dim MsgStatus As New MessageObj
        Dim RetInf As New MemoryStatusObj

        mStateMsg = "memory"

        Dim sValues1 As String
        Dim sValues2 As String
        Dim sValue() As String

        Try

            MsgStatus = SendCmd(mStateMsg)
            RetInf.objRawMessage = MsgStatus.objRawMessage
            RetInf.objStatusCode = MsgStatus.objStatusCode
            RetInf.objStatusDesc = MsgStatus.objStatusDesc

            If RetInf.objStatusCode = 0 Then

                sValues1 = MsgStatus.objData
                ' Splitting on CR only leaves each later piece starting with the LF of its line
                ' break. The comma/colon split below puts that LF in field 0, which is never used.
                sValue = sValues1.Split(New Char(0) {ControlChars.Cr})

                Dim sSplit() As Char = {","c, ":"c}

                sValues1 = sValue(1)
                sValues2 = sValue(2)

                Dim sValStatus() As String = sValues1.Split(sSplit)
                Dim sHeapStatus() As String = sValues2.Split(sSplit)

                RetInf.objTotalFree = CType(sValStatus(1).ToLower.Trim(New Char() {"m"c, "b"c}), Single)
                RetInf.objNumberFree = CType(sValStatus(3), Integer)
                RetInf.objTotalUsed = CType(sHeapStatus(1).ToLower.Trim(New Char() {"m"c, "b"c}), Single)
                RetInf.objNumberUsed = CType(sHeapStatus(3), Integer)

            End If

        Catch ex As Exception
            If MsgStatus.objStatusCode < 0 Then
                RetInf.objStatusCode = MsgStatus.objStatusCode
                RetInf.objStatusDesc = MsgStatus.objStatusDesc
            Else
                Throw ex
            End If
        End Try

        Return RetInf

    End Function
#End Region

#Region "Raw Message Access"
    ''' <summary>
    ''' Reads one complete reply from RdStrm: the first loop looks for '&lt;data&gt;' in any letter
    ''' case, and the second appends lines until the accumulated text contains '&lt;/status&gt;'.
    ''' Any read failure becomes an invalid MessageObj with status -999, followed by DisConnect and
    ''' GplCommError, and is not thrown. A complete reply goes to DecodeMessage, whose format error
    ''' is thrown to the caller because that call sits outside the Try.
    ''' </summary>
    Public Function ReadMessageObject() As MessageObj
        Dim inData As String = ""
        Dim inMessageObj As New MessageObj         ' Declare inmessage object

        Try
            Dim inChar As Integer      ' Integer to store each digit read from the reader
            Dim cArray(2) As Char       ' Character array
            Dim cPtr As Integer = 0     ' Character pointer into cArray
            Dim DataStartAt As Integer
            Do
                ' Lines read before the one holding the data tag are discarded. ReadLine drops the
                ' line terminator, so CRLF is appended back; the list parsers split the decoded
                ' data on these line breaks. Nothing means the controller closed the connection.
                inData = RdStrm.ReadLine
                If inData Is Nothing Then Throw New IO.EndOfStreamException()
                inData &= vbCrLf
                DataStartAt = InStr(inData.ToLower, "<data>")
            Loop Until DataStartAt <> 0

            ' Mid is 1-based, so passing InStr's position keeps the tag itself and drops only the
            ' text before it on the same line.
            inData = Mid(inData, DataStartAt)

            ' Read all input through next response keyphrase.
            Do
                ' The test runs only after a line is read, so at least one line beyond the <data>
                ' line is consumed. Replies are therefore expected to close '</status>' on a later
                ' line.
                Dim line As String = RdStrm.ReadLine
                If line Is Nothing Then Throw New IO.EndOfStreamException()
                inData = inData & line & vbCrLf

            Loop Until InStr(inData.ToLower, "</status>") <> 0

            ' Stored here, but the object is replaced by DecodeMessage's result below, which sets
            ' objRawMessage again from the same text.
            inMessageObj.objRawMessage = inData


            ' Discards characters of code 0 that immediately follow the reply. The first other
            ' character ends the loop and is left for the next read.
            Do While RdStrm.Peek = 0
                inChar = RdStrm.Read
            Loop

        Catch ex As System.Net.Sockets.SocketException
            ' Clearing inData skips decoding below, so the caller receives this timeout object.
            inData = ""

            inMessageObj.objValid = False
            inMessageObj.objStatusCode = -999
            inMessageObj.objStatusDesc = "Communication Timeout"
            DisConnect()

            RaiseEvent GplCommError()

        Catch ex As Exception
            inData = ""

            inMessageObj.objValid = False
            inMessageObj.objStatusCode = -999
            inMessageObj.objStatusDesc = "Communication Timeout"
            DisConnect()

            RaiseEvent GplCommError()

        End Try

        If inData.Length > 0 Then
            ' Extract and decode the response.
            inMessageObj = DecodeMessage(inData)

            If IsLoggingEnabled Then
                RaiseEvent GplLogRecieveMessage(inData)
            End If

        End If

        Return inMessageObj

    End Function
#End Region

#Region "DataIdPut"
    ''' <summary>
    ''' Writes one parameter as a "PC(id,unit1,unit2,index)=value" line, reads the reply, and
    ''' replaces the caller's DataIDObj with a new object decoded from it. The value is sent bare
    ''' when the array index is 0 and in double quotes otherwise, so ID 1700, index 1 and an empty
    ''' value become PC(1700,0,0,1)="". The original ID then decides whether bDataModified is set.
    ''' </summary>
    Public Sub DataIdPut(ByRef DataID As DataIDObj)
        ' Procedure generates and sends to the GPL controller by way of the communications, a PC ID command
        ' using the information in the DataIDObj data structure.
        ' Response status for this call is returned in the DataIDObj data structure.
        Const CmdStr As String = "PC"

        CheckConnection()

        ' Saved before DataID is replaced by the decoded reply, whose ID may differ, or be 0 if
        ' the reply had no '='.
        Dim ModDataId As Integer = DataID.objDataID

        ' An ID of 0 is rejected before the connection test, so it throws even when disconnected.
        If Not DataID.objDataID <> 0 Then
            Throw (New Exception("ID not valid"))
        End If
        If Not IsConnected() Then
            Throw New Exception("Not Connected")
        End If
        Try
            ComTimer.Enabled = False
        Catch ex As Exception
            Console.WriteLine("DataIdPut: " & ex.Message)
        End Try

        Dim stringDataId As String
        If DataID.objArrayIdx = 0 Then
            stringDataId = CmdStr & "(" & _
            DataID.objDataID.ToString & "," & _
            DataID.objDataUnit1.ToString & "," & _
            DataID.objDataUnit2.ToString & "," & _
            DataID.objArrayIdx.ToString & ")=" & _
            DataID.objDataValue & vbCrLf

        Else
            stringDataId = CmdStr & "(" & _
            DataID.objDataID.ToString & "," & _
            DataID.objDataUnit1.ToString & "," & _
            DataID.objDataUnit2.ToString & "," & _
            DataID.objArrayIdx.ToString & ")=" & _
            """" & DataID.objDataValue & """" & vbCrLf

        End If

        ' Encode the outgoing command
        Dim outbuff As Byte() = System.Text.Encoding.ASCII.GetBytes(stringDataId)

        ' Log the send message if logging is enabled
        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(stringDataId)
        End If

        ' Send command through comm link
        Try
            NetStrm.Write(outbuff, 0, outbuff.Length)

        Catch ex As System.Net.Sockets.SocketException

            DataID.objStatusCode = ex.ErrorCode
            DataID.objStatusDesc = ex.Message
            Console.WriteLine("DataIdPut: " & ex.ErrorCode)
            DisConnect()
            RaiseEvent GplCommError()

        Catch ex As Exception
            DataID.objStatusCode = -999
            DataID.objStatusDesc = ex.Message
            DisConnect()
            RaiseEvent GplCommError()
        End Try

        Dim inMessageObj As New MessageObj

        ' A reply failure comes back as an invalid MessageObj, which DecodeDataID turns into
        ' status -999 with "*Communication Timeout*".
        inMessageObj = ReadMessageObject()

        ' The ByRef assignment hands the caller a new object, so other references to the old
        ' DataIDObj keep their pre-call values.
        DataID = DecodeDataID(inMessageObj)

        ' See if the data id changes the data.
        Select Case ModDataId \ 1000
            Case 0  ' System
                ' Within group 0 the hundreds digit decides. 156 \ 100 = 1 and 156 is listed, so
                ' the flag is untouched; 110 also gives 1 but is unlisted, so it sets the flag;
                ' 350 gives 3 and does nothing.
                Select Case ModDataId \ 100
                    Case 1, 2  ' Timer or memory reserved.
                        Select Case ModDataId
                            Case 156, 203, 213, 215, 241, 243, 245, 247, 248, 250
                                ' Does not modify data.
                            Case Else
                                bDataModified = True
                        End Select
                    Case 3, 4, 9    ' Do nothing.
                    Case Else
                        bDataModified = True
                End Select


            ' Groups 1, 3, 14 and 15 never set the flag. The flag is never cleared here, so an
            ' earlier True persists.
            Case 1, 3   ' Error, Call Limits
            Case 2  ' Periferial Ports / MNET
                Select Case ModDataId
                    Case 2100, 2106, 2108, 2800
                        ' Does not modify data.
                    Case Else
                        bDataModified = True
                End Select

            Case 4, 6, 7, 8, 9, 10, 11, 12, 13  ' Communication and Network Ports
                bDataModified = True


            Case 14, 15 ' Alarms and Files

            ' Group 5 and every group from 16 upward set the flag.
            Case Else   ' { 5,16-...} Reserved and Application Defined.
                bDataModified = True

        End Select
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

    End Sub

#End Region

#Region "DataIdGet"
    ''' <summary>
    ''' Sends "PD id,unit1,unit2,index" and reads the reply. A valid reply replaces the caller's
    ''' object with the decoded one; an invalid reply keeps the caller's object and copies only the
    ''' status code and text into it. Any exception inside, including DecodeMessage's format error,
    ''' disconnects, raises GplCommError and is rethrown.
    ''' </summary>
    Public Sub DataIdGet(ByRef DataId As DataIDObj)
        ' Procedure generates and sends to the GPL controller by way of the communications, a PD ID command
        ' using the information in the DataIDObj data structure.
        ' Response status for this call is returned in the DataIDObj data structure.
        Const CmdStr As String = "PD"

        CheckConnection()

        ' The ID check and the connection check throw before the Try, so they neither disconnect
        ' nor raise GplCommError.
        If Not DataId.objDataID <> 0 Then
            Throw New Exception("ID not valid")
        End If
        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If
        Try


            ComTimer.Enabled = False

            ' Set up PD command string.
            Dim gplCmd As String
            Dim OutDataBuffer As Byte()
            gplCmd = _
                CmdStr & " " & _
                DataId.objDataID.ToString & "," & _
                DataId.objDataUnit1.ToString & "," & _
                DataId.objDataUnit2.ToString & "," & _
                DataId.objArrayIdx.ToString & vbCrLf

            ' Encode the outgoing command
            OutDataBuffer = System.Text.Encoding.ASCII.GetBytes(gplCmd)

            If IsLoggingEnabled Then
                RaiseEvent GplLogSendMessage(gplCmd)
            End If

            ' Send command through comm link
            NetStrm.Write(OutDataBuffer, 0, OutDataBuffer.Length)

            Dim inMessageObj As New MessageObj

            inMessageObj = ReadMessageObject()

            If inMessageObj.objValid Then

                ' Decode the DataID Message
                DataId = DecodeDataID(inMessageObj)

            Else
                DataId.objStatusCode = inMessageObj.objStatusCode
                DataId.objStatusDesc = inMessageObj.objStatusDesc
            End If

            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()

        Catch ex As Exception

            DisConnect()
            RaiseEvent GplCommError()
            Throw ex
        End Try

    End Sub
#End Region

#Region "Unload / Run / Compile / Load project"

    ''' <summary>
    ''' Sends "UNLOAD name" with the name unchanged and copies the reply's data, status and validity
    ''' into a CmdStatus. Exceptions from the exchange are not caught here.
    ''' </summary>
    Public Function UnloadProject(ByVal ProjectName As String) As CmdStatus

        CheckConnection()

        ' A Nothing name throws NullReferenceException on this line. An empty name throws this
        ' exception, which also keeps the Substring calls below within range.
        If Not ProjectName.Length <> 0 Then
            Throw New Exception("Project Name not valid")
        End If
        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If
        ComTimer.Enabled = False

        Dim sProject As String
        Dim OutBuffer() As Byte
        Dim FirstChar As String = ProjectName.Substring(0, 1)
        Dim Remainder As String = ProjectName.Substring(1, ProjectName.Length - 1)
        Dim inMessageObj As MessageObj


        sProject = ProjectName

        sProject = "UNLOAD " & sProject & vbCrLf

        OutBuffer = System.Text.Encoding.ASCII.GetBytes(sProject)

        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(sProject)
        End If

        NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

        inMessageObj = ReadMessageObject()

        Dim CmdRsp As New CmdStatus

        CmdRsp.objResults = inMessageObj.objData
        CmdRsp.objStatusCode = inMessageObj.objStatusCode
        CmdRsp.objStatusDesc = inMessageObj.objStatusDesc
        CmdRsp.objValid = inMessageObj.objValid

        UnloadProject = CmdRsp

        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

    End Function

    ''' <summary>
    ''' Normalizes the name to one leading capital with the rest in lower case, so "myPROJ" is sent
    ''' as "Start Myproj -event", with " -bex" added when BreakOnException is set. A write or read
    ''' exception disconnects, raises GplCommError and returns a CmdStatus with status -1 and the
    ''' exception text instead of throwing.
    ''' </summary>
    Public Function RunProject(ByVal ProjectName As String, ByVal BreakOnException As Boolean) As CmdStatus

        CheckConnection()

        If Not ProjectName.Length <> 0 Then
            Throw New Exception("Project Name not valid")
        End If
        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If
        ComTimer.Enabled = False

        Dim sProject As String
        Dim OutBuffer() As Byte
        Dim FirstChar As String = ProjectName.Substring(0, 1)
        Dim Remainder As String = ProjectName.Substring(1, ProjectName.Length - 1)

        sProject = FirstChar.ToUpper & Remainder.ToLower
        Dim CmdRsp As New CmdStatus

        sProject = "Start " & sProject & " -event"
        If BreakOnException Then
            sProject = sProject & " -bex"
        End If

        sProject = sProject & vbCrLf

        OutBuffer = System.Text.Encoding.ASCII.GetBytes(sProject)
        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(sProject)
        End If

        Try


            NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

            Dim inMessageObj As New MessageObj

            inMessageObj = ReadMessageObject()

            CmdRsp.objResults = inMessageObj.objData
            CmdRsp.objStatusCode = inMessageObj.objStatusCode
            CmdRsp.objStatusDesc = inMessageObj.objStatusDesc
            CmdRsp.objValid = inMessageObj.objValid
            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()
            Return CmdRsp

        Catch ex As Exception

            DisConnect()
            RaiseEvent GplCommError()
            CmdRsp = New CmdStatus
            CmdRsp.objStatusCode = -1
            CmdRsp.objStatusDesc = ex.Message
            Return CmdRsp

        End Try

    End Function
    ''' <summary>
    ''' Applies the same name normalization, then appends each enabled option with a trailing space.
    ''' Break, TEvent and a StackSize of 4000 give "Start Myproj -break -event -stack 4000 " before
    ''' the CRLF. A StackSize of 0 or less omits -stack, and failure handling matches the
    ''' two-argument overload.
    ''' </summary>
    Public Function RunProject(ByVal ProjectName As String, ByVal TName As String, ByVal Break As Boolean, ByVal TEvent As Boolean, ByVal StackSize As Integer, ByVal Trace As Boolean, ByVal BreakOnException As Boolean) As CmdStatus

        CheckConnection()

        If Not ProjectName.Length <> 0 Then
            Throw New Exception("Project Name not valid")
        End If
        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If
        ComTimer.Enabled = False

        Dim sProject As String
        Dim OutBuffer() As Byte
        Dim FirstChar As String = ProjectName.Substring(0, 1)
        Dim Remainder As String = ProjectName.Substring(1, ProjectName.Length - 1)

        sProject = FirstChar.ToUpper & Remainder.ToLower
        Dim CmdRsp As New CmdStatus

        Dim cmdStr As String
        Dim SwitchArgs As String = ""

        If Break Then
            SwitchArgs = SwitchArgs & "-break "
        End If

        If TEvent Then
            SwitchArgs = SwitchArgs & "-event "
        End If

        If StackSize > 0 Then
            SwitchArgs = SwitchArgs & "-stack " & StackSize.ToString & " "
        End If

        If Trace Then
            SwitchArgs = SwitchArgs & "-trace "
        End If

        If BreakOnException Then
            SwitchArgs = SwitchArgs & "-bex "
        End If


        cmdStr = "Start " & sProject & " " & SwitchArgs & vbCrLf

        OutBuffer = System.Text.Encoding.ASCII.GetBytes(cmdStr)
        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(cmdStr)
        End If

        Try

            NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

            Dim inMessageObj As New MessageObj

            inMessageObj = ReadMessageObject()

            CmdRsp.objResults = inMessageObj.objData
            CmdRsp.objStatusCode = inMessageObj.objStatusCode
            CmdRsp.objStatusDesc = inMessageObj.objStatusDesc
            CmdRsp.objValid = inMessageObj.objValid
            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()
            Return CmdRsp

        Catch ex As Exception

            DisConnect()
            RaiseEvent GplCommError()
            CmdRsp = New CmdStatus
            CmdRsp.objStatusCode = -1
            CmdRsp.objStatusDesc = ex.Message
            Return CmdRsp

        End Try

    End Function

    ''' <summary>
    ''' Sends "COMPILE name" with the name as given. Like UnloadProject, it lets exceptions from the
    ''' exchange propagate.
    ''' </summary>
    Public Function CompileProject(ByVal ProjectName As String) As CmdStatus

        CheckConnection()

        If Not ProjectName.Length <> 0 Then
            Throw New Exception("Project Name not valid")
        End If
        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If

        ComTimer.Enabled = False

        Dim sProject As String
        Dim OutBuffer() As Byte
        Dim FirstChar As String = ProjectName.Substring(0, 1)
        Dim Remainder As String = ProjectName.Substring(1, ProjectName.Length - 1)
        Dim inMessageObj As MessageObj


        sProject = ProjectName

        sProject = "COMPILE " & sProject & vbCrLf

        OutBuffer = System.Text.Encoding.ASCII.GetBytes(sProject)
        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(sProject)
        End If

        NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

        inMessageObj = ReadMessageObject()

        Dim CmdRsp As New CmdStatus

        CmdRsp.objResults = inMessageObj.objData
        CmdRsp.objStatusCode = inMessageObj.objStatusCode
        CmdRsp.objStatusDesc = inMessageObj.objStatusDesc
        CmdRsp.objValid = inMessageObj.objValid
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

        Return CmdRsp

    End Function

    ''' <summary>
    ''' FlashPath and ProjectName are joined with no separator, so the caller supplies any trailing
    ''' slash: "/flash/" and "Demo" give "Load /flash/Demo". Exceptions from the exchange propagate.
    ''' </summary>
    Public Function LoadProject(ByVal FlashPath As String, ByVal ProjectName As String) As CmdStatus

        CheckConnection()

        If Not FlashPath.Length <> 0 Then
            Throw New Exception("Flash Path not valid")
        End If

        If Not ProjectName.Length <> 0 Then
            Throw New Exception("Project Name not valid")
        End If

        If Not IsConnected() Then
            Throw New Exception("Not connected")
        End If
        ComTimer.Enabled = False

        Dim sProject As String
        Dim OutBuffer() As Byte
        Dim inMessageObj As MessageObj


        sProject = ProjectName

        sProject = "Load " & FlashPath & sProject & vbCrLf

        OutBuffer = System.Text.Encoding.ASCII.GetBytes(sProject)
        If IsLoggingEnabled Then
            RaiseEvent GplLogSendMessage(sProject)
        End If

        NetStrm.Write(OutBuffer, 0, OutBuffer.Length)

        inMessageObj = ReadMessageObject()

        Dim CmdRsp As New CmdStatus

        CmdRsp.objResults = inMessageObj.objData
        CmdRsp.objStatusCode = inMessageObj.objStatusCode
        CmdRsp.objStatusDesc = inMessageObj.objStatusDesc
        CmdRsp.objValid = inMessageObj.objValid
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

        Return CmdRsp

    End Function
#End Region

#Region "Show/Set/Clear Parse"

    ''' <summary>
    ''' Builds "Show &lt;keyword&gt; &lt;arg&gt;" from the switch and sends it through SendCmd. The
    ''' ErrorLog switch drops the "Show " prefix and sends "Error &lt;arg&gt;". SysWatch and NoBreak
    ''' have no case, so only "Show " is sent for them.
    ''' </summary>
    Public Function GplShow(ByVal [Switch] As Switch, ByVal SwitchArg As String) As MessageObj

        Dim inMessageObj As New MessageObj

        Dim ArgStr As String
        Dim condStr As String = ""

        Select Case [Switch]
            Case Communications.Switch.Thread
                condStr = "Thread " & SwitchArg
            Case Communications.Switch.DIO
                condStr = "Dio " & SwitchArg
            Case Communications.Switch.Break
                condStr = "Break " & SwitchArg
            Case Communications.Switch.Variable
                condStr = "Variable " & SwitchArg
            Case Communications.Switch.Stack
                condStr = "Stack " & SwitchArg
            Case Communications.Switch.ErrorLog
                condStr = "Error " & SwitchArg
            Case Communications.Switch.StartupLog
                condStr = "Startup " & SwitchArg
        End Select

        ArgStr = "Show " & condStr

        If [Switch] = Communications.Switch.ErrorLog Then
            ArgStr = condStr
        End If

        Try
            inMessageObj = SendCmd(ArgStr)
        Catch ex As Exception
            Throw ex
        End Try

        Return inMessageObj

    End Function


    ''' <summary>
    ''' Builds "Set &lt;keyword&gt; &lt;arg&gt;" for Thread, Break and NoBreak. Any other switch,
    ''' DIO included, leaves the keyword empty and sends just "Set ".
    ''' </summary>
    Public Function GplSet(ByVal [Switch] As Switch, ByVal SwitchArg As String) As MessageObj

        Dim inMessageObj As New MessageObj

        Dim ArgStr As String
        Dim CondStr As String = ""

        Select Case [Switch]
            Case Communications.Switch.Thread
                CondStr = "Thread " & SwitchArg
            Case Communications.Switch.DIO
                ' Not implemented in firmware
            Case Communications.Switch.Break
                CondStr = "Break " & SwitchArg
            Case Communications.Switch.NoBreak
                CondStr = "Nobreak " & SwitchArg
        End Select

        ArgStr = "Set " & CondStr

        Try
            inMessageObj = SendCmd(ArgStr)
        Catch ex As Exception
            Throw ex
        End Try

        Return inMessageObj

    End Function


    ''' <summary>
    ''' Sends a two-line command: "Set Global name project", then the value followed by character
    ''' code 26. The text already ends in CRLF and SendCmd appends another, so an empty line
    ''' follows.
    ''' </summary>
    Public Function GplSetGlobal(ByVal VariableName As String, ByVal VariableValue As String, ByVal ProjectName As String) As MessageObj

        Dim inMessageObj As New MessageObj


        Dim ArgStr As String


        ArgStr = "Set Global " & VariableName & " " & ProjectName & vbCrLf
        ArgStr = ArgStr & VariableValue & Chr(26) & vbCrLf


        Try
            inMessageObj = SendCmd(ArgStr)
        Catch ex As Exception
            Throw ex
        End Try

        Return inMessageObj

    End Function

    ''' <summary>
    ''' The command already ends in CRLF and SendCmd adds another, so the controller receives an
    ''' empty line after it.
    ''' </summary>
    Public Function GplGetGlobal(ByVal VariableName As String, ByVal ProjectName As String) As MessageObj

        Dim inMessageObj As New MessageObj


        Dim ArgStr As String


        ArgStr = "Show Global " & VariableName & " " & ProjectName & vbCrLf


        Try
            inMessageObj = SendCmd(ArgStr)
        Catch ex As Exception
            Throw ex
        End Try

        Return inMessageObj

    End Function

#End Region

#Region "Thread Procedures"

    Public Function ThreadSet(ByVal threadName As String, ByVal lineNumber As Integer, ByVal Trace As Boolean) As MessageObj

        Dim SwitchArgs As String
        Dim inMessageObj As New MessageObj


        SwitchArgs = threadName

        If lineNumber > 0 Then
            SwitchArgs = SwitchArgs & " -line " & lineNumber.ToString
        End If

        If Trace Then
            SwitchArgs = SwitchArgs & " -trace"
        Else
            SwitchArgs = SwitchArgs & " -notrace"
        End If

        inMessageObj = GplSet(Communications.Switch.Thread, SwitchArgs)

        Return inMessageObj


    End Function

    ''' <summary>
    ''' Sends "Show Thread name" and splits the data on CR and commas. With a name and at least
    ''' eight fields, it fills the single-thread fields through the TMess positions. Otherwise it
    ''' treats the fields as name,state pairs, fills objThreadList and objThreadStt, and skips pairs
    ''' whose name is empty.
    ''' </summary>
    Public Function ThreadShow(ByVal ThreadName As String) As ThreadStatusObj

        Dim inMessageObj As New MessageObj
        Dim ThreadSttObj As New ThreadStatusObj

        Dim SwitchArgs As String
        Dim dPtr As String()

        SwitchArgs = ThreadName

        inMessageObj = GplShow(Communications.Switch.Thread, SwitchArgs)

        ThreadSttObj.objData = inMessageObj.objData
        ThreadSttObj.objRawMessage = inMessageObj.objRawMessage
        ThreadSttObj.objStatusCode = inMessageObj.objStatusCode
        ThreadSttObj.objStatusDesc = inMessageObj.objStatusDesc
        ThreadSttObj.objValid = inMessageObj.objValid

        Dim sChar(1) As Char
        sChar(0) = ControlChars.Cr
        sChar(1) = ","c

        ' The CR split leaves each following line's LF at the start of its piece. The per-field
        ' trim below removes it, along with spaces.
        dPtr = inMessageObj.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(sChar)
        Dim i As Integer
        For i = 0 To dPtr.Length - 1
            dPtr(i) = dPtr(i).Trim(New Char() {ControlChars.Cr, ControlChars.Lf, ControlChars.Cr, " "c})
        Next i
        Dim cpt As Integer
        If ThreadName.Length > 0 And dPtr.Length >= 8 Then
            ThreadSttObj.objThreadName = dPtr(TMess.ThreadName)

            ' State text other than the four listed leaves objThreadState at its default, Idle.
            Select Case dPtr(TMess.ThreadState).ToLower
                Case "idle"
                    ThreadSttObj.objThreadState = ThreadStatusObj.ThreadState.Idle
                Case "running"
                    ThreadSttObj.objThreadState = ThreadStatusObj.ThreadState.Running
                Case "paused"
                    ThreadSttObj.objThreadState = ThreadStatusObj.ThreadState.Paused
                Case "error"
                    ThreadSttObj.objThreadState = ThreadStatusObj.ThreadState.ThreadError

            End Select


            ' CType to Integer throws on non-numeric text, so a reply whose fields sit in other
            ' positions raises an exception to the caller.
            ThreadSttObj.objThreadStatus = CType(dPtr(TMess.StatusCode), Integer)
            ThreadSttObj.objThreadStatusString = dPtr(TMess.StatusString).Trim(New Char() {""""c})
            ThreadSttObj.objProjectName = dPtr(TMess.ProjectName)
            ThreadSttObj.objProcessName = dPtr(TMess.ProcessName)
            ThreadSttObj.objProcessLine = CType(dPtr(TMess.ProcessLine), Integer)
            ThreadSttObj.objFileName = dPtr(TMess.FileName)
            ThreadSttObj.objLineNumber = CType(dPtr(TMess.FileLine), Integer)
        Else
            ' For the four fields "t1", "running", "t2", "idle", (4 - 2) / 2 = 1, which gives
            ' arrays with indices 0 to 1, one slot per pair.
            ReDim ThreadSttObj.objThreadList(CInt((dPtr.Length - 2) / 2))
            ReDim ThreadSttObj.objThreadStt(CInt((dPtr.Length - 2) / 2))
            cpt = 0
            For i = 0 To dPtr.Length - 1 Step 2
                ' An empty name does not advance cpt, so unused slots remain at the end of both
                ' arrays.
                If dPtr(i).Length > 0 Then
                    ThreadSttObj.objThreadList(cpt) = dPtr(i)
                    Select Case dPtr(i + 1).ToLower
                        Case "idle"
                            ThreadSttObj.objThreadStt(cpt) = ThreadStatusObj.ThreadState.Idle
                        Case "running"
                            ThreadSttObj.objThreadStt(cpt) = ThreadStatusObj.ThreadState.Running
                        Case "paused"
                            ThreadSttObj.objThreadStt(cpt) = ThreadStatusObj.ThreadState.Paused
                        Case "error"
                            ThreadSttObj.objThreadStt(cpt) = ThreadStatusObj.ThreadState.ThreadError

                    End Select
                    cpt = cpt + 1
                End If
            Next
        End If


        Return ThreadSttObj

    End Function
    ''' <summary>
    ''' Sends "Show Thread  -web" (two spaces, since the argument starts with one) and parses each
    ''' CR-separated line as nine '|'-separated fields, one ThreadStatusObj per line. Every element
    ''' also gets a copy of the whole reply's data and status. If any line is empty after the outer
    ''' trim, the method returns Nothing rather than a partial array.
    ''' </summary>
    Public Function ThreadShowAll() As ThreadStatusObj()

        Dim inMessageObj As New MessageObj
        Dim SwitchArgs As String
        SwitchArgs = " -web"
        inMessageObj = GplShow(Communications.Switch.Thread, SwitchArgs)
        Dim sChar(0) As Char
        sChar(0) = ControlChars.Cr

        Dim dPtr() As String = inMessageObj.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(sChar)
        ' Sized to the number of lines, so a single-line reply still yields one element.
        Dim ThreadSttObj(dPtr.Length - 1) As ThreadStatusObj
        Dim i As Integer
        Dim sSplitChar As Char = "|"c
        Dim dSplitPtr() As String
        For i = 0 To dPtr.Length - 1
            If dPtr(i).Length = 0 Then
                ' Discards any elements already parsed, so callers must handle Nothing.
                ThreadSttObj = Nothing
                Exit For
            End If
            dSplitPtr = dPtr(i).Split(New Char() {sSplitChar})
            ThreadSttObj(i) = New ThreadStatusObj()
            ThreadSttObj(i).objData = inMessageObj.objData
            ThreadSttObj(i).objRawMessage = inMessageObj.objRawMessage
            ThreadSttObj(i).objStatusCode = inMessageObj.objStatusCode
            ThreadSttObj(i).objStatusDesc = inMessageObj.objStatusDesc
            ThreadSttObj(i).objValid = inMessageObj.objValid

            ThreadSttObj(i).objThreadName = dSplitPtr(0).Trim

            ' Unrecognized state text leaves objThreadState at the default, Idle.
            Select Case dSplitPtr(1).Trim.ToLower
                Case "idle"
                    ThreadSttObj(i).objThreadState = ThreadStatusObj.ThreadState.Idle
                Case "running"
                    ThreadSttObj(i).objThreadState = ThreadStatusObj.ThreadState.Running
                Case "paused"
                    ThreadSttObj(i).objThreadState = ThreadStatusObj.ThreadState.Paused
                Case "error"
                    ThreadSttObj(i).objThreadState = ThreadStatusObj.ThreadState.ThreadError

            End Select
            ThreadSttObj(i).objThreadStatus = CType(dSplitPtr(2), Integer)
            ThreadSttObj(i).objThreadStatusString = dSplitPtr(3).Trim(New Char() {" "c, """"c})
            ThreadSttObj(i).objProjectName = dSplitPtr(4).Trim
            ThreadSttObj(i).objProcessName = dSplitPtr(5).Trim
            ThreadSttObj(i).objProcessLine = CType(dSplitPtr(6).Trim, Integer)
            ThreadSttObj(i).objFileName = dSplitPtr(7).Trim
            ThreadSttObj(i).objLineNumber = CType(dSplitPtr(8), Integer)
        Next i


        Return ThreadSttObj

    End Function
    ''' <summary>
    ''' StepInto with SkipErrors and BreakOnException yields "Step main -into -noerror -bex".
    ''' StepNoError already adds -noerror, so SkipErrors does not repeat it.
    ''' </summary>
    Public Function ThreadStep(ByVal ThreadName As String, ByVal StepFlag As StepFlags, ByVal SkipErrors As Boolean, ByVal BreakOnException As Boolean) As MessageObj

        Dim SwitchArgs As String
        SwitchArgs = ThreadName

        Select Case StepFlag
            Case StepFlags.StepInto
                SwitchArgs = SwitchArgs & " -into"
            Case StepFlags.StepNoError
                SwitchArgs = SwitchArgs & " -noerror"
            Case StepFlags.StepOut
                SwitchArgs = SwitchArgs & " -out"
            Case StepFlags.StepOver
                SwitchArgs = SwitchArgs & " -over"
            Case StepFlags.StepNext
        End Select

        If SkipErrors And (StepFlag <> StepFlags.StepNoError) Then
            SwitchArgs = SwitchArgs & " -noerror"
        End If

        If BreakOnException Then
            SwitchArgs = SwitchArgs & " -bex"
        End If

        Return SendCmd("Step " & SwitchArgs)

    End Function

    ''' <summary>
    ''' Builds "Continue name", adding " -noerror" and then " -bex" when requested.
    ''' </summary>
    Public Function ThreadContinue(ByVal ThreadName As String, ByVal NoError As Boolean, ByVal BreakOnException As Boolean) As MessageObj

        Dim SwitchArgs As String
        SwitchArgs = ThreadName

        If NoError Then
            SwitchArgs = SwitchArgs & " -noerror"
        End If

        If BreakOnException Then
            SwitchArgs = SwitchArgs & " -bex"
        End If

        Return SendCmd("Continue " & SwitchArgs)

    End Function

    ''' <summary>
    ''' Sends "Break name" directly through SendCmd rather than through GplSet.
    ''' </summary>
    Public Function ThreadBreak(ByVal ThreadName As String) As MessageObj

        Dim SwitchArgs As String
        SwitchArgs = ThreadName

        Return SendCmd("Break " & SwitchArgs)

    End Function

    Public Function ThreadStop(ByVal ThreadName As String) As MessageObj

        Dim SwitchArgs As String
        SwitchArgs = ThreadName

        Return SendCmd("Stop " & SwitchArgs)

    End Function

    ''' <summary>
    ''' Sends the fixed text "softestop" and returns the decoded reply.
    ''' </summary>
    Public Function SoftEstop() As MessageObj

        Return SendCmd("softestop")

    End Function

    ''' <summary>
    ''' First writes data ID 1700 with array index 1 and an empty value through DataIdPut, then
    ''' sends "Stop -a". 1700 falls in thousands group 1, so it does not set DataModified. The
    ''' DataIdPut result is discarded, and only the Stop reply is returned.
    ''' </summary>
    Public Function ThreadStopAll() As MessageObj

        Dim sDataId As New DataIDObj
        sDataId.objDataID = 1700
        sDataId.objDataValue = ""
        sDataId.objArrayIdx = 1
        Me.DataIdPut(sDataId)

        Return SendCmd("Stop -a")


    End Function
#End Region

#Region "BreakPoint"
    ''' <summary>
    ''' Sends "Show Break " and parses each LF-separated line of the data as seven comma-separated
    ''' fields into the parallel arrays, growing each array by one per line. Empty data leaves every
    ''' array Nothing. A line with fewer fields, or with non-numeric text in a number field, throws
    ''' to the caller.
    ''' </summary>
    Public Function BreakPointShow() As BreakPointObj

        Dim inBreakPointList As New BreakPointObj
        Dim inMessageObj As New MessageObj
        Dim arrayList As New ArrayList
        Dim strArray() As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char
        Dim SwitchArgs As String = ""
        Dim dataFields() As String

        inMessageObj = GplShow(Switch.Break, SwitchArgs)

        inBreakPointList.objData = inMessageObj.objData
        inBreakPointList.objRawMessage = inMessageObj.objRawMessage
        inBreakPointList.objStatusCode = inMessageObj.objStatusCode
        inBreakPointList.objStatusDesc = inMessageObj.objStatusDesc
        inBreakPointList.objValid = inMessageObj.objValid

        If inBreakPointList.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            ' The LF split leaves a trailing CR on each line except the last; the string fields
            ' lose it through Trim.
            strArray = inBreakPointList.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                dataFields = strArray(recStep).Split(New Char() {","c})

                ReDim Preserve inBreakPointList.objBreakNumber(recStep)
                inBreakPointList.objBreakNumber(recStep) = CType(dataFields(0), Integer)

                ReDim Preserve inBreakPointList.objProjectName(recStep)
                inBreakPointList.objProjectName(recStep) = dataFields(1).Trim

                ReDim Preserve inBreakPointList.ObjProcessName(recStep)
                inBreakPointList.ObjProcessName(recStep) = dataFields(2).Trim

                ReDim Preserve inBreakPointList.ObjProcessLine(recStep)
                inBreakPointList.ObjProcessLine(recStep) = CType(dataFields(3), Integer)

                ReDim Preserve inBreakPointList.ObjFileName(recStep)
                inBreakPointList.ObjFileName(recStep) = dataFields(4).Trim

                ReDim Preserve inBreakPointList.ObjFileLine(recStep)
                inBreakPointList.ObjFileLine(recStep) = CType(dataFields(5), Integer)

                ReDim Preserve inBreakPointList.ObjHitCount(recStep)
                inBreakPointList.ObjHitCount(recStep) = CType(dataFields(6), Integer)

            Next recStep
        End If

        BreakPointShow = inBreakPointList

    End Function
#End Region

#Region "GPL Stack"
    ''' <summary>
    ''' Appends "[frame]" to the thread name only when a name is given and FrameNumber is 0 or more.
    ''' Thread "main" with frame 2 sends "Show Stack main[2]", and a negative frame sends just "Show
    ''' Stack main". Each data line then fills one index of the seven parallel arrays, as in
    ''' BreakPointShow.
    ''' </summary>
    Public Function StackShow(ByVal ThreadName As String, ByVal FrameNumber As Integer) As StackObj

        Dim inStack As New StackObj
        Dim inMessageObj As New MessageObj
        Dim arrayList As New ArrayList
        Dim strArray() As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char
        Dim SwitchArgs As String = ""
        Dim dataFields() As String

        SwitchArgs = ThreadName

        If (ThreadName.Length <> 0) AndAlso (FrameNumber >= 0) Then
            SwitchArgs = SwitchArgs & "[" & FrameNumber.ToString & "]"
        End If

        inMessageObj = GplShow(Switch.Stack, SwitchArgs)

        inStack.objData = inMessageObj.objData
        inStack.objRawMessage = inMessageObj.objRawMessage
        inStack.objStatusCode = inMessageObj.objStatusCode
        inStack.objStatusDesc = inMessageObj.objStatusDesc
        inStack.objValid = inMessageObj.objValid

        If inStack.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            strArray = inStack.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                dataFields = strArray(recStep).Split(New Char() {","c})

                ReDim Preserve inStack.objFrameNumber(recStep)
                inStack.objFrameNumber(recStep) = CType(dataFields(0), Integer)

                ReDim Preserve inStack.objProjectName(recStep)
                inStack.objProjectName(recStep) = dataFields(1).Trim

                ReDim Preserve inStack.objProcessName(recStep)
                inStack.objProcessName(recStep) = dataFields(2).Trim

                ReDim Preserve inStack.objProcessLine(recStep)
                inStack.objProcessLine(recStep) = CType(dataFields(3), Integer)

                ReDim Preserve inStack.objFileName(recStep)
                inStack.objFileName(recStep) = dataFields(4).Trim

                ReDim Preserve inStack.objFileLine(recStep)
                inStack.objFileLine(recStep) = CType(dataFields(5), Integer)

                ReDim Preserve inStack.objFrameSize(recStep)
                inStack.objFrameSize(recStep) = CType(dataFields(6), Integer)

            Next recStep
        End If

        Return inStack

    End Function

#End Region

#Region "DIO"
    ''' <summary>
    ''' Sends "Show Dio address" and returns the number after the first colon, once CR, LF, spaces
    ''' and '*' are trimmed from both ends. For data "2001:1*" the result is 1. errStt is -9999 when
    ''' the reply has no data and -99999 when it is invalid, and -1 is returned in both cases. A
    ''' reply without a colon also returns -1, with errStt 0.
    ''' </summary>
    Public Function DIOShow(ByVal DIOAddress As Integer, ByRef errStt As Integer) As Integer

        Dim dStt As Integer
        Dim inMessageObj As New MessageObj
        Dim cptArg As String
        Dim dioValue() As String
        errStt = 0
        dStt = -1
        cptArg = DIOAddress.ToString
        inMessageObj = GplShow(Switch.DIO, cptArg)

        ' Empty data is tested first, so an invalid reply with no data reports -9999 rather than
        ' -99999.
        If inMessageObj.objData.Length = 0 Then
            errStt = -9999
        ElseIf Not inMessageObj.objValid Then
            errStt = -99999
        Else
            dioValue = _
               inMessageObj.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c, "*"c}).Split(":"c)
            If dioValue.Length > 1 Then
                dStt = CInt(dioValue(1))
            Else
                dStt = -1
            End If

        End If

        Return dStt

    End Function
#End Region

#Region "Variable"

    ''' <summary>
    ''' SwitchArgs is placed directly before the thread name, so the caller supplies any separating
    ''' space. Each LF-separated data line becomes one untrimmed entry of objVariableValue, and
    ''' empty data leaves it Nothing.
    ''' </summary>
    Public Function VariableShow(ByVal threadName As String, ByVal variableName As String, ByVal frameNum As Integer, ByVal SwitchArgs As String) As VariableObj

        Dim inVariable As New VariableObj
        Dim inMessageObj As New MessageObj
        Dim strArray() As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char
        Dim i_SwitchArgs As String

        ' With an empty SwitchArgs, thread "main", frame 0 and variable "x", the command becomes
        ' "Show Variable main 0 x".
        i_SwitchArgs = SwitchArgs & threadName & " " & frameNum.ToString & " " & variableName

        inMessageObj = GplShow(Switch.Variable, i_SwitchArgs)

        inVariable.objData = inMessageObj.objData
        inVariable.objRawMessage = inMessageObj.objRawMessage
        inVariable.objStatusCode = inMessageObj.objStatusCode
        inVariable.objStatusDesc = inMessageObj.objStatusDesc
        inVariable.objValid = inMessageObj.objValid

        If inVariable.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            strArray = inVariable.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                ReDim Preserve inVariable.objVariableValue(recStep)
                inVariable.objVariableValue(recStep) = strArray(recStep)
            Next recStep
        End If

        Return inVariable

    End Function

    ''' <summary>
    ''' Wraps GplSetGlobal and splits the reply data into untrimmed lines, as VariableShow does.
    ''' </summary>
    Public Function SetGlobal(ByVal variableName As String, ByVal variableValue As String, ByVal ProjectName As String) As VariableObj

        Dim inVariable As New VariableObj
        Dim inMessageObj As New MessageObj
        Dim strArray() As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char


        inMessageObj = GplSetGlobal(variableName, variableValue, ProjectName)

        inVariable.objData = inMessageObj.objData
        inVariable.objRawMessage = inMessageObj.objRawMessage
        inVariable.objStatusCode = inMessageObj.objStatusCode
        inVariable.objStatusDesc = inMessageObj.objStatusDesc
        inVariable.objValid = inMessageObj.objValid

        If inVariable.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            strArray = inVariable.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                ReDim Preserve inVariable.objVariableValue(recStep)
                inVariable.objVariableValue(recStep) = strArray(recStep)
            Next recStep
        End If

        Return inVariable

    End Function

    ''' <summary>
    ''' Wraps GplGetGlobal and splits the reply data into untrimmed lines, as VariableShow does.
    ''' </summary>
    Public Function GetGlobal(ByVal variableName As String, ByVal ProjectName As String) As VariableObj

        Dim inVariable As New VariableObj
        Dim inMessageObj As New MessageObj
        Dim strArray() As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char


        inMessageObj = GplGetGlobal(variableName, ProjectName)

        inVariable.objData = inMessageObj.objData
        inVariable.objRawMessage = inMessageObj.objRawMessage
        inVariable.objStatusCode = inMessageObj.objStatusCode
        inVariable.objStatusDesc = inMessageObj.objStatusDesc
        inVariable.objValid = inMessageObj.objValid

        If inVariable.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            strArray = inVariable.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                ReDim Preserve inVariable.objVariableValue(recStep)
                inVariable.objVariableValue(recStep) = strArray(recStep)
            Next recStep
        End If

        Return inVariable

    End Function

#End Region

#Region "ErrorMessages"
    ''' <summary>
    ''' Sends "ErrorLog select,value" and parses each LF-separated data line. The field delimiter is
    ''' '|' when Version is 2.169 or higher and ',' below that, so 2.168 still splits on commas. A
    ''' row whose second field is "msg" becomes a "GPL: " entry with thread "0", number 0 and field
    ''' 2 as its text. Other multi-field rows use fields 1 to 3 as thread, number and description.
    ''' </summary>
    Public Function GetErrorMessages(ByVal ErrSelect As String, ByVal Value As Integer, ByVal Version As Double) As ErrorObj

        Dim inErrorMsg As New ErrorObj
        Dim inMessageObj As New MessageObj
        Dim arrayList As New ArrayList
        Dim strArray() As String
        Dim CmdStr As String
        Dim Args As String
        Dim delim As String
        Dim recStep As Integer
        Dim CRLFdelimiter() As Char
        Dim dataFields() As String

        CmdStr = "ErrorLog "
        Args = ErrSelect & "," & Value.ToString
        delim = ","

        ' Set Delimiter for Version 2.169 and after.

        If Version >= 2.169 Then

            delim = "|"

        End If


        Try
            inMessageObj = SendCmd(CmdStr & Args)
        Catch ex As Exception
            Throw ex
        End Try

        inErrorMsg.objData = inMessageObj.objData
        inErrorMsg.objRawMessage = inMessageObj.objRawMessage
        inErrorMsg.objStatusCode = inMessageObj.objStatusCode
        inErrorMsg.objStatusDesc = inMessageObj.objStatusDesc
        inErrorMsg.objValid = inMessageObj.objValid

        If inErrorMsg.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf

            strArray = inErrorMsg.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                ' Split into individual fields

                dataFields = strArray(recStep).Split(New Char() {delim})

                ' Entry Date
                ReDim Preserve inErrorMsg.objErrorDate(recStep)
                ' Field 0 is taken as the date unless the row turns out to be a message or
                ' continuation row, whose branches overwrite it below.
                inErrorMsg.objErrorDate(recStep) = dataFields(0).Trim

                ' Thread Number
                ReDim Preserve inErrorMsg.objErrorThread(recStep)

                ' All four arrays grow together, so an index always refers to the same row in
                ' each.
                ReDim Preserve inErrorMsg.objErrorNumber(recStep)
                ReDim Preserve inErrorMsg.objErrorDescription(recStep)

                ' A second field is needed to tell message rows from error rows. A row with one
                ' field is shown as "...>: " plus its text, with thread "0", number 0 and an empty
                ' description.
                If dataFields.Length > 1 Then
                    If dataFields(1).Trim.ToLower = "msg" Then
                        inErrorMsg.objErrorDate(recStep) = "GPL: "
                        inErrorMsg.objErrorThread(recStep) = CStr(0)
                        inErrorMsg.objErrorNumber(recStep) = 0
                        inErrorMsg.objErrorDescription(recStep) = dataFields(2).Trim
                    Else
                        inErrorMsg.objErrorThread(recStep) = dataFields(1).Trim

                        ' Requires at least four fields and a numeric third field; otherwise this
                        ' throws to the caller.
                        inErrorMsg.objErrorNumber(recStep) = CType(dataFields(2).Trim, Integer)

                        ' Description
                        inErrorMsg.objErrorDescription(recStep) = dataFields(3).Trim
                    End If
                Else

                    ' Entry Date
                    If dataFields.Length = 1 Then
                        inErrorMsg.objErrorDate(recStep) = "...>: " & dataFields(0)
                    Else
                        inErrorMsg.objErrorDate(recStep) = "...>: "
                    End If

                    ' Thread Number
                    inErrorMsg.objErrorThread(recStep) = CStr(0)

                    ' Error Number
                    inErrorMsg.objErrorNumber(recStep) = 0

                    ' Description
                    inErrorMsg.objErrorDescription(recStep) = ""
                End If

            Next recStep
        End If


        Return inErrorMsg

    End Function
#End Region

#Region "File I/O "
    ''' <summary>
    ''' Sends "dir -f /flash" and expects data of the form "remaining/total". For "1024/4096" it
    ''' sets Remaining to 1024 and TotalBytes to 4096 and returns 0. Any other shape returns -1 and
    ''' leaves both ByRef arguments unchanged.
    ''' </summary>
    Public Function GetFreeFlash(ByRef Remaining As Integer, ByRef TotalBytes As Integer) As Integer

        Dim inMessageObj As New MessageObj

        Dim arrayList As New ArrayList
        Dim strArray() As String
        Dim CmdStr As String

        CmdStr = "dir -f /flash"
        Dim rtnStt As Integer = -1

        Try
            inMessageObj = SendCmd(CmdStr)
        Catch ex As Exception
            Throw ex
        End Try


        If inMessageObj.objData.Length <> 0 Then
            strArray = inMessageObj.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split("/"c)
            If strArray.Length = 2 Then
                Remaining = CType(strArray(0), Integer)
                TotalBytes = CType(strArray(1), Integer)
                rtnStt = 0
            End If

        End If

        GetFreeFlash = rtnStt

    End Function

    ''' <summary>
    ''' Sends "dir \" plus Path plus "\", so Path "flash" becomes "dir \flash\". Each LF-separated
    ''' data line is trimmed into objDir, and empty data leaves objDir Nothing.
    ''' </summary>
    Public Function GetDirList(ByVal Path As String) As DirObj

        Dim inDir As New DirObj
        Dim inMessageObj As New MessageObj

        Dim arrayList As New ArrayList
        Dim strArray() As String
        Dim recStep As Integer
        Dim CmdStr As String
        Dim argStr As String
        Dim CRLFdelimiter() As Char

        CmdStr = "dir \"
        argStr = Path & "\"


        Try
            inMessageObj = SendCmd(CmdStr & argStr)
        Catch ex As Exception
            Throw ex
        End Try

        inDir.objData = inMessageObj.objData
        inDir.objRawMessage = inMessageObj.objRawMessage
        inDir.objStatusCode = inMessageObj.objStatusCode
        inDir.objStatusDesc = inMessageObj.objStatusDesc
        inDir.objValid = inMessageObj.objValid

        If inDir.objData.Length <> 0 Then
            ReDim CRLFdelimiter(0)
            CRLFdelimiter(0) = ControlChars.Lf
            strArray = inDir.objData. _
                Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}). _
                Split(CRLFdelimiter)

            For recStep = 0 To strArray.Length - 1
                ReDim Preserve inDir.objDir(recStep)
                inDir.objDir(recStep) = strArray(recStep).Trim

            Next recStep
        End If

        Return inDir

    End Function

#End Region

#Region " Decode Messages "

    ''' <summary>
    ''' Finds the tags with case-sensitive InStr, which is 1-based, and turns the positions into
    ''' 0-based Substring bounds. For "&lt;DATA&gt;ab&lt;/DATA&gt;", InStr gives 1, so the start is
    ''' 1 + 5 = 6, the 0-based index of 'a'. "&lt;/DATA&gt;" is found at 9, so the end is 8, and
    ''' length 8 - 6 = 2 yields "ab". Status text such as 0,"OK" gives code 0 and description OK and
    ''' sets objValid True.
    ''' </summary>
    Public Function DecodeMessage(ByVal MessageIn As String) As MessageObj
        ' Function decodes a GPL Message packet and returns the
        ' decoded values in a message object.

        Dim DataStartAt As Integer          ' @ pointer to start of Response Data.
        Dim DataEndsAt As Integer           ' @ pointer to end of Response Data.
        Dim StatusStartAt As Integer        ' @ pointer to start of Status.
        Dim StatusEndsAt As Integer         ' @ pointer to end of Status.
        Dim DataString As String            ' Temp string with raw data.
        Dim StatusString As String          ' Temp string with raw status.

        Dim inMessageObj As New MessageObj

        If MessageIn Is Nothing Then
            Return inMessageObj
        End If

        If MessageIn.Length = 0 Then
            ' No message
            Return inMessageObj
        End If

        inMessageObj.objRawMessage = MessageIn

        ' A missing closing tag gives InStr 0 and a bound of -1, which the test below rejects.
        ' Upper-case tags are required here, although ReadMessageObject matched them in any case.
        DataStartAt = InStr(MessageIn, "<DATA>") + 5
        DataEndsAt = InStr(MessageIn, "</DATA>") - 1

        StatusStartAt = InStr(MessageIn, "<STATUS>") + 7

        StatusEndsAt = InStr(MessageIn, "</STATUS>") - 1


        If DataStartAt <= 0 Or DataEndsAt <= 0 Or StatusStartAt <= 0 Or StatusEndsAt <= 0 Then
            Console.WriteLine(MessageIn)
            Throw New Exception("Message Format Error")
        End If
        ' Break the output buffer into data and status.
        DataString = MessageIn.Substring(DataStartAt, DataEndsAt - DataStartAt)
        StatusString = MessageIn.Substring(StatusStartAt, StatusEndsAt - StatusStartAt)

        inMessageObj.objData = DataString

        ' split the status into its variables.
        Dim sArray() As String = StatusString.Split(New Char(0) {","c})

        If sArray.Length > 0 Then
            ' If there are at least one secction of status string
            ' then extract the status code.
            Try
                ' A non-numeric code is logged and replaced with 0, which GetMemoryStatus treats
                ' as success.
                inMessageObj.objStatusCode = CType(sArray(0), Integer)
            Catch ex As Exception
                inMessageObj.objStatusCode = 0
                Console.WriteLine("Comm.vb:DecodeMessage: " & ex.Message & "," & ex.StackTrace)

            End Try
            ' Requires a comma in the status text. The description's surrounding double quotes are
            ' removed.
            inMessageObj.objStatusDesc = sArray(1).Trim(New Char() {""""c})
            inMessageObj.objValid = True
        Else
            ' If the message is to short the report an error and exit
            inMessageObj.objStatusCode = -999
            inMessageObj.objStatusDesc = "Message Format Error"
        End If

        Return inMessageObj

    End Function

    ''' <summary>
    ''' Splits the reply data at the first '='. The left side holds the comma-separated id, unit1,
    ''' unit2 and index plus a quoted description; the right side holds the value. An invalid
    ''' message gives status -999 with "*Communication Timeout*". Data without '=' gives objIsValid
    ''' False with the reply's status.
    ''' </summary>
    Private Function DecodeDataID(ByVal inMessageObj As MessageObj) As DataIDObj
        ' Function decodes a GPL response message into its compoment parts
        ' and returns the information in the DataIDObj data structure.
        Dim dataStart As Integer

        Dim inDataID As New DataIDObj
        inDataID.objIsValid = False

        If inMessageObj Is Nothing Then
            Return inDataID
        End If

        ' Parse out the Response.
        inDataID.objStatusCode = inMessageObj.objStatusCode
        inDataID.objStatusDesc = inMessageObj.objStatusDesc
        If inMessageObj.objValid = False Then
            inDataID.objStatusCode = -999
            inDataID.objStatusDesc = "*Communication Timeout*"
            Return inDataID
        End If


        Dim sArray() As String
        Dim sStartString As String

        ' IndexOf returns -1 when there is no '=', which selects the Else branch.
        dataStart = inMessageObj.objData.IndexOf("=")

        If dataStart >= 0 Then

            ' If length is greater than zero, then we have some data to work with.
            ReDim sArray(1)

            ' Break string down into ID description and value.
            sArray(0) = inMessageObj.objData.Substring(0, dataStart)
            sArray(1) = inMessageObj.objData.Substring(dataStart + 1)

            Dim desStart As Integer
            Dim desEnd As Integer

            ' Find the data in quotes which corresponds to the data description.
            desStart = InStr(sArray(0), """")
            ' InStr positions are 1-based, so desStart is the 0-based index just after the first
            ' quote. For 1,2,3,4,"Abc" the first quote is at 9, so desStart = 9. The search from
            ' position 10 finds the second quote at 13, so desEnd = 12, and Substring(9, 3) gives
            ' Abc.
            desEnd = InStr(desStart + 1, sArray(0), """") - 1


            ' Extract the Data description.
            inDataID.objDataIDdescription = sArray(0).Substring(desStart, desEnd - desStart)

            Dim sIDArray() As String

            ' Break DataID into its parts.
            sIDArray = sArray(0).Split(New Char() {","c})

            ' Fill in the DataId structure.
            inDataID.objDataID = CType(sIDArray(0), Integer)
            ' Requires four numeric fields ahead of the description; otherwise CType throws to the
            ' caller.
            inDataID.objDataUnit1 = CType(sIDArray(1), Integer)
            inDataID.objDataUnit2 = CType(sIDArray(2), Integer)
            inDataID.objArrayIdx = CType(sIDArray(3), Integer)

            ' Process the Data Value
            Dim tempString As String = sArray(1).Trim(New Char() {""""c, " "c, ControlChars.Cr, ControlChars.Lf})

            ' "abc" becomes abc. A value with an inner quote keeps its original quoting and loses
            ' only surrounding spaces and line breaks.
            If tempString.IndexOf(""""c) < 0 Then
                inDataID.objDataValue = tempString
            Else
                inDataID.objDataValue = sArray(1).Trim(New Char() {" "c, ControlChars.Cr, ControlChars.Lf})
            End If

            ' id the data ID is numeric, then set the Isstring false.
            If IsNumeric(inDataID.objDataValue) Then
                inDataID.objIsString = False
            End If
            inDataID.objIsValid = True

        Else

            inDataID.objIsValid = False

        End If

        Return inDataID

    End Function

#End Region

#Region "KeepAlive Timer"
    ''' <summary>
    ''' Throws GPLMessageException once ComTimedOut is latched. Every command that calls it fails
    ''' fast until Connect clears the flag.
    ''' </summary>
    Private Sub CheckConnection()

        If ComTimedOut Then
            Dim ex As New GPLMessageException
            ex.GPLErrorType = GPLMessageException.ExceptionType.CommunicationTimeout
            Throw ex
        End If

    End Sub


    ''' <summary>
    ''' Fires every 20 s while enabled. With keep-alive on, it writes a bare CRLF; if the write
    ''' throws, it latches ComTimedOut, stops the timer and disconnects. With keep-alive off it only
    ''' logs, and the timer keeps firing. Any reply to the ping is not read here.
    ''' </summary>
    Private Sub ComTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComTimer.Tick

        If ComKeepAlive Then
            ' If the Keep Alive box is checked, Ping the RC every 20 seconds 
            ' to determine whether the connection is still working.

            Try
                Console.WriteLine("KeepAlive Ping Start")
                Dim OutBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(vbCrLf)

                NetStrm.Write(OutBuffer, 0, OutBuffer.Length)
                Console.WriteLine("KeepAlive Ping End")

            Catch ex As Exception

                ' Latched so that CheckConnection refuses commands once the link is closed below.
                ComTimedOut = True
                ComTimer.Enabled = False
                DisConnect()

            End Try


        Else
            Console.WriteLine("Communication Timeout")
        End If


    End Sub
#End Region

#Region "UtilityClasses"
    ' Current GPL buffer holder.
    Public Class MessageObj
        ''' <summary>
        ''' Text between &lt;DATA&gt; and &lt;/DATA&gt;, line breaks included; the parsers trim and
        ''' split it.
        ''' </summary>
        Public objData As String = ""               ' Status Data
        Public objStatusCode As Integer = 0         ' Status Code
        Public objStatusDesc As String = ""         ' Status Description.
        ''' <summary>
        ''' Set True only by DecodeMessage after it parses a status.
        ''' </summary>
        Public objValid As Boolean = False          ' Data is Valid.
        ''' <summary>
        ''' Reply text from the &lt;data&gt; tag through the line holding &lt;/status&gt;.
        ''' </summary>
        Public objRawMessage As String = ""
    End Class

    Public Class CmdStatus
        Public objStatusCode As Integer = 0         ' Status Code
        Public objStatusDesc As String = ""         ' Status Description.
        Public objValid As Boolean = False          ' Data is Valid.
        ''' <summary>
        ''' Copy of the reply's data text.
        ''' </summary>
        Public objResults As String = ""
    End Class

    ''' <summary>
    ''' Used for both the request and the reply of DataIdPut and DataIdGet: the four identifier
    ''' fields and the value are sent, and the caller's reference is then replaced with the decoded
    ''' reply.
    ''' </summary>
    Public Class DataIDObj
        Public objDataID As Integer = 0
        Public objDataUnit1 As Integer = 0
        Public objDataUnit2 As Integer = 0
        Public objArrayIdx As Integer = 0
        Public objDataIDdescription As String = ""
        Public objDataValue As String = ""
        Public objStatusCode As Integer = 0         ' Status Code
        Public objStatusDesc As String = ""         ' Status Description.
        Public objIsString As Boolean = False
        Public objIsValid As Boolean = False
    End Class

    ''' <summary>
    ''' The size and count fields stay 0 unless GetMemoryStatus received status 0.
    ''' </summary>
    Public Class MemoryStatusObj
        Public objTotalFree As Single
        Public objTotalUsed As Single
        Public objNumberFree As Integer
        Public objNumberUsed As Integer
        Public objStatusCode As Integer = 0         ' Status Code
        Public objStatusDesc As String = ""         ' Status Description.
        Public objIsValid As Boolean = False
        Public objRawMessage As String = ""
    End Class

    ''' <summary>
    ''' Filled in one of two shapes: the single-thread fields for a named ThreadShow, or
    ''' objThreadList and objThreadStt as parallel arrays for a thread list.
    ''' </summary>
    Public Class ThreadStatusObj
        Inherits MessageObj
        Public objThreadName As String ' Thread name
        Public objThreadState As ThreadState ' State of the Thread
        Public objProjectName As String ' Name of Project that thread is executing
        Public objProcessName As String ' Name of Processor that thread is currently executing
        Public objProcessLine As Integer
        Public objFileName As String ' Name of file thread is currently executing in
        Public objLineNumber As Integer ' Line number within file thread is currently executing in
        Public objThreadStatus As Integer ' Latest status code
        Public objThreadStatusString As String ' Latest status message

        ''' <summary>
        ''' Parallel to objThreadStt, so the same index names a thread and its state. Both arrays
        ''' may end with empty slots.
        ''' </summary>
        Public objThreadList() As String
        Public objThreadStt() As ThreadState

        Public Enum ThreadState
            Idle ' The project containing the last thread is loaded,
            ' but the thread is not executing. The thread can be started with
            ' Start Thread Name.
            Running ' The thread is executing GPL logic.
            Paused '  The thread has been stopped by either a BREAK or STOP condition.

            ThreadError '  The thread terminated on an error condition, such as Divide by Zero or Index out of Bounds.
            ' Use an ErrLog command to determine the error.
            ' The thread can be reset to the beginning by issuing the Start command.

        End Enum


    End Class


    ''' <summary>
    ''' Parallel arrays with one index per breakpoint line; all are Nothing when the reply had no
    ''' data.
    ''' </summary>
    Public Class BreakPointObj
        Inherits MessageObj
        Public objBreakNumber() As Integer
        Public objProjectName() As String
        Public ObjProcessName() As String
        Public ObjProcessLine() As Integer
        Public ObjFileName() As String
        Public ObjFileLine() As Integer
        Public ObjHitCount() As Integer
    End Class

    ''' <summary>
    ''' Parallel arrays with one index per stack-frame line; all are Nothing when the reply had no
    ''' data.
    ''' </summary>
    Public Class StackObj
        Inherits MessageObj
        Public objFrameNumber() As Integer
        Public objProjectName() As String
        Public objProcessName() As String
        Public objProcessLine() As Integer
        Public objFileName() As String
        Public objFileLine() As Integer
        Public objFrameSize() As Integer
    End Class

    ''' <summary>
    ''' Parallel arrays with one index per error-log line. objErrorThread holds text, with "0" for
    ''' message and continuation rows.
    ''' </summary>
    Public Class ErrorObj
        Inherits MessageObj
        Public objErrorDate() As String
        Public objErrorThread() As String
        Public objErrorNumber() As Integer
        Public objErrorDescription() As String
    End Class

    Public Class DirObj
        Inherits MessageObj
        Public objDir() As String
    End Class

    ''' <summary>
    ''' Only objVariableValue is filled by this class's methods, one entry per data line.
    ''' </summary>
    Public Class VariableObj
        Inherits MessageObj
        Public objVariableName As String
        Public objVariableType As String
        Public objVariableValue() As String
    End Class
#End Region

#Region "Exception Classes"

    ''' <summary>
    ''' Thrown by CheckConnection with the type set to CommunicationTimeout.
    ''' </summary>
    Public Class GPLMessageException
        Inherits ApplicationException

        Public Enum ExceptionType
            CommunicationTimeout
            MessageFormatError
        End Enum

        Private messageType As ExceptionType

        Public Property GPLErrorType() As ExceptionType
            Get
                Return messageType
            End Get
            Set(ByVal Value As ExceptionType)
                messageType = Value
            End Set
        End Property

        ' This overrides the .Message member so you can use <Exception>.Message and get the text, rather than the number, or 'name'
        Public Overrides ReadOnly Property Message() As String
            Get
                ' Returns the same text for either ExceptionType value.
                Return "Communication Timeout"
            End Get
        End Property

    End Class

#End Region

#Region "Properties"
    ''' <summary>
    ''' Reflects TcpClient.Connected, which reports the state as of the socket's last operation, so
    ''' a silently dropped link can read True until a read or write fails.
    ''' </summary>
    Public ReadOnly Property IsActive() As Boolean
        Get
            Return IsConnected()
        End Get
    End Property

    ''' <summary>
    ''' Empty until a successful Connect, and still holds the last address after DisConnect.
    ''' </summary>
    Public ReadOnly Property IPAddress() As String
        Get
            Return LastIPAddress
        End Get
    End Property


    Public ReadOnly Property PortAddress() As Integer
        Get
            Return LastPort
        End Get
    End Property

    ''' <summary>
    ''' Read at each timer tick, so a change takes effect at the next tick without restarting the
    ''' timer.
    ''' </summary>
    Public Property KeepAlive() As Boolean
        Get
            Return ComKeepAlive
        End Get
        Set(ByVal Value As Boolean)
            ComKeepAlive = Value
        End Set
    End Property

    Public Property EnableMessageLogging() As Boolean
        Get
            Return IsLoggingEnabled
        End Get
        Set(ByVal Value As Boolean)
            IsLoggingEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports whether any DataIdPut since the last reset wrote an ID counted as modifying. Callers
    ''' clear it by setting False.
    ''' </summary>
    Public Property DataModified() As Boolean
        Get
            Return bDataModified
        End Get
        Set(ByVal Value As Boolean)
            bDataModified = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A client of Nothing means disconnected; otherwise the result defers to TcpClient.Connected.
    ''' </summary>
    Private ReadOnly Property isConnected() As Boolean
        Get
            If comClient Is Nothing Then
                Return False
            End If
            If comClient.Connected Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Function BreakPointSet(ByVal projectName As String, ByVal fileName As String, ByVal lineNumber As Integer) As MessageObj

        Dim SwitchArgs As String

        SwitchArgs = projectName

        SwitchArgs = SwitchArgs & " """ & fileName & """"

        If lineNumber >= 0 Then
            SwitchArgs = SwitchArgs & lineNumber.ToString
        Else
            ' If the line number is negative then use the whole procedure.
            SwitchArgs = SwitchArgs & "0"
        End If


        Return GplSet(Switch.Break, SwitchArgs)


    End Function

    ''' <summary>
    ''' Sends "Set Nobreak" with the project plus, when given, the quoted file name and a
    ''' non-negative line number. Omitting both sends only the project name.
    ''' </summary>
    Public Function BreakPointClear(ByVal projectName As String, ByVal fileName As String, ByVal lineNumber As Integer) As MessageObj

        Dim SwitchArgs As String

        SwitchArgs = projectName

        If fileName.Length > 0 Then
            SwitchArgs = SwitchArgs & " """ & fileName & """"
        End If

        If lineNumber >= 0 Then
            SwitchArgs = SwitchArgs & lineNumber.ToString
        End If

        Return GplSet(Switch.NoBreak, SwitchArgs)


    End Function

    ''' <summary>
    ''' Polls the socket's Connected flag every 100 ms. If it is still set on the eleventh check,
    ''' about 1 s in, it shuts down both directions and stops waiting. A Socket of Nothing skips the
    ''' wait.
    ''' </summary>
    Public Shared Sub GplClearConnection(ByVal tclient As System.Net.Sockets.TcpClient)

        Dim tSocket As System.Net.Sockets.Socket
        tSocket = tclient.Client

        If Not (tSocket Is Nothing) Then
            Dim j As Integer = 0

            While tSocket.Connected
                j = j + 1
                If j > 10 Then
                    tSocket.Shutdown(Net.Sockets.SocketShutdown.Both)
                    Exit While
                End If
                System.Threading.Thread.Sleep(100)
            End While

        End If
    End Sub

    ''' <summary>
    ''' Sets DontRoute on the client's socket. SocketException and any other exception are written
    ''' to the console and not rethrown, so Connect proceeds either way.
    ''' </summary>
    Public Shared Sub GplSetConnection(ByVal tclient As System.Net.Sockets.TcpClient)

        Try
            Dim tSocket As System.Net.Sockets.Socket
            tSocket = tclient.Client
            tSocket.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.DontRoute, 1)
        Catch ex As System.Net.Sockets.SocketException
            Console.WriteLine("GplSetConnection: " + ex.ToString)
        Catch ex As Exception
            Console.WriteLine("GplSetConnection: " + ex.ToString)
        End Try

    End Sub

End Class
