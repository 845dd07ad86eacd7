' Creates a vision tool of the requested type on the main form's image panel, either from scratch
' with default geometry or as a clone of an existing named tool, and hands it to
' VsWindowToolDropEvent. VsCreateTool first refuses to act while ModuleGlobal.isLocked is set and
' turns live video off, then switches on the integer tool type cast to ObmeRelInterface.ToolType.
' Default geometry comes from converting the full camera frame (vsFrameWidth by vsFrameHeight
' pixels) into camera coordinates with vsCamI.ConvertRect and taking a fraction of it. Some cases
' then ask the user a question, run the tool or open a wizard. Every call that gets past the lock
' check ends by flagging the project as modified and refreshing the status.
#Region "Imports"

Imports System.Windows.Forms

Imports ObmeRel
Imports ObmeRel.CamImage
Imports Microsoft.Win32

#End Region


Partial Public Class MainForm
    Inherits Form


#Region "Vision Tool Handling"
    ''' <summary>
    ''' Builds one tool and adds it through the drop handler. An empty VisionToolName means a new
    ''' tool with default placement; a non-empty one means a clone of the tool found under that name
    ''' and type. noPrompt is passed through unchanged to VsWindowToolDropEvent. The Finder,
    ''' FinderTemplate, AreaCalibration and RobotCalibration cases never read VisionToolName, so
    ''' they always build a fresh tool.
    ''' </summary>
    Private Sub VsCreateTool(ByVal VisionToolName As String, ByVal VisionToolType As Integer, ByVal noPrompt As Boolean)

        If ModuleGlobal.isLocked Then ' if online runtime mode is on show popup and do not act
            VsCheckLocked()
            Exit Sub
        End If

        ' Live video is switched off before any tool is built. This method never turns it back on.
        If ModuleGlobal.isLiveVideo = True Then
            LiveVideo(False)
        End If

        ' CType from Integer to an enum does not check the value. A number with no matching Case
        ' skips the whole Select, so only the modified flag and the status update run.
        Dim TType As ObmeRelInterface.ToolType = CType(VisionToolType, ObmeRelInterface.ToolType)
        Dim vtool As ObmeRelInterface.IVisionTool

        Select Case TType

            Case ObmeRelInterface.ToolType.VsAcquisition
                Dim mAcquire As Vs.Acquire
                ' With a name, no new tool is built and a clone of the named tool is used
                ' instead. The CType throws if the object found is not of this tool's class.
                If VisionToolName.Length > 0 Then
                    mAcquire = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.Acquire)
                Else
                    ' The shared vsGraphics field is replaced with a new Graphics for the panel,
                    ' and the new tool is given that instance. Only the no-name branch does this,
                    ' so a clone keeps whatever graphics it was cloned with.
                    vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                    mAcquire = New Vs.Acquire(vsCamI, vsGraphics)
                End If
                vtool = mAcquire
                ' The handler receives the original name as well as the tool, so it can tell a
                ' clone from a new tool. The Finder and FinderTemplate cases pass an empty string
                ' here instead.
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsComputedLine
                ' ComputedLine, ComputeIntersection, ComputePointOnLine, ResultFilter,
                ' InspectFrame, InspectRegion and InspectList get no default position or size.
                ' They are only constructed, or replaced by a clone when a name is given.
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mComputedLine As New Vs.ComputedLine(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mComputedLine = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ComputedLine)
                End If
                vtool = mComputedLine
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsLineLineFrame
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mLineLine As New Vs.ComputeIntersection(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mLineLine = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ComputeIntersection)
                End If
                vtool = mLineLine
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsPointLineFrame
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mPointLine As New Vs.ComputePointOnLine(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mPointLine = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ComputePointOnLine)
                End If
                vtool = mPointLine
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsToolFilter
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mToolFilter As New Vs.ResultFilter(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mToolFilter = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ResultFilter)
                End If
                vtool = mToolFilter
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsInsFrame
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mInsFrame As New Vs.InspectFrame(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mInsFrame = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.InspectFrame)
                End If
                vtool = mInsFrame
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsInsRegion
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mInsRegion As New Vs.InspectRegion(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mInsRegion = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.InspectRegion)
                End If
                vtool = mInsRegion
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsInspectList
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mInspectList As New Vs.InspectList(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mInspectList = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.InspectList)
                End If
                vtool = mInspectList
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsEdgeLocator
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                Dim mEdgeLocator As New Vs.EdgeFinder(vsCamI, vsGraphics)
                If VisionToolName.Length > 0 Then
                    mEdgeLocator = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.EdgeFinder)
                Else
                    ' ConvertRect's output is read back from dCenter(0) and dCenter(1). The array
                    ' is therefore allocated with upper bound 1, giving two slots, before the
                    ' conversion runs.
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    ' The pixel rectangle covers the whole frame, with extents one less than the
                    ' frame size. For a 640 by 480 frame this gives iWidth 639 and iHeight 479.
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    ' ImageToCamera fills eRect with the camera-coordinate center and size of
                    ' imRect. Every default placement below is a fraction of this converted
                    ' rectangle.
                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mEdgeLocator.toolShape = ObmeRelInterface.Shape.Rectangle
                    ' Position and width must be copied out now, because the second ConvertRect
                    ' below overwrites eRect. If the converted frame is 600 units wide, the
                    ' locator starts 100 wide at the frame's center.
                    mEdgeLocator.xPos = CSng(eRect.dCenter(0))
                    mEdgeLocator.yPos = CSng(eRect.dCenter(1))
                    mEdgeLocator.width = CSng(eRect.dWidth / 6)

                    ' A second conversion is done only to measure the height. The same full frame
                    ' width is used, but the strip is only 10 pixels tall, so the locator is as
                    ' tall as 10 pixels in camera units.
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = 10
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    ' Only dHeight from the second conversion is used. Its center is not applied,
                    ' so the locator stays at the full frame's center.
                    mEdgeLocator.height = CSng(eRect.dHeight)  'Added 2/15/05
                End If
                vtool = mEdgeLocator
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsFinder

                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                ' The template is created before the finder because the Finder constructor takes
                ' it. Both share the same vsGraphics.
                Dim mTemplate As New Vs.FinderTemplate(vsCamI, vsGraphics)
                Dim rect As New vbVsToolRect
                rect.dCenter = New Double(1) {}
                Dim imRect As New vbVsImRect
                imRect.iX = 0
                imRect.iY = 0
                imRect.iHeight = vsFrameHeight - 1
                imRect.iWidth = vsFrameWidth - 1
                vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, rect, imRect)

                mTemplate.toolShape = ObmeRelInterface.Shape.Rectangle
                mTemplate.xPos = CSng(rect.dCenter(0))
                mTemplate.yPos = CSng(rect.dCenter(1))
                ' The template is a sixth of the frame in each direction. For a converted frame of
                ' 600 by 450 it is 100 by 75, centered.
                mTemplate.width = CSng(rect.dWidth / 6)
                mTemplate.height = CSng(rect.dHeight / 6)

                Dim mFinder As New Vs.Finder(vsCamI, vsGraphics, mTemplate)
                mFinder.toolShape = ObmeRelInterface.Shape.Rectangle
                mFinder.xPos = CSng(rect.dCenter(0))
                mFinder.yPos = CSng(rect.dCenter(1))
                ' The finder box is a quarter of the frame, 150 by 112.5 for a 600 by 450 frame.
                ' The search region set next is 75 percent, 450 by 337.5, with the same center.
                mFinder.width = CSng(rect.dWidth / 4)
                mFinder.height = CSng(rect.dHeight / 4)

                'Add 9/25/06 default search region to 75% of frame.
                mFinder.VsSetRunAOI(CSng(rect.dCenter(0)), CSng(rect.dCenter(1)), CSng(rect.dWidth * 0.75), CSng(rect.dHeight * 0.75)) '3/1/07

                vtool = mFinder
                ' The finder goes through the drop handler with an empty name. Its Boolean result
                ' decides whether the template is kept.
                Dim ok As Boolean = VsWindowToolDropEvent("", vtool, noPrompt)
                If ok Then
                    ' vtool.Name is read only after the drop returned True. The template is named
                    ' after the finder with "_1" appended, for example a finder named Find gives
                    ' Find_1. The template goes into vsToolList directly, because only the finder
                    ' passed through the drop handler.
                    mTemplate.Name = vtool.Name & "_1"
                    vsToolList.Add(mTemplate)
                    ' The wizard is given the finder's name, so it runs only for a finder that was
                    ' accepted.
                    vsRunFinderWizard(vtool.Name)
                Else
                    ' On a refused drop, the template is not in vsToolList or anywhere else, so it
                    ' is disposed here.
                    mTemplate.Dispose()
                End If

            Case ObmeRelInterface.ToolType.VsFinderTemplate
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                ' A stand-alone template uses the same one-sixth default size as the template made
                ' in the Finder case. The drop handler's result is not checked here.
                Dim mTemplate As New Vs.FinderTemplate(vsCamI, vsGraphics)
                Dim rect As New vbVsToolRect
                rect.dCenter = New Double(1) {}
                Dim imRect As New vbVsImRect
                imRect.iX = 0
                imRect.iY = 0
                imRect.iHeight = vsFrameHeight - 1
                imRect.iWidth = vsFrameWidth - 1
                vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, rect, imRect)

                mTemplate.toolShape = ObmeRelInterface.Shape.Rectangle
                mTemplate.xPos = CSng(rect.dCenter(0))
                mTemplate.yPos = CSng(rect.dCenter(1))
                mTemplate.width = CSng(rect.dWidth / 6)
                mTemplate.height = CSng(rect.dHeight / 6)
                vtool = mTemplate
                VsWindowToolDropEvent("", vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsPixelWindow
                ' Here and in the cases below, the panel Graphics is passed straight to the
                ' constructor, and vsGraphics keeps whatever it held before.
                Dim mPixelWindow As New Vs.PixelWindow(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mPixelWindow = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.PixelWindow)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mPixelWindow.toolShape = ObmeRelInterface.Shape.Rectangle
                    mPixelWindow.xPos = CSng(eRect.dCenter(0))
                    mPixelWindow.yPos = CSng(eRect.dCenter(1))
                    mPixelWindow.width = CSng(eRect.dWidth / 6)
                    ' Height is derived from the converted width, not the height, so the default
                    ' window is square. A 600-wide frame gives 100 by 100.
                    mPixelWindow.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mPixelWindow
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsImageProcess
                Dim mImageProcess As New Vs.ImageProcess(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mImageProcess = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ImageProcess)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mImageProcess.toolShape = ObmeRelInterface.Shape.Rectangle
                    mImageProcess.xPos = CSng(eRect.dCenter(0))
                    mImageProcess.yPos = CSng(eRect.dCenter(1))
                    mImageProcess.width = CSng(eRect.dWidth / 6)
                    mImageProcess.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mImageProcess
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsBarcodeReader
                Dim mbarcodeRead As New Vs.BarcodeRead(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mbarcodeRead = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.BarcodeRead)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mbarcodeRead.toolShape = ObmeRelInterface.Shape.Rectangle
                    mbarcodeRead.xPos = CSng(eRect.dCenter(0))
                    mbarcodeRead.yPos = CSng(eRect.dCenter(1))
                    mbarcodeRead.width = CSng(eRect.dWidth / 6)
                    mbarcodeRead.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mbarcodeRead
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsFindPoint
                Dim mFindPoint As New Vs.PointFinder(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mFindPoint = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.PointFinder)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mFindPoint.toolShape = ObmeRelInterface.Shape.Rectangle
                    mFindPoint.xPos = CSng(eRect.dCenter(0))
                    mFindPoint.yPos = CSng(eRect.dCenter(1))
                    mFindPoint.width = CSng(eRect.dWidth / 6)
                    ' Height is a twelfth of the width while width is a sixth, so the default box
                    ' is twice as wide as tall. A 600-wide frame gives 100 by 50.
                    mFindPoint.height = CSng(eRect.dWidth / 12)
                End If
                vtool = mFindPoint
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsFindCenterLine
                Dim mFindMid As New Vs.FindMid(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mFindMid = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.FindMid)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mFindMid.toolShape = ObmeRelInterface.Shape.Rectangle
                    mFindMid.xPos = CSng(eRect.dCenter(0))
                    mFindMid.yPos = CSng(eRect.dCenter(1))
                    mFindMid.width = CSng(eRect.dWidth / 6)
                    mFindMid.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mFindMid
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsPixelWindowColor
                ' A non-color camera only gets a warning box. The tool is still created below.
                If Not IsCameraColor(vsCamI) Then
                    Dim mvarstring1 As String
                    mvarstring1 = "Only color camera types are supported by this vision tool."
                    MessageBox.Show(mvarstring1, "Not a color camera.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                Dim mPixelWindowColor As New Vs.PixelWindowColor(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mPixelWindowColor = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.PixelWindowColor)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mPixelWindowColor.toolShape = ObmeRelInterface.Shape.Rectangle
                    mPixelWindowColor.xPos = CSng(eRect.dCenter(0))
                    mPixelWindowColor.yPos = CSng(eRect.dCenter(1))
                    mPixelWindowColor.width = CSng(eRect.dWidth / 6)
                    mPixelWindowColor.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mPixelWindowColor
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsSensor
                Dim mSensorWindow As New Vs.SensorWindow(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                ' The clone branch and the default-geometry branch are the same pattern as the
                ' PixelWindow case. Both sides of the square come from the converted width.
                If VisionToolName.Length > 0 Then
                    'Pass in the previous name and re-create it.
                    mSensorWindow = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.SensorWindow)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mSensorWindow.toolShape = ObmeRelInterface.Shape.Rectangle
                    mSensorWindow.xPos = CSng(eRect.dCenter(0))
                    mSensorWindow.yPos = CSng(eRect.dCenter(1))
                    mSensorWindow.width = CSng(eRect.dWidth / 6)
                    mSensorWindow.height = CSng(eRect.dWidth / 6)
                End If

                vtool = mSensorWindow
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsLightRecorder
                Dim mLightRecorder As New Vs.LightRecorder(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    'Pass in the previous name and re-create it.
                    mLightRecorder = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.LightRecorder)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mLightRecorder.toolShape = ObmeRelInterface.Shape.Rectangle
                    mLightRecorder.xPos = CSng(eRect.dCenter(0))
                    mLightRecorder.yPos = CSng(eRect.dCenter(1))
                    mLightRecorder.width = CSng(eRect.dWidth / 6)
                    mLightRecorder.height = CSng(eRect.dWidth / 6)
                End If

                vtool = mLightRecorder
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsAreaOfInterest
                Dim mAreaOfInterest As New Vs.AreaOfInterest(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mAreaOfInterest = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.AreaOfInterest)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mAreaOfInterest.toolShape = ObmeRelInterface.Shape.Rectangle
                    mAreaOfInterest.xPos = CSng(eRect.dCenter(0))
                    mAreaOfInterest.yPos = CSng(eRect.dCenter(1))
                    mAreaOfInterest.width = CSng(eRect.dWidth / 6)
                    mAreaOfInterest.height = CSng(eRect.dWidth / 6)
                End If

                vtool = mAreaOfInterest
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsLineFitter
                Dim mLineFitter As New Vs.LineFitter(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    'Pass in the previous name and re-create it.
                    mLineFitter = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.LineFitter)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mLineFitter.toolShape = ObmeRelInterface.Shape.Rectangle
                    mLineFitter.xPos = CSng(eRect.dCenter(0))
                    mLineFitter.yPos = CSng(eRect.dCenter(1))
                    mLineFitter.width = CSng(eRect.dWidth / 6)
                    mLineFitter.height = CSng(eRect.dWidth / 6)
                End If

                vtool = mLineFitter
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsArcFitter
                Dim mArcFinder As New Vs.ArcFitter(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    'Pass in the previous name and re-create it.
                    mArcFinder = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ArcFitter)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mArcFinder.toolShape = ObmeRelInterface.Shape.Rectangle
                    mArcFinder.xPos = CSng(eRect.dCenter(0))
                    mArcFinder.yPos = CSng(eRect.dCenter(1))
                    mArcFinder.width = CSng(eRect.dWidth / 6)
                    mArcFinder.height = CSng(eRect.dWidth / 6)
                End If
                vtool = mArcFinder
                ' The color question is asked after the drop handler, whatever the handler did
                ' with the tool. Any answer other than No sets DarkOutside to True.
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

                Dim msg As String = "Is the color outside of the arc or circle dark?"
                If MessageBox.Show(msg, "Dark Outside?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    mArcFinder.DarkOutside = False
                Else
                    mArcFinder.DarkOutside = True
                End If

                ' DarkOutside changed after the drop, so the tool display for vsCurrentTool and
                ' the property grid are refreshed to show the new value.
                vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                Call UpdatePropertyGrid()

            'Blob
            Case ObmeRelInterface.ToolType.VsBlobFinder
                Dim mFindBlob As New Vs.FindBlob(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mFindBlob = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.FindBlob)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mFindBlob.toolShape = ObmeRelInterface.Shape.Rectangle
                    mFindBlob.xPos = CType(eRect.dCenter(0), Single)
                    mFindBlob.yPos = CType(eRect.dCenter(1), Single)
                    ' Blob tools default to 90 percent of the frame in each direction. A 600 by
                    ' 450 frame gives 540 by 405 around the frame center.
                    mFindBlob.width = CType(eRect.dWidth * 0.9, Single)
                    mFindBlob.height = CType(eRect.dHeight * 0.9, Single)
                End If
                vtool = mFindBlob
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)
                Dim msg As String = "Is the object(s) dark on a light background?"
                ' Any answer other than No selects DARK_OBJECT, so closing the box the default way
                ' means dark objects.
                If MessageBox.Show(msg, "Dark Objects?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    mFindBlob.ObjectColor = Vs.FindBlob.ObjectType.LIGHT_OBJECT
                Else
                    mFindBlob.ObjectColor = Vs.FindBlob.ObjectType.DARK_OBJECT
                End If
                'Auto Threshold
                mFindBlob.AutoThreshImage()
                'Do a run and create a model
                mFindBlob.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnAll, False)

                ' The object color, the automatic threshold and the edit-mode run all came after
                ' the drop, so the display and the property grid are refreshed last.
                vsWindow1.VsUpdateToolDisplay(vsCurrentTool)
                Call UpdatePropertyGrid()

            Case ObmeRelInterface.ToolType.VsClearGrip
                Dim mClearGrip As New Vs.ClearGrip(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mClearGrip = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.ClearGrip)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mClearGrip.toolShape = ObmeRelInterface.Shape.Rectangle
                    mClearGrip.xPos = CType(eRect.dCenter(0), Single)
                    mClearGrip.yPos = CType(eRect.dCenter(1), Single)
                    mClearGrip.width = CType(eRect.dWidth / 6, Single)
                    mClearGrip.height = CType(eRect.dWidth / 6, Single)
                End If
                vtool = mClearGrip
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsFixedFrame
                Dim mFixedFrame As New Vs.FixedFrame(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mFixedFrame = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.FixedFrame)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mFixedFrame.toolShape = ObmeRelInterface.Shape.Rectangle
                    mFixedFrame.xPos = CSng(eRect.dCenter(0))
                    mFixedFrame.yPos = CSng(eRect.dCenter(1))
                    ' FixedFrame and DisplayInfo are sized from getHandleSize rather than from the
                    ' frame. Only their center comes from the converted frame rectangle.
                    mFixedFrame.width = CSng(getHandleSize())
                    mFixedFrame.height = CSng(getHandleSize())
                End If
                vtool = mFixedFrame
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            Case ObmeRelInterface.ToolType.VsText
                Dim mDisplayInfo As New Vs.DisplayInfo(vsCamI, vsWindow1.vsPanel.CreateGraphics())
                If VisionToolName.Length > 0 Then
                    mDisplayInfo = CType(vsGetObjectReference(VisionToolName, CType(VisionToolType, ObmeRelInterface.ToolType)).Clone, Vs.DisplayInfo)
                Else
                    Dim eRect As New vbVsToolRect
                    eRect.dCenter = New Double(1) {}

                    Dim imRect As New vbVsImRect
                    imRect.iX = 0
                    imRect.iY = 0
                    imRect.iHeight = vsFrameHeight - 1
                    imRect.iWidth = vsFrameWidth - 1

                    vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                    mDisplayInfo.toolShape = ObmeRelInterface.Shape.Rectangle
                    mDisplayInfo.xPos = CSng(eRect.dCenter(0))
                    mDisplayInfo.yPos = CSng(eRect.dCenter(1))
                    mDisplayInfo.width = CSng(getHandleSize())
                    mDisplayInfo.height = CSng(getHandleSize())
                End If
                vtool = mDisplayInfo
                VsWindowToolDropEvent(VisionToolName, vtool, noPrompt)

            ' Both calibration types share one path and are held as Object. The property
            ' assignments below are therefore late-bound and resolved at run time. These tools
            ' bypass VsWindowToolDropEvent and ignore VisionToolName and noPrompt.
            Case ObmeRelInterface.ToolType.VsAreaCalibration, ObmeRelInterface.ToolType.VsRobotCalibration
                Dim mCal As Object
                vsGraphics = vsWindow1.vsPanel.CreateGraphics()
                If TType = ObmeRelInterface.ToolType.VsAreaCalibration Then
                    mCal = New Vs.AreaCalibration(vsCamI, vsGraphics)
                Else
                    mCal = New Vs.RobotCalibration(vsCamI, vsGraphics)
                End If

                Dim eRect As New vbVsToolRect
                eRect.dCenter = New Double(1) {}

                Dim imRect As New vbVsImRect
                imRect.iX = 0
                imRect.iY = 0
                imRect.iHeight = vsFrameHeight - 1
                imRect.iWidth = vsFrameWidth - 1

                vsCamI.ConvertRect(CamImage.ConvType.ImageToCamera, eRect, imRect)

                ' The Double values are assigned without CSng. Any conversion to the property
                ' types happens in the late-bound call at run time.
                mCal.xPos = eRect.dCenter(0)
                mCal.yPos = eRect.dCenter(1)
                ' Width and height are a sixth of the frame in each direction. For a 600 by 450
                ' frame that is 100 by 75.
                mCal.Width = eRect.dWidth / 6
                mCal.Height = eRect.dHeight / 6

                ' The cast throws if the calibration class does not implement IVisionTool. Nothing
                ' has been added to any list at that point.
                vtool = CType(mCal, ObmeRelInterface.IVisionTool)
                ' Instead of the drop handler, the tool is made current directly. The display list
                ' is emptied so that this calibration tool is the only thing shown.
                vsCurrentTool = vtool

                vsCurrentDisplayList.Clear()
                vsCurrentDisplayList.Add(vtool)

                ' The tool is drawn once in edit mode so it appears on the panel right away.
                vtool.Draw(ObmeRelInterface.OperationMode.VsEditMode, False)

        End Select
        ' This is reached by every tool type and by unmatched type values alike. It marks the
        ' project modified before the status update, even when no tool was built.
        ModuleGlobal.VsProjectModified = True
        UpdateStatus(True)
    End Sub

#End Region

End Class
