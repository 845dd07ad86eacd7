' Supplies the text of a four-step guided procedure for training a Finder vision tool.
' GetFinderWizardInfo first refills the module's shared fields by calling initFinderWizard. It
' then returns the wizard title and description and packs all steps into one delimited string.
Option Explicit On 

Module VsFinderWizard
    Private vsDescription As String
    Private vsSteps As String
    Private vsWizardTitle As String = "Finder training."
    ''' <summary>
    ''' These three arrays are parallel, with upper bound 3 giving four slots each; vsStep.Length
    ''' drives the packing loop, so a new step needs a slot in every array.
    ''' </summary>
    Private vsStep(3) As String
    Private vsTitle(3) As String
    Private vsMode(3) As Integer


    ''' <summary>
    ''' Overwrites every shared field on each call, so it must run before any of them are read.
    ''' </summary>
    Private Sub initFinderWizard()
        ' Wizard Description
        Dim s As String = ""
        s = s + "The finder is a vision tool that locates randomly "
        s = s + "oriented objects based on a single training instance." & vbCrLf
        s = s + "It is important to follow these steps to ensure proper " & _
            "operation of the Finder."
        vsDescription = s
        ' Step 1
        vsTitle(0) = "Adjust Training Window"
        vsMode(0) = 0
        vsStep(0) = "Adjust the 'YELLOW' bounding box to enclose the area that " & _
            "should be used to train the Finder.  Make sure that only " & _
            "one instance of the object to be trained is within this " & _
            "box. " & vbCrLf & _
            "For best performance, also include any objects that " & _
            "you wish to ignore within the 'YELLOW' box."
        ' Step 2
        vsTitle(1) = "Adjust Template Window"
        vsMode(1) = 0
        vsStep(1) = "Adjust the 'RED' bounding box to enclose the object " & _
            "to be trained, and no other objects." & vbCrLf & _
            "It is important that you make the 'RED' box large enough " & _
            "so the background shows around the object, " & _
            "to help the Finder optimize its recognition algorithm."
        ' Step 3
        vsTitle(2) = "Adjust Search Properties"
        vsMode(2) = 0
        vsStep(2) = "Click on the 'RED' bounding box and adjust the search " & _
            "angle properties of the Finder Template." & _
            vbCrLf & vbCrLf & _
            "Hints for setting MinAngle and MaxAngle values:" & vbCrLf & _
            "Unique shapes = +/- 180." & vbCrLf & _
            "Rectangular shapes = +/- 90." & vbCrLf & _
            "Square shapes = +/- 45." & vbCrLf & _
            "Round shapes = +/- 0."
        ' Step 4
        vsTitle(3) = "Train Finder"
        vsMode(3) = 0
        vsStep(3) = "Click on the blinking 'Train' button in the 'Tool Definition' window." & _
            vbCrLf & "The Finder training may take up to 20 seconds."

    End Sub
    ''' <summary>
    ''' FinderName is inserted unchanged as the third field of every step record.
    ''' </summary>
    Public Sub GetFinderWizardInfo(ByVal FinderName As String, ByRef Title As String, ByRef Description As String, ByRef Steps As String)
        initFinderWizard()
        Description = vsDescription
        Title = vsWizardTitle

        Dim S As String = ""
        ' With FinderName "F1", the first record reads "Adjust Training Window|0|F1|Adjust the
        ' ...", and records are joined by "~" with none after the last; no step text contains "|"
        ' or "~".
        For i As Integer = 0 To vsStep.Length - 1
            S &= vsTitle(i) & "|" & vsMode(i) & "|" & FinderName & "|" & vsStep(i)
            If i < vsStep.Length - 1 Then S &= "~"
        Next
        Steps = S
    End Sub
End Module
