' Lets the user choose the image acquisition hardware the program will use, stores the choice in
' the shared vsCameraType value and closes. The constructor shows welcome text from an RTF
' resource and enables each hardware button only when its check call returns True. Hovering over a
' button gives it focus and changes the lblSelect image. Clicking a hardware button sets
' vsCameraType, sets DialogResult to OK and closes. Cancel stores -1 and closes without setting
' OK.
Imports ObmeRel.VisionEnviron

Public Class dlgSelectCamera
    ''' <summary>
    ''' Chooses which info text RetrieveFile loads; only Welcome is given a file name.
    ''' </summary>
    Private Enum Mode As Integer
        Welcome = 0
        cameraNone
        cameraiPORT
        cameraDalsa
        cameraUeye
    End Enum

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.TopMost = True
        ' The logo is optional; a missing or unreadable image is ignored and the box stays empty.
        Try
            Me.PreciseLogo.Image = Image.FromFile(AppDir & "\Oem\oem_logo.jpg")
        Catch ex As Exception
        End Try
        RetrieveFile(Mode.Welcome)
        ' Each check gets an empty string, and its Boolean result decides whether that hardware
        ' can be picked.
        btnDirectShow.Enabled = CheckDS("")
        btnDalsa.Enabled = CheckDalsa("")
        btnUeye.Enabled = CheckuEye("")

    End Sub
    '**********************************************************************
    Private Sub btnTag_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDalsa.MouseEnter
        btnDalsa.Focus()
        ' The Dalsa button shows image 3 of lblSelect's list; the other buttons show image 0.
        Me.lblSelect.ImageIndex = 3

    End Sub
    '**********************************************************************
    Private Sub btnNone_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNone.MouseEnter
        btnNone.Focus()
        Me.lblSelect.ImageIndex = 0
    End Sub
    '**********************************************************************
    Private Sub btnDirectShow_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDirectShow.MouseEnter
        btnDirectShow.Focus()
        Me.lblSelect.ImageIndex = 0
    End Sub
    '**********************************************************************
    Private Sub btnUeye_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUeye.MouseEnter
        btnUeye.Focus()
        Me.lblSelect.ImageIndex = 0
    End Sub
    Private Sub RetrieveFile(ByVal Mode As Mode)
        Dim sFileName As String = ""
        Select Case Mode
            Case Mode.Welcome
                sFileName = "cameraWelcome.rtf"
            Case Mode.cameraiPORT
            Case Mode.cameraDalsa
        End Select
        ' Any failure while opening or reading the file is swallowed, so rtInfo stays cleared.
        Try
            rtInfo.Clear()
            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(AppDir & "\resource\" & sFileName)
            Dim sT As String = ""
            sT = objReader.ReadToEnd()
            rtInfo.Rtf = sT
            ' Puts the caret after the first character with nothing selected.
            rtInfo.SelectionStart = 1
            rtInfo.SelectionLength = 0
            objReader.Close()
        Catch ex As Exception

        End Try
        Dim appDirName As String = AppDir
    End Sub
    '**********************************************************************
    Private Sub lblWelcome_MouseEnter(ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles lblWelcome.MouseEnter
        RetrieveFile(Mode.Welcome)
    End Sub
    '**********************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' -1 is not a named hardware value; because DialogResult is not set to OK, a caller using
        ' ShowDialog gets Cancel.
        vsCameraType = CType(-1, AcquireHardware)
        Me.Close()
    End Sub
    '**********************************************************************
    Private Sub btnNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNone.Click
        vsCameraType = AcquireHardware.NoHardware
        ' Setting OK before Close lets the caller tell a real selection from a cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '**********************************************************************
    Private Sub btnDalsa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDalsa.Click
        vsCameraType = AcquireHardware.FrameGrabberDalsa
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnDirectShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDirectShow.Click
        vsCameraType = AcquireHardware.USBWebCamera
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnUeye_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUeye.Click
        vsCameraType = AcquireHardware.UeyeWebCamera
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
