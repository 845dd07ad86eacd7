Partial Class dlgFinderEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tbTrain As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbTest As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbTeachMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRunMode As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgFinderEdit))
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbTeachMode = New System.Windows.Forms.ToolBarButton
        Me.tbRunMode = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbTrain = New System.Windows.Forms.ToolBarButton
        Me.tbTest = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbTeachMode, Me.tbRunMode, Me.ToolBarButton1, Me.tbTrain, Me.tbTest})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ImageList1
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(106, 28)
        Me.tbMain.TabIndex = 0
        '
        'tbTeachMode
        '
        Me.tbTeachMode.ImageIndex = 2
        Me.tbTeachMode.Tag = "FinderTrainMode"
        Me.tbTeachMode.ToolTipText = "Finder Train Mode"
        '
        'tbRunMode
        '
        Me.tbRunMode.ImageIndex = 3
        Me.tbRunMode.Tag = "FinderFindMode"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbTrain
        '
        Me.tbTrain.ImageIndex = 0
        Me.tbTrain.Tag = "FinderTeach"
        Me.tbTrain.ToolTipText = "Train Finder"
        '
        'tbTest
        '
        Me.tbTest.ImageIndex = 1
        Me.tbTest.Tag = "FinderExecute"
        Me.tbTest.ToolTipText = "Test Finder"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'dlgFinderEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(106, 26)
        Me.Controls.Add(Me.tbMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgFinderEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Finder Edit Dialog"
        Me.ResumeLayout(False)

    End Sub

End Class
