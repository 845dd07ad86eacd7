''' <summary>
''' Wizard dialog that pages through template steps and raises VsSelectTool with each step's tool.
''' </summary>
Public Class dlgAppWizard

    Public WizardTitle As String = ""
    Public StepTitle() As String
    Public StepDescription() As String
    Public StepToolName() As String
    Public StepType() As Integer
    Public TemplateDescription As String
    ''' <summary>
    ''' -1 means the introduction page shown before step one.
    ''' </summary>
    Public StepCurrent As Integer = -1
    Public StepMax As Integer = -1
    Public CurrentType As Integer = 0 ''to hold current tool type when changing steps
    Public vsPrefix As String


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        WizardTitle = ""

    End Sub


    Public Sub VsTemplateInfo(ByVal tTitle As String, ByVal tDesc As String, ByVal tSteps As String, ByVal tPrefix As String)
        ' Reset first so a failed parse leaves both at -1.
        Me.StepCurrent = -1
        Me.StepMax = -1
        Me.vsPrefix = tPrefix
        Me.ParseTemplateData(tTitle, tDesc, tSteps)
        Me.updateStep()

    End Sub

    Public Sub vsSetImageList(ByVal ImageList As ImageList)
        Me.btnSelect.ImageList = ImageList
        Me.btnSelect.ImageIndex = 0
    End Sub

    Private Sub ParseTemplateData(ByVal Title As String, ByVal Description As String, ByVal StepData As String)
        ''Pick apart information for title bar and steps format
        Me.TemplateDescription = Description
        Me.WizardTitle = Title
        ' Steps are separated by "~" and each step holds "title|type|tool name|description"; type
        ' must parse as an integer.
        Dim Steps() As String = StepData.Split(New Char() {"~"c})
        Dim ctr As Integer
        Dim vsPart As String
        Dim vsRow() As String
        ctr = Steps.Length - 1
        ReDim Me.StepTitle(ctr)
        ReDim Me.StepType(ctr)
        ReDim Me.StepToolName(ctr)
        ReDim Me.StepDescription(ctr)
        Me.StepMax = ctr
        Try
            ctr = 0
            For Each vsPart In Steps
                ' A row with fewer than four fields or a non-numeric type throws here, which the
                ' Catch turns into StepMax -1 so the wizard shows its format error page.
                vsRow = vsPart.Split(New Char() {"|"c})
                Me.StepTitle(ctr) = vsRow(0).Trim
                Me.StepType(ctr) = CInt(vsRow(1).Trim)
                Me.StepToolName(ctr) = vsRow(2).Trim
                Me.StepDescription(ctr) = vsRow(3).Trim
                ctr = ctr + 1
            Next
        Catch ex As Exception
            ''If there is any problem parsing the data prevent users from attempting this process
            Me.StepMax = -1
            Me.StepCurrent = -1
        End Try
    End Sub

    Private Sub updateStep()
        '' The main purpose of the wizard is to keep track of which tool to use next
        '' Then update the display of this information and keep track of the selected setup
        '' so it can be configured to use it.

        Dim vsCurrentProgress As Single
        Dim vsPrefixCheck As String

        ' vsPrefix must be set before this runs; VsTemplateInfo sets it before calling here.
        If vsPrefix.Length > 0 Then
            vsPrefixCheck = vsPrefix.ToLower & "_"
        Else
            vsPrefixCheck = ""
        End If
        If Me.StepMax < 0 Then
            Me.lblTitle.Text = "Wizard Data Format Error"
            Me.txtDescription.Text = "The data used for stepping through this application template is not available."
            Me.lblStepOf.Text = "----"
            Me.btnSelect.Text = "----"
            Me.btnSelect.Enabled = False
            Exit Sub
        End If
        If Me.StepCurrent < 0 Then
            ''Just Starting
            If Me.WizardTitle.Length = 0 Then
                Me.lblTitle.Text = "Welcome to the Application Builder Wizard."
            Else
                Me.lblTitle.Text = Me.WizardTitle
            End If
            Me.txtDescription.Clear()
            Me.txtDescription.AppendText(Me.TemplateDescription)
            Me.lblStepOf.Text = "0/" & (Me.StepMax + 1).ToString
            Me.btnSelect.Text = "none"
            Me.btnSelect.Enabled = False
            Me.btnSelect.ImageIndex = 0
            Me.btnPrevious.Enabled = False

        Else
            Me.lblTitle.Text = Me.StepTitle(StepCurrent)
            Me.txtDescription.Text = Me.StepDescription(StepCurrent)
            Me.lblStepOf.Text = (Me.StepCurrent + 1).ToString & "/" & (Me.StepMax + 1).ToString
            Me.btnSelect.Text = vsPrefixCheck & Me.StepToolName(StepCurrent)
            Me.btnSelect.Enabled = True
            Me.btnPrevious.Enabled = True
        End If
        If Me.StepCurrent = Me.StepMax Then
            ''can't move to a nonexistant next step
            Me.btnNext.Enabled = False
        Else
            Me.btnNext.Enabled = True
        End If
        ' StepCurrent -1 gives 0; index 2 of 5 steps (StepMax 4) gives 3/5, so the bar shows 60.
        vsCurrentProgress = CSng((Me.StepCurrent + 1) / (Me.StepMax + 1))
        ProgressBar1.Value = CInt(vsCurrentProgress * 100)
        If Me.StepCurrent >= 0 Then
            ''If the step type is not 0 then it uses a preferred toolset
            If Me.StepType(Me.StepCurrent) = 0 Then
                ''Use the recommended toolset
                Dim chkTool As ObmeRelInterface.IVisionTool
                Dim vsExists As Boolean = False
                ''before actually activating this button search to see if the expected tool is available in this version
                For Each chkTool In VsGlobal.vsToolList
                    ' Only the tool's name is lowercased, so the template's tool name must already
                    ' be lowercase to match.
                    If chkTool.Name.ToLower = (vsPrefixCheck & Me.StepToolName(Me.StepCurrent)) Then
                        ''then activate the icon and the button
                        Me.btnSelect.Enabled = True
                        ' The tool type doubles as the image index, so the button's image list
                        ' must be ordered by tool type, with index 0 as the no-tool image.
                        Me.btnSelect.ImageIndex = chkTool.Type
                        Me.CurrentType = chkTool.Type
                        vsExists = True
                        Exit For
                    End If
                Next
                If Not vsExists Then
                    Me.btnSelect.Enabled = False
                    Me.btnSelect.ImageIndex = 0
                    Me.CurrentType = 0
                End If
            Else
                ''Use Something from a preferred toolset
                ''activate the icon in the button only and attempt to
                ''setup the user's current toolset to use this tool
                Me.btnSelect.Enabled = True
                Me.btnSelect.ImageIndex = 8
                Me.CurrentType = 0
            End If
            ' Raised on every step change, not only on a Select click, so handlers run while the
            ' user is just navigating.
            RaiseEvent VsSelectTool(Me.StepType(Me.StepCurrent), Me.StepToolName(Me.StepCurrent), Me.CurrentType)
        Else
            ''the button is not used since this is the first phase of the wizard
            Me.btnSelect.Enabled = False
            Me.btnSelect.ImageIndex = 0
        End If
    End Sub

    Public Event VsSelectTool(ByVal Mode As Integer, ByVal ToolName As String, ByVal ToolType As Integer)

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ''If this button is enabled then use the information set in this object
        If Me.StepCurrent >= 0 Then
            RaiseEvent VsSelectTool(Me.StepType(Me.StepCurrent), Me.StepToolName(Me.StepCurrent), Me.CurrentType)
        End If
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        VsGlobal.vsIsFinderWizard = False
        ' Hidden rather than closed, so the Closing handler does not run and the flag is cleared
        ' here as well.
        Me.Hide()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        ' Going back from step 0 lands on -1, the introduction page; at -1 it only refreshes.
        If Me.StepCurrent >= 0 Then
            Me.StepCurrent = Me.StepCurrent - 1
            Me.updateStep()
        Else
            Me.updateStep()
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Keeps StepCurrent from passing StepMax; at the last step it only refreshes.
        If Me.StepCurrent < Me.StepMax Then
            Me.StepCurrent = Me.StepCurrent + 1
            Me.updateStep()
        Else
            Me.updateStep()
        End If
    End Sub

    Private Sub dlgAppWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        VsGlobal.vsIsFinderWizard = False
    End Sub
End Class
