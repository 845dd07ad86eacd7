' Routes file and folder operations either to the local PC file system or, over FTP, to a remote
' controller, choosing the path by the Resource value passed in. The dispatchers (PutFile,
' GetFile, GetFileDirectory, RemoveFile, AddFolder, RemoveFolder) send every *Local member to
' System.IO and the *Flash and *Memory members to the Ftp* helpers. All FTP helpers share the one
' module-level client, ftp, with its credentials and status dialog, so calls must run one at a
' time on the same session. Most remote helpers log in again before each operation. They run a
' retry loop that treats FTP reply 550 as "try again shortly" and hands other errors to
' CheckForTimeout, which can reconnect and restart the loop.
Option Strict Off
Option Explicit On
Imports EnterpriseDT
Imports EnterpriseDT.Net
Imports EnterpriseDT.Net.Ftp
Module ModuleFTP
    
    ''' <summary>
    ''' Groups into three families by suffix: Local, Flash and Memory. The dispatchers below treat
    ''' Flash and Memory alike, except that PutFile pauses after a Flash write. RemoteFTP has no
    ''' case in any dispatcher, so passing it makes them do nothing or return their default value.
    ''' </summary>
    Public Enum Resource
        PClocal = 0
        RemoteFlash = 1
        RemoteMemory = 2
        PFileLocal = 3
        PFileFlash = 4
        PFileMemory = 5
        CFileLocal = 6
        CFileFlash = 7
        CFileMemory = 8
        RemoteFTP = 9
    End Enum

    ''' <summary>
    ''' Set True after a successful Connect and False on a failed connect or a detected timeout. The
    ''' rest of this module never reads it.
    ''' </summary>
    Public isConnected As Boolean = False
    Public ReadCommand As Boolean = True
    ''' <summary>
    ''' One client is shared by every FTP routine here. Its host, connect mode and transfer type
    ''' persist between calls, so one routine can affect the next.
    ''' </summary>
    Public ftp As New FTPClient()
    Public IsDebugOn As Boolean = True
    ''' <summary>
    ''' Used for every ftp.Login call in this module.
    ''' </summary>
    Public userName As String = "Anonymous"
    Public userPassword As String = ""
    ''' <summary>
    ''' Status dialog whose SetStatus text is updated before long remote operations. The callers
    ''' pump messages so the new text can repaint.
    ''' </summary>
    Public dlgStt As New dlgStatus
    Public isInstallOk As Boolean = False
    Public isInstallCancel As Boolean = False

    ''' <summary>
    ''' Holds one parsed directory-listing line. GetFTPDirectories fills only EntryName and
    ''' EntryType, setting the type to "dir" or "rwfile". The size and attribute fields keep their
    ''' zero defaults.
    ''' </summary>
    Public Class pDirEntry
        Public EntryName As String
        Public EntryType As String = "unknown"
        Public EntrySize As Integer = 0
        Public EntryAttrib As Integer = 0
    End Class

    ''' <summary>
    ''' Writes FData as the file Fpath &amp; FName, so Fpath must end with a separator. Local modes
    ''' write the file directly; Flash and Memory modes upload it through FtpPutFile.
    ''' </summary>
    Public Sub PutFile(ByVal mode As Resource, ByVal Fpath As String, _
                       ByVal FName As String, ByVal FData As String)
        Dim DestFile As System.IO.StreamWriter

        Select Case mode
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                ' CreateText overwrites an existing file of the same name.
                DestFile = System.IO.File.CreateText(Fpath & FName)
                If Not FData Is Nothing Then
                    ' Any run of trailing CR/LF characters is cut and exactly one CRLF is
                    ' appended. For example, "A" & vbCrLf & vbCrLf becomes "A" & vbCrLf. A Nothing
                    ' FData skips this step and writes nothing.
                    FData = FData.TrimEnd(Chr(13), Chr(10))
                    FData = FData & vbCrLf
                End If
                DestFile.Write(FData)
                DestFile.Close()
            ' After a Flash upload, the UI is pumped and the thread sleeps 400 ms before
            ' returning. Memory uploads return as soon as FtpPutFile does.
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                FtpPutFile(Fpath, FName, FData)
                Application.DoEvents()
                System.Threading.Thread.Sleep(400)
                Application.DoEvents()
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                FtpPutFile(Fpath, FName, FData)

        End Select
    End Sub

    ''' <summary>
    ''' Reads a whole file into FData, then strips trailing CR/LF. Here FPath is the complete path.
    ''' PClocal, RemoteFlash, RemoteMemory and RemoteFTP have no case, so FData keeps its incoming
    ''' value and is only trimmed.
    ''' </summary>
    Public Sub GetFile(ByVal mode As Resource, ByVal FPath As String, _
                       ByRef FData As String)
        Dim Infile As System.IO.StreamReader

        Select Case mode
            Case Resource.PFileLocal, Resource.CFileLocal
                ' OpenText throws if the file is missing. Nothing here catches it, so the
                ' exception reaches the caller.
                Infile = System.IO.File.OpenText(FPath)
                FData = Infile.ReadToEnd
                Infile.Close()
            Case Resource.PFileFlash, Resource.CFileFlash
                FData = FtpGetFile(FPath)
            Case Resource.PFileMemory, Resource.CFileMemory
                FData = FtpGetFile(FPath)
        End Select

        ' remove leading and trailing carriage returns and line feeds.
        If Not FData Is Nothing Then
            FData = FData.TrimEnd(Chr(13), Chr(10))
        End If

    End Sub

    ''' <summary>
    ''' Returns the full paths of the immediate subdirectories of Path. On any error it shows a
    ''' message box and returns Nothing instead of an empty array.
    ''' </summary>
    Public Function GetPcDirectoryList(ByVal Path As String) As String()
        Dim dirList() As String = Nothing
        Try
            dirList = System.IO.Directory.GetDirectories(Path)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return (dirList)

    End Function

    ''' <summary>
    ''' Lists the files in Path that match WildCard and returns bare file names. On error it shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function GetPcFileDirectory(ByVal WildCard As String, _
                                     ByVal Path As String) As String()
        Dim dirList() As String = Nothing
        Dim idx As Integer
        Try
            dirList = System.IO.Directory.GetFiles(Path, WildCard)
            ' run through the list and reset values to exclude the path.
            For idx = 0 To dirList.Length - 1
                Dim delimiters() As Char = {"\"c, "/"c}
                ' Splitting on both slash kinds and keeping the last piece strips the folder. For
                ' example, "C:\proj\a.gpl" yields "a.gpl".
                Dim paths() As String = dirList(idx).Split(delimiters)
                ' convert to exclude the first path component and store at the same value.
                dirList(idx) = paths(paths.Length - 1)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return (dirList)
    End Function

    ''' <summary>
    ''' Returns the last path component after trailing slashes are trimmed. For example,
    ''' "C:\dir\sub\" becomes "C:\dir\sub" and gives "sub", and "file.txt" comes back unchanged.
    ''' </summary>
    Public Function GetNameFromPath(ByVal PathOrFile As String) As String
        Dim Name As String = ""

        Dim delimiters(1) As Char
        ' remove trailing slashes
        PathOrFile = PathOrFile.TrimEnd("\"c)
        ' Backslashes are trimmed first and forward slashes second. A tail such as "/\" loses
        ' both, but "\/\" keeps one backslash.
        PathOrFile = PathOrFile.TrimEnd("/"c)
        delimiters(0) = "\"c
        delimiters(1) = "/"c
        Dim paths() As String = PathOrFile.Split(delimiters)
        ' file or path name is the last component of the path
        Name = paths(paths.Length - 1)

        Return (Name)
    End Function

    ''' <summary>
    ''' Returns everything before the last component, rebuilt with backslashes and ending in one.
    ''' For example, "C:/dir/file.txt" gives "C:\dir\".
    ''' </summary>
    Public Function GetPathFromName(ByVal PathOrFile As String) As String
        Dim Path As String = ""
        Dim idx As Integer

        Dim delimiters(1) As Char
        ' remove trailing slashes
        PathOrFile = PathOrFile.TrimEnd("\"c)
        PathOrFile = PathOrFile.TrimEnd("/"c)
        delimiters(0) = "\"c
        delimiters(1) = "/"c
        Dim paths() As String = PathOrFile.Split(delimiters)
        Path = ""
        ' A single component (no separator) produces an empty string rather than "\".
        If paths.Length > 1 Then
            ' excludes the last component of the path
            For idx = 0 To paths.Length - 2
                Path = Path & paths(idx) & "\"
            Next
        End If

        Return (Path)
    End Function

    ''' <summary>
    ''' Logs in, lists Path on the remote side and returns only the file names. Folders are left
    ''' out, so the caller must handle navigation separately. It returns Nothing when login fails,
    ''' when the listing fails, or when there are no files.
    ''' </summary>
    Public Function GetFldFileDirectory(ByVal Path As String) As String()
        ' This call will first list all firectories in the requested path,
        ' then select only the files contained in that directory and 
        ' present them as part of the return array.
        ' Thus to revert to the parent directory, the parent must be 
        Dim coDirList As New ArrayList ' list of directories and files
        Dim dirList() As String = Nothing
        Dim idx As Integer
        Dim ardirList As ArrayList

        Try
            Dim retry As Boolean = True
            ' Login is retried only when CheckForTimeout reports a timeout and the user agrees to
            ' reconnect. Any other login error shows a message and returns Nothing.
            While retry
                dirList = Nothing
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    retry = False
                Catch ex As Exception
                    Dim eRetry As Boolean = False
                    ' Err is the Visual Basic error object, which the Catch has filled from ex.
                    ' CheckForTimeout tests its Number.
                    CheckForTimeout(Err, eRetry)
                    If eRetry Then
                        Continue While
                    End If
                    MessageBox.Show(ex.Message, "Connection Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (dirList)

                End Try

            End While
            ' These settings are reapplied after login because the session may just have been
            ' reconnected.
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            ardirList = New ArrayList
            ' GetFTPDirectories swallows its own errors and returns Nothing when the listing
            ' cannot be read. That case ends the Try, and Nothing is returned.
            coDirList = GetFTPDirectories(Path)
            If coDirList Is Nothing Then
                Exit Try
            End If

            ' Count files only
            idx = 0
            If coDirList.Count > 0 Then
                For Each pDirE As pDirEntry In coDirList
                    If (pDirE.EntryType = "rwfile") Or (pDirE.EntryType = "rofile") Then
                        ' The array grows by one element for each match. For example, three files
                        ' give indices 0 to 2 and a final Length of 3.
                        ReDim Preserve dirList(idx)
                        dirList(idx) = pDirE.EntryName
                        idx = idx + 1
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' With no matching files, dirList is never dimensioned, so callers must test for Nothing,
        ' not for Length 0.
        Return (dirList)
    End Function


    ''' <summary>
    ''' Picks the directory source for origin. Local modes list all files ("*.*") under pPath; Flash
    ''' and Memory modes list remote files. RemoteFTP matches no case and yields Nothing.
    ''' </summary>
    Public Function GetFileDirectory(ByVal origin As Resource, ByVal pPath As String) As String()
        Dim dirList() As String = Nothing

        dlgStt.SetStatus = "Please Stand By ..."
        Select Case origin
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                dirList = GetFldFileDirectory(pPath)
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                dirList = GetPcFileDirectory("*.*", pPath)
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                dirList = GetFldFileDirectory(pPath)

        End Select

        Return (dirList)
    End Function

    ''' <summary>
    ''' Opens a fresh control connection to ipAddr and returns 0 on success or -1 on any failure. It
    ''' shows no message to the user and does not log in; the later Login calls do that.
    ''' </summary>
    Public Function FTPInitialize(ByVal ipAddr As String) As Integer
        Try
            Try
                ' Any previous session is dropped first, and errors are ignored because there may
                ' be no open session.
                ftp.QuitImmediately()
            Catch ex As Exception
            End Try
            ftp.RemoteHost = ipAddr
            ftp.Connect()
            ' Set transfer mode to passive and transfer type to binary
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            isConnected = True
        Catch ex As Exception
            isConnected = False
            Return (-1)
        End Try

        Return (0)
    End Function


    ''' <summary>
    ''' Same flow as GetFldFileDirectory, but it keeps only entries typed "dir", so it returns the
    ''' subfolder names under Path.
    ''' </summary>
    Public Function GetFldProjectList(ByVal Path As String) As String()
        ' This call will first list all firectories in the requested path,
        ' then select only the directories present and 
        ' present them as part of the return array.
        ' Thus to revert to the parent directory, the parent must be 
        Dim coDirList As New ArrayList ' list of directories and files
        Dim dirList() As String = Nothing
        Dim idx As Integer
        Dim ardirList As ArrayList

        Try
            Dim retry As Boolean = True
            While retry
                dirList = Nothing
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    retry = False
                Catch ex As Exception
                    Dim eRetry As Boolean = False
                    CheckForTimeout(Err, eRetry)
                    If eRetry Then
                        Continue While
                    End If
                    ' Unlike the file listing, a login failure that is not a timeout returns
                    ' Nothing without any message box.
                    Return (dirList)
                End Try

            End While
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            ardirList = New ArrayList
            coDirList = GetFTPDirectories(Path)
            If coDirList Is Nothing Then
                Exit Try
            End If

            idx = 0
            If coDirList.Count > 0 Then
                For Each pDirE As pDirEntry In coDirList
                    If (pDirE.EntryType = "dir") Then
                        ReDim Preserve dirList(idx)
                        dirList(idx) = pDirE.EntryName
                        idx = idx + 1
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        Return (dirList)
    End Function

    ''' <summary>
    ''' Returns eRetry = True only when the error number is 5 and the user accepts the reconnect
    ''' prompt. In that case isConnected is cleared and connect is called first. Any other error
    ''' number leaves eRetry False, so the caller decides what to do.
    ''' </summary>
    Private Sub CheckForTimeout(ByRef Er As ErrObject, ByRef eRetry As Boolean)
        ' eRetry is passed as true if data can be retried.
        ' eRetry is passed as false if retry is not an option.
        eRetry = False
        ' check if timeout
        If Er.Number = 5 Then 'Invalid procedural call or argument.
            isConnected = False
            Dim Message As String = "You connection to the controller has timmed out." & vbCrLf
            Message = Message & "Would you like to re-connect to the controller?"
            If MessageBox.Show(Message, "Connection Timeout", _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question _
                               ) = Windows.Forms.DialogResult.Yes Then
                ' The reconnect result is not checked. The caller retries straight away, and a
                ' failed reconnect surfaces on the next attempt.
                connect(IpAddress)
                eRetry = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reconnects the shared client to host. Unlike FTPInitialize, it reports failures in message
    ''' boxes and includes the FTP reply code when one exists.
    ''' </summary>
    Private Sub connect(ByVal host As String)
        Application.DoEvents()
        Try
            ftp.QuitImmediately()
            ftp.RemoteHost = host
            ftp.Connect()
            ' Set transfer mode to passive and transfer type to binary
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            isConnected = True
        Catch ex As FTPException
            MessageBox.Show(ex.Message & ":" & ex.ReplyCode, "Remote Connection Error", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Connection Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        End Try
    End Sub


    ''' <summary>
    ''' Logs in, requests a full listing of Path and parses each line into a pDirEntry. A leading
    ''' "d" in the permission field marks a folder, and anything else counts as a file. It returns
    ''' Nothing if the listing call fails, or the entries parsed so far if a later line throws.
    ''' </summary>
    Public Function GetFTPDirectories(ByVal Path As String) As ArrayList
        Dim dList() As String
        Dim dirEntry As String
        Dim dirName As String
        Dim entry() As String
        Dim pDirE As pDirEntry
        Dim sPerm As String
        Dim cc As Integer
        Dim coDirectorylist As ArrayList = Nothing

        Try
            cc = 0
            Try
                ' Login errors are ignored here, so a session that is already logged in can still
                ' go on to list the directory.
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive and transfer type to binary
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
            Catch

            End Try

            ' Passing True asks the client for the full listing format. Permissions come first in
            ' each line and the name comes last.
            dList = ftp.Dir(Path, True)
            coDirectorylist = New ArrayList

            For Each dirEntry In dList
                If dirEntry.Length = 0 Then
                    Continue For
                End If
                Console.WriteLine(dirEntry)
                ' Example: "drwxr-xr-x 2 0 0 0 proj" splits into six tokens. The name is "proj"
                ' and the type is "dir" because the first token starts with "d".
                entry = dirEntryToArray(dirEntry)
                ' The name is taken as the last token only, so a name containing spaces keeps just
                ' its final word.
                dirName = entry(entry.Length - 1)
                If (dirName = ".") Or (dirName = "..") Then
                    Continue For
                End If
                If entry.Length = 0 Then
                    Continue For
                End If

                pDirE = New pDirEntry
                sPerm = entry(0)
                Console.WriteLine(sPerm)
                If sPerm.Substring(0, 1) = "d" Then
                    pDirE.EntryType = "dir"
                Else
                    pDirE.EntryType = "rwfile"  ' protection is presumed write/read for now
                End If
                pDirE.EntryName = dirName
                coDirectorylist.Add((pDirE))
            Next
        Catch ex As Exception
        End Try


        Return (coDirectorylist)
    End Function

    ''' <summary>
    ''' Splits a listing line on spaces and drops the empty pieces, so runs of spaces collapse. For
    ''' example, "a  b" gives {"a","b"}. An empty input returns a one-element array whose only
    ''' element is Nothing.
    ''' </summary>
    Private Function dirEntryToArray(ByVal dirEntry As String) As String()
        Dim cc As Integer = 0
        Dim idx As Integer

        Dim dirElement() As String = New String(0) {}
        Dim entry() As String = New String(0) {}
        If dirEntry.Length = 0 Then
        Else
            ' Only the space character is a separator. Tab-separated columns would stay joined in
            ' one token.
            entry = dirEntry.Split(" "c)
            For idx = 0 To entry.Length - 1
                If entry(idx).Length = 0 Then
                    Continue For
                End If
                ReDim Preserve dirElement(cc)
                dirElement(cc) = entry(idx)
                cc = cc + 1
            Next
        End If

        Return (dirElement)
    End Function


    ''' <summary>
    ''' Downloads FilePath into the local temp file "gpl.tmp" in the current directory, then reads
    ''' it back as text with trailing CR/LF removed. It returns "" if an FTP error other than 550
    ''' ends the loop.
    ''' </summary>
    Public Function FtpGetFile(ByVal FilePath As String) As String
        Dim data As String
        data = ""

        Dim Retries As Integer = 0
        ' Call ftp.Get to fetch the file. 
        ' Use file stream to wait for the completion of the file being created
        ' on the local PV machine since this could take a while to complete.
        Dim inFile As System.IO.StreamReader
        Dim RetVal As String = ""
        dlgStt.SetStatus = "Retrieving file: " & FilePath & vbCrLf & _
                            "Please Stand By ..."

        ' Reply 550 is treated as "not ready yet". The first and second 550 each wait 750 ms and
        ' retry, and the third is rethrown. A timeout that the user chooses to reconnect restarts
        ' the count at zero.
        While 1
            Try
                Dim sData As String = FilePath
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive and transfer type to binary
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ' The client's Get takes the local name first and the remote name second. The temp
                ' file is overwritten on each call.
                ftp.Get("gpl.tmp", sData)
                inFile = System.IO.File.OpenText("gpl.tmp")
                data = inFile.ReadToEnd
                inFile.Close()
                ' remove leading and trailing carriage returns and line feeds.
                data = data.TrimEnd(Chr(13), Chr(10))
                RetVal = data
                Exit While
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then   'wait for it to become available
                    Retries += 1
                    If Retries < 3 Then
                        System.Threading.Thread.Sleep(750)
                    Else
                        Throw ex
                    End If
                Else
                    ' Other FTP replies leave the loop silently, so the caller receives an empty
                    ' string.
                    Exit While
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    ' Non-FTP errors that are not a retried timeout propagate to the caller.
                    Throw ex
                End If
            End Try
        End While

        Return (RetVal)
    End Function

    ''' <summary>
    ''' Deletes fileName locally or on the remote side. It returns True once the helper returns,
    ''' because both helpers handle and report their own errors. It returns False only if an
    ''' exception escapes, and also for RemoteFTP, which matches no case and falls to the function's
    ''' default value.
    ''' </summary>
    Public Function RemoveFile(ByVal origin As Resource, ByVal fileName As String) As Boolean
        ' Display a warning message that renove is permanant and non-recoverable.
        Try

            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                    ' The False argument skips the confirmation prompt in the helper.
                    PcRemoveFile(fileName, False)
                    Return True
                Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                    FtpRemoveFile(fileName, False)
                    Return True

                Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                    FtpRemoveFile(fileName, False)
                    Return True

            End Select
        Catch ex As Exception
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Creates a folder and returns the helper's result. RemoteFTP matches no case and returns the
    ''' default False.
    ''' </summary>
    Public Function AddFolder(ByVal origin As Resource, ByVal filePath As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                    Return PcAddFolder(filePath)
                Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                    Return FtpAddFolder(filePath)
                Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                    Return FtpAddFolder(filePath)
            End Select
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' CreateDirectory also creates missing parent folders and succeeds when the folder already
    ''' exists. False means the path could not be created.
    ''' </summary>
    Public Function PcAddFolder(ByVal filePath As String) As Boolean
        Try
            System.IO.Directory.CreateDirectory(filePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes a folder without prompting. The CFile modes have no case here and return False
    ''' without acting. A remote removal that exhausts its 550 retries rethrows, and that exception
    ''' is turned into False.
    ''' </summary>
    Public Function RemoveFolder(ByVal origin As Resource, ByVal folderName As String) As Boolean
        ' Display a warning message that renove is permanant and non-recoverable.
        Try

            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal
                    PcRemoveFolder(folderName, False)
                    Return True
                Case Resource.RemoteFlash, Resource.PFileFlash
                    FtpRemoveFolder(folderName, False)
                    Return True
                Case Resource.RemoteMemory, Resource.PFileMemory
                    FtpRemoveFolder(folderName, False)
                    Return True
            End Select


        Catch ex As Exception
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Directory.Delete without the recursive flag only succeeds on an empty folder. Any failure is
    ''' shown to the user and not returned, so RemoveFolder still reports True.
    ''' </summary>
    Public Sub PcRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Try
            System.IO.Directory.Delete(folderName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Removing Folder", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
       
    End Sub

    ''' <summary>
    ''' Logs in and creates foldername on the remote side. It returns True on success and False
    ''' otherwise.
    ''' </summary>
    Public Function FtpAddFolder(ByVal foldername As String) As Boolean
        Dim Retries As Integer = 0
        dlgStt.SetStatus = "Creating Folder: " & foldername & vbCrLf & _
                    "Please Stand By ..."
        Application.DoEvents()

        While 1
            Try
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive and transfer type to binary
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ' ensure no trailing "\" which will complicate deletes
                foldername = foldername.TrimEnd("/"c, "\"c)
                ftp.MkDir(foldername)
                Return True
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then   'this is some sort of directory error
                    Retries += 1
                    ' Retries is 1 after the first 550, and 1 < 1 is false, so a 550 ends the loop
                    ' at once and returns False without a retry.
                    If Retries < 1 Then
                        System.Threading.Thread.Sleep(500)
                    Else
                        Exit While
                    End If

                Else
                    Exit While
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    MessageBox.Show(ex.Message, "Transfer Error", _
                   MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit While
                End If
            End Try
        End While
        Return (False)

    End Function

    ''' <summary>
    ''' Logs in and removes folderName on the remote side. Reply 550 is retried twice, 500 ms apart,
    ''' and the third 550 is rethrown to the caller. Other FTP errors end silently.
    ''' </summary>
    Public Sub FtpRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Dim Retries As Integer = 0
        dlgStt.SetStatus = "Removing Folder: " & folderName & vbCrLf & _
                            "Please Stand By ..."
        Application.DoEvents()

        While 1
            Try
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive and transfer type to binary
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.RmDir(folderName)
                Exit While
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then   'this is some sort of directory error
                    Retries += 1
                    If Retries < 3 Then
                        System.Threading.Thread.Sleep(500)
                    Else
                        Throw ex
                    End If

                Else
                    Exit While
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    MessageBox.Show(ex.Message, "Transfer Error", _
                   MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit While
                End If

            End Try
        End While
    End Sub

    ''' <summary>
    ''' Uploads FileData as FilePath &amp; FileName. The text is first written to the local
    ''' "gpl.tmp" and then sent with Put. This routine does not call Login, so it relies on the
    ''' session the shared client already holds.
    ''' </summary>
    Public Sub FtpPutFile(ByVal FilePath As String, _
        ByVal FileName As String, ByVal FileData As String)
        ' Write file to the controller using FTP 
        ' By writing the file locally first, the local EndLocalFileTransfer can
        ' be used without much modification.

        Dim Retries As Integer = 0
        dlgStt.SetStatus = "Writing file: " & FilePath & FileName & vbCrLf & _
                            "Please Stand By ..."

        Application.DoEvents()

        Dim outFile As System.IO.StreamWriter = Nothing

        While 1
            Try
                Dim sFilePath As String = FilePath & FileName
                outFile = System.IO.File.CreateText("gpl.tmp")
                ' remove unessacary parameters 
                FileData = FileData.TrimEnd(Chr(13), Chr(10))
                outFile.WriteLine(FileData)
                outFile.Close()
                ' Put takes the local file first and the remote destination second.
                ftp.Put("gpl.tmp", sFilePath)
                Exit While
            Catch ex As FTPException
                If Not (outFile Is Nothing) Then
                    outFile.Close()
                End If

                ' Reply 550 is retried twice with 750 ms pauses. On the third 550 the loop ends
                ' silently without telling the caller.
                If ex.ReplyCode = 550 Then
                    Retries += 1
                    If Retries < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                    Else
                        Retries = 0
                        Exit While
                    End If

                Else
                    ' Other FTP errors ask the user whether to retry. Yes waits one second and
                    ' loops, and No abandons the upload.
                    If MessageBox.Show(ex.Message & " :" & ex.ReplyCode & _
                    vbCrLf & "Retry Operation ?", "File Transfer Error", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                    ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If

            Catch ex As Exception
                If Not (outFile Is Nothing) Then
                    outFile.Close()
                End If
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    If MessageBox.Show(ex.Message & vbCrLf & _
                      "Retry Operation ?", "File Transfer Error", _
                      MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                      ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If


            End Try
        End While
    End Sub

    ''' <summary>
    ''' Downloads RemoteName straight into LocalName with no temp file. It returns 0 on success and
    ''' -1 on any FTP error.
    ''' </summary>
    Public Function FtpGetDirect(ByVal LocalName As String, ByVal RemoteName As String) As Integer
        ' Write file to the controller using FTP 
        ' By writing the file locally first, the local EndLocalFileTransfer can
        ' be used without much modification.
        Dim sPath As String = ""
        Dim Retries As Integer = 0
        Dim retval As Integer = 0
        While 1
            Try
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive and transfer type to binary
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.Get(LocalName, RemoteName)
                retval = 0
                Exit While
            Catch ex As FTPException
                retval = -1
                If ex.ReplyCode = 550 Then
                    Retries += 1
                    ' With the count starting at zero, the first 550 makes it 1, and 1 < 1 fails,
                    ' so a 550 returns -1 right away.
                    If Retries < 1 Then
                        System.Threading.Thread.Sleep(750)
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    retval = -1
                    ' Non-FTP errors that are not a retried timeout are rethrown, so the caller
                    ' sees an exception rather than -1.
                    Throw ex
                End If
               
            End Try
        End While
        Return (retval)
    End Function

    ''' <summary>
    ''' Uploads the local file SrcPath &amp; FileName to DestPath &amp; FileName, so both paths must
    ''' end with a separator. It does not log in. A third 550 ends quietly, and other errors prompt
    ''' the user to retry.
    ''' </summary>
    Public Sub FtpPutDirect(ByVal SrcPath As String, _
                            ByVal DestPath As String, ByVal FileName As String)
        ' Write file to the controller using FTP 
        ' By writing the file locally first, the local EndLocalFileTransfer can
        ' be used without much modification.

        Dim Retries As Integer = 0
        dlgStt.SetStatus = "Writing file: " & SrcPath & FileName & vbCrLf & _
            "Please Stand By ..."
        Application.DoEvents()
        While 1
            Try
                ftp.Put(SrcPath & FileName, DestPath & FileName)
                Exit While
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then
                    Retries += 1
                    If Retries < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                    Else
                        Retries = 0
                        Exit While
                    End If

                Else
                    If MessageBox.Show(ex.Message & " :" & ex.ReplyCode & _
                    vbCrLf & "Retry Operation ?", "File Transfer Error", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                    ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    If MessageBox.Show(ex.Message & vbCrLf & _
                      "Retry Operation ?", "File Transfer Error", _
                      MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                      ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If


            End Try
        End While

    End Sub

    ''' <summary>
    ''' Uploads SrcName to DestName with no status text and no login. A first 550 gives up at once
    ''' because Retries reaches 1 and 1 &lt; 1 fails. Other errors ask the user whether to retry.
    ''' </summary>
    Public Sub FtpPutDirect(ByVal SrcName As String, _
                            ByVal DestName As String)

        ' Write file to the controller using FTP 
        ' By writing the file locally first, the local EndLocalFileTransfer can
        ' be used without much modification.

        Dim Retries As Integer = 0
        While 1
            Try
                ftp.Put(SrcName, DestName)
                Exit While
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then
                    Retries += 1
                    If Retries < 1 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(200)
                    Else
                        Retries = 0
                        Exit While
                    End If

                Else
                    If MessageBox.Show(ex.Message & " :" & ex.ReplyCode & _
                    vbCrLf & "Retry Operation ?", "File Transfer Error", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                    ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If

            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Retries = 0
                    Continue While
                Else
                    If MessageBox.Show(ex.Message & vbCrLf & _
                      "Retry Operation ?", "File Transfer Error", _
                      MessageBoxButtons.YesNo, MessageBoxIcon.Error _
                      ) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit While
                    End If
                End If


            End Try
        End While

    End Sub

    ''' <summary>
    ''' Deletes a local file, optionally after confirmation. If the user answers No to the prompt,
    ''' control reaches the final Exit While and nothing is deleted.
    ''' </summary>
    Public Sub PcRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        ' attempt to delete the file or indicate that it is opened
        While 1
            Try
                If promptUser Then
                    Dim Message As String = "This will remove the file from the controller" & vbCrLf
                    Message = Message & "permanetly and cannot be undone." & vbCrLf
                    Message = Message & "Are you sure you want to remove the file:" & vbCrLf
                    Message = Message & FilePath & "?"
                    If MessageBox.Show(Message, "Are you sure?", _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning _
                                       ) = Windows.Forms.DialogResult.Yes Then

                        System.IO.File.Delete(FilePath)
                        Exit While
                    End If
                Else
                    System.IO.File.Delete(FilePath)
                End If

            Catch
                ' On failure the user picks an action. Retry repeats the loop. Abort and Ignore
                ' both end it, Abort at once and Ignore through the Exit While that follows the
                ' Try.
                Dim Ret As System.Windows.Forms.DialogResult
                Ret = MessageBox.Show(Err.Description, "Delete Failed", _
                             MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error _
                                       )
                If (Ret = Windows.Forms.DialogResult.Retry) Then
                    Continue While
                ElseIf (Ret = Windows.Forms.DialogResult.Abort) Then
                    Exit While
                Else
                    ' do nothing
                End If
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Logs in, optionally confirms, and deletes FilePath on the remote side. Every outcome ends
    ''' the loop except a timeout that the user chooses to reconnect. There is no 550 retry here.
    ''' </summary>
    Public Sub FtpRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        ' attempt to delete the file or indicate that it is opened
        dlgStt.SetStatus = "Removing file: " & FilePath & vbCrLf & _
                            "Please Stand By ..."
        Application.DoEvents()
        While 1
            Try
                ftp.Login(userName, userPassword)
                ' Set transfer mode to passive
                ftp.ConnectMode = FTPConnectMode.PASV
                Dim remoteName As String = FilePath
                If promptUser Then
                    Dim Message As String = "This will remove the file from the controller" & vbCrLf
                    Message = Message & "permanetly and cannot be undone." & vbCrLf
                    Message = Message & "Are you sure you want to remove the file:" & vbCrLf
                    Message = Message & remoteName & "?"
                    If MessageBox.Show(Message, "Are you sure?", _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning _
                                       ) = Windows.Forms.DialogResult.Yes Then

                        ftp.Delete(remoteName)
                        Exit While
                    End If
                Else
                    ftp.Delete(remoteName)
                End If

                Exit While

            Catch ex As FTPException
                ' Replies 257 and 550 are not shown to the user. The status text changes and the
                ' routine returns as if it had finished.
                If ex.ReplyCode = 257 Or ex.ReplyCode = 550 Then
                    dlgStt.SetStatus = "System Waiting .... "
                    Application.DoEvents()
                    Exit While
                Else
                    MessageBox.Show(ex.Message & ":" & ex.ReplyCode, "File Error", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit While
                End If
            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Continue While
                Else
                    MessageBox.Show(ex.Message, "File Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit While
                End If
            End Try
        End While
    End Sub

End Module
