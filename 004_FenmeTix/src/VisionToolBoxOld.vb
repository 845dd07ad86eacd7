' A Windows Forms user control that lists the vision tool types as tree nodes and turns a user's
' choice into a request to create a tool. VsActivate must be called first: it assigns the small
' image list and fills the tree, and until then the tree is empty. Each node's Tag carries its
' ToolType value, which every handler converts back with CInt. Double-clicking a node or choosing
' Create raises VsCreateTool, and dragging a node starts a drag-drop carrying the node itself.
' MouseDown keeps the selection on the node under the cursor, so these actions and the context
' menu apply to the node that was clicked.
Imports System.ComponentModel

Public Class VisionToolBoxOld
  Inherits System.Windows.Forms.UserControl

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  '----------------------------------------------------------------------------
  ' Event for VsApp
  '----------------------------------------------------------------------------
  Public Delegate Sub VsCreateToolEventHandler(ByVal VisionToolName As String, ByVal VisionToolType As Integer, ByVal noPrompt As Boolean)
  ''' <summary>
  ''' Raised only from the Create menu item and from a double-click, always with an empty name and
  ''' noPrompt False, so the handler decides how to name the new tool.
  ''' </summary>
  Public Event VsCreateTool As VsCreateToolEventHandler

  '----------------------------------------------------------------------------
  ' Specific ImageList to display the
  '----------------------------------------------------------------------------
  Public Sub VsActivate(ByVal smlImageList As ImageList, ByVal lrgImageList As ImageList)
    ' The ToolBar ImageList provides both small/large images.
    tvToolBox.ImageList = smlImageList

    ' Attach all the tool types to the Tree
    InitControl()
  End Sub

  '----------------------------------------------------------------------------
  ' Initialize the Control here.
  ' Only the small bitmap are used.
  ' The Large and small bitmap are in parallel.
  '----------------------------------------------------------------------------
  Private Sub InitControl()
    ' The Tool Bar large bitmap location
    Dim LargeToSmallImageOffset As Integer = 0

    ' Attach all the tool types to the Tree
    tvToolBox.Nodes.Clear()
    ' Each node pairs a ToolType tag with an index into the small image list and, for most nodes,
    ' a description looked up with that same index, so the image list order must match the
    ' description order. The offset is zero, so the indexes are used as written. The Clear()
    ' before this point makes repeated VsActivate calls rebuild the list instead of duplicating
    ' nodes.
    Dim tvNode As System.Windows.Forms.TreeNode
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsAcquisition
    tvNode.ImageIndex = 0 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 0 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(0)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsFinder
    tvNode.ImageIndex = 1 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 1 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(1)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsLineFitter
    tvNode.ImageIndex = 4 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 4 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(4)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsArcFitter
    tvNode.ImageIndex = 6 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 6 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(6)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsBlobFinder
    tvNode.ImageIndex = 3 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 3 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(3)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsToolFilter
    tvNode.ImageIndex = 9 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 9 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(9)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsEdgeLocator
    tvNode.ImageIndex = 5 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 5 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(5)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsPixelWindow
    tvNode.ImageIndex = 7 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 7 + LargeToSmallImageOffset
    ' These three nodes use literal text instead of VsToolTypeDescription, so changing the
    ' description lookup does not rename them.
    tvNode.Text = "Pixel Windows"
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsPixelWindowColor
    tvNode.ImageIndex = 16 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 16 + LargeToSmallImageOffset
    tvNode.Text = "Pixel Color Windows"
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsSensor
    tvNode.ImageIndex = 15 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 15 + LargeToSmallImageOffset
    tvNode.Text = "Sensor Window"
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsClearGrip
    tvNode.ImageIndex = 13 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 13 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(13)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsFixedFrame
    tvNode.ImageIndex = 14 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 14 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(14)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsComputedLine
    tvNode.ImageIndex = 10 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 10 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(10)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsLineLineFrame
    tvNode.ImageIndex = 11 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 11 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(11)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsPointLineFrame
    tvNode.ImageIndex = 12 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 12 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(12)
    tvToolBox.Nodes.Add(tvNode)
    tvNode = New System.Windows.Forms.TreeNode
    tvNode.Tag = ObmeRelInterface.ToolType.VsInsFrame
    tvNode.ImageIndex = 17 + LargeToSmallImageOffset
    tvNode.SelectedImageIndex = 17 + LargeToSmallImageOffset
    tvNode.Text = VsToolTypeDescription(17)
    tvToolBox.Nodes.Add(tvNode)

    ' Setting Sorted after the adds makes the tree order nodes alphabetically by Text, so the add
    ' order above does not decide display order, and code must identify a tool by Tag, never by
    ' position.
    tvToolBox.Sorted = True
  End Sub

#Region " Define Drag and Drop Image"

  Private Sub tvToolBox_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvToolBox.ItemDrag
    ' Only left-button drags start a drag-drop; a right-button drag is left for the context menu.
    If e.Button = MouseButtons.Left Then
      ' Any exception during the drag is caught and ignored, so a failed drag simply ends with no
      ' effect.
      Try
        ' Retrieve selected item.
        Dim tnSelected As System.Windows.Forms.TreeNode = tvToolBox.SelectedNode

        ' Exit if no item selected.
        If tnSelected Is Nothing Then Exit Sub

        ' Define data object.
        '   Drag and drop requires use of a data object 
        '   to provide an item that is to be moved 
        '   to its new location. The code below defines
        '   the create buffer and put the selected tree
        '   node in it.
        Dim oData As DataObject
        oData = New DataObject
        ' A drop target must request the custom format "vsToolBoxItem" and read the TreeNode's Tag
        ' to learn which tool type was dropped.
        oData.SetData("vsToolBoxItem", tnSelected)
        ' Only the Copy effect is offered, and DoDragDrop does not return until the drop finishes
        ' or is cancelled.
        Me.DoDragDrop(oData, System.Windows.Forms.DragDropEffects.Copy)
      Catch ex As Exception
      End Try
    End If
  End Sub

  Private Sub tvToolBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvToolBox.MouseDown
    ' GetNodeAt returns Nothing over empty space, so clicking a blank area clears the selection.
    ' Create and double-click then exit early, and the popup disables Help. Any mouse button moves
    ' the selection, so a right-click selects the node before the context menu opens.
    tvToolBox.SelectedNode = tvToolBox.GetNodeAt(e.X, e.Y)
  End Sub

#End Region

  Private Sub createMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createMenuItem.Click
    ' With no node selected, no event is raised.
    If tvToolBox.SelectedNode Is Nothing Then Exit Sub
    RaiseEvent VsCreateTool("", CInt(tvToolBox.SelectedNode.Tag), False)
  End Sub

  Private Sub tvToolBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvToolBox.DoubleClick
    If tvToolBox.SelectedNode Is Nothing Then Exit Sub
    RaiseEvent VsCreateTool("", CInt(tvToolBox.SelectedNode.Tag), False)
  End Sub

  Private Sub HelpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenuItem.Click
    Try
      ' With no node selected, reading SelectedNode.Tag throws. The Catch below swallows that and
      ' any failure from the help lookup, so Help silently does nothing.
      Dim visionToolType As Integer = CInt(tvToolBox.SelectedNode.Tag)
      ' The help target is looked up from the tool type, so it follows the node's Tag and not its
      ' displayed text.
      Dim helpLink As String = VsToolHelpLink(visionToolType)
      PvOpenHelpTopic(helpLink)
    Catch ex As System.Exception
    End Try
  End Sub

  Private Sub cmMain_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMain.Popup
    If tvToolBox.SelectedNode IsNot Nothing Then
      ' The text is built from the selected node's type. For a node whose description is "Edge
      ' Locator", the menu reads "Help On 'Edge Locator'". For the three literal-text nodes it
      ' shows the looked-up description, not the tree text.
      HelpMenuItem.Text = "Help On '" & VsToolTypeDescription(CInt(tvToolBox.SelectedNode.Tag)) & "'"
      HelpMenuItem.Enabled = True
    Else
      ' This keeps Help unusable without a selection, though the click handler's Catch also covers
      ' that case.
      HelpMenuItem.Text = "Help On ?"
      HelpMenuItem.Enabled = False
    End If
  End Sub
End Class
