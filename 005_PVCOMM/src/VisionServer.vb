Imports System.Net.Sockets
Imports System.Text
Public Class VisionServer
    Public Enum PropertyAcess
        GetValue
        SetValue
        ' Other names the callers use for the same two values.
        Query = GetValue : [Get] = GetValue : Read = GetValue : GetProperty = GetValue : pvGetProperty = GetValue
        PA_READ = GetValue : PropertyRead = GetValue : ReadProperty = GetValue : VsGET = GetValue
        VsGetProperty = GetValue : VsServerReadOnly = GetValue : GetExtendedProperty = GetValue
        [Set] = SetValue
    End Enum
    '''<summary>
    ''' A Delegate Definition,
    ''' Processes the 'run' command
    '''</summary>
    Public Delegate Sub ProcessRunEventHandler(ByVal ProcessName As String, ByRef Results As PvResults)
    Public Delegate Sub ProcessGetResultsEventHandler(ByVal ProcessName As String, ByVal ResultIndex As Integer, ByVal RobotLoc As PvLocation, ByRef Results As PvResults)
    '''<summary>
    ''' A Delegate Definition,
    ''' Processes the 'getnumresults' command
    '''</summary>
    Public Delegate Sub ProcessGetNumResultsEventHandler(ByVal ProcessName As String, ByRef Results As PvResults)
    '''<summary>
    ''' A Delegate Definition,
    ''' Processes the 'load' command
    '''</summary>
    Public Delegate Sub ProcessLoadEventHandler(ByVal ProcessName As String, ByRef Results As PvResults)
    '''<summary>
    ''' A Delegate Definition,
    ''' Processes the 'unload' command
    '''</summary>
    Public Delegate Sub ProcessUnloadEventHandler(ByVal ProcessName As String, ByRef Results As PvResults)
    '''<summary>
    ''' A Delegate Definition,
    ''' Processes the 'getproperty' command
    '''</summary>
    Public Delegate Sub PropertyQueryEventHandler(ByVal Access As PropertyAcess, ByVal ToolName As String, ByRef Value As String, ByRef Status As Integer)

    Public pvPort As Integer = 1410
    '''<summary>
    ''' A class type
    ''' Parses various vision results for a 'run' command
    '''</summary>
    Public Class PvResults
        Public Xpos As Single
        Public Ypos As Single
        Public Zpos As Single
        Public Yaw As Single
        Public Pitch As Single
        Public Roll As Single
        Public ObjectID As Integer
        Public InsActual As Single
        Public InsStatus As Boolean
        Public Status As Integer
        Public Index As Integer
        Public Info() As Single
        Public srtData As String = ""
        Public toolName As String = ""
        Public KeyNumber As Integer
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    '''<summary>
    ''' A class type
    '''</summary>
    Public Class PvLocation
        Public Xpos As Single
        Public Ypos As Single
        Public Zpos As Single
        Public Yaw As Single
        Public Pitch As Single
        Public Roll As Single
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    '''<summary>
    ''' A class type
    '''</summary>
    Public Class MessageObj
        Public objData As String = ""
        Public objStatusCode As Integer = 0
        Public objStatusDesc As String = ""
        Public objValid As Boolean = False
        Public objRawMessage As String = ""
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
    '''<summary>
    ''' constructor definition,
    ''' constructs a PVCOMM class and creates a tcp server on port 1410
    '''</summary>
    Public Sub New(ByVal InstanceIdx As Integer)
        ' Instance 2 listens on 1412. Zero or a negative index keeps 1410.
        If InstanceIdx > 0 Then pvPort = 1410 + InstanceIdx
        pvComm = New ServerClass(pvPort, False)
    End Sub
    Public Event ProcessRun As ProcessRunEventHandler
    '''<summary> Processes the Get Numeric Results of a vision process. </summary>
    Public Event ProcessGetResults As ProcessGetResultsEventHandler
    Public Event ProcessGetNumResults As ProcessGetNumResultsEventHandler
    Public Event ProcessLoad As ProcessLoadEventHandler
    Public Event ProcessUnload As ProcessUnloadEventHandler
    Public Event PropertyQuery As PropertyQueryEventHandler
    '''<summary>
    ''' Assigns the main form so the PVCOMM class can invoke 
    ''' the guis invoke function, for GUI changes
    '''</summary>
    Public Sub SetMainForm(ByVal MainForm As System.Windows.Forms.Form)
        pvComm.MainForm = MainForm
    End Sub
    '''<summary>
    ''' Enables Trace Logging, this an infinitely growing StringBuilder, so keep an eye on it.
    '''</summary>
    Public Property TraceLog() As Boolean
        Get
            ' TraceEnable is read through the class, so the setting applies to every server
            ' instance.
            Return ServerClass.TraceEnable
        End Get
        Set(ByVal Value As Boolean)
            ServerClass.TraceEnable = Value
        End Set
    End Property
    '''<summary>
    ''' Retrieves the TraceLog
    '''</summary>
    Public Function TraceLogRetieve() As ArrayList
        Return pvComm.GetTraceBuffer
    End Function
    '''<summary>
    ''' Clears the Trace Log
    '''</summary>
    Public Function TraceClear() As Integer
        pvComm.ClearTraceBuffer()
    End Function
    '''<summary>
    ''' Stops the PVCOMM server
    '''</summary>
    Public Function StopServer() As Integer
        pvComm.StopServer()
    End Function
    '''<summary>
    ''' destructor definition, Disposes of the PVCOMM class and terminates serve.
    '''</summary>
    Public Overloads Sub Dispose(ByVal disposing As Boolean)
        ' pvComm is set to Nothing after stopping, so a second call does nothing.
        If (disposing) AndAlso (Not pvComm Is Nothing) Then
            Call pvComm.StopServer()
            pvComm = Nothing
        End If
    End Sub
    '''<summary>
    ''' A class type.
    ''' Creates the communication class
    ''' pvComm, The bulk of this class creates and maintains the communication
    ''' interface.  This will allow various functions to be called and the 
    ''' communication interface to be maintained. 
    '''</summary>
    Public WithEvents pvComm As ServerClass
    '''<summary>
    ''' An Enumeration,
    ''' This is just a list, of the possible return status codes
    ''' all of which are self describing
    '''</summary>
    Public Enum ErrorCodes
        Success = 0
        MessageException = -4011
        UnknownProcessName = -4012
        UnknownTool = -4013
        IndexOutOfRange = -4014
        Failed = -4015
        InvalidArguments = -4016
        PropertyNotFound = -4017
        PropertyNoAccess = -4018
        AcquireFailed = -4019
        InvalideCalType = -4020
        InvalidProjectName = -4021
        LoadCalFileNotFound = -4022
        LoadProjectNotSaved = -4023
        VISION_TOOL_NO_RESULTS = -4024
        VISION_TOOL_RESULTS_MISMATCH = -4025
        VISION_TOOL_EXCEPTION = -4026
        UnknownCommand = -4090
        UnknownError = -4091
        ' Other names the callers use for the codes above.
        NoError = Success : NoErrors = Success : NO_ERRORS = Success : PVCOMM_ERR_OK = Success
        PV_BAD_OK = Success : PV_Success = Success : VsSuccess = Success
        MalFormedMsg = MessageException : EncodeFailed = UnknownError
        NOT_A_VISION_TOOL_ERROR = UnknownTool : PATTERN_ANGLE_OUT_OF_RANGE = IndexOutOfRange
        PV_Failed_Inspection = Failed
        INVALID_MODE = InvalidArguments : InvalidValue = InvalidArguments : PV_BAD_PARAMETER = InvalidArguments
        PVCOMM_ERR_REMOTE_BIASFILTER_MODE_FAILED = InvalidArguments
        PVCOMM_ERR_REMOTE_EDGEMODE_PROPERTY_NOTSUPPORTED = InvalidArguments
        INVALID_PROPERTY = PropertyNotFound : InvalidProperty = PropertyNotFound : InvalidPropertyName = PropertyNotFound
        ErrorInvalidPropertyName = PropertyNotFound : InvalidInspectionToolProperty = PropertyNotFound
        NameIsNotAnExtendedProperty = PropertyNotFound : PROPERTY_NAME_NOT_FOUND = PropertyNotFound
        PVCOMM_ERR_REMOTE_INVALID_TOOL_PROPERTY = PropertyNotFound : PV_BAD_PROPERTY = PropertyNotFound
        VisionInvalidProperty = PropertyNotFound : VsInvalidProperty = PropertyNotFound
        vserrInvalidGPLFunctionName = PropertyNotFound : PV_Invalid_Name = PropertyNotFound
        eUnknownParameter = PropertyNotFound
        NOT_FOUND = VISION_TOOL_NO_RESULTS : Err_NotFound = VISION_TOOL_NO_RESULTS : ERR_VISION_NOT_FOUND = VISION_TOOL_NO_RESULTS
        VSERR_MEASURE_NOT_FOUND = VISION_TOOL_NO_RESULTS : VSE_OBJECTNOTFOUND = VISION_TOOL_NO_RESULTS
        VS_nonType = VISION_TOOL_NO_RESULTS : NoResultFound = VISION_TOOL_NO_RESULTS
        NoPassingPartOnImage = VISION_TOOL_NO_RESULTS : ToolOutsidePartMargins = VISION_TOOL_NO_RESULTS
        PV_BEPC_VISION_TOOL_FIND_FAILED = VISION_TOOL_NO_RESULTS : PV_Source_Dependent_Error = VISION_TOOL_NO_RESULTS
    End Enum
    ''' <summary>
    ''' Token positions in a getresults command: 0 is the command word and 1 the process name.
    ''' </summary>
    Public Enum cmdGetResults
        Command
        ProcessName
        KeyNumber = 2
        ''' <summary>
        ''' KeyNumber and ResultNumber share position 2, the third token of a getresults command.
        ''' </summary>
        ResultNumber = 2
        X = 3
        Y = 4
        Z = 5
        yaw = 6
        pitch = 7
        roll = 8
        InsStt = 9
        InsActual = 10
    End Enum
    '''<summary>
    ''' A function, 
    ''' Handles messages sent to the server.
    '''</summary>
    Private Sub pvComm_IncomingMessage(ByVal Message As String, ByVal SenderIP As String, ByRef Response As String) Handles pvComm.IncomingMessage
        Dim cmd As String()
        Dim resultIndex As Integer
        Dim tmp As PvResults
        Dim keyNum As Integer
        Dim resultTbl As String
        Dim Tmp1 As PvResults
        Dim ProcName As String
        Dim Tmp2 As PvLocation
        Dim j As Integer
        Dim i As Integer
        Dim TmpN As PvResults
        Dim ProcNameN As String
        Dim sval As String
        ' Starts at zero, so the reply is Success when no handler sets it.
        Dim Status As Integer
        Dim propIdx As Integer
        Dim valStr As String
        Dim propStatus As Integer
        Dim Tmp4 As PvResults

        Try
            Response = ""
            ' Response is cleared first, so each early exit sends an empty string.
            If Message Is Nothing Then Exit Sub
            ' Splits on single spaces, so two spaces in a row give an empty token and shift later
            ' positions.
            cmd = Message.Split(" "c)
            If cmd Is Nothing Then Exit Sub
            If cmd.Length = 0 Then Exit Sub

            ' Command words are matched case-insensitively.
            Select Case cmd(0).ToLower


                Case "run"
                    tmp = New PvResults
                    resultIndex = 0
                    If cmd.Length > 2 Then
                        resultIndex = CType(cmd(2), Integer)
                    End If
                    ' With no handler attached nothing runs and Status stays 0, which is Success.
                    ' A missing process name throws and is answered as MessageException.
                    RaiseEvent ProcessRun(cmd(1), tmp)
                    Call pvEncodeResponse(tmp.Index.ToString, tmp.Status, "", "", Response)

                Case "getresults"
                    Tmp1 = New PvResults
                    Tmp2 = New PvLocation
                    keyNum = 0
                    ProcName = cmd(1)
                    If cmd.Length > 2 Then
                        keyNum = CType(cmd(2), Int32)
                    Else
                        keyNum = 0
                    End If
                    ' Any token past the key makes all six pose values required, so fewer than
                    ' nine tokens throws and the reply carries MessageException.
                    If cmd.Length > 3 Then
                        Tmp2.Xpos = CType(cmd(3), Single)
                        Tmp2.Ypos = CType(cmd(4), Single)
                        Tmp2.Zpos = CType(cmd(5), Single)
                        Tmp2.Yaw = CType(cmd(6), Single)
                        Tmp2.Pitch = CType(cmd(7), Single)
                        Tmp2.Roll = CType(cmd(8), Single)
                    End If
                    RaiseEvent ProcessGetResults(ProcName, keyNum, Tmp2, Tmp1)
                    ' Reply order is X Y Z yaw pitch roll objectID inspection-status
                    ' inspection-value, each followed by a space, e.g. "1 2 3 0 0 90 5 -1 0.8 (4
                    ' 7)".
                    resultTbl = Tmp1.Xpos.ToString & " "
                    resultTbl &= Tmp1.Ypos.ToString & " "
                    resultTbl &= Tmp1.Zpos.ToString & " "
                    resultTbl &= Tmp1.Yaw.ToString & " "
                    resultTbl &= Tmp1.Pitch.ToString & " "
                    resultTbl &= Tmp1.Roll.ToString & " "
                    resultTbl &= Tmp1.ObjectID.ToString & " "
                    ' VB converts True to -1, so a passed inspection is sent as "-1" and a failed
                    ' one as "0".
                    resultTbl &= CType(Tmp1.InsStatus, Integer).ToString & " "
                    resultTbl &= Tmp1.InsActual.ToString & " "
                    If Not Tmp1.Info Is Nothing Then
                        resultTbl &= "("
                        For i = 0 To Tmp1.Info.Length - 1
                            resultTbl &= Tmp1.Info(i).ToString & " "
                        Next i
                        ' Trims the space after the last value so the list reads "(4 7)". An empty
                        ' Info array gives "()", and Nothing adds no list at all.
                        resultTbl = resultTbl.TrimEnd(CType(" ", Char))
                        resultTbl &= ")"
                    End If
                    ' KeyNumber is converted to text, so "0" still produces a KEY tag. Other
                    ' commands pass "" and send none.
                    Call pvEncodeResponse(resultTbl, Tmp1.Status, Tmp1.srtData, Tmp1.KeyNumber, Response)

                Case "getnumresults"
                    TmpN = New PvResults
                    j = 0
                    ProcNameN = cmd(1)
                    RaiseEvent ProcessGetNumResults(ProcNameN, TmpN)
                    ' The handler returns the count in Index.
                    Call pvEncodeResponse(TmpN.Index, TmpN.Status, "", "", Response)

                Case "getproperty"

                    ' A value left as Nothing by the handler gives an empty DATA tag.
                    sval = Nothing
                    ' The tool name is lowercased before the handler sees it.
                    RaiseEvent PropertyQuery(PropertyAcess.GetValue, cmd(1).ToLower, sval, Status)
                    Call pvEncodeResponse(sval, Status, "", "", Response)

                Case "setproperty"
                    valStr = ""
                    ' Rejoins every token from the third on, so a value may contain spaces, e.g.
                    ' "setproperty gain 1 2" sets "1 2".
                    For propIdx = 2 To cmd.Length - 1
                        valStr &= cmd(propIdx) & " "
                    Next propIdx
                    valStr = valStr.TrimEnd(CType(" ", Char))
                    RaiseEvent PropertyQuery(PropertyAcess.SetValue, cmd(1).ToLower, valStr, propStatus)
                    Call pvEncodeResponse("", propStatus, "", "", Response)

                Case "load"
                    Tmp4 = New PvResults
                    RaiseEvent ProcessLoad(cmd(1), Tmp4)
                    Call pvEncodeResponse("", Tmp4.Status, "", "", Response)

                Case "unload"
                    Tmp4 = New PvResults
                    RaiseEvent ProcessUnload(cmd(1), Tmp4)
                    Call pvEncodeResponse("", Tmp4.Status, "", "", Response)

                Case Else
                    Call pvEncodeResponse("", ErrorCodes.UnknownCommand, "", "", Response)

            End Select

        Catch ex As Exception
            ' Every exception, including a non-numeric token failing CType, returns the message
            ' text in DATA with code -4011.
            Call pvEncodeResponse(ex.Message, ErrorCodes.MessageException, "", "", Response)
        End Try
    End Sub
    '''<summary>
    ''' A function,
    ''' encodes the server response to be sent back to the client
    '''</summary>
    Private Sub pvEncodeResponse(ByVal sData As String, ByVal sCode As Integer, ByVal strRes As String, ByVal sKey As String, ByRef sResponse As String)
        Dim errCode As ErrorCodes
        Dim srt As String = ""
        ' A reply looks like "<DATA>5</DATA><STATUS>0,Success</STATUS>" followed by CR LF.
        Dim s1 As String = "<DATA>" & sData & "</DATA>"
        If Not strRes Is Nothing AndAlso strRes.Length <> 0 Then s1 &= "<sDATA>" & strRes & "</sDATA>"
        If sKey.Length > 0 Then s1 &= "<KEY>" & sKey & "</KEY>"
        Try
            errCode = CType(sCode, ErrorCodes)
        Catch
        End Try
        ' Casting an Integer to the enum never throws, so an undefined code prints as the bare
        ' number twice, e.g. -5 gives "-5,-5".
        srt = CType(errCode, Integer).ToString & "," & errCode.ToString
        s1 &= "<STATUS>" & srt & "</STATUS>" & vbCrLf
        sResponse = s1
    End Sub
    '''<summary>
    ''' A function,
    ''' prints onscreen diagnostic data if TraceEnable() true.
    '''</summary>
    Private Sub pvComm_DiagnosticMessage(ByVal Message As String) Handles pvComm.DiagnosticMessage
    End Sub
End Class
