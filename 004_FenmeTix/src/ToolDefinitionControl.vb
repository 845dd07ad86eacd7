' Shows the project's vision tools in a tree, with one root node per tool type, and drives a
' toolbar, menu items and context menus that act on the selected node. Root nodes hold the
' ToolType in Tag and get an empty placeholder child so they show an expand button. UpdateTreeNode
' fills their children from vsToolList only when a node is expanded, and tool nodes expand in turn
' into the tools in their RelateiveToolList. Toolbar buttons, menu items, the Insert key and
' drag-and-drop all go through ExecuteAppAction or the drop handler, which mostly raise events
' (VsCreateTool, VsToolRun, VsToolSelected, VsRemoveTool, VsRunFinderWizard) for the host rather
' than acting themselves. UpdateToolBarConditionals recomputes every enabled state from the
' selection and copies it to the menus, so it must run after any change to selection or training
' state. VsActivate must be called first, because it sets the image list and builds the roots.
Imports FenmeTix.ObmeRelInterface

Public Class ToolDefinitionControl
    ''' <summary>
    ''' Tool bar button Tags are turned into these members by Enum.Parse in tbTools_ButtonClick, so
    ''' each Tag must hold a member name or its number.
    ''' </summary>
    Private Enum AppAction
        FileNewTool = 0
        FileRemoveTool = 1
        FileRunTool = 2
        FileTrainTool = 3
        FileCopyTool = 4
        FileFinderMode = 5
    End Enum

    ''' <summary>
    ''' Every raise in this control passes False for SkipParentCheck; the node can be Nothing when
    ''' the mouse goes down on empty space.
    ''' </summary>
    Public Event VsToolSelected(ByVal VisionToolNode As TreeNode, ByVal SkipParentCheck As Boolean)
    ''' <summary>
    ''' Every raise here passes EraseGraphics True, ClearProperties False and IgnoreErrors False;
    ''' training also goes through this event rather than through a separate one.
    ''' </summary>
    Public Event VsToolRun(ByVal VisionToolNode As TreeNode, ByVal EraseGraphics As Boolean, ByVal ClearProperties As Boolean, ByVal IgnoreErrors As Boolean)
    ''' <summary>
    ''' An empty VisionToolName comes from New Tool, or from Copy Tool when a root is selected; the
    ''' type is the selected node's Tag, and noPrompt is always False from this control.
    ''' </summary>
    Public Event VsCreateTool(ByVal VisionToolName As String, ByVal VisionToolType As Integer, ByVal noPrompt As Boolean)
    Public Event VsRunFinderWizard(ByVal ToolName As String)

    ' Activate this control with the specified image lists.
    ' NOTE THAT THE IMAGE LIST MUST BE CREATED BY THE CLIENT AND THAT 
    ' IF IT IS LATER MODIFIED, A REFRESH MUST BE PERFORMED USING THIS
    ' SAME FUNCTION.
    ' The image index should correspond to the enumerated value of the
    ' tool.
    Public Sub VsActivate(ByVal smlImageList As ImageList, ByVal lrgImageList As ImageList)
        ' Only the small list is used. Tool nodes take the image at their ToolType value, and root
        ' nodes take the image at ToolType + iOffset, so the list must reach both ranges.
        tvToolBox.ImageList = smlImageList
        ' Rebuilding clears the tree and with it the selection, so the toolbar is recomputed
        ' afterwards against the new tree.
        InitControl()
        UpdateToolBarConditionals()
    End Sub

    ' Tool name changed.  Rebuild the tree and reselect the current tool.
    Public Sub VsToolNameChanged(ByVal oldName As String, ByVal newName As String)
        Console.WriteLine("ToolDef " & oldName & "|" & newName)
        ' Only roots are rebuilt here; the renamed child appears when its root is expanded below.
        InitControl()
        Dim cn As TreeNode = Nothing
        ' A root's Tag is its ToolType, so the matching root is found by comparing it with the
        ' current tool's type.
        For Each rn As TreeNode In tvToolBox.Nodes
            If rn.Tag = vsCurrentTool.Type Then
                cn = rn
                Exit For
            End If
        Next
        If Not cn Is Nothing Then
            ' Expanding fires BeforeExpand, which loads the children from vsToolList, so the child
            ' under its new name exists before VsSelectNode searches for it by name.
            cn.Expand()
            VsSelectNode(vsCurrentTool.Name, vsCurrentTool.Type)
        End If
    End Sub

    ' Selects the node of the given tool.  The node's tag holds the
    ' enumerated tool type (ToolType).
    Public Sub VsSelectTool(ByVal VisionNode As TreeNode)
        Dim bootstrapped As Boolean
        Dim node, subNode As TreeNode
        Dim nodeName As String = vsGetNameFromProperty(VisionNode.Text)
        bootstrapped = False
        ' Runs at most twice: the first pass searches the existing roots; if no root has the type,
        ' AddRootNode adds one (without a placeholder) and the second pass finds it and ends
        ' whether or not a child matched.
        Do
            ' Finder templates only get a root when InitControl allows it, so they are never
            ' selected here; only the toolbar refresh runs.
            If CType(VisionNode.Tag, ToolType) = ToolType.VsFinderTemplate Then Exit Do
            For Each node In tvToolBox.Nodes
                Dim nodeType As ToolType = CType(VisionNode.Tag, ToolType)
                If node.Tag = nodeType Then
                    bootstrapped = True
                    node.Expand()
                    ' Lets pending window messages from the expansion run before the children are
                    ' searched.
                    Application.DoEvents()
                    For Each subNode In node.Nodes
                        ' Names are compared without case, so "Line1" matches a node shown as
                        ' "LINE1".
                        If subNode.Text.ToLower() = nodeName.ToLower() Then
                            subNode.Expand()
                            tvToolBox.SelectedNode = subNode
                            RaiseEvent VsToolSelected(subNode, False)
                            Exit Do
                        End If
                    Next
                End If
            Next
            If bootstrapped Then Exit Do
            AddRootNode(CType(VisionNode.Tag, ToolType), False)
        Loop
        ' Runs even when no child matched, so the toolbar always follows whatever selection the
        ' tree now has.
        UpdateToolBarConditionals()
    End Sub

    ' Update the toolbox tool bar according to the state
    ' of the current tool.
    Public Sub VsUpdateToolBar()
        UpdateToolBarConditionals()
    End Sub

    ' Check to see if a tool is actively requiring training.
    Public Function VsIsTrainingActive() As Boolean
        ' tbTrain is enabled by UpdateToolBarConditionals when the matched tool needs training or
        ' a finder is in TRAIN mode, so its state serves as the answer.
        Return tbTrain.Enabled
    End Function

    ' Determine if a finder tool is active
    Public Function VsIsFinderActive() As Boolean
        ' tbFinderMode is enabled only while a Finder or Finder Template tool node is selected.
        Return tbFinderMode.Enabled
    End Function

    ' Update the associated vision tool.
    Public Sub VsUpdateTool(ByVal VisionTool As ObmeRelInterface.IVisionTool)
        ' Replaces or adds the node for VisionTool under its type root, then selects it. An
        ' existing child with the same name is removed first, so there is a single fresh node with
        ' no stale children.
        Dim node As TreeNode
        Dim folderNode As TreeNode = Nothing
        Dim bootstrapped As Boolean = False
        Dim Typ As ToolType
        Do
            Typ = VisionTool.Type
            If Typ = ToolType.VsFinderTemplate Then GoTo UpdateBar
            ' folderNode is the loop variable declared outside the loop, so after GoTo NextStep or
            ' Exit For it still points at the matched root; the node is added to it afterwards.
            For Each folderNode In tvToolBox.Nodes
                If folderNode.Tag = Typ Then
                    bootstrapped = True
                    ' Expanded first, so that EnsureVisible below finds it open and keeps the node added to it.
                    folderNode.Expand()
                    Dim nd As TreeNode
                    For Each nd In folderNode.Nodes
                        If nd.Text.ToLower = VisionTool.Name.ToLower Then
                            nd.Remove()
                            ' Jumps out of both loops at once, leaving folderNode on the matched
                            ' root.
                            GoTo NextStep
                        End If
                    Next
                    ' No child with that name exists yet; the root is kept and a new node is added
                    ' to it below.
                    Exit For
                End If
            Next
NextStep:   If bootstrapped Then
                Exit Do
            End If
            ' A missing root is added without a placeholder, and the next pass finds it through
            ' its Tag.
            AddRootNode(VisionTool.Type, False)
        Loop
        node = New TreeNode
        node.Tag = VisionTool.Type
        node.Text = VisionTool.Name
        ' Tool nodes use the raw type as image index. With iOffset 27, a tool of type 3 shows
        ' image 3, while its root shows image 30.
        node.ImageIndex = VisionTool.Type
        node.SelectedImageIndex = VisionTool.Type
        folderNode.Nodes.Add(node)
        node.EnsureVisible()
        ' Loads the new node's related tools as its children, each with its own placeholder if it
        ' has relations.
        UpdateTreeNode(node)
        tvToolBox.SelectedNode = node
        RaiseEvent VsToolSelected(node, False)
        ' Searches the tree again by name and type, and raises VsToolSelected a second time for
        ' the node it matches.
        VsSelectNode(node.Text, node.Tag)
UpdateBar:
        UpdateToolBarConditionals()
    End Sub

    ''' <summary>
    ''' Looks only at roots of the given type and their direct children, and takes the first match
    ''' by name without case. Nothing is raised if no match exists; children must already be loaded,
    ''' since an unexpanded root holds only its placeholder.
    ''' </summary>
    Public Sub VsSelectNode(ByVal NodeName As String, ByVal Nodetype As Integer)
        Dim Node As TreeNode
        Dim SubNode As TreeNode
        For Each Node In tvToolBox.Nodes
            If Node.Tag = CType(Nodetype, ToolType) Then
                For Each SubNode In Node.Nodes
                    If SubNode.Text.ToLower = NodeName.ToLower Then
                        SubNode.EnsureVisible()
                        tvToolBox.SelectedNode = SubNode
                        RaiseEvent VsToolSelected(tvToolBox.SelectedNode, False)
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub


    ' Return reference to currently selected node.
    Public Function VsGetSelectedNode() As TreeNode
        ' Nothing when no node is selected.
        Return tvToolBox.SelectedNode
    End Function

    ' Perform training on the selected tool if training is required.
    Public Function VsTrainTool(ByVal Mode As Integer) As Boolean
        If tbTrain.Enabled = True Then
            ExecuteAppAction(AppAction.FileTrainTool)
            Return True
        End If
        Return False
    End Function

    Public Event VsRemoveTool(ByVal VisionToolName As String, ByVal VisionToolType As Integer)

    ''' <summary>
    ''' Clears the tree and adds one root for each type that VsCheckForToolType accepts, each with a
    ''' placeholder so it can be expanded later.
    ''' </summary>
    Private Sub InitControl()
        tvToolBox.Nodes.Clear()
        Dim node As New TreeNode
        If VsCheckForToolType(ToolType.VsAcquisition) = True Then
            AddRootNode(ToolType.VsAcquisition, True)
        End If
        If VsCheckForToolType(ToolType.VsFinder) = True Then
            AddRootNode(ToolType.VsFinder, True)
        End If
        ' Finder templates get their own root only when vsMultipleFinderTemp is set; otherwise
        ' they are reached only through their finder.
        If vsMultipleFinderTemp = True Then
            If VsCheckForToolType(ToolType.VsFinderTemplate) = True Then
                AddRootNode(ToolType.VsFinderTemplate, True)
            End If
        End If
        If VsCheckForToolType(ToolType.VsLineFitter) = True Then
            AddRootNode(ToolType.VsLineFitter, True)
        End If
        If VsCheckForToolType(ToolType.VsArcFitter) = True Then
            AddRootNode(ToolType.VsArcFitter, True)
        End If
        If VsCheckForToolType(ToolType.VsBlobFinder) = True Then
            AddRootNode(ToolType.VsBlobFinder, True)
        End If
        If VsCheckForToolType(ToolType.VsToolFilter) = True Then
            AddRootNode(ToolType.VsToolFilter, True)
        End If
        If VsCheckForToolType(ToolType.VsEdgeLocator) = True Then
            AddRootNode(ToolType.VsEdgeLocator, True)
        End If
        If VsCheckForToolType(ToolType.VsPixelWindow) = True Then
            AddRootNode(ToolType.VsPixelWindow, True)
        End If
        If VsCheckForToolType(ToolType.VsPixelWindowColor) = True Then
            AddRootNode(ToolType.VsPixelWindowColor, True)
        End If
        If VsCheckForToolType(ToolType.VsSensor) = True Then
            AddRootNode(ToolType.VsSensor, True)
        End If
        If VsCheckForToolType(ToolType.VsLightRecorder) = True Then
            AddRootNode(ToolType.VsLightRecorder, True)
        End If
        If VsCheckForToolType(ToolType.VsClearGrip) = True Then
            AddRootNode(ToolType.VsClearGrip, True)
        End If
        If VsCheckForToolType(ToolType.VsFixedFrame) = True Then
            AddRootNode(ToolType.VsFixedFrame, True)
        End If
        If VsCheckForToolType(ToolType.VsComputedLine) = True Then
            AddRootNode(ToolType.VsComputedLine, True)
        End If
        If VsCheckForToolType(ToolType.VsLineLineFrame) = True Then
            AddRootNode(ToolType.VsLineLineFrame, True)
        End If
        If VsCheckForToolType(ToolType.VsPointLineFrame) = True Then
            AddRootNode(ToolType.VsPointLineFrame, True)
        End If
        If VsCheckForToolType(ToolType.VsInsFrame) = True Then
            AddRootNode(ToolType.VsInsFrame, True)
        End If
        If VsCheckForToolType(ToolType.VsInsRegion) = True Then
            AddRootNode(ToolType.VsInsRegion, True)
        End If
        If VsCheckForToolType(ToolType.VsFindPoint) = True Then
            AddRootNode(ToolType.VsFindPoint, True)
        End If
        If VsCheckForToolType(ToolType.VsFindCenterLine) = True Then
            AddRootNode(ToolType.VsFindCenterLine, True)
        End If
        If VsCheckForToolType(ToolType.VsImageProcess) = True Then
            AddRootNode(ToolType.VsImageProcess, True)
        End If
        If VsCheckForToolType(ToolType.VsInspectList) = True Then
            AddRootNode(ToolType.VsInspectList, True)
        End If
        If VsCheckForToolType(ToolType.VsText) = True Then
            AddRootNode(ToolType.VsText, True)
        End If
        If VsCheckForToolType(ToolType.VsBarcodeReader) = True Then
            AddRootNode(ToolType.VsBarcodeReader, True)
        End If
        If VsCheckForToolType(ToolType.VsAreaOfInterest) = True Then
            AddRootNode(ToolType.VsAreaOfInterest, True)
        End If
        ' Sorting orders the roots by text, so the order of the checks above does not decide the
        ' order on screen.
        tvToolBox.Sorted = True
    End Sub
    ''' <summary>
    ''' Root images sit 27 entries after the tool images in the small image list: a root of type 5
    ''' uses index 32.
    ''' </summary>
    Private iOffset As Integer = 27
    ''' <summary>
    ''' Gives the root its display text from the type. An unknown type shows a message and adds
    ''' nothing, so a caller that loops until a root exists finds none.
    ''' </summary>
    Private Sub AddRootNode(ByVal Type As FenmeTix.ObmeRelInterface.ToolType, ByVal AddChild As Boolean)
        Dim Node As New TreeNode
        Select Case Type
            Case ToolType.VsAcquisition
                Node.Text = "Acquisition"
            Case ToolType.VsArcFitter
                Node.Text = "Arc Fitters"
            Case ToolType.VsBlobFinder
                Node.Text = "Blob Finders"
            Case ToolType.VsClearGrip
                Node.Text = "Clear Grips"
            Case ToolType.VsLineLineFrame
                Node.Text = "Line-Line Frames"
            Case ToolType.VsComputedLine
                Node.Text = "Point-Point Lines"
            Case ToolType.VsPointLineFrame
                Node.Text = "Point-Line Frames"
            Case ToolType.VsEdgeLocator
                Node.Text = "Edge Locators"
            Case ToolType.VsFixedFrame
                Node.Text = "Fixed Frames"
            Case ToolType.VsLineFitter
                Node.Text = "Line Fitters"
            Case ToolType.VsFinder
                Node.Text = "Finders"
            Case ToolType.VsFinderTemplate
                Node.Text = "Finder Templates"
            Case ToolType.VsPixelWindow
                Node.Text = "Pixel Windows"
            Case ToolType.VsImageProcess
                Node.Text = "Image Process"
            Case ToolType.VsInspectList
                Node.Text = "Inspect Lists"
            Case ToolType.VsText
                Node.Text = "Text Label"
            Case ToolType.VsBarcodeReader
                Node.Text = "Barcode Readers"
            Case ToolType.VsPixelWindowColor
                Node.Text = "Color Pixel Windows"
            Case ToolType.VsToolFilter
                Node.Text = "Tool Filters"
            Case ToolType.VsSensor
                Node.Text = "Sensor Windows"
            Case ToolType.VsAreaOfInterest
                Node.Text = "Area Of Interest"
            Case ToolType.VsLightRecorder
                Node.Text = "Light Recorder"
            Case ToolType.VsInsFrame
                Node.Text = "Inspect Frame"
            Case ToolType.VsInsRegion
                Node.Text = "Inspect Region"
            Case ToolType.VsFindPoint
                Node.Text = "Find Point"
            Case ToolType.VsFindCenterLine
                Node.Text = "Find CenterLine"
            Case Else
                MessageBox.Show("Tool Type Not Found")
                Exit Sub
        End Select
        Node.Tag = Type
        Node.ImageIndex = Type + iOffset
        Node.SelectedImageIndex = Type + iOffset
        tvToolBox.Nodes.Add(Node)
        ' Set again after each addition so that roots added later also take their sorted place.
        tvToolBox.Sorted = True
        ' The empty child gives the root an expand button; BeforeExpand replaces it with the real
        ' children.
        If AddChild Then
            Node.Nodes.Add(New TreeNode())
        End If
    End Sub

    ''' <summary>
    ''' Starts a copy drag of the selected node. MouseDown has already selected the node under the
    ''' pointer, so this is the node being dragged.
    ''' </summary>
    Private Sub tvToolBox_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvToolBox.ItemDrag
        If e.Button = MouseButtons.Left Then
            Try
                ' A locked system refuses the drag before any data is built.
                If isLocked Then
                    MessageBox.Show("System Locked", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                Dim node As TreeNode = tvToolBox.SelectedNode
                If node Is Nothing Then
                    Exit Sub
                End If
                Dim dataObj As New DataObject()
                ' "vsToolBoxItem" is the format that DragOver and DragDrop look for; drags in any
                ' other format are ignored there.
                dataObj.SetData("vsToolBoxItem", (node))
                ' Blocks until the drop ends. Copy matches the effect that DragOver grants, and
                ' any exception is caught and ignored.
                DoDragDrop(dataObj, DragDropEffects.Copy)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub tvToolBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvToolBox.MouseDown
        ' Selects the node under the pointer on any button, so the context menu and toolbar act on
        ' the clicked node.
        tvToolBox.SelectedNode = tvToolBox.GetNodeAt(e.X, e.Y)
        If tvToolBox.SelectedNode Is Nothing Then
            ' Clicking empty space clears the current tool and its display list, so the toolbar
            ' and context menu fall back to their no-tool state.
            vsCurrentTool = Nothing
            vsCurrentDisplayList.Clear()
        End If
        UpdateToolBarConditionals()
        Dim cn As New TreeNode
        ' Hit-tests again so that listeners get the clicked node, or Nothing for empty space.
        cn = tvToolBox.GetNodeAt(e.X, e.Y)
        RaiseEvent VsToolSelected(cn, False)
    End Sub

    Private Sub tbTools_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbTools.ButtonClick
        Try
            ' Parse errors and any exception from the action itself end in the message box below.
            Dim action As AppAction = [Enum].Parse(GetType(AppAction), e.Button.Tag.ToString)
            ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one toolbar or menu action on the selected node. The lock check comes first, so a
    ''' locked system blocks every action, the finder-modes menu included.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        If isLocked = True Then
            MessageBox.Show("System Locked", "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim cn As String
        Select Case action
            ' Works from either a root or a tool node, because both carry the type in Tag.
            Case AppAction.FileNewTool
                If tvToolBox.SelectedNode Is Nothing Then
                    MessageBox.Show("Please select a vision tool type by clicking on a root level node first.", "Tool type not selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                RaiseEvent VsCreateTool("", tvToolBox.SelectedNode.Tag, False)
            ' From a root the name sent is empty, the same as New Tool; from a tool node the
            ' node's text is sent along with its type.
            Case AppAction.FileCopyTool
                If tvToolBox.SelectedNode Is Nothing Then
                    MessageBox.Show("Please select a vision tool type by clicking on a root level node first.", "Tool type not selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If tvToolBox.SelectedNode.Parent Is Nothing Then
                    cn = ""
                Else
                    cn = tvToolBox.SelectedNode.Text
                End If
                RaiseEvent VsCreateTool(cn, tvToolBox.SelectedNode.Tag, False)
            Case AppAction.FileRemoveTool
                ' Only nodes with a parent name tools, so roots cannot be removed.
                If tvToolBox.SelectedNode Is Nothing OrElse tvToolBox.SelectedNode.Parent Is Nothing Then
                    Exit Sub
                End If
                If Not tvToolBox.SelectedNode Is Nothing Then
                    Dim sMessage As String = "This operation will remove the vision tool from the project" & vbCrLf
                    sMessage &= "and cannot be undone." & vbCrLf
                    sMessage &= "Are you sure?"
                    If MessageBox.Show(sMessage, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                            DialogResult.No Then Exit Sub
                    Dim Item As TreeNode = tvToolBox.SelectedNode
                    ' The tool is looked up by the node's text and type.
                    Dim Tool As ObmeRelInterface.IVisionTool = GetVisionToolRef(Item.Text, Item.Tag)
                    If Not (Tool Is Nothing) Then
                        Dim refTool As ObmeRelInterface.IVisionTool
                        ' Every tool in the list drops its reference to the tool being removed, so
                        ' no RelateiveToolList keeps the removed tool.
                        For Each refTool In vsToolList
                            refTool.ClearRelTool(Tool)
                        Next
                    End If
                    If Not Tool Is Nothing Then
                        Try
                            ' Raised while the tool is still in vsToolList and not yet disposed.
                            RaiseEvent VsRemoveTool(Tool.Name, Tool.Type)
                            ' Removing a finder also takes its templates out of vsToolList; an
                            ' error here is reported, and the removal below still goes ahead.
                            If Tool.Type = ToolType.VsFinder Then
                                Dim Finder As Vs.Finder = Tool
                                Dim ft As ObmeRelInterface.IVisionTool
                                For Each ft In Finder.Templates
                                    vsToolList.Remove(ft)
                                Next
                            End If
                        Catch ex As Exception
                            MessageBox.Show("An error occured during removing the finder. " + ex.Message, "Finder Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                        vsToolList.Remove(Tool)
                        ' Taken out of the list first, then disposed.
                        Tool.Dispose()
                        ' The parent is kept now, because Item no longer has one once its nodes
                        ' are removed.
                        Dim ParentNode As TreeNode = Item.Parent
                        ' Removes every node with this exact text and type anywhere in the tree,
                        ' including entries listed under other tools.
                        tvRemoveAllNodesOf(Item.Text, Item.Tag)
                        ' Mono selects no node when the last child goes; its parent is rebuilt then.
                        If tvToolBox.SelectedNode Is Nothing Then tvToolBox.SelectedNode = ParentNode
                        ' If the selection is the parent root and no tools of that type remain,
                        ' UpdateTreeNode removes that root as well.
                        UpdateTreeNode(tvToolBox.SelectedNode)
                        RaiseEvent VsToolSelected(tvToolBox.SelectedNode, False)
                        UpdateToolBarConditionals()
                    End If
                End If
            Case AppAction.FileRunTool
                If tvToolBox.SelectedNode Is Nothing = False Then
                    ' Live acquisition is stopped with LiveAcquire(0) and the flag cleared before
                    ' the run, so the run does not work while the camera is streaming.
                    If isLiveVideo = True Then
                        vsCamI.LiveAcquire(0)
                        isLiveVideo = False
                    End If
                    RaiseEvent VsToolRun(tvToolBox.SelectedNode, True, False, False)
                End If
            Case AppAction.FileTrainTool
                If tvToolBox.SelectedNode Is Nothing = False Then
                    ' Uses the first entry of the current display list rather than the selected
                    ' node, and continues only when that tool is a Finder.
                    If Not (vsCurrentDisplayList Is Nothing) Then
                        Dim Tool As ObmeRelInterface.IVisionTool
                        Tool = vsCurrentDisplayList(0)
                        If Not Tool.Type = ToolType.VsFinder Then
                            Exit Sub
                        End If
                        ' A finder that needs training is trained by running it; the exception
                        ' from the run's handlers is caught here.
                        If Tool.TrainingRequired = True Then
                            If isLiveVideo = True Then
                                vsCamI.LiveAcquire(0)
                                isLiveVideo = False
                            End If
                            Try
                                RaiseEvent VsToolRun(tvToolBox.SelectedNode, True, False, False)
                            Catch ex As Exception
                                MessageBox.Show(ex.StackTrace, "Error Training", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        Else
                            Dim message As String = ""
                            message &= "The Finder is already trained." & vbCrLf
                            message &= "Would you like to re-train the Template?"
                            Dim result As DialogResult
                            result = MessageBox.Show(message, "Re-Train?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            ' Setting Train before the run makes this run re-train a finder that
                            ' is already trained.
                            If result = DialogResult.Yes Then
                                Dim fndr As Vs.Finder = vsCurrentDisplayList(0)
                                fndr.Train = True
                                RaiseEvent VsToolRun(tvToolBox.SelectedNode, True, False, False)
                                Application.DoEvents()
                            End If
                        End If
                    End If
                End If
            Case AppAction.FileFinderMode
                ' Opens the finder-modes menu just under the button: a button at (100, 0) with
                ' height 22 opens it at (100, 22).
                cmFinderModes.Show(Me, New Point(tbFinderMode.Rectangle.X, tbFinderMode.Rectangle.Y + tbFinderMode.Rectangle.Height))
        End Select
    End Sub

    ''' <summary>
    ''' Sets every button from the selection. With nothing or a root selected, only New is enabled.
    ''' For a tool node, New, Copy and Execute start enabled, the type adjusts Copy and Finder Mode,
    ''' and then training or execution is chosen, never both.
    ''' </summary>
    Private Sub UpdateToolBarConditionals()
        If tvToolBox.SelectedNode Is Nothing Then
            tbNewTool.Enabled = True
            tbCopyTool.Enabled = False
            tbExecuteTool.Enabled = False
            tbTrain.Enabled = False
            tbFinderMode.Enabled = False
        Else
            If tvToolBox.SelectedNode.Parent Is Nothing Then
                tbNewTool.Enabled = True
                tbCopyTool.Enabled = False
                tbExecuteTool.Enabled = False
                tbTrain.Enabled = False
                tbFinderMode.Enabled = False
            Else
                tbNewTool.Enabled = True
                tbCopyTool.Enabled = True
                tbExecuteTool.Enabled = True
                Select Case CType(tvToolBox.SelectedNode.Tag, ToolType)
                    ' Finders and templates cannot be copied from here and expose the finder-modes
                    ' button.
                    Case ToolType.VsFinder, ToolType.VsFinderTemplate
                        tbCopyTool.Enabled = False
                        tbFinderMode.Enabled = True
                    Case ToolType.VsToolFilter
                        tbCopyTool.Enabled = False
                    Case ToolType.VsBlobFinder, ToolType.VsEdgeLocator, ToolType.VsArcFitter, _
                            ToolType.VsPixelWindow, ToolType.VsProcess
                        tbFinderMode.Enabled = False
                    Case Else
                        tbFinderMode.Enabled = False
                End Select
                ' The current tool sets the first choice between Train and Execute, and it need
                ' not be the node that is selected.
                If Not vsCurrentTool Is Nothing AndAlso vsCurrentTool.TrainingRequired Then
                    tbTrain.Enabled = True
                    tbExecuteTool.Enabled = False
                Else
                    tbTrain.Enabled = False
                    tbExecuteTool.Enabled = True
                End If
                Dim tool As ObmeRelInterface.IVisionTool
                If Not tvToolBox.SelectedNode Is Nothing Then
                    ' The listed tool that matches the selected node by type and name (without
                    ' case) can only turn training on: it does so when it needs training, or when
                    ' it is a Finder in TRAIN mode.
                    For Each tool In vsToolList
                        If tool.Type = tvToolBox.SelectedNode.Tag Then
                            If tool.Name.ToLower = tvToolBox.SelectedNode.Text.ToLower Then
                                If tool.TrainingRequired Then
                                    tbTrain.Enabled = True
                                    tbExecuteTool.Enabled = False
                                ElseIf (tool.Type = ToolType.VsFinder) Then
                                    Dim fnd As Vs.Finder = tool
                                    If (fnd.FinderMode = Vs.Finder.FOperationMode.TRAIN) Then
                                        tbTrain.Enabled = True
                                        tbExecuteTool.Enabled = False
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        End If
        ' Menu items follow the buttons. Remove and Run both follow tbExecuteTool, so Remove is
        ' disabled whenever training is pending.
        FileNewToolMenuItem.Enabled = tbNewTool.Enabled
        FileCopyToolMenuItem.Enabled = tbCopyTool.Enabled
        FileRemoveToolMenuItem.Enabled = tbExecuteTool.Enabled
        FileRunToolMenuItem.Enabled = tbExecuteTool.Enabled
        ' Copy is enabled only for a selected tool node, so the text reads, for example, "Copy
        ' (Finder1)".
        If FileCopyToolMenuItem.Enabled = True Then
            FileCopyToolMenuItem.Text = "Copy (" + tvToolBox.SelectedNode.Text + ")"
        Else
            FileCopyToolMenuItem.Text = "Copy Tool"
        End If
        ' Enabling UI for training
        If tbTrain.Enabled = True Then
            ' The timer makes the train button blink through TimerRecord_Tick for as long as
            ' training is available.
            TimerRecord.Enabled = True
        Else
            TimerRecord.Enabled = False
        End If
        ' Keeps the context menus in step with the buttons just set.
        UpdateContextMenuItems()
    End Sub

    ''' <summary>
    ''' Walks every root and removes matching nodes at any depth below it.
    ''' </summary>
    Private Sub tvRemoveAllNodesOf(ByVal nodeName As String, ByVal nodeType As Integer)
        For Each n As TreeNode In tvToolBox.Nodes
            ClearChildNode(n, nodeName, nodeType)
        Next
    End Sub

    ''' <summary>
    ''' Removes nodes whose text matches exactly (with case) and whose Tag equals nodeType;
    ''' placeholders have no Tag and are skipped. A removed node's subtree is not searched.
    ''' </summary>
    Private Sub ClearChildNode(ByRef cNode As TreeNode, ByVal nodeName As String, ByVal nodeType As Integer)
        If cNode Is Nothing Then Exit Sub
        If cNode.Text = nodeName Then
            If (Not cNode.Tag Is Nothing) Then
                If cNode.Tag = nodeType Then
                    cNode.Remove()
                    Exit Sub
                End If
            End If
        End If
        For Each n As TreeNode In cNode.Nodes
            ClearChildNode(n, nodeName, nodeType)
        Next

    End Sub

#Region " External Registration and Events "

    ''' <summary>
    ''' Flips on each TimerRecord tick to alternate the train button image.
    ''' </summary>
    Private recordToggle As Boolean = False

    ''' <summary>
    ''' Allows a drop only from a tool node onto a tool node, and a Finder Template only onto a
    ''' Finder. Other tool pairs are shown as Copy, but DragDrop acts only on the
    ''' template-onto-finder case.
    ''' </summary>
    Private Sub tvToolBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvToolBox.DragOver
        If e.Data.GetDataPresent("vsToolBoxItem", False) Then
            Dim fromNode, toNode As TreeNode
            Dim toNodeType As ToolType
            fromNode = CType(e.Data.GetData("vsToolBoxItem"), TreeNode)
            Dim fromNodeType As ToolType
            If fromNode.Parent Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            Dim tv As TreeView = CType(sender, TreeView)
            ' Drag coordinates are in screen space, so they are converted to tree client
            ' coordinates before the hit test.
            Dim dropLocation As System.Drawing.Point = tv.PointToClient(New Point(e.X, e.Y))
            toNode = CType(sender, TreeView).GetNodeAt(dropLocation)
            If toNode Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            If toNode.Parent Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            Else
                fromNodeType = fromNode.Tag
                toNodeType = toNode.Tag
            End If
            Select Case fromNodeType
                Case ToolType.VsFinderTemplate
                    If toNodeType <> ToolType.VsFinder Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
            End Select
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Repeats the DragOver checks, then adds the dragged template to the finder it was dropped on;
    ''' every other pairing does nothing.
    ''' </summary>
    Private Sub tvToolBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvToolBox.DragDrop
        If e.Data.GetDataPresent("vsToolBoxItem", False) Then
            Dim fromNode, toNode As TreeNode
            Dim toNodeType As ToolType
            fromNode = CType(e.Data.GetData("vsToolBoxItem"), TreeNode)
            Dim fromNodeType As ToolType
            If fromNode.Parent Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            Dim tv As TreeView = CType(sender, TreeView)
            Dim dropLocation As System.Drawing.Point = tv.PointToClient(New Point(e.X, e.Y))
            toNode = CType(sender, TreeView).GetNodeAt(dropLocation)
            If toNode.Parent Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            fromNodeType = fromNode.Tag
            toNodeType = toNode.Tag
            Select Case fromNodeType
                Case ToolType.VsFinderTemplate
                    If toNodeType <> ToolType.VsFinder Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    Else
                        Try
                            ' Both tools are looked up by node text and type, and either one
                            ' missing ends the drop quietly.
                            Dim Finder As Vs.Finder = GetVisionToolRef(toNode.Text, toNodeType)
                            If Finder Is Nothing Then Exit Sub
                            Dim tool As Vs.FinderTemplate = GetVisionToolRef(fromNode.Text, fromNodeType)
                            If tool Is Nothing Then Exit Sub
                            Finder.VsAddTemplate(tool)
                            ' Rebuilds the finder node's children from its RelateiveToolList so
                            ' the tree shows its related tools after the addition.
                            UpdateTreeNode(toNode)
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        End Try
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each expansion reloads the node's children, so the tree reflects vsToolList at the time it
    ''' is opened.
    ''' </summary>
    Private Sub tvToolBox_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvToolBox.BeforeExpand
        UpdateTreeNode(e.Node)
    End Sub

    ''' <summary>
    ''' Rebuilds a node's children. A root lists every tool of its type in vsToolList; a tool node
    ''' lists the tools in its RelateiveToolList. A child with relations of its own gets a
    ''' placeholder, so deeper levels load only when they are opened.
    ''' </summary>
    Public Sub UpdateTreeNode(ByVal node As TreeNode)
        node.Nodes.Clear()
        If node.Parent Is Nothing Then
            Dim tool As ObmeRelInterface.IVisionTool
            Dim n As TreeNode
            For Each tool In vsToolList
                ' The root's Tag is compared as an integer with each tool's type.
                If tool.Type = CInt(node.Tag) Then
                    n = New TreeNode
                    n.Text = tool.Name
                    n.Tag = tool.Type
                    n.SelectedImageIndex = tool.Type
                    n.ImageIndex = tool.Type
                    node.Nodes.Add(n)
                    Select Case tool.Type
                        Case ToolType.VsFinder
                            ' Both branches add the same placeholder, so finders and other tools
                            ' expand alike.
                            If tool.RelateiveToolList.Count > 0 Then
                                n.Nodes.Add(New TreeNode)
                            End If
                        Case Else
                            If tool.RelateiveToolList.Count > 0 Then
                                n.Nodes.Add(New TreeNode)
                            End If
                    End Select
                End If
            Next
            ' A root left with no tools of its type is removed. After the last Finder goes,
            ' "Finders" disappears until VsUpdateTool or InitControl adds it again.
            If node.Nodes.Count = 0 Then
                node.Remove()
            End If
        Else
            Dim Tool As ObmeRelInterface.IVisionTool
            Dim Typ As ToolType = node.Tag
            Tool = GetVisionToolRef(node.Text, Typ)
            ' An unknown tool is left with no children, since they were already cleared above.
            If Tool Is Nothing Then Exit Sub
            Dim childTool As ObmeRelInterface.IVisionTool
            Dim n As TreeNode
            For Each childTool In Tool.RelateiveToolList
                n = New TreeNode
                n.Text = childTool.Name
                n.SelectedImageIndex = childTool.Type
                n.ImageIndex = childTool.Type
                n.Tag = childTool.Type
                node.Nodes.Add(n)
                If childTool.RelateiveToolList.Count > 0 Then
                    n.Nodes.Add(New TreeNode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Insert on the control or the tree starts New Tool for the selected type.
    ''' </summary>
    Private Sub ToolBoxControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, tvToolBox.KeyDown
        If e.KeyCode = Keys.Insert Then
            ExecuteAppAction(AppAction.FileNewTool)
        End If
    End Sub

    Private Sub tvToolBox_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvToolBox.BeforeCollapse

    End Sub

#End Region

    Private Sub FileNewToolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNewToolMenuItem.Click
        ExecuteAppAction(AppAction.FileNewTool)
    End Sub

    Private Sub FileCopyToolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCopyToolMenuItem.Click
        ExecuteAppAction(AppAction.FileCopyTool)
    End Sub

    Private Sub FileRemoveToolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileRemoveToolMenuItem.Click
        ExecuteAppAction(AppAction.FileRemoveTool)
    End Sub

    Private Sub FileRunToolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileRunToolMenuItem.Click
        ExecuteAppAction(AppAction.FileRunTool)
    End Sub

    ''' <summary>
    ''' Both the toolbar context menu item and the finder-modes item set TRAIN mode. The toolbar
    ''' refresh then lights the train button, and the host is told the selection changed.
    ''' </summary>
    Private Sub FinderTrainModeMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinderTrainModeMenuItem.Click, FinderTrainMenuItem.Click
        VsSetFinderMode(Vs.Finder.FOperationMode.TRAIN)
        VsUpdateToolBar()
        RaiseEvent VsToolSelected(tvToolBox.SelectedNode, False)
    End Sub

    ''' <summary>
    ''' Sets FIND mode from either menu, then refreshes the toolbar and notifies the host the same
    ''' way as the train items.
    ''' </summary>
    Private Sub FinderFindModeMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinderFindModeMenuItem.Click, FinderFindMenuItem.Click
        VsSetFinderMode(Vs.Finder.FOperationMode.FIND)
        VsUpdateToolBar()
        RaiseEvent VsToolSelected(tvToolBox.SelectedNode, False)
    End Sub

    Private Sub TimerRecord_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRecord.Tick
        If recordToggle = True Then
            ' Alternates images 4 and 5 of the toolbar image list on each tick.
            tbTrain.ImageIndex = 4
        Else
            tbTrain.ImageIndex = 5
        End If
        recordToggle = Not recordToggle
    End Sub


    ''' <summary>
    ''' Sends the selected node's text as the finder's name to the host's wizard.
    ''' </summary>
    Private Sub FinderWizardMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinderWizardMenuItem.Click, FinderWizMenuItem.Click
        RaiseEvent VsRunFinderWizard(tvToolBox.SelectedNode.Text)
    End Sub

    ''' <summary>
    ''' Teach goes through the same train action as the toolbar, including its lock check.
    ''' </summary>
    Private Sub FinderTeachMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinderTeachMenuItem.Click
        ExecuteAppAction(AppAction.FileTrainTool)
    End Sub

    ''' <summary>
    ''' Both context menus recompute their items just before they open.
    ''' </summary>
    Private Sub cmToolBar_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmToolBar.Popup, cmFinderModes.Popup
        UpdateContextMenuItems()
    End Sub

    ''' <summary>
    ''' Finder Modes follows tbFinderMode. For a finder or template, the check marks and the
    ''' edit-template items follow the mode of the first display-list entry, read as a Vs.Finder:
    ''' FIND checks the find items and disables teaching and template editing, and any other mode
    ''' checks the train items and enables them. If reading it fails, the Catch disables the finder
    ''' items.
    ''' </summary>
    Private Sub UpdateContextMenuItems()
        FinderModesMenuItem.Enabled = tbFinderMode.Enabled
        Try
            If Not vsCurrentTool Is Nothing Then
                Select Case vsCurrentTool.Type
                    Case ToolType.VsFinder, ToolType.VsFinderTemplate
                        Dim fnd As Vs.Finder = vsCurrentDisplayList(0)
                        If fnd.FinderMode = Vs.Finder.FOperationMode.FIND Then
                            FinderTrainMenuItem.Checked = False
                            FinderFindMenuItem.Checked = True
                            FinderTrainModeMenuItem.Checked = False
                            FinderFindModeMenuItem.Checked = True
                            FinderTeachMenuItem.Enabled = False
                            FinderEditTemplate.Enabled = False
                            FindEditTemplate.Enabled = False
                        Else
                            FinderTrainMenuItem.Checked = True
                            FinderFindMenuItem.Checked = False
                            FinderTrainModeMenuItem.Checked = True
                            FinderFindModeMenuItem.Checked = False
                            FinderTeachMenuItem.Enabled = True
                            FinderEditTemplate.Enabled = True
                            FindEditTemplate.Enabled = True
                        End If
                End Select
            Else
                FinderModesMenuItem.Enabled = False
                FinderTeachMenuItem.Enabled = False
            End If
        Catch ex As Exception
            FinderModesMenuItem.Enabled = False
            FinderTeachMenuItem.Enabled = False
            cmHelpOnMenuItem.Text = "Help On ?"
            cmHelpOnMenuItem.Enabled = False
        End Try
        ' Recomputed after the Try, so with a node selected the help item is enabled again even
        ' when the Catch disabled it; the text reads "Help On '<description of the node's type>'".
        If Not tvToolBox.SelectedNode Is Nothing Then
            cmHelpOnMenuItem.Enabled = True
            cmHelpOnMenuItem.Text = "Help On '" + vsToolTypeDescription(tvToolBox.SelectedNode.Tag) + "'"
        Else
            cmHelpOnMenuItem.Enabled = False
            cmHelpOnMenuItem.Text = "Help On ?"
        End If
    End Sub

    ''' <summary>
    ''' Either template item puts the finder into SHOW_TEMPLATE mode and then refreshes the toolbar.
    ''' </summary>
    Private Sub FinderShowTemplateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinderShowTemplateMenuItem.Click, FinderShwTemplateMenuItem.Click
        VsSetFinderMode(Vs.Finder.FOperationMode.SHOW_TEMPLATE)
        VsUpdateToolBar()
    End Sub

    ''' <summary>
    ''' Roots and tool nodes both hold an integer type in Tag, so help can be opened from either;
    ''' any failure to find or open the topic is ignored.
    ''' </summary>
    Private Sub cmHelpOnMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmHelpOnMenuItem.Click
        If tvToolBox.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Try
            Dim ToolType As Integer = CType(tvToolBox.SelectedNode.Tag, Integer)
            Dim keyword As String = vsToolHelpLink(ToolType)
            PvOpenHelpTopic(keyword)
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the one below both set EDIT_TEMPLATE mode, each for one of the two
    ''' edit-template menu items.
    ''' </summary>
    Private Sub FinderEditTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinderEditTemplate.Click
        VsSetFinderMode(Vs.Finder.FOperationMode.EDIT_TEMPLATE)
        VsUpdateToolBar()
    End Sub

    Private Sub FindeEditTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindEditTemplate.Click
        VsSetFinderMode(Vs.Finder.FOperationMode.EDIT_TEMPLATE)
        VsUpdateToolBar()
    End Sub
End Class
