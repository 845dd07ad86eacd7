' Presents the vision tool types as a flat, alphabetically sorted tree and lets the user turn one
' into a tool. VsActivate attaches the small icon list and calls InitControl to build the nodes;
' each node's Tag holds its ToolType value, which every later handler reads back. Double-click and
' the context menu's create item both raise VsCreateTool, while a left-button drag packages the
' node itself in a DataObject for a drop target. Every creation path first checks isLocked and
' stops with a warning when it is set. MouseDown must run before these handlers, since they act on
' the node it selects.
Imports System.Resources
Imports FenmeTix.ObmeRelInterface

Partial Public Class VisionToolBox

    Public Sub New()
        MyBase.New()
        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The tree is filled only here, so nothing appears until this is called; a second call clears
    ''' and rebuilds the list. Icon indexes used by InitControl refer to positions in smlImageList.
    ''' </summary>
    Public Sub VsActivate(ByVal smlImageList As ImageList, ByVal lrgImageList As ImageList)
        tvToolBox.ImageList = smlImageList
        Call InitControl()
    End Sub

    ''' <summary>
    ''' Both raise sites in this class pass an empty tool name and noPrompt False, so a listener
    ''' gets only the integer tool type to decide what to create.
    ''' </summary>
    Public Event VsCreateTool(ByVal VisionToolName As String, ByVal VisionToolType As Integer, ByVal noPrompt As Boolean)

    ''' <summary>
    ''' Each entry uses one number for both its icon index and its VsToolTypeDescription index, e.g.
    ''' the line-fitter entry uses 4 for both, so the image list must be ordered to match those
    ''' description indexes. Three entries (pixel, pixel color and sensor windows) use fixed text
    ''' instead of a description.
    ''' </summary>
    Private Sub InitControl()
        Dim tnNode As TreeNode

        ' Left at 0, so every index below is simply its literal offset.
        Dim idxIcons As Integer = 0

        ' Without clearing, a repeat VsActivate would append a second copy of every entry.
        tvToolBox.Nodes.Clear()

        ' Add Acquisition Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsAcquisition
        tnNode.ImageIndex = idxIcons + 0
        tnNode.SelectedImageIndex = idxIcons + 0
        tnNode.Text = VsToolTypeDescription(0)
        tvToolBox.Nodes.Add(tnNode)

        ' Add Find Target Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsFinder
        tnNode.ImageIndex = idxIcons + 1
        tnNode.SelectedImageIndex = idxIcons + 1
        tnNode.Text = VsToolTypeDescription(1)
        tvToolBox.Nodes.Add(tnNode)

        ' Add Line Fitter Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsLineFitter
        tnNode.ImageIndex = idxIcons + 4
        tnNode.SelectedImageIndex = idxIcons + 4
        tnNode.Text = VsToolTypeDescription(4)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsArcFitter
        tnNode.ImageIndex = idxIcons + 6
        tnNode.SelectedImageIndex = idxIcons + 6
        tnNode.Text = VsToolTypeDescription(6)
        tvToolBox.Nodes.Add(tnNode)

        ' Add Blob Finder Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsBlobFinder
        tnNode.ImageIndex = idxIcons + 3
        tnNode.SelectedImageIndex = idxIcons + 3
        tnNode.Text = VsToolTypeDescription(3)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsToolFilter
        tnNode.ImageIndex = idxIcons + 9
        tnNode.SelectedImageIndex = idxIcons + 9
        tnNode.Text = VsToolTypeDescription(9)
        tvToolBox.Nodes.Add(tnNode)

        ' Add Edge Locator Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsEdgeLocator
        tnNode.ImageIndex = idxIcons + 5
        tnNode.SelectedImageIndex = idxIcons + 5
        tnNode.Text = VsToolTypeDescription(5)
        tvToolBox.Nodes.Add(tnNode)
        ' Add pixel window tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsPixelWindow
        tnNode.ImageIndex = idxIcons + 7
        tnNode.SelectedImageIndex = idxIcons + 7
        tnNode.Text = "Pixel Windows"
        tvToolBox.Nodes.Add(tnNode)

        ' This entry takes icon 16 although the preceding pixel window entry uses 7, so the two
        ' icons differ.
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsPixelWindowColor
        tnNode.ImageIndex = idxIcons + 16
        tnNode.SelectedImageIndex = idxIcons + 16
        tnNode.Text = "Pixel Color Windows"
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsSensor
        tnNode.ImageIndex = idxIcons + 15
        tnNode.SelectedImageIndex = idxIcons + 15
        tnNode.Text = "Sensor Windows"
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsLightRecorder
        tnNode.ImageIndex = idxIcons + 25
        tnNode.SelectedImageIndex = idxIcons + 25
        tnNode.Text = VsToolTypeDescription(25)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsAreaOfInterest
        tnNode.ImageIndex = idxIcons + 26
        tnNode.SelectedImageIndex = idxIcons + 26
        tnNode.Text = VsToolTypeDescription(26)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsClearGrip
        tnNode.ImageIndex = idxIcons + 13
        tnNode.SelectedImageIndex = idxIcons + 13
        tnNode.Text = VsToolTypeDescription(13)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsFixedFrame
        tnNode.ImageIndex = idxIcons + 14
        tnNode.SelectedImageIndex = idxIcons + 14
        tnNode.Text = VsToolTypeDescription(14)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsComputedLine
        tnNode.ImageIndex = idxIcons + 10
        tnNode.SelectedImageIndex = idxIcons + 10
        tnNode.Text = VsToolTypeDescription(10)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsLineLineFrame
        tnNode.ImageIndex = idxIcons + 11
        tnNode.SelectedImageIndex = idxIcons + 11
        tnNode.Text = VsToolTypeDescription(11)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsPointLineFrame
        tnNode.ImageIndex = idxIcons + 12
        tnNode.SelectedImageIndex = idxIcons + 12
        tnNode.Text = VsToolTypeDescription(12)
        tvToolBox.Nodes.Add(tnNode)

        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsInsFrame
        tnNode.ImageIndex = idxIcons + 17
        tnNode.SelectedImageIndex = idxIcons + 17
        tnNode.Text = VsToolTypeDescription(17)
        tvToolBox.Nodes.Add(tnNode)
        ' Add Ins Region Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsInsRegion
        tnNode.ImageIndex = idxIcons + 18
        tnNode.SelectedImageIndex = idxIcons + 18
        tnNode.Text = VsToolTypeDescription(18)
        tvToolBox.Nodes.Add(tnNode)
        ' Add FindPoint Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsFindPoint
        tnNode.ImageIndex = idxIcons + 19
        tnNode.SelectedImageIndex = idxIcons + 19
        tnNode.Text = VsToolTypeDescription(19)
        tvToolBox.Nodes.Add(tnNode)
        ' FindCenterLine Tool
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsFindCenterLine
        tnNode.ImageIndex = idxIcons + 20
        tnNode.SelectedImageIndex = idxIcons + 20
        tnNode.Text = VsToolTypeDescription(20)
        tvToolBox.Nodes.Add(tnNode)

        ' ImageProcess
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsImageProcess
        tnNode.ImageIndex = idxIcons + 21
        tnNode.SelectedImageIndex = idxIcons + 21
        tnNode.Text = VsToolTypeDescription(21)
        tvToolBox.Nodes.Add(tnNode)

        ' Text
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsText
        tnNode.ImageIndex = idxIcons + 22
        tnNode.SelectedImageIndex = idxIcons + 22
        tnNode.Text = VsToolTypeDescription(22)
        tvToolBox.Nodes.Add(tnNode)

        ' Inspect List
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsInspectList
        tnNode.ImageIndex = idxIcons + 23
        tnNode.SelectedImageIndex = idxIcons + 23
        tnNode.Text = VsToolTypeDescription(23)
        tvToolBox.Nodes.Add(tnNode)

        ' Barcode Reader
        tnNode = New TreeNode
        tnNode.Tag = ToolType.VsBarcodeReader
        tnNode.ImageIndex = idxIcons + 24
        tnNode.SelectedImageIndex = idxIcons + 24
        tnNode.Text = VsToolTypeDescription(24)
        tvToolBox.Nodes.Add(tnNode)

        ' Sorting is applied after all adds, so the shown order follows the node text, not the
        ' order of the Add calls above.
        tvToolBox.Sorted = True

    End Sub

    ''' <summary>
    ''' Only a left-button drag starts a drag-drop; any exception during it is swallowed, so a
    ''' failed drag does nothing visible.
    ''' </summary>
    Private Sub tvToolBox_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvToolBox.ItemDrag

        If e.Button = MouseButtons.Left Then
            Try
                ' Check if system is Locked

                If isLocked Then
                    MessageBox.Show("System Locked", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                Dim _dObj As DataObject
                Dim _tnNode As TreeNode

                ' Relies on MouseDown having already selected the node under the cursor.
                _tnNode = tvToolBox.SelectedNode
                If _tnNode Is Nothing Then Exit Sub

                _dObj = New DataObject()
                ' A drop target must ask for the same "vsToolBoxItem" format name; it receives the
                ' TreeNode, so it can read the tool type from its Tag.
                _dObj.SetData("vsToolBoxItem", _tnNode)

                ' Only a copy is offered, so the toolbox entry stays in place after the drop.
                DoDragDrop(_dObj, DragDropEffects.Copy)
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub tvToolBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvToolBox.MouseDown
        ' GetNodeAt returns Nothing over empty space, which clears the selection, so the create,
        ' drag and double-click handlers then exit without acting.
        tvToolBox.SelectedNode = tvToolBox.GetNodeAt(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Same lock check and event as a double-click, reached from the context menu instead.
    ''' </summary>
    Private Sub createMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createMenuItem.Click
        ' Check if system is Locked
        If isLocked Then
            MessageBox.Show("System Locked", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        If tvToolBox.SelectedNode Is Nothing Then Exit Sub
        ' Tag holds a boxed ToolType, and CInt turns it into the Integer the event expects.
        RaiseEvent VsCreateTool("", CInt(tvToolBox.SelectedNode.Tag), False)
    End Sub

    ''' <summary>
    ''' Double-clicking an entry creates its tool directly, with the same guards as the menu item.
    ''' </summary>
    Private Sub tvToolBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvToolBox.DoubleClick

        ' Check if system is Locked
        If isLocked Then
            MessageBox.Show("System Locked", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' A double-click on empty space leaves SelectedNode at Nothing after MouseDown, so this
        ' returns early.
        If tvToolBox.SelectedNode Is Nothing Then Exit Sub
        RaiseEvent VsCreateTool("", CInt(tvToolBox.SelectedNode.Tag), False)

    End Sub

    ''' <summary>
    ''' No lock check here, since opening help changes nothing.
    ''' </summary>
    Private Sub HelpMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenuItem.Click

        Try
            ' With no selected node this line throws, and the empty Catch makes the click do
            ' nothing; the popup handler already disables the item in that case.
            Dim idxTool As Integer = CInt(tvToolBox.SelectedNode.Tag)
            ' The tag value indexes VsToolHelpLink directly, so that table must have an entry at
            ' every ToolType value present in the tree.
            Dim helpToolName As String = VsToolHelpLink(idxTool)
            PvOpenHelpTopic(helpToolName)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs each time the context menu opens, so the help item's text always matches the node
    ''' selected by the latest MouseDown.
    ''' </summary>
    Private Sub cmMain_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMain.Popup
        If Not tvToolBox.SelectedNode Is Nothing Then
            ' Here the tag value itself is the description index, whereas InitControl passes
            ' literal indexes; both give the same text only when they agree.
            HelpMenuItem.Text = "Help On '" + VsToolTypeDescription(CInt(tvToolBox.SelectedNode.Tag)) + "'"
            HelpMenuItem.Enabled = True
        Else
            HelpMenuItem.Text = "Help On ?"
            HelpMenuItem.Enabled = False

        End If
    End Sub
End Class
