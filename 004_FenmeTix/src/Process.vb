' Shows each entry of the global process list as a root node of a tree view, with the process's
' vision tools as child nodes, and lets the user add, rename, reorder, remove and run processes.
' Toolbar, menu and keyboard actions all go through ExecuteAppAction, which checks the global lock
' first and then changes vsProcessList. After each change the tree is rebuilt from that list. Root
' nodes start with a dummy child, and their tool nodes are only built when the node is expanded,
' in UpdateTreeNode. Running raises VsToolRun once, or repeatedly from a timer while the shared
' vsProcessIsRunning flag stays set.
Imports FenmeTix.ObmeRelInterface

Public Class Process
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


#Region " Public Methods "
    ''' <summary>
    ''' Only the small image list is given to the tree. Process nodes use image 8, and tool nodes
    ''' use their ToolType value as the image index, so the list's order must match ToolType.
    ''' </summary>
    Public Sub VsActivate(ByVal smlImageList As ImageList, ByVal lrgImageList As ImageList)
        tvProcess.ImageList = smlImageList
        initcontrol()
    End Sub

    Public Sub VsStopExecution()
        ExecuteAppAction(AppAction.FileStopProcess)
    End Sub

    ''updates the tree view with a modified process
    Public Sub VsUpdateProcess(ByVal Process As VsProcess)
        ' When the loop ends, p holds the last process it visited, so p is Nothing only when
        ' vsProcessList is empty. Any matching root node is removed, and a new root is added at
        ' the end of the tree.
        Dim p As VsProcess = Nothing
        Dim node As TreeNode, tn As TreeNode
        Dim tool As IVisionTool

        ''erase current tv process
        For Each p In vsGlobal.vsProcessList
            If p.ProcessName.ToLower = Process.ProcessName.ToLower Then
                For Each tn In tvProcess.Nodes
                    If tn.Text.ToLower = p.ProcessName.ToLower Then
                        tn.Remove()
                    End If
                Next
            End If
        Next
        ''create new
        node = New TreeNode
        node.Text = Process.ProcessName
        node.ImageIndex = 8
        node.SelectedImageIndex = 8
        node.Tag = ToolType.VsProcess
        tvProcess.Nodes.Add(node)
        ' Child nodes built here hold the tool object in Tag and the type name as Text, while
        ' UpdateTreeNode stores the tool type and the property name.
        If Not p Is Nothing Then
            For Each tool In Process.VisionToolList
                Dim newNode As New TreeNode
                Dim Alpha As ToolType = tool.Type
                newNode.Text = Alpha.ToString
                newNode.Tag = tool
                newNode.ImageIndex = CType(tool.Type, Integer)
                newNode.SelectedImageIndex = CType(tool.Type, Integer)
                node.Nodes.Add(newNode)
            Next
        End If
        UpdateToolBarConditionals()

    End Sub

    ''' <summary>
    ''' The process name is matched without regard to case. Only the first matching root is expanded
    ''' and selected.
    ''' </summary>
    Public Sub VsExpandProcess(ByVal ProcessName As String)
        Dim node As TreeNode

        'find the process node
        For Each node In tvProcess.Nodes
            'if process is selected
            If node.Text.ToLower = ProcessName.ToLower Then
                node.Expand()
                tvProcess.SelectedNode = node
                Exit For
            End If
        Next
        UpdateToolBarConditionals()
    End Sub

    ''' <summary>
    ''' Rebuilds the root list, which collapses every process back to its dummy child so each one
    ''' reloads its tool names on the next expand.
    ''' </summary>
    Public Sub VsToolNameChanged(ByVal oldName As String, ByVal newName As String)
        Console.WriteLine("Process " & oldName & "|" & newName)
        UpdateProcessList()
    End Sub

    ''tool removed from vision spreadsheet 
    Public Sub VsToolRemove(ByVal VisionToolName As String, ByVal VisionToolType As Int32)
        Dim proc As VsProcess
        Dim tool As IVisionTool
        Dim removed As Boolean = False

        ' Removing an item ends the For Each enumerators, so Continue While restarts the scan from
        ' the start. The loop ends only after a full pass finds no match, which removes every
        ' matching tool from every process.
        While True
            For Each proc In vsGlobal.vsProcessList
                For Each tool In proc.VisionToolList
                    ' Name and type must both match exactly, and the name comparison is
                    ' case-sensitive, unlike the process-name comparisons elsewhere.
                    If tool.Name = VisionToolName And tool.Type = VisionToolType Then
                        proc.VisionToolList.Remove(tool)
                        removed = True
                        Continue While
                    End If
                Next
            Next
            Exit While
        End While

        If removed Then
            initcontrol()
        End If

    End Sub
#End Region


#Region " Enumerated Types "

    ''' <summary>
    ''' The toolbar handler parses each button's Tag string with Enum.Parse, so a button's Tag must
    ''' hold one of these member names.
    ''' </summary>
    Private Enum AppAction As Int32
        FileNewProcess
        FileRemoveProcess
        FileRunProcess
        FileStepProcess
        FileLoopProcess
        FileLoopProcessNoError
        FileLoopProcessCount
        FileStopProcess
        FileUp
        FileDown
    End Enum

    ''' <summary>
    ''' Selects what MoveObject and MoveRootObject do with the selected item. Only MoveObject
    ''' handles remove.
    ''' </summary>
    Private Enum Pos
        up
        down
        remove
    End Enum


#End Region


#Region " Events Declarations "

    Public Event VsToolSelected(ByVal VisionToolNode As System.Windows.Forms.TreeNode)
    ''' <summary>
    ''' ClearGraphics and ClearProperties are True for a single run or the first run of a loop and
    ''' False on timer ticks. IgnoreErrors carries runMode.
    ''' </summary>
    Public Event VsToolRun(ByVal VisionToolNode As System.Windows.Forms.TreeNode, ByVal ClearGraphics As Boolean, ByVal ClearProperties As Boolean, ByVal IgnoreErrors As Boolean)
    Public Event VsModified()
    Public Event VsIsLocked()
#End Region



#Region " Private "
    ''' <summary>
    ''' Set while UpdateTreeNode expands a node itself, so the BeforeExpand handler does not clear
    ''' and rebuild the same node again.
    ''' </summary>
    Private noExpandEvent As Boolean = False
    ''' <summary>
    ''' True for the no-error and fixed-count loops. It is passed to listeners as IgnoreErrors.
    ''' </summary>
    Private runMode As Boolean = False
    ''' <summary>
    ''' When True, each timer tick counts down LoopCountLast and stops the loop when it reaches
    ''' zero.
    ''' </summary>
    Private isLoopCount As Boolean = True
    ''' <summary>
    ''' Number of runs for a fixed-count loop. It is also the default value shown in the prompt.
    ''' </summary>
    Private LoopCounter As Integer = 500
    ''' <summary>
    ''' Runs left in the current fixed-count loop.
    ''' </summary>
    Private LoopCountLast As Integer = 0

  ''intializes controls
  Private Sub initcontrol()
    ' Rebuilds the roots from vsProcessList and then sets the toolbar buttons to match the
    ' now-empty selection state.
    UpdateProcessList()
    UpdateToolBarConditionals()

  End Sub

  ''toolbar button click
  Private Sub tbProcess_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbProcess.ButtonClick
    Try
      If isLocked Then
        RaiseEvent VsIsLocked()
      Else
        ' An unknown Tag makes Enum.Parse throw. The Catch below shows that message in a box.
        Dim clickedItem As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString), AppAction)
        ExecuteAppAction(clickedItem)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

  End Sub

  ''' <summary>
  ''' Every action first checks the global lock. After the Select, toolbar state is refreshed,
  ''' including when a case leaves early with Exit Select.
  ''' </summary>
  Private Sub ExecuteAppAction(ByVal action As AppAction)
    If isLocked Then
      RaiseEvent VsIsLocked()
      Exit Sub
    End If

    ''perform action
    Select Case action
      Case AppAction.FileNewProcess
        Dim dlg As New dlgPrompt
        Dim result As DialogResult
        Dim proc As VsProcess, msg As String
        dlg.GplSetTitle = "Enter Process Name"
        dlg.GplSetDetail = "Process Name"
        dlg.SetImage(ilToolbar, 1)
        dlg.GplAskUser = ""
        result = dlg.ShowDialog()
        If result = DialogResult.OK Then
          'look for dupplicate
          For Each proc In vsProcessList
            ' Duplicates are checked without regard to case. Exit Select skips both the add and
            ' VsModified, but VsModified is still raised when the dialog is cancelled.
            If proc.ProcessName.ToLower = dlg.GplAskUser.ToLower Then
              msg = "Duplicate process name not allowed."
              MessageBox.Show(msg, "Duplicate Process!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
              Exit Select
            End If
          Next
          proc = New VsProcess
          proc.ProcessName = dlg.GplAskUser
          vsProcessList.Add(proc)
          UpdateProcessList()
        End If
        RaiseEvent VsModified()

      Case AppAction.FileRemoveProcess
        If tvProcess.SelectedNode Is Nothing Then Exit Select
        If tvProcess.SelectedNode.Parent Is Nothing Then
          RemoveProcess()
        Else
          MoveObject(Pos.remove)
        End If
        RaiseEvent VsModified()

      Case AppAction.FileRunProcess
        ' The flag is set only while RaiseEvent runs. Handlers run synchronously inside that call,
        ' so they see vsProcessIsRunning as True.
        vsToolBusy = False
        vsToolAbort = False
        vsProcessIsRunning = True
        RaiseEvent VsToolRun(tvProcess.SelectedNode, True, True, False)
        vsProcessIsRunning = False

      ' All three loop modes share this setup. Only the fixed-count mode skips the immediate first
      ' run and lets the timer make every run.
      Case AppAction.FileLoopProcess, AppAction.FileLoopProcessNoError, AppAction.FileLoopProcessCount
        runMode = False
        vsToolBusy = False
        vsToolAbort = False
        If action = AppAction.FileLoopProcessNoError Then
          runMode = True
        End If

        If action = AppAction.FileLoopProcessCount Then
          runMode = True
          isLoopCount = True
          lblCount.Visible = True
          Dim dlgValue As New dlgAskValue
          Dim result As DialogResult
          dlgValue.GplAskUser = CType(LoopCounter, String)
          dlgValue.GplSetTitle = "Enter number of samples?"
          dlgValue.GplSetDetail = "Numeric value > 0"
          result = dlgValue.ShowDialog()
          ' Cancelling or bad input leaves by Exit Select before the timer starts, but runMode,
          ' isLoopCount and the visible counter label are already set by then.
          If result <> DialogResult.OK Then Exit Select
          Try
            ' A string that is not numeric makes CType throw. With a value of zero or less, the
            ' timer still runs once, because LoopCountLast drops to zero or below on the first
            ' tick.
            LoopCounter = CType(dlgValue.GplAskUser, Integer)
            LoopCountLast = LoopCounter
          Catch ex As Exception
            MessageBox.Show("Invalid Input", "Numeric values only", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Select
          End Try
        Else
          ' Continuous loops run once right away, clearing graphics and properties, and then the
          ' timer repeats the run without clearing.
          RaiseEvent VsToolRun(tvProcess.SelectedNode, True, True, runMode)
          isLoopCount = False
          lblCount.Visible = False
        End If

        vsProcessIsRunning = True
        ' The interval is 10 ms plus the global delay. For example, a delay of 40 gives ticks
        ' every 50 ms.
        If vsProcessDelay > 0 Then
          TimerRunProcess.Interval = 10 + vsProcessDelay
        Else
          TimerRunProcess.Interval = 10
        End If
        TimerRunProcess.Enabled = True

      Case AppAction.FileStopProcess
        vsProcessIsRunning = False
        TimerRunProcess.Enabled = False

      Case AppAction.FileDown
        ' Root nodes move processes in vsProcessList, and child nodes move tools inside their
        ' process.
        If tvProcess.SelectedNode.Parent Is Nothing Then
          MoveRootObject(Pos.down)
        Else
          MoveObject(Pos.down)
        End If
        RaiseEvent VsModified()

      Case AppAction.FileUp
        If tvProcess.SelectedNode.Parent Is Nothing Then
          MoveRootObject(Pos.up)
        Else
          MoveObject(Pos.up)
        End If
        RaiseEvent VsModified()

    End Select

    UpdateToolBarConditionals()

  End Sub

  ''removes a process from list and tree view
  Private Sub RemoveProcess()
    ' Asks for confirmation, then removes the first process whose name matches the selected root
    ' node without regard to case. The tree node is removed and the roots are rebuilt only when a
    ' list entry was found.
    Dim proc As VsProcess
    Dim result As DialogResult
    Dim msg As String, remFlag As Boolean
    If tvProcess.SelectedNode Is Nothing Then Exit Sub
    If tvProcess.SelectedNode.Parent Is Nothing Then
      msg = "You are about the remove '" & tvProcess.SelectedNode.Text & "' Process" & vbCrLf
      msg &= "and all of its sub components." & vbCrLf
      msg &= "Do you want to continue?"
      result = MessageBox.Show(msg, "Remove Process?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      If result <> Windows.Forms.DialogResult.Yes Then Exit Sub
      remFlag = False
      For Each proc In vsProcessList
        If proc.ProcessName.ToLower = tvProcess.SelectedNode.Text.ToLower Then
          vsProcessList.Remove(proc)
          remFlag = True
          Exit For
        End If
      Next
      If remFlag Then
        tvProcess.SelectedNode.Remove()
        UpdateProcessList()
      End If
    End If
  End Sub


  ''' <summary>
  ''' Finds the selected tool in its parent process by converting the node text back to a tool name
  ''' and also matching the tool type. It then reorders or removes that tool in the process's list
  ''' and rebuilds the parent node's children.
  ''' </summary>
  Private Sub MoveObject(ByVal direction As Pos)
    Dim cNode As TreeNode
    Dim pNode As TreeNode
    Dim proc As VsProcess
    Dim tool As IVisionTool
    Dim index As Integer
    If tvProcess.SelectedNode Is Nothing Then Exit Sub
    If tvProcess.SelectedNode.Parent Is Nothing Then Exit Sub
    pNode = tvProcess.SelectedNode.Parent
    cNode = tvProcess.SelectedNode
    Dim found As Boolean = False
    ' The outer loop stops at the first process with the parent's name. If no tool matches there,
    ' nothing changes, but the parent node is still rebuilt.
    For Each proc In vsProcessList
      If proc.ProcessName.ToLower = tvProcess.SelectedNode.Parent.Text.ToLower Then
        tool = Nothing
        For Each tool In proc.VisionToolList
          If vsGetNameFromProperty(tvProcess.SelectedNode.Text).ToLower = tool.Name.ToLower AndAlso tvProcess.SelectedNode.Tag = tool.Type Then
            index = proc.VisionToolList.IndexOf(tool)
            found = True
            Exit For
          End If
        Next
        If Not found Then Exit For
        Select Case direction
          Case Pos.down
            ' Moving down inserts a copy two places ahead and then removes the original. For
            ' example, in [A,B,C] with A at index 0, inserting at 2 gives [A,B,A,C], and removing
            ' index 0 gives [B,A,C]. The last item fails the check (2+2 > 3) and stays put.
            If index + 2 <= proc.VisionToolList.Count Then
              proc.VisionToolList.Insert(index + 2, tool)
              proc.VisionToolList.RemoveAt(index)
            End If
          Case Pos.up
            ' Moving up inserts one place back, which shifts the original to index+1, and then
            ' removes it there. For example, B at index 1 in [A,B,C] becomes [B,A,B,C], and then
            ' [B,A,C].
            If index > 0 Then
              proc.VisionToolList.Insert(index - 1, tool)
              proc.VisionToolList.RemoveAt(index + 1)
            End If
          Case Pos.remove
            Dim msg As String, result As DialogResult
            msg = "You are about the remove the vision object from the" & vbCrLf
            msg &= "process list." & vbCrLf
            msg &= "Do you want to continue?"
            result = MessageBox.Show(msg, "Remove Vision Object?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.Yes Then
              proc.VisionToolList.RemoveAt(index)
            End If
        End Select
        Exit For
      End If
    Next

    ''update the tree view
    UpdateTreeNode(pNode)

    ' After a move, this searches the children of the current selection for a node with the moved
    ' tool's text and tag, and selects the first match.
    If direction <> Pos.remove Then
      For Each node As TreeNode In tvProcess.SelectedNode.Nodes
        If node.Text.ToLower = cNode.Text.ToLower AndAlso node.Tag = cNode.Tag Then
          tvProcess.SelectedNode = node
          Exit For
        End If
      Next
    End If

  End Sub

  ''moves a process up or down
  Private Sub MoveRootObject(ByVal direction As Pos)
    ' Same insert-then-remove reorder as MoveObject, applied to the global process list. The
    ' position is counted by hand in index, because the loop walks the list directly.
    Dim cNode As TreeNode
    Dim pNode As TreeNode
    Dim found As Boolean = False
    Dim proc As VsProcess
    Dim rootNode As TreeNode
    Dim index As Integer = 0

    If tvProcess.SelectedNode Is Nothing Then Exit Sub
    If Not tvProcess.SelectedNode.Parent Is Nothing Then Exit Sub
    pNode = tvProcess.SelectedNode
    cNode = tvProcess.SelectedNode
    For Each proc In VsGlobal.vsProcessList
      If proc.ProcessName.ToLower = tvProcess.SelectedNode.Text.ToLower Then
        Select Case direction
          Case Pos.down
            ' Down is refused for the last process. For example, with 3 processes, index 2 gives 4
            ' > 3.
            If index + 2 <= VsGlobal.vsProcessList.Count Then
              VsGlobal.vsProcessList.Insert(index + 2, proc)
              VsGlobal.vsProcessList.RemoveAt(index)
            End If
          Case Pos.up
            If index > 0 Then
              VsGlobal.vsProcessList.Insert(index - 1, proc)
              VsGlobal.vsProcessList.RemoveAt(index + 1)
            End If
        End Select
        Exit For
      End If
      index += 1
    Next

    ''update the tree view
    UpdateProcessList()

    ' UpdateProcessList built new nodes, so the moved process is selected again by matching its
    ' text and tag.
    For Each rootNode In tvProcess.Nodes
      If rootNode.Text.ToLower = cNode.Text.ToLower AndAlso rootNode.Tag = cNode.Tag Then
        tvProcess.SelectedNode = rootNode
        Exit For
      End If
    Next

  End Sub

  ''updates the process list
  Private Sub UpdateProcessList()
    Dim node As TreeNode
    Dim proc As VsProcess
    ' Every root is rebuilt, so all tool children and expansion state are discarded.
    tvProcess.Nodes.Clear()
    For Each proc In vsProcessList
      node = New TreeNode
      node.Tag = ToolType.VsProcess
      node.Text = proc.ProcessName
      node.ImageIndex = 8
      node.SelectedImageIndex = 8
      tvProcess.Nodes.Add(node)
      ' The empty child makes the tree draw an expand button. Expanding the node fires
      ' BeforeExpand, which replaces this child with the real tool nodes.
      node.Nodes.Add(New TreeNode) ''adds dummy
    Next
  End Sub

  ''tree selection changed
  Private Sub tvProcess_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvProcess.AfterSelect

  End Sub

  ''user is trying to expand process tree
  Private Sub tvProcess_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvProcess.BeforeExpand
    ' Skipped while UpdateTreeNode is expanding the node itself, which would otherwise clear and
    ' rebuild it again.
    If noExpandEvent Then Exit Sub
    Me.UpdateTreeNode(e.Node)

  End Sub

  ''tool box item dragged and dropped in process tree
  Private Sub tvProcess_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvProcess.DragDrop
    ''if data is a toolbox item
    If e.Data.GetDataPresent("vsToolBoxItem", False) Then

      ' The lock is checked only for toolbox drops, and before any change to the tree or process
      ' list.
      If isLocked Then
        RaiseEvent VsIsLocked()
        Exit Sub
      End If

      Dim proc As VsProcess
      Dim processTn As TreeNode
      Dim toolTn As TreeNode
      Dim pTree As TreeView
      Dim toolKind As ToolType
      Dim toolPt As Point
      Dim tool As IVisionTool, newTool As IVisionTool

      toolTn = CType(e.Data.GetData("vsToolBoxItem"), TreeNode)
      ' A dragged toolbox node with no parent is refused. Only child items of the toolbox can be
      ' dropped.
      If toolTn.Parent Is Nothing Then ''check to see if process is root node drop
        e.Effect = DragDropEffects.None
        Exit Sub
      End If
      pTree = CType(sender, TreeView)
      toolPt = pTree.PointToClient(New Point(e.X, e.Y))
      processTn = CType(sender, TreeView).GetNodeAt(toolPt)

      ''if root node is not selected process
      If Not processTn.Parent Is Nothing Then
        e.Effect = DragDropEffects.None
        Exit Sub
      End If

      ' The toolbox node's Tag is read as the tool kind, and its Text is used as the tool name for
      ' the lookup below.
      toolKind = CType(toolTn.Tag, ToolType)

      ''test don't allow an finder to be copied into process
      Select Case toolKind
        Case ToolType.VsFinderTemplate
          ''don't allow finder to be a copy level
          e.Effect = DragDropEffects.None
        Case Else
          Try
            ' Both lookups use the same name and kind. The reference from the second lookup is the
            ' one appended to the process.
            tool = vsGlobal.GetVisionToolRef(toolTn.Text, toolKind)
            If tool Is Nothing Then Exit Sub

            newTool = vsGlobal.GetVisionToolRef(toolTn.Text, toolKind)
            If newTool Is Nothing Then Exit Sub
            proc = GetProcessRef(processTn.Text)
            If proc Is Nothing Then Exit Sub

            'add new tool instance to selected process
            proc.VisionToolList.Add(newTool)

            'refresh process node
            UpdateTreeNode(processTn)

            RaiseEvent VsModified()
          Catch ex As Exception
            MessageBox.Show(ex.Message)
          End Try
      End Select

    End If

  End Sub

  ''toolbox item being dragged
  Private Sub tvProcess_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvProcess.DragOver

    ''allow drop copy of vision tools
    If e.Data.GetDataPresent("vsToolBoxItem", False) Then

      ' DragOver applies the same rules as DragDrop, so the cursor shows Copy only where a drop
      ' would be accepted.
      Dim dragNode As TreeNode = CType(e.Data.GetData("vsToolBoxItem"), TreeNode)
      Dim toolTn As TreeNode
      Dim pTree As TreeView
      Dim toolKind As ToolType
      Dim toolPt As Point

      ''check to see if process is root node drop
      If dragNode.Parent Is Nothing Then
        e.Effect = DragDropEffects.None
        Exit Sub
      End If
      pTree = CType(sender, TreeView)
      toolPt = pTree.PointToClient(New Point(e.X, e.Y))
      toolTn = CType(sender, TreeView).GetNodeAt(toolPt)

      ''if root node is not selected process
      If toolTn Is Nothing Then
        e.Effect = DragDropEffects.None
        Exit Sub
      End If
      ' Only a root process node is a valid target. Dropping on a tool node or on empty space
      ' shows no-drop.
      If Not toolTn.Parent Is Nothing Then
        e.Effect = DragDropEffects.None
        Exit Sub
      End If

      toolKind = CType(dragNode.Tag, ToolType)

      ''test don't allow an finder to be copied into process
      Select Case toolKind
        Case ToolType.VsFinderTemplate
          e.Effect = DragDropEffects.None
        Case Else
          e.Effect = DragDropEffects.Copy
      End Select

    End If
  End Sub

  ''pupulates a process with correct vision tool objects
  Public Sub UpdateTreeNode(ByVal node As TreeNode)
    ' Clears the node's children, then refills a root node from the matching process's tool list.
    ' Tool nodes get the property-style name as text and the tool type as tag and image. Any
    ' exception is shown in a message box instead of being passed on.
    Dim proc As VsProcess
    Dim tool As IVisionTool
    Dim childNode As TreeNode
    Try
      'add process node to tree
      node.Nodes.Clear()
      ' Only root nodes can be refilled. A child node gets a message and is left with no children.
      If node.Parent Is Nothing Then
        proc = GetProcessRef(node.Text)
        If proc Is Nothing Then Exit Sub

        'add all existing vision tool nodes to tree from process
        For Each tool In proc.VisionToolList
          childNode = New TreeNode
          childNode.Text = vsGetPropertyName(tool)
          childNode.Tag = tool.Type
          childNode.SelectedImageIndex = CType(tool.Type, Integer)
          childNode.ImageIndex = CType(tool.Type, Integer)
          node.Nodes.Add(childNode)
        Next

        ' node.Expand would fire BeforeExpand, which calls this method again. The flag stops that
        ' re-entry.
        noExpandEvent = True
        node.Expand()
        noExpandEvent = False
      Else
        MessageBox.Show("Cannot drop on child node")
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

  End Sub

  ''user wants to select the tool that exisit in another process
  Public Sub VsSelectNode(ByVal NodeName As String, ByVal Nodetype As Int32)
    ' Only processes whose tool nodes have been loaded can match, because collapsed roots hold
    ' only the dummy child. The first node with the same type and name is shown and selected.
    Dim processNode As TreeNode
    Dim node As TreeNode

    For Each processNode In tvProcess.Nodes
      For Each node In processNode.Nodes
        If node.Tag = CType(Nodetype, ToolType) AndAlso vsGetNameFromProperty(node.Text).ToLower = NodeName.ToLower Then
          node.EnsureVisible()
          tvProcess.SelectedNode = node
          Exit Sub
        End If
      Next
    Next
  End Sub

  Private Sub tvProcess_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvProcess.MouseDown
    ' Clicking empty space sets the selection to Nothing, so the toolbar is refreshed before the
    ' early exit.
    tvProcess.SelectedNode = tvProcess.GetNodeAt(e.X, e.Y)
    UpdateToolBarConditionals()
    If tvProcess.SelectedNode Is Nothing Then Exit Sub

    ' Only tool nodes raise VsToolSelected. Clicking a process node only updates the toolbar.
    If tvProcess.SelectedNode.Parent Is Nothing Then
      Exit Sub
    End If
    RaiseEvent VsToolSelected(tvProcess.SelectedNode)
  End Sub

  Private Sub FileRunContinousMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRunContinousMenuItem.Click
    ExecuteAppAction(AppAction.FileLoopProcess)
  End Sub

  ''update toolbar enable and disable
  Private Sub UpdateToolBarConditionals()

    ' No selection turns off every action. A process node allows all actions, with Run and Stop
    ' depending on the running flag. A tool node allows only remove and move.
    If tvProcess.SelectedNode Is Nothing Then
      tbRun.Enabled = False
      tbStop.Enabled = False
      tbRemoveProcess.Enabled = False
      tbUp.Enabled = False
      tbDown.Enabled = False
      RenameMenuItem.Enabled = False
    ElseIf tvProcess.SelectedNode.Tag = ToolType.VsProcess Then
      If vsProcessIsRunning Then
        tbRun.Enabled = False
        tbStop.Enabled = True
      Else
        tbRun.Enabled = True
        tbStop.Enabled = False
      End If
      tbUp.Enabled = True
      tbDown.Enabled = True
      tbRemoveProcess.Enabled = True
      RenameMenuItem.Enabled = True
    Else
      tbRun.Enabled = False
      tbStop.Enabled = False
      tbRemoveProcess.Enabled = True
      tbUp.Enabled = True
      tbDown.Enabled = True
      RenameMenuItem.Enabled = False
    End If

    ' The counter label is shown only while a timed loop is active.
    If Not TimerRunProcess.Enabled Then
      lblCount.Visible = False
    End If

  End Sub

  ''continously loop until stoped
  Private Sub TimerRunProcess_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerRunProcess.Tick
    ''test for reentry on timer
    If Not vsProcessIsRunning Then
      ' The flag may have been cleared by Stop while a tick was queued, so the timer shuts itself
      ' off here.
      TimerRunProcess.Enabled = False
      Exit Sub
    End If

    ' The timer is off while the run executes, so a slow run cannot stack more ticks. It is turned
    ' back on only after a successful run.
    TimerRunProcess.Enabled = False

    If tvProcess.SelectedNode Is Nothing Then GoTo leave
    If tvProcess.SelectedNode.Tag = ToolType.VsProcess Then
      RaiseEvent VsToolRun(tvProcess.SelectedNode, False, False, runMode)
      ' Loops run only while a process node is selected. If the selection is lost or moves to a
      ' tool, the timer stays off and the loop ends.
      If isLoopCount Then
        ' The run number shown is LoopCounter minus LoopCountLast plus one. With 5 runs, the first
        ' tick shows "1 of 5" and leaves 4. The fifth tick shows "5 of 5", leaves 0 and stops the
        ' loop.
        lblCount.Text = "Executing " & CType(LoopCounter - (LoopCountLast - 1), String) & " of " & CType(LoopCounter, String)
        LoopCountLast = LoopCountLast - 1
        If LoopCountLast <= 0 Then
          vsProcessIsRunning = False
          TimerRunProcess.Enabled = False
          GoTo leave
        End If
      End If
      TimerRunProcess.Enabled = True
    End If

leave:
    UpdateToolBarConditionals()

  End Sub

  Private Sub Process_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, tvProcess.KeyDown
    ' The Insert key starts the new-process prompt, whether the control or the tree has focus.
    If e.KeyCode = Windows.Forms.Keys.Insert Then
      ExecuteAppAction(AppAction.FileNewProcess)
    End If
  End Sub

  Private Sub TestProcessMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TestProcessMenuItem.Click
    ExecuteAppAction(AppAction.FileRunProcess)
  End Sub

  Private Sub HelpOnMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpOnMenuItem.Click
    Try
      ' Any exception from looking up or opening the help topic is ignored.
      Dim arg As String = VsGlobal.VsToolHelpLink(ToolType.VsProcess)
      PvOpenHelpTopic(arg)
    Catch ex As Exception

    End Try
  End Sub

  Private Sub FileRunContinousNoErrorMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRunContinousNoErrorMenuItem.Click
    ExecuteAppAction(AppAction.FileLoopProcessNoError)
  End Sub

  Private Sub FileRunFixedMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRunFixedMenuItem.Click
    ExecuteAppAction(AppAction.FileLoopProcessCount)
  End Sub

  Private Sub RenameMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameMenuItem.Click
    Dim dlg As New dlgAsk
    Dim result As DialogResult
    Dim proc As VsProcess

    ' Reads SelectedNode without a check, so a node must be selected first. The toolbar state
    ' enables this item only for process nodes.
    dlg.GplSetDetail = Me.tvProcess.SelectedNode.Text
    dlg.GplSetTitle = "Rename Process?"
    result = dlg.ShowDialog()
    If result <> DialogResult.OK Then Exit Sub

    'apply the new process name
    For Each proc In vsProcessList
      If proc.ProcessName.ToLower = Me.tvProcess.SelectedNode.Text.ToLower Then
        proc.ProcessName = dlg.GplAskUser
        Me.initcontrol()
        Exit For
      End If
    Next

    ' Sets the global modified flag even when no process matched the selected name.
    ModuleGlobal.VsProjectModified = True
    ' The tree's grandparent control must implement iVsm, or this cast throws.
    Dim parentControl As Control = Me.tvProcess.Parent.Parent
    CType(parentControl, iVsm).UpdateStatus(False)

  End Sub
#End Region
End Class
