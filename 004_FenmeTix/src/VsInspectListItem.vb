''' <summary>
''' A user control that edits one slot of an inspection list: it links the slot to a source vision
''' tool, picks which result of that tool to check, holds min and max limits, an enable flag and a
''' fail-on-warning mode, and shows the current result value with a colour. VsInitControl must run
''' first to supply the tool and the slot index, and most handlers do nothing until the tool is set.
''' VsUpdate copies the tool's per-slot arrays into the controls, then calls UpdateType, which
''' rebuilds the type list and calls UpdateVAlue, so every refresh also redraws the value. Edits in
''' the controls are written straight back into the tool's arrays at tIdx, and the warning flag is
''' stored at tIdx + 12 of ilResultEnable.
''' </summary>
Public Class VsInspectListItem
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Slot index into the tool's per-slot arrays (oInsSources, ilResultEnable, ilResultIndex,
    ''' ilResultMin, ilResultMax); this row's warning flag lives at tIdx + 12.
    ''' </summary>
    Private tIdx As Integer = 0
    Private iTool As Vs.InspectList
    ''' <summary>
    ''' True only while VsInitControl loads the controls, so chkEnabled_CheckedChanged ignores the
    ''' Checked change that VsUpdate makes during loading.
    ''' </summary>
    Private noUpdate As Boolean = False
    ''' <summary>
    ''' Parallel arrays: rListNames(i) is the display text for result code rListIdx(i). Fixed
    ''' entries use codes -1 to -6, and source entries follow with the codes the source returns.
    ''' </summary>
    Private rListNames() As String
    Private rListIdx() As Integer

    Public Sub VsInitControl(ByVal idx As Integer, ByVal vsTool As Vs.InspectList)
        noUpdate = True
        iTool = vsTool
        tIdx = idx
        VsUpdate()
        noUpdate = False
    End Sub

    Public Sub VsBuildTypeList()
        ' Six fixed entries at indices 0 to 5, rebuilt on every call, so any source entries from
        ' an earlier call are dropped.
        ReDim rListNames(5)
        ReDim rListIdx(5)
        rListNames(0) = "NONE"
        rListIdx(0) = -1
        rListNames(1) = "ResultInspectPassed"
        rListIdx(1) = -2
        rListNames(2) = "ResultInspectFailed"
        rListIdx(2) = -3
        rListNames(3) = "ResultXPos"
        rListIdx(3) = -4
        rListNames(4) = "ResultYPos"
        rListIdx(4) = -5
        rListNames(5) = "ResultAngle"
        rListIdx(5) = -6
        Dim temp() As String = Nothing
        Dim tempC() As Integer = Nothing
        If Not iTool Is Nothing Then
            If Not iTool.oInsSources(tIdx) Is Nothing Then
                ' GetResultList fills temp and tempC ByRef; with no source they stay Nothing and
                ' only the fixed entries remain.
                iTool.oInsSources(tIdx).GetResultList(temp, tempC)
            End If
            If Not temp Is Nothing Then
                ' Example: startpos is 6, and three source results grow both arrays to nine
                ' entries, filling indices 6, 7 and 8. The loop reads tempC(i) for each i of temp,
                ' so the source must return both arrays with equal length.
                Dim startpos As Integer = rListNames.Length
                ReDim Preserve rListNames(startpos + temp.Length - 1)
                ReDim Preserve rListIdx(startpos + tempC.Length - 1)
                Dim i As Integer
                For i = 0 To temp.Length - 1
                    rListNames(startpos + i) = temp(i)
                    rListIdx(startpos + i) = tempC(i)
                Next
            End If
        End If

    End Sub

    Public Sub VsUpdate()

        ' Edit controls are enabled only when a source is linked and the slot is enabled. With no
        ' tool, their enabled state is left as it is.
        If Not iTool Is Nothing Then
            If Not iTool.oInsSources(tIdx) Is Nothing AndAlso iTool.ilResultEnable(tIdx) Then
                txtMinValue.Enabled = True
                txtMaxValue.Enabled = True
                lblValue.Enabled = True
                cbInspectType.Enabled = True
                cbFailOnWarning.Enabled = True
            Else
                txtMinValue.Enabled = False
                txtMaxValue.Enabled = False
                lblValue.Enabled = False
                cbInspectType.Enabled = False
                cbFailOnWarning.Enabled = False
            End If
        End If

        If Not iTool Is Nothing AndAlso Not iTool.oInsSources(tIdx) Is Nothing Then
            cbToolName.Text = vsGlobal.vsGetPropertyName(iTool.oInsSources(tIdx))
            chkEnabled.Checked = iTool.ilResultEnable(tIdx)
            Select Case iTool.ilResultIndex(tIdx)
                ' Codes -2 and -3 are the passed and failed results, which take no limits, so the
                ' boxes are cleared and disabled even when the slot is enabled. Clearing raises
                ' TextChanged, whose conversion of "" fails silently, so the stored limits are
                ' kept.
                Case -3, -2
                    txtMinValue.Text = ""
                    txtMaxValue.Text = ""
                    txtMinValue.Enabled = False
                    txtMaxValue.Enabled = False
                Case Else
                    ' Assigning Text raises the TextChanged handlers, which parse the value back
                    ' into the same array entry.
                    txtMinValue.Text = iTool.ilResultMin(tIdx)
                    txtMaxValue.Text = iTool.ilResultMax(tIdx)
            End Select

            ' SelectedIndex 1 means fail and 0 means ignore, matching
            ' cbFailOnWarning_SelectedIndexChanged.
            If iTool.ilResultEnable(tIdx + 12) Then
                cbFailOnWarning.SelectedIndex = 1
            Else
                cbFailOnWarning.SelectedIndex = 0
            End If

        Else
            cbToolName.Text = "NONE"
            cbFailOnWarning.Text = ""
            txtMinValue.Text = ""
            txtMaxValue.Text = ""
            cbInspectType.Text = ""
            lblValue.Text = ""
            chkEnabled.Checked = False
        End If

        UpdateType()
    End Sub

    ''' <summary>
    ''' Builds the tool-name choices: "NONE" plus one "Name (type description)" entry for each tool
    ''' in vsToolList whose ResultType is not NONE. The array grows by one element per match.
    ''' </summary>
    Function GetToolNames() As String()
        Dim TN(0) As String
        TN(0) = "NONE"
        Dim cnt As Integer = 1
        Dim Tool As ObmeRelInterface.IVisionTool
        For Each Tool In vsToolList
            If Not Tool Is Nothing Then
                If Tool.ResultType <> ObmeRelInterface.VsResultType.NONE Then
                    ReDim Preserve TN(cnt)
                    TN(cnt) = Tool.Name & " (" & VsToolTypeDescription(Tool.Type) & ")"
                    cnt = cnt + 1
                End If
            End If
        Next

        ' Sorting happens after "NONE" is added, so its position depends on the other names.
        Array.Sort(TN)
        Return TN

    End Function



    Private Sub cbToolName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbToolName.SelectedIndexChanged
        System.Console.WriteLine(cbToolName.Text)
        ' The slot is cleared first, so if no tool matches the chosen text (for example "NONE"),
        ' it stays without a source.
        iTool.oInsSources(tIdx) = Nothing
        vsSelectedRelChanged = True

        For Each Tool As ObmeRelInterface.IVisionTool In vsToolList
            ' Matching is by exact text, so a chosen item links only if it equals what
            ' vsGetPropertyName returns for a tool.
            If vsGetPropertyName(Tool) = cbToolName.Text Then
                ' If linking would form a circular link back to this tool (checked by its name and
                ' type), the error is shown and the slot stays empty.
                If vsCheckCircularLink(Tool, iTool.Name, iTool.Type) Then
                    MessageBox.Show("A circular link has been detected.", "Circular Link Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    iTool.oInsSources(tIdx) = Tool
                    iTool.Doit(ObmeRelInterface.OperationMode.VsEditMode, ObmeRelInterface.ReturnMode.VsReturnOne, False)
                End If
                Exit For
            End If
        Next

        ' The enable flag follows whether a source was linked. Setting chkEnabled.Checked raises
        ' chkEnabled_CheckedChanged, which writes the same value and calls VsUpdate as well.
        If iTool.oInsSources(tIdx) Is Nothing Then
            iTool.ilResultEnable(tIdx) = False
            chkEnabled.Checked = False
        Else
            iTool.ilResultEnable(tIdx) = True
            chkEnabled.Checked = True
        End If

        VsUpdate()
    End Sub

    Private Sub cbToolName_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbToolName.DropDown
        Dim Tool As String
        Dim temp As String() = GetToolNames()
        ' Items are refilled on every open, so the list reflects the current vsToolList.
        cbToolName.Items.Clear()
        For Each Tool In temp
            cbToolName.Items.Add(Tool)
        Next
    End Sub


    Private Sub txtMinValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinValue.TextChanged
        If Not iTool Is Nothing Then
            Try
                ' Runs on every keystroke. Text that does not convert to Single, such as "" or a
                ' lone "-", throws and is swallowed, leaving the last valid limit in place.
                iTool.ilResultMin(tIdx) = CType(txtMinValue.Text, Single)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub txtMaxValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxValue.TextChanged
        If Not iTool Is Nothing Then
            Try
                iTool.ilResultMax(tIdx) = CType(txtMaxValue.Text, Single)
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub chkEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnabled.CheckedChanged
        If noUpdate = True Then Exit Sub
        If Not iTool Is Nothing Then
            iTool.ilResultEnable(tIdx) = chkEnabled.Checked
            VsUpdate()
        End If
    End Sub

    Private Sub cbInspectType_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbInspectType.DropDown
        ' The list is rebuilt on each open, and items are added in rListNames order, which
        ' cbInspectType_SelectedValueChanged relies on.
        VsBuildTypeList()

        If Not iTool Is Nothing Then

            cbInspectType.Items.Clear()

            For Each Str As String In rListNames
                cbInspectType.Items.Add(Str)
            Next

        End If

    End Sub

    Private Sub UpdateType()
        Dim i As Integer

        VsBuildTypeList()

        ' VsBuildTypeList always allocates rListIdx, so the "N/A" branch is reached only when
        ' iTool is Nothing. A stored code missing from the list shows "Unknown".
        If Not iTool Is Nothing AndAlso Not rListIdx Is Nothing Then
            Dim foundIDX As Boolean = False
            For i = 0 To rListIdx.Length - 1
                If rListIdx(i) = iTool.ilResultIndex(tIdx) Then
                    cbInspectType.Text = rListNames(i)
                    foundIDX = True
                    Exit For
                End If
            Next
            If Not foundIDX Then
                cbInspectType.Text = "Unknown"
                lblValue.Text = ""
            End If
        Else
            cbInspectType.Text = "N/A"
            lblValue.Text = ""
        End If

        UpdateVAlue()
    End Sub


    Private Sub UpdateVAlue()
        Dim i As Integer
        Dim Index As Vs.InspectList.iResultType
        Try
            If Not iTool Is Nothing AndAlso Not rListIdx Is Nothing Then
                Dim foundIDX As Boolean = False
                For i = 0 To rListIdx.Length - 1
                    If rListIdx(i) = iTool.ilResultIndex(tIdx) Then
                        Try
                            Index = rListIdx(i)
                            Select Case Index
                                Case Vs.InspectList.iResultType.NONE
                                    lblValue.Text = ""
                                Case Vs.InspectList.iResultType.Inspect_Failed, Vs.InspectList.iResultType.Inspect_Passed
                                    ' An InspectStatus of -1 shows "Failed" and any other value
                                    ' shows "Passed", whichever of the two result types is chosen.
                                    If iTool.oInsSources(tIdx).Results.ResultSelected.InspectStatus = -1 Then
                                        lblValue.Text = "Failed"
                                    Else
                                        lblValue.Text = "Passed"
                                    End If
                                Case Vs.InspectList.iResultType.Result_X_Pos
                                    lblValue.Text = Format(iTool.oInsSources(tIdx).Results.ResultSelected.Xpos, "0.0000")
                                Case Vs.InspectList.iResultType.Result_Y_Pos
                                    lblValue.Text = Format(iTool.oInsSources(tIdx).Results.ResultSelected.Ypos, "0.0000")
                                Case Vs.InspectList.iResultType.Result_Angle
                                    lblValue.Text = Format(iTool.oInsSources(tIdx).Results.ResultSelected.Theta, "0.0000")
                                Case Else
                                    ' Non-negative codes are source result codes, used directly as
                                    ' the index into sData.
                                    If Index >= 0 Then
                                        lblValue.Text = CStr(iTool.oInsSources(tIdx).Results.ResultSelected.sData(rListIdx(i)))
                                    End If
                            End Select
                        Catch ex As Exception
                            ' Any failure reading the result, such as a missing source, Results or
                            ' an out-of-range sData index, shows "No Results" instead.
                            lblValue.Text = "No Results"
                        End Try
                        Exit For
                    End If
                Next
                ' The colour is reset, then set from iTool's own selected result at sData(tIdx): 0
                ' gives red, -1 light green and 1 light yellow. Any other value keeps the control
                ' colour.
                lblValue.BackColor = SystemColors.Control
                If Not iTool.oInsSources(tIdx) Is Nothing Then
                    Select Case iTool.Results.ResultSelected.sData(tIdx)
                        Case 0
                            lblValue.BackColor = Color.Red
                        Case -1
                            lblValue.BackColor = Color.LightGreen
                        Case 1
                            lblValue.BackColor = Color.LightYellow
                    End Select
                End If

            Else
                lblValue.BackColor = SystemColors.Control
                lblValue.Text = ""
            End If
        Catch ex As Exception
            ' The outer handler clears the label if the colour lookup or anything else outside the
            ' inner Try fails.
            lblValue.BackColor = SystemColors.Control
            lblValue.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Returns the linked source's result names and codes through the ByRef arrays. With no tool or
    ''' source, the arrays are left as passed in.
    ''' </summary>
    Private Sub GetResultList(ByRef resNames() As String, ByRef resIndex() As Integer)
        If Not iTool Is Nothing Then
            If Not iTool.oInsSources(tIdx) Is Nothing Then
                iTool.oInsSources(tIdx).GetResultList(resNames, resIndex)
            End If
        End If
    End Sub

    Private Sub cbInspectType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbInspectType.SelectedValueChanged
        If Not iTool Is Nothing Then
            If Not iTool.oInsSources(tIdx) Is Nothing AndAlso cbInspectType.SelectedIndex >= 0 Then
                ' SelectedIndex is used as a position in rListIdx, so the items must keep the
                ' order of rListNames, as cbInspectType_DropDown adds them. Typed text selects
                ' no item and changes nothing.
                iTool.ilResultIndex(tIdx) = rListIdx(cbInspectType.SelectedIndex)
            End If
        End If
        ' Refreshes even when nothing was stored, so the limit boxes and value follow the current
        ' code.
        VsUpdate()
    End Sub




    Private Sub cbFailOnWarning_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFailOnWarning.SelectedIndexChanged
        If Not iTool Is Nothing Then
            Try
                ' SelectedIndex -1 (no item selected) falls into Case Else and sets the flag, the
                ' same as choosing fail.
                Select Case cbFailOnWarning.SelectedIndex
                    Case 0 'IGNORE
                        iTool.ilResultEnable(tIdx + 12) = False
                    Case Else ' FAIL
                        iTool.ilResultEnable(tIdx + 12) = True
                End Select
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
