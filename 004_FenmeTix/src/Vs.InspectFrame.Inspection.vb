' Combines the results of two source vision tools into one pass/fail inspection, and answers the
' shared vision-tool interface for a region tool. InspectionTest reads values from oInsSources(1)
' and oInsSources(2): the selected result's actual, the result X, Y or angle, or the inspect
' status. It applies the arithmetic, distance or status rule chosen by InspectType. It writes the
' number into sIns, a readable formula into oInspectEval, and the 0/-1 verdict into both its ByRef
' argument and iIns. InspectRegion answers mostly with fixed values, taking its name from oStr(0),
' its size from the frame fields and its related tools from oSourceTool and oInsSources. Its
' NonSerialized fields come back at their defaults after serialization.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Microsoft.Win32.Registry
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO.Ports
Imports FenmeTix.ItemCheckE
Imports REMOTESERVER

Imports System.Runtime.InteropServices



Partial Public Class Vs
    Partial Public Class InspectFrame
        Implements ObmeRelInterface.IVisionTool

        Enum bOperate
            none
        End Enum
        ''' <summary>
        ''' Explicit numbers pin each member's value and leave 3 and 4 without a member, so
        ''' renumbering changes what any stored integer means.
        ''' </summary>
        Enum iOperate
            oCamera = 0
            oOffsetMode = 1
            oResultOnNotFound = 2
            oResultMode = 5
            oShowResults = 6
            oMaxResults = 7
            oClearAngle = 8
            oSort = 9
        End Enum
        Enum sOperate
            none
        End Enum
        ''' <summary>
        ''' Members take 0 through 10 in declaration order, so inserting one shifts every later
        ''' value.
        ''' </summary>
        Public Enum eAsize
            oXpos
            oYpos
            oWidth
            oHeight
            oAngle
            oRelXpos
            oRelYpos
            oRelAngle
            oXoffset
            oYoffset
            oAngleOffset
        End Enum

        ''' <summary>
        ''' Positions in the iIns array; InspectionTest writes its verdict at oInsStt, which is 2.
        ''' </summary>
        Enum iInspect
            oInsMode
            oInsLabelType
            oInsStt
        End Enum

        ''' <summary>
        ''' Also used as indexes: ToolName (0) is the oStr slot that Name reads and writes, and
        ''' InspectName (1) picks the first source in oInsSources, whose second source sits at the
        ''' literal index 2.
        ''' </summary>
        Public Enum oString
            ToolName
            InspectName

        End Enum
        ''' <summary>
        ''' Positions in the sIns array; oInsActual (2) receives the value each inspection computes,
        ''' while oInsMin and oInsMax are 0 and 1.
        ''' </summary>
        Public Enum sInspect
            oInsMin
            oInsMax
            oInsActual
        End Enum
        Enum oOffsetMode
            NONE
            OFFSET_ON_PASS
            OFFSET_ON_FAIL
            OFFSET_ALWAYS
        End Enum
        Enum oSortOperation
            NONE
            SORTFROMLEFT
            SORTFORMRIGHT
            SORTFROMBOTTOM
            SORTFROMTOP
        End Enum


        ''' <summary>
        ''' The INSP members combine the selected results' InspectActual values, the X and Y members
        ''' the result positions and the ANG members the result angles. XY_DISTANCE uses both
        ''' positions, and INSPECTIONS_PASS and INSPECTIONS_FAIL look only at the sources' status.
        ''' </summary>
        Public Enum FInspectType
            NONE
            INSP1_MINUS_INSP2
            INSP1_PLUS_INSP2
            INSPECTIONS_PASS
            INSPECTIONS_FAIL
            INSPECT_XY_DISTANCE
            INSPECT_X1_MINUS_X2
            INSPECT_Y1_MINUS_Y2
            INSPECT_X1_PLUS_X2
            INSPECT_Y1_PLUS_Y2
            INSPECT_X1_MULT_X2
            INSPECT_Y1_MULT_Y2
            INSPECT_X1_DIV_X2
            INSPECT_Y1_DIV_Y2
            INSPECT_ANG1_MINUS_ANG2
            INSPECT_ANG1_PLUS_ANG2
            INSPECT_ANG1_DIV_ANG2
            INSPECT_ANG1_MULT_ANG2
        End Enum
        ''' <summary>
        ''' Evaluates InspectType against the two sources and reports 0 for pass or -1 for fail
        ''' through InspectionResult, which is copied into iIns at the end. A missing source or one
        ''' with no results sets -1 and uses Exit Try. That skips the rest of the Select but still
        ''' reaches the final store, leaving the actual at 0 and the evaluation text at N/A. A value
        ''' outside the enum matches no Case and leaves the argument as the caller passed it.
        ''' </summary>
        Private Sub InspectionTest(ByRef InspectionResult As Integer)
            ' Local result; the inner Catch branches reset it to 0, and it reaches sIns only after
            ' a computation succeeds.
            Dim oActual As Single
            Try
                ' Reset before the Select so an early exit or NONE does not leave the previous
                ' run's value behind.
                sIns(Vs.InspectFrame.sInspect.oInsActual) = 0

                ' Replaced with the formula text by each successful computation; stays N/A when a
                ' source is missing or empty.
                oInspectEval = "N/A"

                Select Case InspectType
                    ' Subtracts the selected results' actual values; e.g. 5.5 and 3.5 give 2,
                    ' which passes with limits 1 to 3 and is shown as (5.5) - (3.5).
                    Case FInspectType.INSP1_MINUS_INSP2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        ' Or does not short-circuit, so both ResultCount properties are read; both
                        ' sources are known to be non-null by this point.
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try

                        ' Each InspectActual goes through CSng, so it must convert to a number; a
                        ' failing conversion lands in the outer Catch and its message box.
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultSelected.InspectActual) - CSng(oInsSources(2).Results.ResultSelected.InspectActual)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        ' The text concatenates the source values themselves, not the Single
                        ' results, so they appear in their own string form.
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultSelected.InspectActual & ")" & " - " & "(" & oInsSources(2).Results.ResultSelected.InspectActual & ")"

                        ' Both limits are inclusive: a value equal to InspectMin or InspectMax
                        ' passes.
                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Sum of the selected results' actual values; e.g. 1.5 and 2 give 3.5.
                    Case FInspectType.INSP1_PLUS_INSP2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultSelected.InspectActual) + CSng(oInsSources(2).Results.ResultSelected.InspectActual)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultSelected.InspectActual & ")" & " + " & "(" & oInsSources(2).Results.ResultSelected.InspectActual & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Works on the result X positions rather than the selected actual; e.g. 120
                    ' and 100 give 20.
                    Case FInspectType.INSPECT_X1_MINUS_X2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos) - CSng(oInsSources(2).Results.ResultXPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos & ")" & " - " & "(" & oInsSources(2).Results.ResultXPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Product of the X positions; e.g. 4 and 2.5 give 10.
                    Case FInspectType.INSPECT_X1_MULT_X2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos) * CSng(oInsSources(2).Results.ResultXPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos & ")" & " * " & "(" & oInsSources(2).Results.ResultXPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Sum of the X positions; e.g. 30 and 12 give 42.
                    Case FInspectType.INSPECT_X1_PLUS_X2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos) + CSng(oInsSources(2).Results.ResultXPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos & ")" & " + " & "(" & oInsSources(2).Results.ResultXPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' The quotient is computed inside its own Try. An exception from conversion or
                    ' text building then fails only this inspection, with the message as
                    ' evaluation text, instead of raising the outer message box.
                    Case FInspectType.INSPECT_X1_DIV_X2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        Try

                            ' Single division by zero yields Infinity, or NaN when both positions
                            ' are 0, rather than throwing; e.g. 10 / 0 gives Infinity, which lies
                            ' above any finite InspectMax.
                            oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos) / CSng(oInsSources(2).Results.ResultXPos)
                            sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                            oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos & ")" & " / " & "(" & oInsSources(2).Results.ResultXPos & ")"

                            ' The range test here is written in negated form, so a NaN quotient
                            ' also takes the failing branch.
                            If Not (oActual >= InspectMin And oActual <= InspectMax) Then
                                'Tested Failed
                                InspectionResult = -1
                            Else
                                'Tested Good
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            ' Only the local is reset; sIns keeps whatever had been stored before
                            ' the exception, which is 0 if the store had not yet run.
                            oActual = 0
                            oInspectEval = ex.Message
                            InspectionResult = -1
                        End Try

                    ' Same pattern on Y positions; e.g. 40 and 65 give -25, which fails unless
                    ' InspectMin is -25 or lower.
                    Case FInspectType.INSPECT_Y1_MINUS_Y2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos) - CSng(oInsSources(2).Results.ResultYPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos & ")" & " - " & "(" & oInsSources(2).Results.ResultYPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Product of the Y positions; e.g. 3 and -2 give -6.
                    Case FInspectType.INSPECT_Y1_MULT_Y2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos) * CSng(oInsSources(2).Results.ResultYPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos & ")" & " * " & "(" & oInsSources(2).Results.ResultYPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Sum of the Y positions; e.g. 15 and 25 give 40.
                    Case FInspectType.INSPECT_Y1_PLUS_Y2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos) + CSng(oInsSources(2).Results.ResultYPos)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos & ")" & " + " & "(" & oInsSources(2).Results.ResultYPos & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Mirrors the X division case, including its own Try around the quotient.
                    Case FInspectType.INSPECT_Y1_DIV_Y2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        Try

                            oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos) / CSng(oInsSources(2).Results.ResultYPos)
                            sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                            oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos & ")" & " / " & "(" & oInsSources(2).Results.ResultYPos & ")"

                            If Not (oActual >= InspectMin And oActual <= InspectMax) Then
                                'Tested Failed
                                InspectionResult = -1
                            Else
                                'Tested Good
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            oActual = 0
                            oInspectEval = ex.Message
                            InspectionResult = -1
                        End Try
                    ' Angle division has no inner Try, so an exception here reaches the outer
                    ' Catch and its message box rather than the evaluation text.
                    Case FInspectType.INSPECT_ANG1_DIV_ANG2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        ' E.g. angles 90 and 45 give 2; a divisor angle of 0 gives Infinity, or
                        ' NaN when the other angle is 0 too.
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle) / CSng(oInsSources(2).Results.ResultAngle)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle & ")" & " / " & "(" & oInsSources(2).Results.ResultAngle & ")"


                        ' Written as "not within" so that NaN, which 0 / 0 gives, fails as well.
                        If Not (oActual >= InspectMin And oActual <= InspectMax) Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Plain subtraction of the two result angles with no wrapping; e.g. 350 and 10
                    ' give 340.
                    Case FInspectType.INSPECT_ANG1_MINUS_ANG2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle) - CSng(oInsSources(2).Results.ResultAngle)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle & ")" & " - " & "(" & oInsSources(2).Results.ResultAngle & ")"


                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Product of the result angles; e.g. 3 and 4 give 12.
                    Case FInspectType.INSPECT_ANG1_MULT_ANG2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle) * CSng(oInsSources(2).Results.ResultAngle)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle & ")" & " * " & "(" & oInsSources(2).Results.ResultAngle & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Sum of the result angles, again with no wrapping; e.g. 200 and 170 give 370.
                    Case FInspectType.INSPECT_ANG1_PLUS_ANG2
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try
                        oActual = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle) + CSng(oInsSources(2).Results.ResultAngle)
                        sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                        oInspectEval = "(" & oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultAngle & ")" & " + " & "(" & oInsSources(2).Results.ResultAngle & ")"

                        If oActual < InspectMin Or oActual > InspectMax Then
                            'Tested Failed
                            InspectionResult = -1
                        Else
                            'Tested Good
                            InspectionResult = 0
                        End If
                    ' Euclidean distance between the two result positions; e.g. (0,0) and (3,4)
                    ' give Sqrt(9 + 16) = 5, shown as Sqrt( (3-0)^2 + (4-0)^2 ).
                    Case FInspectType.INSPECT_XY_DISTANCE
                        If oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(2) Is Nothing Then InspectionResult = -1 : Exit Try
                        If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultCount = 0 Or oInsSources(2).Results.ResultCount = 0 Then InspectionResult = -1 : Exit Try

                        ' The four coordinates are converted before the inner Try, so a conversion
                        ' failure here reaches the outer Catch and its message box.
                        Dim aX1 As Single = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultXPos)
                        Dim aX2 As Single = CSng(oInsSources(2).Results.ResultXPos)
                        Dim aY1 As Single = CSng(oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultYPos)
                        Dim aY2 As Single = CSng(oInsSources(2).Results.ResultYPos)

                        Try
                            ' Math.Sqrt works in Double and CSng narrows the distance back to
                            ' Single; the sum of squares is never negative, so the order of
                            ' subtraction does not change the result.
                            oActual = CSng(Math.Sqrt(((aX2 - aX1) * (aX2 - aX1)) + ((aY2 - aY1) * (aY2 - aY1))))
                            sIns(Vs.InspectFrame.sInspect.oInsActual) = oActual
                            oInspectEval = "Sqrt( (" & aX2 & "-" & aX1 & ")^2 + (" & aY2 & "-" & aY1 & ")^2 )"


                            If oActual < InspectMin Or oActual > InspectMax Then
                                'Tested Failed
                                InspectionResult = -1
                            Else
                                'Tested Good
                                InspectionResult = 0
                            End If
                        Catch ex As Exception
                            oInspectEval = ex.Message
                            InspectionResult = -1
                            oActual = 0
                        End Try

                    ' Passes when no present source has passed: a source whose status is 0 clears
                    ' PassTest, and a missing source is skipped, so with both sources missing this
                    ' passes. FailTest stays True, so the outcome rests on PassTest alone; e.g.
                    ' statuses -1 and -1 pass, while 0 and -1 fail.
                    Case FInspectType.INSPECTIONS_FAIL
                        Dim PassTest As Boolean = True
                        Dim FailTest As Boolean = True

                        ' The nested single-line If reads the status only after the null test, so
                        ' a missing source never throws here.
                        If Not oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultInspectStatus = 0 Then PassTest = False
                        If Not oInsSources(2) Is Nothing Then If oInsSources(2).Results.ResultInspectStatus = 0 Then PassTest = False


                        If PassTest And FailTest Then
                            InspectionResult = 0
                            ' The text describes the sources, not this tool's own verdict: it says
                            ' the sources failed when this inspection passes.
                            oInspectEval = "Source Inspections Failed"
                        Else
                            InspectionResult = -1
                            oInspectEval = "Source Inspections Passed"
                        End If
                    ' Counterpart of INSPECTIONS_FAIL: any present source with status -1 clears
                    ' PassTest. Only -1 counts as failed here, so any other status value lets a
                    ' source through, and missing sources are again skipped.
                    Case FInspectType.INSPECTIONS_PASS
                        Dim PassTest As Boolean = True
                        Dim FailTest As Boolean = True

                        If Not oInsSources(Vs.InspectFrame.oString.InspectName) Is Nothing Then If oInsSources(Vs.InspectFrame.oString.InspectName).Results.ResultInspectStatus = -1 Then PassTest = False
                        If Not oInsSources(2) Is Nothing Then If oInsSources(2).Results.ResultInspectStatus = -1 Then PassTest = False

                        If PassTest And FailTest Then
                            InspectionResult = 0
                            oInspectEval = "Source Inspections Passed"
                        Else
                            InspectionResult = -1
                            oInspectEval = "Source Inspections Failed"
                        End If

                    ' Passes unconditionally; the local is set to 0, and sIns already holds the 0
                    ' written at the start.
                    Case FInspectType.NONE
                        InspectionResult = 0
                        oActual = 0
                        oInspectEval = "No Inspection Selected"
                End Select
            Catch ex As Exception
                ' Any other exception shows a modal error box and fails the inspection; the call
                ' does not return until the box is dismissed.
                MessageBox.Show(ex.Message, "Inspection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                InspectionResult = -1
            End Try
            ' Runs after every path, including Exit Try and the outer Catch, so iIns at oInsStt
            ' always matches the verdict handed back.
            iIns(Vs.InspectFrame.iInspect.oInsStt) = InspectionResult

        End Sub
    End Class
    <Serializable()> Partial Public Class InspectRegion
        Implements ObmeRelInterface.IVisionTool
#Region "BASIC PROPERTIEES"
        ''' <summary>
        ''' The drawing surface and run state are excluded from serialization, so after
        ''' deserialization they read Nothing, 0 and False until set again.
        ''' </summary>
        <NonSerialized()> Private eGraphic As Graphics
        <NonSerialized()> Private oLastResult As Integer
        <NonSerialized()> Private oIsComplete As Boolean
#End Region

        ''' <summary>
        ''' The processing objects are also excluded, so they must be created again before use on a
        ''' deserialized region.
        ''' </summary>
        <NonSerialized()> Private SelfInspect As ObmeRel.SelfInspectRegion
        <NonSerialized()> Private vsCamImageB As ObmeRel.CamImage

        <NonSerialized()> Private blobFinder As ObmeRel.Connectivity
        ''' <summary>
        ''' Unlike the fields around it, oSourceTool is not marked NonSerialized, so the tool it
        ''' refers to is part of the region's serialized state and its type must be serializable as
        ''' well.
        ''' </summary>
        Public oSourceTool As ObmeRelInterface.IVisionTool

        <NonSerialized()> Private oButtonNames() As String
        <NonSerialized()> Private oButtonEnabled() As Boolean

        ''' <summary>
        ''' Builds a fresh list on each read: oSourceTool first when set, then each non-null entry
        ''' of oInsSources in index order. A tool referenced in both places therefore appears twice,
        ''' and changing the list does not change the fields.
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property RelateiveToolList() As ArrayList Implements ObmeRelInterface.IVisionTool.RelateiveToolList
            Get
                Dim AllTools As New ArrayList
                If Not oSourceTool Is Nothing Then AllTools.Add(oSourceTool)
                ' Expects oInsSources to be allocated; Nothing entries are skipped rather than
                ' added.
                For X As Integer = 0 To oInsSources.Length - 1
                    If Not oInsSources(X) Is Nothing Then AllTools.Add(oInsSources(X))
                Next
                Return AllTools
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes oResult with no check or conversion; an assigned Nothing is stored as
        ''' it is.
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        Public Property Results() As ResultObject Implements ObmeRelInterface.IVisionTool.Results
            Get
                Return oResult
            End Get
            Set(ByVal Value As ResultObject)
                oResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Always reports no shape; the setter discards whatever is assigned.
        ''' </summary>
        <Description("Tool Shape"), _
        ComponentModel.Browsable(False)> _
        Property toolShape() As ObmeRelInterface.Shape Implements ObmeRelInterface.IVisionTool.toolShape
            Get
                Return ObmeRelInterface.Shape.None
            End Get
            Set(ByVal Value As ObmeRelInterface.Shape)

            End Set
        End Property
        ''' <summary>
        ''' Backed by oIsComplete, which is not serialized, so a deserialized region reads False
        ''' until this is set.
        ''' </summary>
        <Description("Vision tool has been executed"), ComponentModel.DefaultValue(0), ComponentModel.Category("Status"), ComponentModel.Browsable(False)> _
           Property isComplete() As Boolean Implements ObmeRelInterface.IVisionTool.isComplete
            Get
                Return oIsComplete
            End Get
            Set(ByVal Value As Boolean)
                oIsComplete = Value
            End Set
        End Property


        ''' <summary>
        ''' This and the other four handle properties all return Nothing, so the region supplies no
        ''' handle objects.
        ''' </summary>
        <ComponentModel.Browsable(False)> _
        ReadOnly Property HandleTop() As GHandle Implements ObmeRelInterface.IVisionTool.HandleTop
            Get
                Return Nothing
            End Get
        End Property
        <ComponentModel.Browsable(False)> _
        ReadOnly Property HandleBottom() As GHandle Implements ObmeRelInterface.IVisionTool.HandleBottom
            Get
                Return Nothing
            End Get
        End Property
        <ComponentModel.Browsable(False)> _
        ReadOnly Property HandleLeft() As GHandle Implements ObmeRelInterface.IVisionTool.HandleLeft
            Get
                Return Nothing
            End Get
        End Property
        <ComponentModel.Browsable(False)> _
        ReadOnly Property HandleRight() As GHandle Implements ObmeRelInterface.IVisionTool.HandleRight
            Get
                Return Nothing
            End Get
        End Property
        <ComponentModel.Browsable(False)> _
        ReadOnly Property HandleAngle() As GHandleRotate Implements ObmeRelInterface.IVisionTool.HandleAngle
            Get
                Return Nothing

            End Get
        End Property


        ''' <summary>
        ''' Stored in oStr(0), the slot that the ToolName member of oString indexes; the setter
        ''' applies no validation.
        ''' </summary>
        <ComponentModel.DefaultValue(0), ComponentModel.Category("1. Identity"), Description("Tool Name")> _
        Property Name() As String Implements ObmeRelInterface.IVisionTool.Name
            Get
                Return oStr(0)
            End Get
            Set(ByVal Value As String)
                oStr(0) = Value
            End Set
        End Property
        ''' <summary>
        ''' Fixed identity: the region always reports VsInsRegion, whatever its settings.
        ''' </summary>
        <Description("Vision Tool Type"), ComponentModel.Category("1. Identity"), ComponentModel.DefaultValue(0)> _
            Public ReadOnly Property Type() As ObmeRelInterface.ToolType Implements ObmeRelInterface.IVisionTool.Type
            Get
                Return ObmeRelInterface.ToolType.VsInsRegion
            End Get
        End Property

        ''' <summary>
        ''' The width follows vsFrameWidth; assignments are discarded, so it changes only through
        ''' that field.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Width of Tool")> _
        Property width() As Single Implements ObmeRelInterface.IVisionTool.width
            Get
                Return vsFrameWidth
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' The height follows vsFrameHeight; assignments are discarded here as well.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Height of Tool")> _
            Property height() As Single Implements ObmeRelInterface.IVisionTool.height
            Get
                Return vsFrameHeight
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' Always 0 through a local; the setter ignores its value.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("X Position")> _
        Property xPos() As Single Implements ObmeRelInterface.IVisionTool.xPos
            Get
                Dim Offset As Single = 0
                Return Offset
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' Always 0 through a local; the setter ignores its value.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Y Position")> _
           Property yPos() As Single Implements ObmeRelInterface.IVisionTool.yPos
            Get
                Dim Offset As Single = 0
                Return Offset
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' The angle is fixed at 0 and cannot be assigned.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Angle")> _
        Property angle() As Single Implements ObmeRelInterface.IVisionTool.angle
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property


        ''' <summary>
        ''' Relative Y is fixed at 0; assignments are dropped.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Relative Y Position")> _
            Property relYpos() As Single Implements ObmeRelInterface.IVisionTool.relYpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' Relative X is fixed at 0; assignments are dropped.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Relative X Position")> _
         Property relXpos() As Single Implements ObmeRelInterface.IVisionTool.relXpos
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property
        ''' <summary>
        ''' Relative angle is fixed at 0; assignments are dropped.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(0), ComponentModel.Category("2. Placement / Size"), Description("Relative Angle")> _
         Property relAngle() As Single Implements ObmeRelInterface.IVisionTool.relAngle
            Get
                Return 0
            End Get
            Set(ByVal Value As Single)
            End Set
        End Property


        ''' <summary>
        ''' Always False; the setter ignores its value, so automatic setting cannot be turned on for
        ''' this region.
        ''' </summary>
        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(False), ComponentModel.Category("3. Operation"), Description("Automatically Set tool properties.")> _
        Property AutoSetTool() As Boolean Implements ObmeRelInterface.IVisionTool.AutoSetTool
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property
    End Class
End Class
