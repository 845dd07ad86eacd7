' Shows the current tool, vsCurrentTool, in a property grid with up to five action buttons, each
' on its own panel, and reports edits to listeners. GPLUpdateControl rebuilds the view from the
' tool. Each button click passes its index to SetToolButton, calls GPLUpdateControl again, and
' raises VsValueChanged only when the tool returns 1. Grid edits raise vsValueNameChanged when the
' combo box name no longer matches the tool, then raise VsValueChanged, so the combo box text
' holds the name seen at the last refresh.
Option Strict On

Imports System.Windows.Forms

Imports PVCOMM.COMPort
Public Class PropertyControl

    ''' <summary>
    ''' Rebuilds the buttons, panels, grid and name box from vsCurrentTool; call it whenever the
    ''' tool or its button state may have changed.
    ''' </summary>
    Sub GPLUpdateControl()

        If Not vsCurrentTool Is Nothing Then

            Dim sLabels As String() = Nothing
            Dim bEnabled() As Boolean = Nothing
            Dim bColor() As System.Drawing.Color = Nothing
            Dim bFont() As System.Drawing.Color = Nothing
            ' The tool fills the four arrays, which are read by index; bEnabled needs an entry for
            ' each label up to the fifth, while the colour arrays may be Nothing or shorter.
            vsCurrentTool.GetToolButtons(sLabels, bEnabled, bColor, bFont)
            ' A tool with no buttons shows none, and still goes into the grid and name box.
            If sLabels Is Nothing Then sLabels = New String() {}

            ' Each BringToFront moves its control to the top of the z-order, so after this run
            ' PropertyGrid1 is frontmost and pnl1 sits furthest back.
            Me.SuspendLayout()
            pnl1.BringToFront()
            pnl2.BringToFront()
            pnl3.BringToFront()
            pnl4.BringToFront()
            pnl5.BringToFront()
            PropertyGrid1.BringToFront()
            Me.ResumeLayout(False)


            Dim lCount As Integer
            ' Only indexes 0 to 4 have a button, so labels past the fifth are skipped. A Nothing
            ' colour array leaves BackColor as it was, while a colour array too short for the
            ' index resets it to SystemColors.Control; a too-short font array leaves ForeColor
            ' unchanged.
            For lCount = sLabels.Length - 1 To 0 Step -1
                Select Case lCount
                    Case 0
                        btn1.Text = sLabels(0)
                        btn1.Enabled = bEnabled(0)
                        If Not bColor Is Nothing Then
                            If bColor.Length >= 1 Then btn1.BackColor = bColor(0) Else btn1.BackColor = SystemColors.Control
                        End If
                        If Not bFont Is Nothing Then
                            If bFont.Length >= 1 Then btn1.ForeColor = bFont(0)
                        End If

                        pnl1.Visible = True
                    Case 1
                        btn2.Text = sLabels(1)
                        btn2.Enabled = bEnabled(1)
                        If Not bColor Is Nothing Then
                            If bColor.Length >= 2 Then btn2.BackColor = bColor(1) Else btn2.BackColor = SystemColors.Control
                        End If
                        If Not bFont Is Nothing Then
                            If bFont.Length >= 2 Then btn2.ForeColor = bFont(1)
                        End If
                        pnl2.Visible = True
                    Case 2
                        btn3.Text = sLabels(2)
                        btn3.Enabled = bEnabled(2)
                        If Not bColor Is Nothing Then
                            If bColor.Length >= 3 Then btn3.BackColor = bColor(2) Else btn3.BackColor = SystemColors.Control
                        End If
                        If Not bFont Is Nothing Then
                            If bFont.Length >= 3 Then btn3.ForeColor = bFont(2)
                        End If

                        pnl3.Visible = True
                    Case 3
                        btn4.Text = sLabels(3)
                        btn4.Enabled = bEnabled(3)
                        If Not bColor Is Nothing Then
                            If bColor.Length >= 4 Then btn4.BackColor = bColor(3) Else btn4.BackColor = SystemColors.Control
                        End If
                        If Not bFont Is Nothing Then
                            If bFont.Length >= 4 Then btn4.ForeColor = bFont(3)
                        End If
                        pnl4.Visible = True
                    Case 4
                        btn5.Text = sLabels(4)
                        btn5.Enabled = bEnabled(4)
                        If Not bColor Is Nothing Then
                            If bColor.Length >= 5 Then btn5.BackColor = bColor(4) Else btn5.BackColor = SystemColors.Control
                        End If
                        If Not bFont Is Nothing Then
                            If bFont.Length >= 5 Then btn5.ForeColor = bFont(4)
                        End If
                        pnl5.Visible = True
                End Select
            Next

            ' Hides the unused panels from the fifth down to index sLabels.Length; with 3 labels
            ' lCount runs 4 then 3 and hides pnl5 and pnl4, with 0 labels all five go, and with 5
            ' or more the loop starts below its end and does nothing.
            For lCount = 4 To sLabels.Length Step -1
                Select Case lCount
                    Case 0
                        pnl1.Visible = False
                    Case 1
                        pnl2.Visible = False
                    Case 2
                        pnl3.Visible = False
                    Case 3
                        pnl4.Visible = False
                    Case 4
                        pnl5.Visible = False
                End Select
            Next
        Else
            pnl1.Visible = False
            pnl2.Visible = False
            pnl3.Visible = False
            pnl4.Visible = False
            pnl5.Visible = False
        End If

        If Not vsCurrentTool Is Nothing Then
            PropertyGrid1.Enabled = True
            PropertyGrid1.SelectedObject = vsCurrentTool
            ' The box holds only the current name, and its Text is the baseline that
            ' PropertyGrid1_PropertyValueChanged compares against to detect a rename.
            cbObject.Items.Clear()
            cbObject.Items.Add(vsCurrentTool.Name)
            cbObject.Text = vsCurrentTool.Name
        Else
            PropertyGrid1.SelectedObject = Nothing
            PropertyGrid1.Enabled = False
            cbObject.Items.Clear()
            cbObject.Text = ""


        End If




    End Sub


    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised after a grid edit with the grid's arguments, or after a button click the tool reports
    ''' as a change with e set to Nothing, so handlers must allow a Nothing e.
    ''' </summary>
    Public Event VsValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
    ''' <summary>
    ''' Carries the name from the box as oldName and the tool's current Name as newName.
    ''' </summary>
    Public Event vsValueNameChanged(ByVal oldName As String, ByVal newName As String)

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged

        Try
            If vsCurrentTool IsNot Nothing Then
                ' cbObject.Text is not updated here, so it keeps the old name until
                ' GPLUpdateControl runs again.
                If vsCurrentTool.Name <> cbObject.Text Then
                    RaiseEvent vsValueNameChanged(cbObject.Text, vsCurrentTool.Name)
                End If
            End If


            RaiseEvent VsValueChanged(s, e)
        Catch ex As Exception
            ' RaiseEvent runs handlers synchronously, so exceptions thrown by listeners of either
            ' event land here and are shown instead of escaping the grid's event.
            MessageBox.Show(ex.Message, "Property Grid Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' All five buttons use this pattern: the tool gets the parent form and the button index, the
    ''' view is rebuilt so new labels and states show, and only a return value of 1 counts as a
    ''' change.
    ''' </summary>
    Private Sub btn1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.Click
        If vsCurrentTool Is Nothing Then Exit Sub
        Dim iChanged As Integer = vsCurrentTool.SetToolButton(ParentForm, 0)
        GPLUpdateControl()

        ' The event fires after the refresh, so listeners already see the updated buttons.
        If iChanged = 1 Then RaiseEvent VsValueChanged(sender, Nothing)

    End Sub

    Private Sub btn2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn2.Click
        If vsCurrentTool Is Nothing Then Exit Sub
        Dim iChanged As Integer = vsCurrentTool.SetToolButton(ParentForm, 1)
        GPLUpdateControl()

        If iChanged = 1 Then RaiseEvent VsValueChanged(sender, Nothing)
    End Sub

    Private Sub btn3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn3.Click
        If vsCurrentTool Is Nothing Then Exit Sub
        Dim iChanged As Integer = vsCurrentTool.SetToolButton(ParentForm, 2)
        GPLUpdateControl()

        If iChanged = 1 Then RaiseEvent VsValueChanged(sender, Nothing)
    End Sub
    Private Sub btn4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn4.Click
        If vsCurrentTool Is Nothing Then Exit Sub
        Dim iChanged As Integer = vsCurrentTool.SetToolButton(ParentForm, 3)
        GPLUpdateControl()

        If iChanged = 1 Then RaiseEvent VsValueChanged(sender, Nothing)
    End Sub
    Private Sub btn5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn5.Click
        If vsCurrentTool Is Nothing Then Exit Sub
        Dim iChanged As Integer = vsCurrentTool.SetToolButton(ParentForm, 4)
        GPLUpdateControl()

        If iChanged = 1 Then RaiseEvent VsValueChanged(sender, Nothing)
    End Sub
End Class
