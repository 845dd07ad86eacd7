' Creates and tears down the form's long-lived vision controls, wires their events to the form's
' handlers, and handles template creation, lock feedback and tool removal. InitControls(False)
' creates each missing control once and subscribes its events, while InitControls(True) disposes
' them and blanks the three web views. VsCreateTemplate builds a finder template centred in the
' camera view at a sixth of its converted size, passes it through the window drop handler, and
' attaches it to the current finder only when that handler reports success. Tool removal is
' delegated to the process manager and then marks the project modified.
Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.IO.File
Imports System.ComponentModel.Design
Imports VB = Microsoft.VisualBasic
Imports ObmeRel
Imports FenmeTix.ObmeRelInterface
Imports PvLogging
Imports System.Security.Principal
Imports System.Threading
Imports TcpGplEdit

Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    'Members we need to keep for life of application
    Private vsPropertyDisplay As PropertyControl
    Private vsToolbox As VisionToolBox
    Private vsJog As JogControl

#Region "UI Control Create/Destroy Methods"

    ' Initialize Form
    Private Sub InitControls(ByVal cleanup As Boolean)

        ' Teardown path: disposes every control created by the other branch, so it expects all of
        ' them to exist.
        If cleanup = True Then
            vsProcessManager.Dispose()
            vsPropertyDisplay.Dispose()
            vsToolDef.Dispose()
            vsToolbox.Dispose()
            vsResults.Dispose()
            vsJog.Dispose()

            ' Each web view is sent to a blank page and the message queue is pumped before and
            ' after disposal, so pending browser messages are handled while the control still
            ' exists.
            vsWeb(0).Navigate("")
            Application.DoEvents()
            vsWeb(0).Dispose()
            Application.DoEvents()

            vsWeb(1).Navigate("")
            Application.DoEvents()
            vsWeb(1).Dispose()
            Application.DoEvents()

            vsWeb(2).Navigate("")
            Application.DoEvents()
            vsWeb(2).Dispose()
            Application.DoEvents()


        Else

            ' The Nothing checks make repeated calls with False idempotent: existing controls are
            ' kept and their handlers are not subscribed a second time.
            If vsProcessManager Is Nothing Then
                vsProcessManager = New Process

                AddHandler vsProcessManager.VsToolSelected, AddressOf VsProcessSelectedEvent
                AddHandler vsProcessManager.VsToolRun, AddressOf VsToolRunEvent

                AddHandler vsProcessManager.VsModified, AddressOf VsSetProjectModified
                AddHandler vsProcessManager.VsIsLocked, AddressOf VsCheckLocked
            End If

            'add new delegate used for property changes
            If vsPropertyDisplay Is Nothing Then
                vsPropertyDisplay = New PropertyControl
                AddHandler vsPropertyDisplay.VsValueChanged, AddressOf VsPropertyValueChangedEvent
                AddHandler vsPropertyDisplay.vsValueNameChanged, AddressOf VsPropertyNameChangedEvent
            End If

            If vsToolDef Is Nothing Then
                vsToolDef = New ToolDefinitionControl
                AddHandler vsToolDef.VsToolSelected, AddressOf VsToolSelectedEvent
                ' Tool-run requests from the process manager and from the tool definition view
                ' both reach the same VsToolRunEvent handler.
                AddHandler vsToolDef.VsToolRun, AddressOf VsToolRunEvent
                'VS5630: add new event ( image is ready to create tool )
                AddHandler vsToolDef.VsCreateTool, AddressOf VsCreateTool
                AddHandler vsToolDef.VsRunFinderWizard, AddressOf vsRunFinderWizard
                AddHandler vsToolDef.VsRemoveTool, AddressOf vsToolRemoved
            End If

            If vsToolbox Is Nothing Then
                vsToolbox = New VisionToolBox
                AddHandler vsToolbox.VsCreateTool, AddressOf VsCreateTool
            End If

            If vsResults Is Nothing Then
                vsResults = New VisionResultsControl
                AddHandler vsResults.VsResultSelected, AddressOf VsResultSelectedEvent
            End If


            If vsJog Is Nothing Then
                vsJog = New JogControl
            End If

        End If

    End Sub

    ' Create Template

    Private Sub VsCreateTemplate()

        ' Only finder tools hold templates; any other current tool type returns without changes.
        If vsCurrentTool.Type <> ToolType.VsFinder Then Exit Sub

        Dim sFinderName As String
        Dim cam As ObmeRel.vbVsImRect
        Dim newTemplate As Vs.FinderTemplate

        Dim tn As TreeNode
        Dim vTool As Vs.Finder

        vTool = vsCurrentTool
        sFinderName = vTool.Name

        ' The node carries the finder's name and type so the tool definition view can reselect it
        ' after the template is added.
        tn = New TreeNode
        tn.Text = vsCurrentTool.Name
        tn.Tag = vsCurrentTool.Type

        vsGraphics = vsWindow1.vsPanel.CreateGraphics

        'Create the new template
        newTemplate = New Vs.FinderTemplate(vsCamI, vsGraphics)

        Dim bSetup As Boolean
        Dim cwin As ObmeRel.vbVsToolRect

        cwin = New ObmeRel.vbVsToolRect
        ' Sizes the centre array to two elements, x and y, for ConvertRect to fill.
        ReDim cwin.dCenter(1)

        ' The rectangle spans the whole frame from 0,0, for example a 640 by 480 frame gives width
        ' 639 and height 479.
        cam = New ObmeRel.vbVsImRect
        cam.iX = 0 'Center of current view
        cam.iY = 0
        cam.iHeight = vsFrameHeight - 1
        cam.iWidth = vsFrameWidth - 1
        'VS5710: make the default size smaller for template
        vsCamI.ConvertRect(ObmeRel.CamImage.ConvType.WorldToFoot, cwin, cam)

        newTemplate.toolShape = Shape.Rectangle

        newTemplate.xPos = cwin.dCenter(0)
        newTemplate.yPos = cwin.dCenter(1)
        ' The template sits at the converted centre at one sixth of the view size, for example a
        ' converted width of 60 gives a template width of 10.
        newTemplate.width = cwin.dWidth / 6
        newTemplate.height = cwin.dHeight / 6

        Dim vsNewTemplateTool As IVisionTool = newTemplate

        ' Add new template
        bSetup = VsWindowToolDropEvent("", vsNewTemplateTool, False)

        ' The template is attached to the finder only when the drop handler accepts its setup.
        If bSetup Then
            vTool.VsAddTemplate(vsNewTemplateTool)
        End If

        If twToolBox.Active = True Then
            vsToolDef.VsSelectTool(tn)
        End If

        UpdateStatus(False)

    End Sub
    'END VS5610

    Private Sub VsCheckLocked()
        ' Flashes the form yellow four times at 100 ms per phase, blocking the UI thread for about
        ' 800 ms, then restores the title and status text.
        If (isLocked = True) Then
            Dim origTitle As String
            origTitle = Me.Text
            Me.sbStatus.Text = "System Locked"
            Me.Text = "System Locked"
            For i As Integer = 0 To 3
                Me.BackColor = Color.Yellow
                Application.DoEvents()
                Thread.Sleep(100)
                Me.BackColor = FormColor
                Application.DoEvents()
                Thread.Sleep(100)
            Next i
            Me.BackColor = FormColor
            Me.Text = origTitle
            Application.DoEvents()
            Me.sbStatus.Text = ""

        End If
    End Sub

    Private Sub vsToolRemoved(ByVal VisionToolName As String, ByVal VisionToolType As Integer)
        ' Removal is delegated to the process manager, then the project is flagged as modified and
        ' the status refreshed.
        vsProcessManager.VsToolRemove(VisionToolName, VisionToolType)
        VsProjectModified = True
        UpdateStatus(True)
    End Sub

#End Region


End Class
