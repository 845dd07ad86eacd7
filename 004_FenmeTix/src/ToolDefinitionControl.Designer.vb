Partial Class ToolDefinitionControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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
    Friend WithEvents tvToolBox As System.Windows.Forms.TreeView
    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents tbTools As System.Windows.Forms.ToolBar
    Friend WithEvents tbNewTool As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRemoveTool As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbExecuteTool As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbCopyTool As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmToolBar As System.Windows.Forms.ContextMenu
    Friend WithEvents FileNewToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents FileRemoveToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileRunToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileCopyToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbTrain As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmFinderModes As System.Windows.Forms.ContextMenu
    Friend WithEvents FinderTrainModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderFindModeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbFinderMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents TimerRecord As System.Windows.Forms.Timer
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderWizardMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderModesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderTrainMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderFindMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderWizMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderTeachMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderShowTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents FinderShwTemplateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents cmHelpOnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FinderEditTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents FindEditTemplate As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ToolDefinitionControl))
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.tvToolBox = New System.Windows.Forms.TreeView()
        Me.cmToolBar = New System.Windows.Forms.ContextMenu()
        Me.FileNewToolMenuItem = New System.Windows.Forms.MenuItem()
        Me.FileCopyToolMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.FileRemoveToolMenuItem = New System.Windows.Forms.MenuItem()
        Me.FileRunToolMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.FinderModesMenuItem = New System.Windows.Forms.MenuItem()
        Me.FinderTrainMenuItem = New System.Windows.Forms.MenuItem()
        Me.FinderFindMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.FinderWizMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.FinderShwTemplateMenuItem = New System.Windows.Forms.MenuItem()
        Me.FinderTeachMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.cmHelpOnMenuItem = New System.Windows.Forms.MenuItem()
        Me.tbTools = New System.Windows.Forms.ToolBar()
        Me.tbNewTool = New System.Windows.Forms.ToolBarButton()
        Me.tbCopyTool = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.tbRemoveTool = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.tbExecuteTool = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.tbFinderMode = New System.Windows.Forms.ToolBarButton()
        Me.cmFinderModes = New System.Windows.Forms.ContextMenu()
        Me.FinderTrainModeMenuItem = New System.Windows.Forms.MenuItem()
        Me.FinderFindModeMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.FinderWizardMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.FinderShowTemplateMenuItem = New System.Windows.Forms.MenuItem()
        Me.tbTrain = New System.Windows.Forms.ToolBarButton()
        Me.TimerRecord = New System.Windows.Forms.Timer(Me.components)
        Me.FinderEditTemplate = New System.Windows.Forms.MenuItem()
        Me.FindEditTemplate = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'ilToolbar
        '
        Me.ilToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvToolBox
        '
        Me.tvToolBox.AllowDrop = True
        Me.tvToolBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvToolBox.ContextMenu = Me.cmToolBar
        Me.tvToolBox.FullRowSelect = True
        Me.tvToolBox.HideSelection = False
        Me.tvToolBox.ImageIndex = -1
        Me.tvToolBox.Location = New System.Drawing.Point(2, 28)
        Me.tvToolBox.Name = "tvToolBox"
        Me.tvToolBox.SelectedImageIndex = -1
        Me.tvToolBox.Size = New System.Drawing.Size(246, 366)
        Me.tvToolBox.TabIndex = 1
        '
        'cmToolBar
        '
        Me.cmToolBar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileNewToolMenuItem, Me.FileCopyToolMenuItem, Me.MenuItem3, Me.FileRemoveToolMenuItem, Me.FileRunToolMenuItem, Me.MenuItem2, Me.FinderModesMenuItem, Me.FinderTeachMenuItem, Me.MenuItem6, Me.cmHelpOnMenuItem})
        '
        'FileNewToolMenuItem
        '
        Me.FileNewToolMenuItem.Index = 0
        Me.FileNewToolMenuItem.Text = "New Vision Tool"
        '
        'FileCopyToolMenuItem
        '
        Me.FileCopyToolMenuItem.Index = 1
        Me.FileCopyToolMenuItem.Text = "Copy Tool"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'FileRemoveToolMenuItem
        '
        Me.FileRemoveToolMenuItem.Index = 3
        Me.FileRemoveToolMenuItem.Text = "Remove Tool"
        '
        'FileRunToolMenuItem
        '
        Me.FileRunToolMenuItem.Index = 4
        Me.FileRunToolMenuItem.Text = "Run Selected Tool"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'FinderModesMenuItem
        '
        Me.FinderModesMenuItem.Index = 6
        Me.FinderModesMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FinderTrainMenuItem, Me.FinderFindMenuItem, Me.MenuItem7, Me.FinderWizMenuItem, Me.MenuItem5, Me.FinderShwTemplateMenuItem, Me.FindEditTemplate})
        Me.FinderModesMenuItem.Text = "Finder"
        '
        'FinderTrainMenuItem
        '
        Me.FinderTrainMenuItem.Index = 0
        Me.FinderTrainMenuItem.Text = "Train Mode"
        '
        'FinderFindMenuItem
        '
        Me.FinderFindMenuItem.Index = 1
        Me.FinderFindMenuItem.Text = "Find Mode"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'FinderWizMenuItem
        '
        Me.FinderWizMenuItem.Index = 3
        Me.FinderWizMenuItem.Text = "Finder Wizard"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'FinderShwTemplateMenuItem
        '
        Me.FinderShwTemplateMenuItem.Index = 5
        Me.FinderShwTemplateMenuItem.Text = "Show Template"
        '
        'FinderTeachMenuItem
        '
        Me.FinderTeachMenuItem.Index = 7
        Me.FinderTeachMenuItem.Text = "Train Finder"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 8
        Me.MenuItem6.Text = "-"
        '
        'cmHelpOnMenuItem
        '
        Me.cmHelpOnMenuItem.Index = 9
        Me.cmHelpOnMenuItem.Text = "Help On ?"
        '
        'tbTools
        '
        Me.tbTools.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbTools.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewTool, Me.tbCopyTool, Me.ToolBarButton2, Me.tbRemoveTool, Me.ToolBarButton1, Me.tbExecuteTool, Me.ToolBarButton3, Me.tbFinderMode, Me.tbTrain})
        Me.tbTools.ContextMenu = Me.cmToolBar
        Me.tbTools.DropDownArrows = True
        Me.tbTools.ImageList = Me.ilToolbar
        Me.tbTools.Location = New System.Drawing.Point(0, 0)
        Me.tbTools.Name = "tbTools"
        Me.tbTools.ShowToolTips = True
        Me.tbTools.Size = New System.Drawing.Size(250, 28)
        Me.tbTools.TabIndex = 2
        Me.tbTools.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tbNewTool
        '
        Me.tbNewTool.ImageIndex = 0
        Me.tbNewTool.Tag = "FileNewTool"
        Me.tbNewTool.ToolTipText = "Add a new vision tool"
        Me.tbNewTool.Visible = False
        '
        'tbCopyTool
        '
        Me.tbCopyTool.ImageIndex = 3
        Me.tbCopyTool.Tag = "FileCopyTool"
        Me.tbCopyTool.ToolTipText = "Create a copy of the currently selected vision tool."
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbRemoveTool
        '
        Me.tbRemoveTool.ImageIndex = 1
        Me.tbRemoveTool.Tag = "FileRemoveTool"
        Me.tbRemoveTool.ToolTipText = "Remove selected tool"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbExecuteTool
        '
        Me.tbExecuteTool.ImageIndex = 2
        Me.tbExecuteTool.Tag = "FileRunTool"
        Me.tbExecuteTool.ToolTipText = "Execute Selected Tool"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbFinderMode
        '
        Me.tbFinderMode.DropDownMenu = Me.cmFinderModes
        Me.tbFinderMode.ImageIndex = 6
        Me.tbFinderMode.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbFinderMode.Tag = "FileFinderMode"
        Me.tbFinderMode.ToolTipText = "Finder Operation Mode"
        '
        'cmFinderModes
        '
        Me.cmFinderModes.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FinderTrainModeMenuItem, Me.FinderFindModeMenuItem, Me.MenuItem1, Me.FinderWizardMenuItem, Me.MenuItem4, Me.FinderShowTemplateMenuItem, Me.FinderEditTemplate})
        '
        'FinderTrainModeMenuItem
        '
        Me.FinderTrainModeMenuItem.Index = 0
        Me.FinderTrainModeMenuItem.Text = "Train Mode"
        '
        'FinderFindModeMenuItem
        '
        Me.FinderFindModeMenuItem.Index = 1
        Me.FinderFindModeMenuItem.Text = "Find Mode"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'FinderWizardMenuItem
        '
        Me.FinderWizardMenuItem.Index = 3
        Me.FinderWizardMenuItem.Text = "Train Wizard"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'FinderShowTemplateMenuItem
        '
        Me.FinderShowTemplateMenuItem.Index = 5
        Me.FinderShowTemplateMenuItem.Text = "Show Template"
        '
        'tbTrain
        '
        Me.tbTrain.ImageIndex = 4
        Me.tbTrain.Tag = "FileTrainTool"
        Me.tbTrain.Text = "Train"
        Me.tbTrain.ToolTipText = "Vision tool requires training.  Click to perform training operation."
        '
        'TimerRecord
        '
        Me.TimerRecord.Interval = 500
        '
        'FinderEditTemplate
        '
        Me.FinderEditTemplate.Index = 6
        Me.FinderEditTemplate.Text = "Edit Template"
        '
        'FindEditTemplate
        '
        Me.FindEditTemplate.Index = 6
        Me.FindEditTemplate.Text = "Edit Template"
        '
        'ToolDefinitionControl
        '
        Me.Controls.Add(Me.tbTools)
        Me.Controls.Add(Me.tvToolBox)
        Me.Name = "ToolDefinitionControl"
        Me.Size = New System.Drawing.Size(250, 400)
        Me.ResumeLayout(False)

    End Sub
End Class
