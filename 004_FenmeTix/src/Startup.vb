' Starts the application: it pins the main thread to en-US, reads command-line switches into
' global flags, opens a per-instance log and shows the splash screen. It then loads assembly
' metadata into globals and checks the runtime version before running MainForm. A failed
' assembly-info load or version check jumps to label 100, where the normal path also ends by
' logging 'Exiting'. A culture failure ends the process before the log exists, and unhand_me
' reports exceptions that no handler caught.
Imports System.Globalization
Imports System.Threading
Imports Logging

Module Startup

  Public timer1 As System.Windows.Forms.Timer
  Public components As System.ComponentModel.IContainer
  Public ApplicationIsRunning As Boolean = False
  Public m_bLayoutCalled As Boolean = False
  Public m_dt As DateTime


  Public Sub Main()
    Dim frmMain As MainForm

    Dim CurrentDomain As AppDomain = AppDomain.CurrentDomain
    ' Registered first, so exceptions thrown anywhere later in startup still reach unhand_me.
    AddHandler CurrentDomain.UnhandledException, New UnhandledExceptionEventHandler(AddressOf unhand_me)

    ApplicationIsRunning = True

    Dim asm As Reflection.Assembly
    Dim ArgCount As Integer
    Dim arg As String
    Dim arg2 As String
    Dim bArgNoSplash As Boolean
    Dim versionstr As String
    Dim tmpstr As String
    Dim assemblies() As String
    Dim dotNETversion() As String
    Dim msg As String
    Dim OSversion As String

    Try
      Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
      Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
      Thread.CurrentThread.Name = "GPLMain"
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Culture Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End
    End Try

    ' The default option bits are a three-element array holding 2, 3 and 0; a secondary instance
    ' replaces it below with two elements, 3 and 0.
    ReDim vsOption_bits(2)
    vsOption_bits(0) = 2
    vsOption_bits(1) = 3

    If System.Environment.GetCommandLineArgs.Length > 1 Then
      For ArgCount = 1 To System.Environment.GetCommandLineArgs.Length - 1 ' Index zero is the program itself,
        ' index 1 is the first option in the command line, etc, see below
        arg = System.Environment.GetCommandLineArgs(ArgCount)
        ' Only the first numeric argument without a dash counts, as a 1-based instance number: '2'
        ' gives index 1, sets vsIsMultiInstance and logs to PVLog1, while '1' or '0' stay at index
        ' 0.
        If InStr(arg, "-", Microsoft.VisualBasic.CompareMethod.Binary) = 0 AndAlso IsNumeric(arg) Then
          vsMultiInstanceIndex = CInt(arg) - 1
          If vsMultiInstanceIndex < 0 Then
            vsMultiInstanceIndex = 0
          ElseIf vsMultiInstanceIndex > 0 Then
            vsIsMultiInstance = True
            ReDim vsOption_bits(1)
            vsOption_bits(0) = 3
          End If
          Exit For
        End If
      Next

    End If

    ' The log name carries the instance index, so different instances write separate files.
    Logging.LogFile.Create(System.IO.Directory.GetCurrentDirectory() & "\PVLog" & vsMultiInstanceIndex)

    ' Each assembly log its own initialization info
    Logging.LogFile.WriteLine("Starting " & Application.ProductName & ", Version " & Application.ProductVersion)
    OSversion = Environment.OSVersion.ToString
    If Environment.Is64BitOperatingSystem Then
      OSversion += " 64-bit"
    Else
      OSversion += " 32-bit"
    End If
    Logging.LogFile.WriteLine("Operating System: " & OSversion)

    Logging.LogFile.WriteLine("CMD:" & System.Environment.GetCommandLineArgs.Length)
    bArgNoSplash = False
    System.Console.WriteLine("CMD:" & System.Environment.GetCommandLineArgs.Length)
    If System.Environment.GetCommandLineArgs.Length > 0 Then
      ' This pass starts at index 0, so the program path is scanned too; matches are substrings,
      ' and -nosplash is case-sensitive while the two camera switches are not.
      For ArgCount = 0 To System.Environment.GetCommandLineArgs.Length - 1 ' Index zero is the program itself,
        ' index 1 is the first option in the command line, etc, see below
        arg = System.Environment.GetCommandLineArgs(ArgCount)
        If InStr(arg, "-nosplash", Microsoft.VisualBasic.CompareMethod.Binary) Then
          bArgNoSplash = True
        End If

        arg2 = arg.ToLower()
        ' The two camera switches are tested independently, and neither text contains the other.
        If InStr(arg2, "-initCameras".ToLower(), Microsoft.VisualBasic.CompareMethod.Binary) Then
          Logging.LogFile.WriteLine("CMD: vsInitCameraLargeFirst")
          vsInitCameraLargeFirst = True
        End If
        If InStr(arg2, "-initCameraClock".ToLower(), Microsoft.VisualBasic.CompareMethod.Binary) Then
          Logging.LogFile.WriteLine("CMD: vsInitCameraPixelClock")
          vsInitCameraPixelClock = True
        End If
      Next
    End If

    If Not bArgNoSplash Then
      SplashScreen.SplashScreen.ShowSplashScreen()
      Application.DoEvents()

      SplashScreen.SplashScreen.SetStatus("Loading, Please Stand By ...")
      Thread.Sleep(10)
    End If

    Try
      GetAssemblyInfo()
    Catch ex As Exception
      msg = ex.Message
      If Not ex.InnerException Is Nothing Then
        msg += vbCrLf + ex.InnerException.Message
      End If

      MessageBox.Show(msg, "Assembly Initialization Error", _
              MessageBoxButtons.OK, MessageBoxIcon.Error)
      ' Skips creating the form and goes straight to logging the exit.
      GoTo 100
    End Try


    ' check for minimum .net version
    For Each asm In CurrentDomain.GetAssemblies()
      versionstr = asm.FullName

      If InStr(versionstr, "mscorlib") > 0 Then
        'Mscorlib, Version=4.0.0.0, Culture=neutral,  PublicKeyToken=b77a5c561934e089

        assemblies = versionstr.Split(","c)
        tmpstr = assemblies(1)
        dotNETversion = tmpstr.Split("="c)

        If InStr(dotNETversion(1), "4.0.0") Then
          Exit For
        End If

        tmpstr = ""
        tmpstr = "The .NET Framework installed on this computer is not compatible" & vbCrLf
        tmpstr = tmpstr & "with this version of ObmeRel" & vbCrLf
        tmpstr = tmpstr & "Please visit the Windows Update site and install the .NET 4.0" & vbCrLf
        tmpstr = tmpstr & "Framework."
        MessageBox.Show(tmpstr, ".NET Framework Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        LogFile.WriteLine(".NET Framework not compatible")
        GoTo 100
      End If
    Next asm

    frmMain = New MainForm

    ' isStartError is read after the MainForm constructor has run; when it is set, the form is
    ' never run and only a notice is shown.
    If Not isStartError Then
      Try
        ' Exceptions that propagate out of Application.Run are logged, and execution continues to
        ' the exit line.
        Application.Run(frmMain)
      Catch ex As Exception
        LogFile.WriteLine("Unexpected error: " & ex.ToString)
      End Try
    Else

      MessageBox.Show("The application connot continue as there has been an initialization error.", _
                      "Application Closing", _
                      MessageBoxButtons.OK, MessageBoxIcon.Information)

    End If

100:
    LogFile.WriteLine("Exiting")
  End Sub

  Public Sub GetAssemblyInfo()
    Dim ai As New AssemblyInfo
    GplTitle = ai.Title
    GplVersion = ai.Version
    GplDate = ai.BuildDate
    GplCopyright = ai.Copyright
    GplDescription = ai.Description
    GplCodeBase = ai.CodeBase
  End Sub

  Public Sub unhand_me(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
    ' The exception object is cast to Exception and written to the console and a message box; the
    ' handler itself does not stop the process.
    Dim arg_ex As Exception = CType(args.ExceptionObject, Exception)
    Console.WriteLine("Unhandled exception: " & arg_ex.ToString())
    MessageBox.Show(arg_ex.ToString, "Unhandled exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
  End Sub

End Module
