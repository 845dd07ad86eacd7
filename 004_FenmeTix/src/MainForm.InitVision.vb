' Brings up the vision system when the main form starts. It picks the camera hardware type, asking
' the user if none is set, and then retries building a vision environment until the hardware check
' passes, the wait runs out or the user aborts. On failure it falls back to a demo environment.
' After the camera map loads, it sizes one shared frame to the widest of the first six enabled
' cameras and gives every camera slot a current and a last image buffer, 32-bit for color and
' 8-bit for grayscale. It then selects a camera, runs the global and environment setup, releases
' Genie slots 7 and up, creates the calibration and startup dialogs once, and loads a splash image
' into camera 1. WaitFor keeps the UI responsive during detection, and the heartbeat helpers flash
' a status-bar light on communication activity.
Option Strict Off
Option Explicit On 
Imports ObmeRel.BaseVision.HeaderType
Imports ObmeRel
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.IO
Imports System.ComponentModel

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Image list for the status-bar heartbeat light; InitHeartBeat shows its image 0 as the idle
	''' state.
	''' </summary>
	Friend WithEvents ilGplComm As System.Windows.Forms.ImageList
	''' <summary>
	''' Heartbeat timer; PVCommTransaction switches it on at each communication event.
	''' </summary>
	Friend WithEvents TimerHeartBeat As System.Windows.Forms.Timer
	'============================================================================
	' Function:InitVision()
	'
	' Date:8/27/02
	'
	' Description: Initialize the ObmeRel window and interface
	'
	'============================================================================
	Private Sub InitVision()
		' Stays empty for hardware types with no map file (demo, iPort); only the instance suffix
		' below can be added to it.
		Dim MapFileName As String = ""
		Dim yColorSetByConfig As Boolean
		Dim UserConfig As String
		Dim iTimerCount As Integer
		Dim loopStartTime As Double
		Dim iMsg As Integer
		Dim RequestedTime As Double
		Dim startTime As Double
		Dim fStartupform As dlgStatus
		Dim sCamName As String
		Dim CamNumber As Integer

		Try

			' ReDim to 24 gives indices 0 to 24, so camera slots can be addressed 1 to 24 with
			' index 0 unused.
			ReDim vsFrameWidthArr(24)
			ReDim vsFrameHeightArr(24)
			Logging.LogFile.WriteLine("initvision.CameraType = " & vsCameraType.ToString)
			'Non demo requires camera selection
			If vsCameraType = VisionEnviron.AcquireHardware.ACQUIRE_NO_SELECTION OrElse vsPromptType Then
				Dim fSelCam As New dlgSelectCamera
				fSelCam.Owner = Me
				If fSelCam.ShowDialog = Windows.Forms.DialogResult.Cancel Then
					End
				End If
				' Saves the choice made in the dialog so the next start skips the prompt unless it
				' is forced again.
				SavePreferences(FilePreferences)
			End If

			Select Case vsCameraType
				Case VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW
					MapFileName = VsAppPath & vsDsCameraMapFile

				Case VisionEnviron.AcquireHardware.ACQUIRE_GENIE_DALSA
					MapFileName = VsAppPath & vsCameraMapFile

				Case VisionEnviron.AcquireHardware.ACQUIRE_UEYE
					MapFileName = VsAppPath & vsuEyeCameraMapFile

			End Select

			If vsMultiInstanceIndex > 0 Then
				' Each extra instance gets its own map file by appending the index plus one. For
				' example, index 1 reads the base name with "2" appended, while instance 0 uses
				' the plain name.
				MapFileName = MapFileName & CStr(vsMultiInstanceIndex + 1)
			End If
			Logging.LogFile.WriteLine("initVision.LoadCameraMap File = " & MapFileName)

			' Set before detection so code that looks up the vision window can already reach this
			' form.
			vsVisionWindowForm = Me
			'-----------------------------------------------------------------------
			' If we have a dalsa camera then wait for it to enumerate
			' on the pci bus
			'-----------------------------------------------------------------------
			RequestedTime = vsWaitTime
			startTime = DateAndTime.Timer
			loopStartTime = startTime
			iMsg = 0
			sCamName = ""
			Dim sHWtype As String = ""
			' A non-modal status dialog, so the loop below keeps running and must pump messages
			' itself for the dialog to paint and take the Abort click.
			fStartupform = New dlgStatus
			fStartupform.Owner = Me
			fStartupform.TopMost = True
			fStartupform.Focus()
			fStartupform.Show()

			While True
				' Elapsed whole seconds since detection began. DateAndTime.Timer counts seconds
				' since midnight, so adding 86400 and taking Mod 86400 keeps the result positive
				' across midnight. For example, start 86399.5 and now 0.5 give (0.5 - 86399.5 +
				' 86400) Mod 86400 = 1. loopStartTime is only refreshed after a failed attempt, so
				' this value lags one pass behind.
				iTimerCount = CInt((loopStartTime - startTime + 86400) Mod 86400)
				If iTimerCount < 1 Then
					'first time displays modal dialog box
					fStartupform.SetStatus = "Detecting camera hardware " & vbNewLine & " Please Stand By ..."
				Else
					' The countdown uses RequestedTime - iTimerCount. With vsWaitTime 30 and 12
					' seconds elapsed, it shows "Timout in: 18 seconds."
					fStartupform.SetStatus = "Waiting for camera: " & sCamName & vbNewLine &
					 "Timout in: " & CStr(RequestedTime - iTimerCount) &
					 " seconds." & vbNewLine & "Click Abort to continue"
				End If
				fStartupform.Focus()
				' Lets the status dialog repaint and register the Abort click; without it the
				' GplStatusDone check below would never see the user's choice.
				System.Windows.Forms.Application.DoEvents()

				' A failure to build the environment is only logged. vsEnv then keeps its previous
				' value, and the hardware check and timeout handling below decide what follows.
				Try


					Select Case vsCameraType
						Case VisionEnviron.AcquireHardware.ACQUIRE_GENIE_DALSA
							UserConfig = vsDalsaConfig
							sHWtype = "Genie Dalsa"

						Case VisionEnviron.AcquireHardware.ACQUIRE_IPORT
							UserConfig = vsIportConfig
							sHWtype = "iPort"

						Case VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW

							' For DirectShow the configuration string is derived from the camera
							' map file chosen above.
							UserConfig = GetConfiguredCameras(MapFileName)
							sHWtype = "Direct Show"

						Case VisionEnviron.AcquireHardware.ACQUIRE_UEYE


							' When scanning all cameras, an empty configuration is passed instead
							' of the mapped list.
							If vsScanAllCameras Then
								UserConfig = ""
							Else
								UserConfig = GetConfiguredCameras(MapFileName)
							End If
							sHWtype = "IDS uEye"

						Case VisionEnviron.AcquireHardware.ACQUIRE_DEMO
							UserConfig = ""
							sHWtype = "Demo mode (None)"

						Case Else
							UserConfig = ""
					End Select

					Logging.LogFile.WriteLine("initVision.UserConfig " & UserConfig)

					Logging.LogFile.WriteLine("initVision.Setting up Vision Environment")
					vsEnv = New VisionEnviron(vsCameraType, UserConfig)

				Catch ex As Exception
					Logging.LogFile.WriteLine("initVision.Exception: " & ex.Message & " : " & ex.Message)


				End Try
				' Rebuilt on every attempt, so slots 1 to 24 start each pass with fresh default
				' camera info; slot 0 is left Nothing.
				ReDim vsCamInfo(24)
				For UserCamNum As Integer = 1 To 24
					vsCamInfo(UserCamNum) = New CameraInfo
				Next

				If VsCheckHardware(sCamName) = True Then
					' The "Camera Detected" message and the extra pause appear only when at least
					' one retry happened; a first-try success closes the dialog at once.
					If iMsg <> 0 Then
						fStartupform.SetStatus = "Camera Detected"
						WaitFor(CInt(vsWaitAfterDetect))
					End If
					'close the startup form
					fStartupform.Close()
					fStartupform.Dispose()
					Exit While
				Else
					loopStartTime = DateAndTime.Timer
					' The wait gives up when the elapsed time reaches vsWaitTime or the user has
					' clicked Abort. The environment from the last attempt is not disposed on this
					' path, and it is used after the loop. If that attempt built none, vsEnv is
					' Nothing or the one disposed after the attempt before, and a demo environment
					' takes its place.
					If iTimerCount >= RequestedTime Or fStartupform.GplStatusDone Then
						' oVisionEnv = 0 marks an environment whose native handle was never
						' created. In that case a demo environment is built so that everything
						' after the loop has a usable handle.
						If vsEnv Is Nothing OrElse vsEnv.oVisionEnv = 0 Then vsEnv = New VisionEnviron(VisionEnviron.AcquireHardware.ACQUIRE_DEMO, "")
						'close the startup form
						fStartupform.Close()
						fStartupform.Dispose()
						' The splash screen and the form are handled before the message box so the
						' error is not hidden behind them. TopMost is set only while the box is
						' shown.
						SplashScreen.SplashScreen.CloseForm()
						Me.TopMost = True
						Dim sMsg As String = sHWtype & " camera not found, switching to Demo Mode." & vbNewLine & vbNewLine
						sMsg &= "Please verify that the camera hardware is connected and " & vbNewLine
						sMsg &= "the proper software drivers are installed and configured."
						MessageBox.Show(sMsg, "Hardware Detection Failed",
						 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
						Me.TopMost = False
						Exit While
					End If
					If vsEnv IsNot Nothing Then
						' Each failed attempt's environment is disposed before the next one is
						' built, then detection pauses 2 seconds before retrying.
						vsEnv.Dispose()
					End If
					WaitFor(2000)
					iMsg = iMsg + 1
				End If
			End While

			' Cleared first so that a True seen after LoadCameraMap comes from this load alone.
			vsUsbHardwareChanged = False
			Logging.LogFile.WriteLine("initVision.vsEnvInfo = new")
			' Environment info is bound to whichever environment survived the loop, real or demo.
			vsEnvInfo = New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
			yColorSetByConfig = LoadCameraMap(MapFileName, vsUsbHardwareChanged)

			' Only warns; startup goes on with whatever mapping LoadCameraMap produced.
			If vsUsbHardwareChanged Then
				Me.TopMost = True
				Dim sMsg As String = "The USB camera hardware configuration has changed. This could indicate one of the following:" & vbNewLine & vbNewLine
				sMsg &= "1. The name or ID of a camera has changed." & vbNewLine
				sMsg &= "2. On a multiple camera configuration, one of the cameras is no longer plugged in." & vbNewLine
				sMsg &= "3. A camera is plugged into a different port causing the mapping order to change." & vbNewLine
				sMsg &= "4. A new camera has been discovered which caused the mapping order to change." & vbNewLine
				sMsg &= "5. A different ObmeRel instance is using one of the cameras assigned to this instance." & vbNewLine & vbNewLine
				sMsg &= "Check the hardware for proper connections and restart ObmeRel or "
				sMsg &= "go to 'File -> Preferences -> Camera Hardware and adjust the camera mapping."
				MessageBox.Show(sMsg, "Hardware Detection Mismatch", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
				Me.TopMost = False
			End If
			'Start camera menu update
			UpdateCamMenu()


			'---------------------------------------------
			'compute the maximum frame width and height
			'---------------------------------------------
			Logging.LogFile.WriteLine("initVision.compute max frame size")
			' Starts from the default size and only ever grows. The choice is by width alone, and
			' the height comes from the same camera, so it is not a separate maximum.
			vsFrameWidth = vsDefaultFrameWidth
			vsFrameHeight = vsDefaultFrameHeight
			' Only slots 1 to 6 count here. For example, default 640x480 with slot 2 enabled at
			' 1280x1024 gives a shared frame of 1280x1024.
			For usercamnum As Integer = 1 To 6
				If vsCamInfo(usercamnum).IsEnabled And vsFrameWidth < vsCamInfo(usercamnum).FrameWidth Then
					vsFrameWidth = vsCamInfo(usercamnum).FrameWidth
					vsFrameHeight = vsCamInfo(usercamnum).FrameHeight
				End If
			Next
			'-------------------------------------------
			'allocate the camera mask buffer
			'-------------------------------------------
			vsCamMask = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight, CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
			'Establish the environment and inquire
			Dim iStat As Integer
			' Status 0 means the environment query succeeded. Any other value skips the per-type
			' color checks below, and every slot falls to the generic allocation.
			iStat = vsEnvInfo.Inq()
			' Assigning -1 sets this flag to True in VB's Boolean convention.
			vsEnvInfo.yDetachAttachGenieIfAcquireFailure = (-1)
			'Initialize image pointer array
			For UserCamNum As Integer = 1 To vsCamBuffer.Length - 1
				'=========================================================================
				' The following check will determine whether the camera is a grayscale
				' camera or a color camera.  The match will determine whether to use
				' a gray scale buffer or a color buffer.
				'For Genie Dalsa cameras the check will use the MACAddress information
				'for DS its index
				'   if camera has a color chip grab a color image.
				'=========================================================================
				Dim COLcamera As Boolean = False
				If iStat = 0 Then   'Good status from vsenvinfo.inq
					If vsCameraType = VisionEnviron.AcquireHardware.ACQUIRE_GENIE_DALSA Then
						' Genie slots are matched to detected cameras by MAC address,
						' case-insensitive. A slot with no match stays unallocated here and is
						' handled by the fallback below.
						For GetCount As Integer = 0 To vsEnvInfo.GenieCameras.Length - 1
							If vsCamInfo(UserCamNum).MacAddress.ToLower = vsEnvInfo.GenieCameras(GetCount).MACname.ToLower Then
								'we have a match
								COLcamera = True
								If vsEnvInfo.GenieCameras(GetCount).yColorCamera Then
									'its color
									vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
									 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
									vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
									 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
									vsIsColor(UserCamNum) = True
									Exit For
								Else  'check forced color
									' vsForceColor makes a grayscale camera use 32-bit buffers
									' anyway.
									If vsForceColor Then
										vsIsColor(UserCamNum) = True
										vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
										 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
										vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
										 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
									Else
										vsIsColor(UserCamNum) = False
										vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
										 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
										vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
										 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
									End If
									Exit For
								End If
							End If
						Next
					ElseIf vsCameraType = VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW Then
						Logging.LogFile.WriteLine("initVision.vsCameraType.ACQUIRE_DIRECT_SHOW Index = " & CStr(UserCamNum))
						CamNumber = vsUsbCamera.DirectShowCameraIndex(UserCamNum)
						COLcamera = True
						' For DirectShow every slot is allocated here. Force color wins over the
						' camera's own color flag, and anything else gets 8-bit buffers.
						If vsForceColor Then
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsIsColor(UserCamNum) = True
						ElseIf vsUsbCamera.CameraIsColor(UserCamNum) Then
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsIsColor(UserCamNum) = True
						Else
							vsIsColor(UserCamNum) = False
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						End If
					ElseIf vsCameraType = VisionEnviron.AcquireHardware.ACQUIRE_UEYE Then
						Logging.LogFile.WriteLine("initVision.vsCameraType.ACQUIRE_UEYE Index = " & CStr(UserCamNum))
						Dim iDeviceno As Integer = vsUsbCamera.DirectShowCameraIndex(UserCamNum)
						COLcamera = True
						' Same precedence as the DirectShow branch: force color first, then the
						' camera's reported color, otherwise 8-bit.
						If vsForceColor Then
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsIsColor(UserCamNum) = True
						ElseIf vsUsbCamera.CameraIsColor(UserCamNum) Then
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsIsColor(UserCamNum) = True
						Else
							vsIsColor(UserCamNum) = False
							vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
							vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
							 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						End If
					End If     'if cameratype
				End If         'if status = 0

				' Fallback for slots not allocated above: unmatched Genie slots, demo or iPort
				' types, or a failed environment query. Only vsForceColor decides between 32-bit
				' and 8-bit here.
				If COLcamera = False Then
					If vsForceColor Then
						vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
						 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
						 CamImage.ImageBufType.CREATE_32, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						vsIsColor(UserCamNum) = True
					Else
						vsCamBuffer(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
						 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						vsCamBufferLast(UserCamNum) = New CamImage(vsEnv.oVisionEnv, 0, 0, vsFrameWidth, vsFrameHeight,
						 CamImage.ImageBufType.CREATE_8, CamImage.ImagePixelSize.BYTE_NORMAL, -1)
						vsIsColor(UserCamNum) = False
					End If
				End If

				'-------------------------------------------------------------------
				' set the physical camera for each vision buffer.
				' Physical Mapping will be changed by SelectCamera sub
				'-------------------------------------------------------------------
				Logging.LogFile.WriteLine("initVision.Setting physical camera to buffer " & CStr(UserCamNum))
				' Reads the buffer's current settings, changes only the physical camera number
				' from the camera map, and writes them back, so other buffer settings are kept.
				Dim CamInfo As New ObmeRel.CamImage.CamImageInfo(vsCamBuffer(UserCamNum).oCamImage)
				CamInfo.Inq()
				CamInfo.sPhysCamNum = CShort(vsCamInfo(UserCamNum).PhysicalCamera)
				CamInfo.Set()

				'----------------------------------
				' Initialize all the calibration objects
				'----------------------------------
				vsRobTransI(UserCamNum) = New RobotTranslation
				' Each slot gets fresh calibration objects tied to its new buffer, so calibration
				' state from before this call is dropped.
				vsRobotCalibI(UserCamNum) = New RobotVisionCalib(vsCamBuffer(UserCamNum).oCamImage, 4)
				'================================================================================================
				'tag each camera with its calibration info
				VsCalType(UserCamNum) = VsCalTypes.VsNone
				vsCurrentCalFile(UserCamNum) = ""

			Next
			Logging.LogFile.WriteLine("initVision.vsSelectCamera " & CStr(vsCamNum))

			Try
				' This first selection runs before InitVsGlobal and InitEnvironment. A failure is
				' logged and startup goes on.
				vsSelectCamera(vsCamNum, True, False)
			Catch ex As Exception
				Logging.LogFile.WriteLine("initVision.vsSelectcamera.Exception: " & ex.Message & " : " & ex.Source)
			End Try

			' Double buffering reduces flicker when camera images are painted on the form.
			Me.SetStyle(ControlStyles.DoubleBuffer, True)

			InitVsGlobal()
			InitEnvironment()

			' Queried again because InitEnvironment may have changed the environment state.
			iStat = vsEnvInfo.Inq()
			If iStat <> 0 Then
				MessageBox.Show("Camera Request Failed", "HW Request Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Else
				'For GIGE cameras the next section of code releases the
				'unused cameras. The InitEnvironment acquires them so that
				'they are removed from the firewall setting and do not pop up
				'the firewell message each time a tool uses them.
				' In addition asking for a group of Indexes for directshow
				' cameras will start 2 cameras at different frame rates
				For usercamnum As Integer = 7 To vsCamInfo.Length - 1
					Select Case vsCameraType
						Case VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW
							Continue For
						Case VisionEnviron.AcquireHardware.ACQUIRE_UEYE
							Continue For
						Case VisionEnviron.AcquireHardware.ACQUIRE_GENIE_DALSA
							'continue the loop
						Case Else
							Continue For
					End Select
					If vsCamInfo(usercamnum).MacAddress.Length > 0 Then
						For GetCount As Integer = 0 To vsEnvInfo.GenieCameras.Length - 1
							If vsCamInfo(usercamnum).MacAddress.ToLower = vsEnvInfo.GenieCameras(GetCount).MACname.ToLower Then
								' Clearing yEnabled and calling Set releases that one camera. A
								' failure shows a message per camera and the loop goes on.
								vsEnvInfo.GenieCameras(GetCount).yEnabled = 0
								iStat = vsEnvInfo.Set()
								If iStat <> 0 Then
									Dim smsg As String = "Could Not Release Camera: "
									smsg = smsg & vsCamInfo(usercamnum).MacAddress
									MessageBox.Show(smsg, "Error Releasing Camera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
								End If
								Exit For
							End If
						Next
					End If
				Next
			End If
			'Note: because InitEnvironment detaches unused Genie Cameras, we need to turn
			'drivers back on
			vsEnvInfo.yDetachAttachGenieIfAcquireFailure = (-1)

			Logging.LogFile.WriteLine("initVision.vsSelectCamera " & CStr(vsCamNum))
			Try
				' Selected again so the current camera is bound to the environment after the
				' releases above.
				vsSelectCamera(vsCamNum, True, False)
			Catch ex As Exception
				Logging.LogFile.WriteLine("initVision.vsSelectcamera.Exception: " & ex.Message & " : " & ex.Source)
			End Try

			' Each dialog is created and its events wired only when missing, so a repeat call does
			' not attach the handlers twice.
			If calAreaForm Is Nothing Then
				calAreaForm = New dlgAreaCalibration
				AddHandler calAreaForm.isClosing, AddressOf VsCalClosingEvent
				AddHandler calAreaForm.vsToolChanged, AddressOf VsToolChangedEvent
			End If
			If calRobotForm Is Nothing Then
				calRobotForm = New dlgRobotCalibration2
				AddHandler calRobotForm.isClosing, AddressOf VsCalClosingEvent
				AddHandler calRobotForm.vsToolChanged, AddressOf VsToolChangedEvent
			End If
			If calWizard Is Nothing Then
				calWizard = New dlgCamCalUpward
				AddHandler calWizard.isClosing, AddressOf VsCalClosingEvent
				AddHandler calWizard.vsToolChanged, AddressOf VsToolChangedEvent
			End If
			If Startupform Is Nothing Then
				Startupform = New dlgStartup
				AddHandler Startupform.StartupOperation, AddressOf VsStartupevent
			End If

			UpdateTitle()
			UpdateStatus(False)

			' With no acquire path set, acquisition falls back to the demo projects folder and the
			' "demoimage" prefix.
			If vsAcquirePath.Length = 0 Then
				vsAcquirePath = VsAppPath & VsDemoProjects
				vsAcquirePrefix = "demoimage"
			End If

			vsSetColorDisplayMode()

			' Must run after the buffers, camera map and environment are ready, because it selects
			' and acquires from a camera.
			initializeCameras()

			' Camera 1 is shown at the end, its buffer filled with 255 and then overwritten by the
			' splash image when the load succeeds.
			vsSelectCamera(1, False, True)
			vsCamI.Fill(255)
			Dim splashImageFilename As String = VsAppPath & "Oem\pvSplash.gif"
			' An OEM splash in the Oem subfolder takes priority over the default one.
			If Not File.Exists(splashImageFilename) Then
				splashImageFilename = VsAppPath & "pvSplash.gif"
			End If

			Dim sim As New LoadStoreImage
			sim.pcFileName = splashImageFilename
			sim.LoadImageData(vsCamI.oCamImage)

		Catch ex As Exception
			Logging.LogFile.WriteLine("Vision Initialization Failed " & ex.Message)
			MessageBox.Show(ex.Message, "Vision Initialization Failed", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
		End Try

	End Sub
	''' <summary>
	''' Only for DirectShow and uEye with vsInitCameraLargeFirst set. The widest enabled camera
	''' among slots 1 to 6 is selected and grabs one frame before any other camera starts. Ties keep
	''' the lowest slot because the comparison is strict; if no slot is enabled, largestCam stays 0
	''' and nothing is acquired.
	''' </summary>
	Private Sub initializeCameras()
		'-----------------------------------------------------------------
		' Special Sequence to get Andor to release Blue Fox HW on startup
		' We find the largest frame camera (Presumably the Andor) and
		' start it before other cameras are started to make it release the
		' BlueFox.
		'-----------------------------------------------------------------
		Dim locenvInfo As New VisionEnviron.EnvironInfo(vsEnv.oVisionEnv)
		Dim iStat As Integer = locenvInfo.Inq
		'array to read GenieCams or DirectShowIndexes
		Dim CamNumber(24) As Integer

		Select Case vsCameraType
			Case VisionEnviron.AcquireHardware.ACQUIRE_DIRECT_SHOW, VisionEnviron.AcquireHardware.ACQUIRE_UEYE
				Dim ucamNum As Integer = 0
				Dim largestCam As Integer = 0
				Dim CamSize As Int32 = 0
				If vsInitCameraLargeFirst Then
					Logging.LogFile.WriteLine("InitializeCameras: vsInitCameraLargeFirst = True " & CStr(largestCam))
					'find largest camera
					For ucamNum = 1 To 6
						If vsCamInfo(ucamNum).IsEnabled Then
							If vsCamInfo(ucamNum).FrameWidth > CamSize Then
								largestCam = ucamNum
								CamSize = vsCamInfo(ucamNum).FrameWidth
							End If
						End If
					Next
					Logging.LogFile.WriteLine("InitializeCameras: Largest frame camera = " & CStr(largestCam))
					ucamNum = largestCam
					If ucamNum > 0 Then
						If vsCamInfo(ucamNum).IsEnabled Then
							Try
								Logging.LogFile.WriteLine("InitializeCameras: Selecting Camera = " & CStr(largestCam))
								' Selecting the camera makes vsCamI its buffer, which the acquire
								' tool below reads from.
								vsSelectCamera(ucamNum, False, True)
								vsWindow1.vsPanel.Refresh()
								Dim GrAcquire As Drawing.Graphics = vsWindow1.vsPanel.CreateGraphics
								Dim Iacq1 As New Vs.Acquire(vsCamI, GrAcquire)
								Logging.LogFile.WriteLine("InitializeCameras: Acquireing with Camera = " & CStr(largestCam))
								' A single acquisition (VsReturnOne) is enough to start the
								' camera; an exception is only logged, so startup goes on.
								Iacq1.Doit(ObmeRelInterface.OperationMode.VsRunMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
								Iacq1.Dispose()
							Catch ex As Exception
								Logging.LogFile.WriteLine("InitializeCameras: Exception: " & ex.Message)
							End Try
						End If
					End If
					Logging.LogFile.WriteLine("InitializeCameras: Complete " & CStr(largestCam))
				End If
		End Select
	End Sub
	''' <summary>
	''' Busy-waits for the given milliseconds while pumping UI messages, so the form stays
	''' responsive. Other event handlers, such as the status dialog's Abort, can run during the
	''' wait. The same midnight wrap as the detection loop applies; for example, 2000 ms ends once
	''' (now - start + 86400) Mod 86400 reaches 2 seconds.
	''' </summary>
	Private Sub WaitFor(ByVal TimeInmsec As Integer)
		Dim fDeltaTime As Double
		Dim StartTime As Double
		StartTime = DateAndTime.Timer
		fDeltaTime = ((DateAndTime.Timer - StartTime + 86400) Mod 86400) * 1000

		While fDeltaTime < TimeInmsec
			System.Windows.Forms.Application.DoEvents()
			fDeltaTime = ((DateAndTime.Timer - StartTime + 86400) Mod 86400) * 1000
		End While

	End Sub
	''' <summary>
	''' Places a 16x16 borderless label at (5,3) inside the status bar, showing image 0 of ilGplComm
	''' as the idle heartbeat light.
	''' </summary>
	Private Sub InitHeartBeat()
		lblHeartbeat.Width = 16
		lblHeartbeat.Height = 16
		lblHeartbeat.Location = New System.Drawing.Point(5, 3)
		lblHeartbeat.BorderStyle = BorderStyle.None
		lblHeartbeat.FlatStyle = FlatStyle.Flat
		lblHeartbeat.ImageList = ilGplComm
		lblHeartbeat.ImageIndex = 0
		StatusBarMain.Controls.Add(lblHeartbeat)
	End Sub


	''' <summary>
	''' Called on each communication event. It stamps the time of the latest activity, turns on the
	''' heartbeat timer that drives the flashing light, and counts the transaction in vsCommCounter.
	''' </summary>
	Private Sub PVCommTransaction()
		'When there is serial communication activity in TCl_Send or Tcl_Receive
		'make the status bar light flash
		PVheartbeatTime = Microsoft.VisualBasic.DateAndTime.Timer
		TimerHeartBeat.Enabled = True
		vsCommCounter = vsCommCounter + 1
	End Sub


End Class
