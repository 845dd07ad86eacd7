Partial Public Class VisionToolBox
    Inherits System.Windows.Forms.UserControl

    ' Component Declarations
    Friend WithEvents tvToolBox As System.Windows.Forms.TreeView
    Friend WithEvents cmMain As System.Windows.Forms.ContextMenu
    Friend WithEvents createMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.MenuItem

    ' The Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tvToolBox = New System.Windows.Forms.TreeView
        Me.cmMain = New System.Windows.Forms.ContextMenu
        Me.createMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.HelpMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'tvToolBox
        '
        Me.tvToolBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvToolBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tvToolBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvToolBox.ContextMenu = Me.cmMain
        Me.tvToolBox.HotTracking = True
        Me.tvToolBox.ImageIndex = -1
        Me.tvToolBox.ItemHeight = 20
        Me.tvToolBox.Location = New System.Drawing.Point(2, 2)
        Me.tvToolBox.Name = "tvToolBox"
        Me.tvToolBox.SelectedImageIndex = -1
        Me.tvToolBox.ShowLines = False
        Me.tvToolBox.ShowPlusMinus = False
        Me.tvToolBox.ShowRootLines = False
        Me.tvToolBox.Size = New System.Drawing.Size(204, 356)
        Me.tvToolBox.TabIndex = 0
        '
        'cmMain
        '
        Me.cmMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.createMenuItem, Me.MenuItem1, Me.HelpMenuItem})
        '
        'createMenuItem
        '
        Me.createMenuItem.Index = 0
        Me.createMenuItem.Text = "Create Tool"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Index = 2
        Me.HelpMenuItem.Text = "Help On ?"
        '
        'VisionToolBox
        '
        Me.Controls.Add(Me.tvToolBox)
        Me.Name = "VisionToolBox"
        Me.Size = New System.Drawing.Size(208, 360)
        Me.ResumeLayout(False)

    End Sub

End Class
