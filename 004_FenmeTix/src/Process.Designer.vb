Partial Class Process
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tbProcess As System.Windows.Forms.ToolBar
    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents tbAddProcess As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRemoveProcess As System.Windows.Forms.ToolBarButton
    Friend WithEvents tvProcess As System.Windows.Forms.TreeView
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRun As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmRunMode As System.Windows.Forms.ContextMenu
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents TimerRunProcess As System.Windows.Forms.Timer
    Friend WithEvents tbUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmMain As System.Windows.Forms.ContextMenu
    Friend WithEvents FileRunContinousMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TestProcessMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpOnMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileRunContinousNoErrorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents FileRunFixedMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents RenameMenuItem As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Process))
        Me.tbProcess = New System.Windows.Forms.ToolBar
        Me.tbAddProcess = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbRun = New System.Windows.Forms.ToolBarButton
        Me.cmRunMode = New System.Windows.Forms.ContextMenu
        Me.TestProcessMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.FileRunContinousMenuItem = New System.Windows.Forms.MenuItem
        Me.FileRunContinousNoErrorMenuItem = New System.Windows.Forms.MenuItem
        Me.FileRunFixedMenuItem = New System.Windows.Forms.MenuItem
        Me.tbStop = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbRemoveProcess = New System.Windows.Forms.ToolBarButton
        Me.tbUp = New System.Windows.Forms.ToolBarButton
        Me.tbDown = New System.Windows.Forms.ToolBarButton
        Me.cmMain = New System.Windows.Forms.ContextMenu
        Me.HelpOnMenuItem = New System.Windows.Forms.MenuItem
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.tvProcess = New System.Windows.Forms.TreeView
        Me.TimerRunProcess = New System.Windows.Forms.Timer(Me.components)
        Me.lblCount = New System.Windows.Forms.Label
        Me.RenameMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'tbProcess
        '
        Me.tbProcess.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbProcess.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbAddProcess, Me.ToolBarButton1, Me.tbRun, Me.tbStop, Me.ToolBarButton2, Me.tbRemoveProcess, Me.tbUp, Me.tbDown})
        Me.tbProcess.ContextMenu = Me.cmMain
        Me.tbProcess.DropDownArrows = True
        Me.tbProcess.ImageList = Me.ilToolbar
        Me.tbProcess.Location = New System.Drawing.Point(0, 0)
        Me.tbProcess.Name = "tbProcess"
        Me.tbProcess.ShowToolTips = True
        Me.tbProcess.Size = New System.Drawing.Size(240, 28)
        Me.tbProcess.TabIndex = 0
        '
        'tbAddProcess
        '
        Me.tbAddProcess.ImageIndex = 0
        Me.tbAddProcess.Tag = "FileNewProcess"
        Me.tbAddProcess.ToolTipText = "Add a new process"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbRun
        '
        Me.tbRun.DropDownMenu = Me.cmRunMode
        Me.tbRun.ImageIndex = 3
        Me.tbRun.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbRun.Tag = "FileRunProcess"
        Me.tbRun.ToolTipText = "Test selected process"
        '
        'cmRunMode
        '
        Me.cmRunMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.TestProcessMenuItem, Me.MenuItem2, Me.FileRunContinousMenuItem, Me.FileRunContinousNoErrorMenuItem, Me.FileRunFixedMenuItem})
        '
        'TestProcessMenuItem
        '
        Me.TestProcessMenuItem.Index = 0
        Me.TestProcessMenuItem.Text = "Test Process"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'FileRunContinousMenuItem
        '
        Me.FileRunContinousMenuItem.Index = 2
        Me.FileRunContinousMenuItem.Text = "Test Loop Until Stopped"
        '
        'FileRunContinousNoErrorMenuItem
        '
        Me.FileRunContinousNoErrorMenuItem.Index = 3
        Me.FileRunContinousNoErrorMenuItem.Text = "Test Loop (Ignore Errors)"
        '
        'FileRunFixedMenuItem
        '
        Me.FileRunFixedMenuItem.Index = 4
        Me.FileRunFixedMenuItem.Text = "Test Loop Fixed Count (Ignore Errors)"
        '
        'tbStop
        '
        Me.tbStop.ImageIndex = 4
        Me.tbStop.Tag = "FileStopProcess"
        Me.tbStop.ToolTipText = "Stop test loop"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbRemoveProcess
        '
        Me.tbRemoveProcess.ImageIndex = 2
        Me.tbRemoveProcess.Tag = "FileRemoveProcess"
        Me.tbRemoveProcess.ToolTipText = "Remove Selected Item"
        '
        'tbUp
        '
        Me.tbUp.ImageIndex = 5
        Me.tbUp.Tag = "FileUp"
        Me.tbUp.ToolTipText = "Move item up one position"
        '
        'tbDown
        '
        Me.tbDown.ImageIndex = 6
        Me.tbDown.Tag = "FileDown"
        Me.tbDown.ToolTipText = "Move item down one position"
        '
        'cmMain
        '
        Me.cmMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RenameMenuItem, Me.HelpOnMenuItem})
        '
        'HelpOnMenuItem
        '
        Me.HelpOnMenuItem.Index = 1
        Me.HelpOnMenuItem.Text = "Help On 'Process Manager'"
        '
        'ilToolbar
        '
        Me.ilToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.White
        '
        'tvProcess
        '
        Me.tvProcess.AllowDrop = True
        Me.tvProcess.ContextMenu = Me.cmMain
        Me.tvProcess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvProcess.FullRowSelect = True
        Me.tvProcess.HideSelection = False
        Me.tvProcess.ImageIndex = -1
        Me.tvProcess.Location = New System.Drawing.Point(0, 48)
        Me.tvProcess.Name = "tvProcess"
        Me.tvProcess.SelectedImageIndex = -1
        Me.tvProcess.Size = New System.Drawing.Size(240, 280)
        Me.tvProcess.TabIndex = 1
        '
        'TimerRunProcess
        '
        Me.TimerRunProcess.Interval = 10
        '
        'lblCount
        '
        Me.lblCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCount.Location = New System.Drawing.Point(0, 28)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(240, 20)
        Me.lblCount.TabIndex = 2
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCount.Visible = False
        '
        'RenameMenuItem
        '
        Me.RenameMenuItem.Index = 0
        Me.RenameMenuItem.Text = "Rename Process"
        '
        'Process
        '
        Me.Controls.Add(Me.tvProcess)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.tbProcess)
        Me.Name = "Process"
        Me.Size = New System.Drawing.Size(240, 328)
        Me.ResumeLayout(False)

    End Sub
End Class
