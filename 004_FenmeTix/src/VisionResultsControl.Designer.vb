Partial Class VisionResultsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents lvResults As System.Windows.Forms.ListView
    Friend WithEvents lvName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvID As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvX As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvY As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvAngle As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lvAdditional As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbSeperate As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblProcess As System.Windows.Forms.Label
    Friend WithEvents lvInspectActual As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvErrors As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvRobX As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvRobY As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvRobAngle As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvToolTimes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbToggle As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VisionResultsControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.tbSave = New System.Windows.Forms.ToolBarButton()
        Me.tbCopy = New System.Windows.Forms.ToolBarButton()
        Me.tbToggle = New System.Windows.Forms.ToolBarButton()
        Me.tbSeperate = New System.Windows.Forms.ToolBarButton()
        Me.lvResults = New System.Windows.Forms.ListView()
        Me.lvName = New System.Windows.Forms.ColumnHeader()
        Me.lvID = New System.Windows.Forms.ColumnHeader()
        Me.lvIndex = New System.Windows.Forms.ColumnHeader()
        Me.lvX = New System.Windows.Forms.ColumnHeader()
        Me.lvY = New System.Windows.Forms.ColumnHeader()
        Me.lvAngle = New System.Windows.Forms.ColumnHeader()
        Me.lvRobX = New System.Windows.Forms.ColumnHeader()
        Me.lvRobY = New System.Windows.Forms.ColumnHeader()
        Me.lvRobAngle = New System.Windows.Forms.ColumnHeader()
        Me.lvStatus = New System.Windows.Forms.ColumnHeader()
        Me.lvInspectActual = New System.Windows.Forms.ColumnHeader()
        Me.lvAdditional = New System.Windows.Forms.ColumnHeader()
        Me.lvErrors = New System.Windows.Forms.ColumnHeader()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.lblProcess = New System.Windows.Forms.Label()
        Me.lvToolTimes = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbSave, Me.tbCopy, Me.tbToggle, Me.tbSeperate})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(656, 28)
        Me.ToolBar1.TabIndex = 0
        '
        'tbSave
        '
        Me.tbSave.ImageIndex = 0
        Me.tbSave.Tag = "FileSave"
        Me.tbSave.ToolTipText = "Save to ascii file"
        '
        'tbCopy
        '
        Me.tbCopy.ImageIndex = 1
        Me.tbCopy.Tag = "FileCopy"
        Me.tbCopy.ToolTipText = "Copy results to clipboard"
        '
        'tbToggle
        '
        Me.tbToggle.ImageIndex = 2
        Me.tbToggle.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbToggle.Tag = "FileToggle"
        '
        'tbSeperate
        '
        Me.tbSeperate.ImageIndex = 2
        Me.tbSeperate.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'lvResults
        '
        Me.lvResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvName, Me.lvID, Me.lvIndex, Me.lvX, Me.lvY, Me.lvAngle, Me.lvRobX, Me.lvRobY, Me.lvRobAngle, Me.lvStatus, Me.lvInspectActual, Me.lvAdditional, Me.lvErrors})
        Me.lvResults.FullRowSelect = True
        Me.lvResults.GridLines = True
        Me.lvResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvResults.Location = New System.Drawing.Point(2, 30)
        Me.lvResults.MultiSelect = False
        Me.lvResults.Name = "lvResults"
        Me.lvResults.Size = New System.Drawing.Size(650, 198)
        Me.lvResults.TabIndex = 1
        Me.lvResults.View = System.Windows.Forms.View.Details
        '
        'lvName
        '
        Me.lvName.Text = "Name"
        Me.lvName.Width = 135
        '
        'lvID
        '
        Me.lvID.Text = "ID"
        Me.lvID.Width = 0
        '
        'lvIndex
        '
        Me.lvIndex.Text = "Idx"
        Me.lvIndex.Width = 30
        '
        'lvX
        '
        Me.lvX.Text = "Vis X"
        '
        'lvY
        '
        Me.lvY.Text = "Vis Y"
        '
        'lvAngle
        '
        Me.lvAngle.Text = "Vis Angle"
        '
        'lvRobX
        '
        Me.lvRobX.Text = "Rob X"
        '
        'lvRobY
        '
        Me.lvRobY.Text = "Rob Y"
        '
        'lvRobAngle
        '
        Me.lvRobAngle.Text = "Rob Angle"
        Me.lvRobAngle.Width = 64
        '
        'lvStatus
        '
        Me.lvStatus.Text = "Passed"
        Me.lvStatus.Width = 48
        '
        'lvInspectActual
        '
        Me.lvInspectActual.Text = "Insp Val"
        '
        'lvAdditional
        '
        Me.lvAdditional.Text = "Special Results"
        Me.lvAdditional.Width = 217
        '
        'lvErrors
        '
        Me.lvErrors.Text = "String Output / Errors / Warnings"
        Me.lvErrors.Width = 200
        '
        'lblProcess
        '
        Me.lblProcess.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblProcess.Location = New System.Drawing.Point(88, 8)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(184, 16)
        Me.lblProcess.TabIndex = 2
        Me.lblProcess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvToolTimes
        '
        Me.lvToolTimes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvToolTimes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvToolTimes.FullRowSelect = True
        Me.lvToolTimes.GridLines = True
        Me.lvToolTimes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvToolTimes.Location = New System.Drawing.Point(3, 32)
        Me.lvToolTimes.MultiSelect = False
        Me.lvToolTimes.Name = "lvToolTimes"
        Me.lvToolTimes.Size = New System.Drawing.Size(650, 198)
        Me.lvToolTimes.TabIndex = 3
        Me.lvToolTimes.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Tool Name"
        Me.ColumnHeader1.Width = 127
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Time (msec)"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Total Time (msec)"
        Me.ColumnHeader3.Width = 104
        '
        'VisionResultsControl
        '
        Me.Controls.Add(Me.lvToolTimes)
        Me.Controls.Add(Me.lblProcess)
        Me.Controls.Add(Me.lvResults)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "VisionResultsControl"
        Me.Size = New System.Drawing.Size(656, 232)
        Me.ResumeLayout(False)

    End Sub

End Class
