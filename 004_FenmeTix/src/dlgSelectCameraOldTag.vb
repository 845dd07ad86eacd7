' Lets the user pick a camera acquisition type from a topmost dialog and records the pick in the
' shared vsCameraType value. Hovering a choice button focuses it and switches the image shown on
' lblSelect, while RTF help text is loaded from the application's resource folder into rtInfo. A
' choice button stores its hardware kind, sets DialogResult to OK and closes; Cancel stores
' NoSelected instead.
#Region " Class Imports "
Imports ObmeRel
#End Region

Public Class dlgSelectCameraOldTag

    Private Enum Mode
        Welcome
        cameraNone
        cameraiPORT
        cameraTAG
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        TopMost = True
        RetrieveFile(Mode.Welcome)
    End Sub


    Private Sub btnNone_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNone.MouseEnter
        btnNone.Focus()
        lblSelect.ImageIndex = 0
    End Sub

    Private Sub btniPORT_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIPORT.MouseEnter
        btnIPORT.Focus()
        lblSelect.ImageIndex = 1
    End Sub

#Region " Sub and Function "

    ''' <summary>
    ''' Maps the mode to a file under AppDir\resource and shows its RTF; only Welcome has a file
    ''' name, so any other mode leaves the name empty, the open throws and the empty catch leaves
    ''' the box blank.
    ''' </summary>
    Private Sub RetrieveFile(ByVal Mode As Mode)

        Dim strDir As String
        Dim strFile As String = ""
        Dim oSR As System.IO.StreamReader
        Dim strContent As String

        Select Case Mode
            Case Mode.Welcome
                strFile = "cameraWelcome.rtf"
        End Select

        Try
            ' Cleared before reading so a failed read shows nothing instead of earlier text.
            rtInfo.Clear()
            oSR = System.IO.File.OpenText(ModuleGlobal.AppDir & "\resource\" & strFile)
            strContent = ""
            strContent = oSR.ReadToEnd
            rtInfo.Rtf = strContent
            rtInfo.SelectionStart = 1
            rtInfo.SelectionLength = 0
            oSR.Close()
        Catch ex As Exception

        End Try

        strDir = AppDir

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub lblWelcome_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWelcome.MouseEnter
        RetrieveFile(Mode.Welcome)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        vsCameraType = VisionEnviron.AcquireHardware.NoSelected
        Me.Close()
    End Sub

    ''' <summary>
    ''' The value is written before closing so the caller can read it once ShowDialog returns OK.
    ''' </summary>
    Private Sub btnNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNone.Click
        vsCameraType = VisionEnviron.AcquireHardware.Demo
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnTAG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        vsCameraType = VisionEnviron.AcquireHardware.TimeDelay
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnIPORT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIPORT.Click
        vsCameraType = VisionEnviron.AcquireHardware.iPORT
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.Click
        PvOpenHelpTopic("ObmeRel/Installation/pv_hardware.htm")
    End Sub

#End Region

End Class
