''' <summary>
''' A location as the calibration wizard reads and moves the robot and finds the target: the
''' position and angles, the target's size, the robot and its clearance, and the status of the
''' request (0 found or read, -1 failed).
''' </summary>
Public Class GplLoc
    Public X As Double
    Public Y As Double
    Public Z As Double
    Public Yaw As Double
    Public Pitch As Double
    Public Roll As Double
    Public width As Double
    Public height As Double
    Public targetRadius As Double
    Public Robot As Integer
    Public ZClearance As Double
    Public ObjStt As Integer
End Class
