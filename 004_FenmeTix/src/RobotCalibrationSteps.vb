' Holds the wizard text and button settings for each step of a robot-to-camera calibration and a
' shorter camera-only calibration, as module-level parallel arrays where one index is one step and
' every array shares it. rcInitSteps and acInitSteps fill the tables, and each must run before its
' arrays are read, since until then the strings are Nothing and the flags False. The robot
' sequence pairs a robot record step with a vision locate step four times. rcCurrentPosition gives
' both steps of each pair the same point number, 1 to 4.
Option Strict On
Option Explicit On 
Module RobotCalibrationSteps

    'ROBOT CALIBRATION PUBLIC VARIABLES
    Public Const rcNumSteps As Integer = 11
    ''' <summary>
    ''' This is also a top index, giving the auto tables four entries, 0 through 3.
    ''' </summary>
    Public Const acNumSteps As Integer = 3  'use for Auto Calibration if or when they add it...

    'ROBOT VARIABLES
    Public rcCurrentStep As Integer = 0
    ''' <summary>
    ''' The point number a step works on: 0 for steps with no point, and 1 to 4, shared by each
    ''' record step and the locate step that follows it.
    ''' </summary>
    Public rcCurrentPosition(rcNumSteps) As Integer
    Public rcStepDescription(rcNumSteps) As String
    Public rcPrevButtonName(rcNumSteps) As String
    Public rcNextButtonName(rcNumSteps) As String
    ''' <summary>
    ''' Paired with rcLocateButtonName: every step that sets this True also sets a caption there,
    ''' and the final step sets it False with a blank caption.
    ''' </summary>
    Public rcLocateButton(rcNumSteps) As Boolean
    Public rcLocateButtonName(rcNumSteps) As String
    Public rcLabelDesc(rcNumSteps) As String
    ''' <summary>
    ''' True on step 1 and on steps 3 through 10; False on steps 0, 2 and the final step.
    ''' </summary>
    Public rcDynamicThresh(rcNumSteps) As Boolean

    'AUTO VARIABLES
    Public acCurrentStep As Integer = 0
    ''' <summary>
    ''' Unlike the robot table, each auto step's position equals its own index, 0 to 3.
    ''' </summary>
    Public acCurrentPosition(acNumSteps) As Integer
    Public acStepDescription(acNumSteps) As String
    Public acPrevButtonName(acNumSteps) As String
    Public acNextButtonName(acNumSteps) As String
    Public acLocateButton(acNumSteps) As Boolean
    Public acLocateButtonName(acNumSteps) As String
    Public acLabelDesc(acNumSteps) As String
    Public acDynamicThresh(acNumSteps) As Boolean

    'Initialization for Robot Calibration Steps
    Public Sub rcInitSteps()
        rcStepDescription(0) = "To start the calibration process, click the 'Start New' "
        rcStepDescription(0) += "button. " + vbNewLine + vbNewLine
        rcStepDescription(0) += "To test the current calibration click the 'Test Current' button. "
        rcPrevButtonName(0) = "Test Current"
        rcNextButtonName(0) = "Start New"
        rcLabelDesc(0) = ""
        rcLocateButton(0) = False
        rcCurrentPosition(0) = 0
        rcDynamicThresh(0) = False

        ' Steps 1 and 2 set up the vision calibration itself. Their Previous caption is empty,
        ' while steps 3 onward use '<<Previous'.
        rcStepDescription(1) = "Place the cal sheet under the camera FOV and "
        rcStepDescription(1) += "adjust the blob tool around the target. " + vbNewLine
        rcStepDescription(1) += "Click 'Auto' to set the thresh. "
        rcStepDescription(1) += "Click 'Cal Target' to select target type." + vbNewLine
        rcPrevButtonName(1) = ""
        rcNextButtonName(1) = "Next>>"
        rcLabelDesc(1) = ""
        rcLocateButton(1) = True
        rcLocateButtonName(1) = "Cal Target"
        rcCurrentPosition(1) = 0
        rcDynamicThresh(1) = True

        rcStepDescription(2) = "Click 'Calibrate' to perform operation. "
        rcStepDescription(2) += "Click 'Next' to continue. "
        rcPrevButtonName(2) = ""
        rcNextButtonName(2) = "Next>>"
        rcLabelDesc(2) = ""
        rcLocateButton(2) = True
        rcLocateButtonName(2) = "Calibrate"
        rcCurrentPosition(2) = 0
        rcDynamicThresh(2) = False

        rcStepDescription(3) = "Place the calibration disc in one quadrant of the FOV. " + vbNewLine
        rcStepDescription(3) += "Move the robot pointer onto the disc and click the [Record] "
        rcStepDescription(3) += "button."
        rcPrevButtonName(3) = "<<Previous"
        rcNextButtonName(3) = "Next>>"
        rcLabelDesc(3) = "Robot:"
        rcLocateButton(3) = True
        rcLocateButtonName(3) = "Record"
        ' First point: step 3 records where the robot pointer touches the disc, and step 4 has
        ' vision locate the same disc, both under position 1.
        rcCurrentPosition(3) = 1
        rcDynamicThresh(3) = True

        rcStepDescription(4) = "Carefully move the robot off the calibration target and out "
        rcStepDescription(4) += "of the way of the camera. " + vbNewLine
        rcStepDescription(4) += "Click the 'Locate' button to record the target position."
        rcPrevButtonName(4) = "<<Previous"
        rcNextButtonName(4) = "Next>>"
        rcLabelDesc(4) = "Vision:"
        rcLocateButton(4) = True
        rcLocateButtonName(4) = "Locate"
        rcCurrentPosition(4) = 1
        rcDynamicThresh(4) = True

        ' Second point. Only the description and position are new; the other settings are copied
        ' from step 3.
        rcStepDescription(5) = "Place the calibration disc in another quadrant of the FOV. " + vbNewLine
        rcStepDescription(5) += "Move the robot pointer onto the disc and click the [Record] "
        rcStepDescription(5) += "button."
        rcPrevButtonName(5) = rcPrevButtonName(3)
        rcNextButtonName(5) = rcNextButtonName(3)
        rcLabelDesc(5) = rcLabelDesc(3)
        rcLocateButton(5) = rcLocateButton(3)
        rcLocateButtonName(5) = rcLocateButtonName(3)
        rcCurrentPosition(5) = 2
        rcDynamicThresh(5) = True

        ' Step 6 is the vision half of point 2, an exact copy of step 4 apart from its position.
        rcStepDescription(6) = rcStepDescription(4)
        rcPrevButtonName(6) = rcPrevButtonName(4)
        rcNextButtonName(6) = rcNextButtonName(4)
        rcLabelDesc(6) = rcLabelDesc(4)
        rcLocateButton(6) = rcLocateButton(4)
        rcLocateButtonName(6) = rcLocateButtonName(4)
        rcCurrentPosition(6) = 2
        rcDynamicThresh(6) = True

        ' Steps 7 to 10 repeat the pattern for points 3 and 4: odd steps copy step 5 and record
        ' the robot, even steps copy step 4 and locate by vision.
        rcStepDescription(7) = rcStepDescription(5)
        rcPrevButtonName(7) = rcPrevButtonName(5)
        rcNextButtonName(7) = rcNextButtonName(5)
        rcLabelDesc(7) = rcLabelDesc(5)
        rcLocateButton(7) = rcLocateButton(5)
        rcLocateButtonName(7) = rcLocateButtonName(5)
        rcCurrentPosition(7) = 3
        rcDynamicThresh(7) = True

        rcStepDescription(8) = rcStepDescription(4)
        rcPrevButtonName(8) = rcPrevButtonName(4)
        rcNextButtonName(8) = rcNextButtonName(4)
        rcLabelDesc(8) = rcLabelDesc(4)
        rcLocateButton(8) = rcLocateButton(4)
        rcLocateButtonName(8) = rcLocateButtonName(4)
        rcCurrentPosition(8) = 3
        rcDynamicThresh(8) = True

        rcStepDescription(9) = rcStepDescription(5)
        rcPrevButtonName(9) = rcPrevButtonName(5)
        rcNextButtonName(9) = rcNextButtonName(5)
        rcLabelDesc(9) = rcLabelDesc(5)
        rcLocateButton(9) = rcLocateButton(5)
        rcLocateButtonName(9) = rcLocateButtonName(5)
        rcCurrentPosition(9) = 4
        rcDynamicThresh(9) = True

        rcStepDescription(10) = rcStepDescription(4)
        rcPrevButtonName(10) = rcPrevButtonName(4)
        rcNextButtonName(10) = rcNextButtonName(4)
        rcLabelDesc(10) = rcLabelDesc(4)
        rcLocateButton(10) = rcLocateButton(4)
        rcLocateButtonName(10) = rcLocateButtonName(4)
        rcCurrentPosition(10) = 4
        rcDynamicThresh(10) = True

        ' Index rcNumSteps, 11, is the last step. It works on no point (position 0) and sets no
        ' action button.
        rcStepDescription(rcNumSteps) = "Last step." + vbNewLine
        rcStepDescription(rcNumSteps) += "Click 'Finish' to compute the calibration or" + vbNewLine
        rcStepDescription(rcNumSteps) += "Click 'Cancel' to abort the calibration."
        rcPrevButtonName(rcNumSteps) = rcPrevButtonName(3)
        rcNextButtonName(rcNumSteps) = "Finish"
        rcLabelDesc(rcNumSteps) = ""
        rcLocateButton(rcNumSteps) = False
        rcLocateButtonName(rcNumSteps) = ""
        rcCurrentPosition(rcNumSteps) = 0
        rcDynamicThresh(rcNumSteps) = False

    End Sub

    'Initialization for Auto Calibration Steps
    Public Sub acInitSteps()

        acStepDescription(0) = "To start the calibration process, click the 'Start New' "
        acStepDescription(0) += "button. " + vbNewLine + vbNewLine
        acStepDescription(0) += "To test the current calibration click the 'Test Current' button. "
        acPrevButtonName(0) = "Test Current"
        acNextButtonName(0) = "Start New"
        acLabelDesc(0) = ""
        acLocateButton(0) = False
        acLocateButtonName(0) = ""
        acCurrentPosition(0) = 0
        acDynamicThresh(0) = False

        acStepDescription(1) = "Place the cal sheet under the camera FOV and "
        acStepDescription(1) += "adjust the blob tool around the target. " + vbNewLine
        acStepDescription(1) += "Click 'Auto' to set the thresh. "
        acStepDescription(1) += "Click 'Cal Target' to select target type." + vbNewLine
        acPrevButtonName(1) = ""
        acNextButtonName(1) = "Next>>"
        acLabelDesc(1) = ""
        acLocateButton(1) = True
        acLocateButtonName(1) = "Cal Target"
        acCurrentPosition(1) = 1
        acDynamicThresh(1) = True

        acStepDescription(2) = "Click 'Calibrate' to perform operation."
        acPrevButtonName(2) = ""
        acNextButtonName(2) = "Next>>"
        acLabelDesc(2) = ""
        acLocateButton(2) = True
        acLocateButtonName(2) = "Calibrate"
        acCurrentPosition(2) = 2
        acDynamicThresh(2) = False

        ' The final auto step leaves the Next caption empty and sets only '<<Previous'.
        acStepDescription(3) = "You have completed calibrating the camera." + vbNewLine
        acStepDescription(3) += "Please save your calibration to disk for later use or" + vbNewLine
        acStepDescription(3) += "click 'Done' to leave this form."
        acPrevButtonName(3) = "<<Previous"
        acNextButtonName(3) = ""
        acLabelDesc(3) = ""
        acLocateButton(3) = False
        acLocateButtonName(3) = ""
        acCurrentPosition(3) = 3
        acDynamicThresh(3) = False

    End Sub

End Module
