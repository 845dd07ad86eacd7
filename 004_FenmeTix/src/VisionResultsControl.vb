' A user control that shows vision tool results in one list view and per-tool timings in a second
' list view, with a toolbar button that swaps which one is visible. VsUpdateResults shallow-copies
' the tool list into LastResults, rebuilds both lists and resets the shared last-display
' coordinates in ModuleGlobal. The other toolbar buttons map their Tag text onto AppAction and
' either copy the results list to the clipboard or save it to a file, both as comma-delimited text
' from GetOutputStringFromLV. Selecting a result row reads its position columns back as numbers
' and raises VsResultSelected with the process name kept from the last update.
Imports System.ComponentModel
Imports System.IO
Imports FenmeTix.ObmeRelInterface

#Region " Class Description "

''' <summary>
'''     Very simple user control to display results and tooltimes in a list view.
''' </summary>
#End Region

Public Class VisionResultsControl

    ''' <summary>
    ''' InitToolbar must run after InitializeComponent because it moves designer-created controls
    ''' (lblProcess, tbSeperate, ToolBar1); the timings list stays hidden until the toggle button is
    ''' pressed.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Init Toolbar
        Call InitToolbar(True)

        'The default view for the Results
        lvResults.Visible = True
        lvToolTimes.Visible = False

    End Sub

#Region " Member Variables "
    ''' <summary>
    ''' Shallow clone of the tool list from the last update; Nothing until VsUpdateResults first
    ''' runs, which GetOutputStringFromLV checks before exporting.
    ''' </summary>
    Dim LastResults As ArrayList
    ''' <summary>
    ''' The second space-separated word of the last process name, sent with VsResultSelected.
    ''' </summary>
    Dim LastProcessName As String = ""

#End Region

    ''' <summary>
    ''' Rebuilds both lists. ToolTimes and ToolTimeStamp are read through a counter that only
    ''' advances after a timing row is added, so once an index is out of range, that tool and every
    ''' later one get no timing row.
    ''' </summary>
    Public Sub VsUpdateResults(ByVal ProcessName As String, ByVal VisionToolList As Collections.ArrayList, ByVal ToolTimes() As Double, ByVal ToolTimeStamp() As Double)

        'Save the list of tools so that we can deal with 
        'persisting changes to the tool object, after processing.
        LastResults = VisionToolList.Clone

        'Parse out para
        Dim ProcNameList() As String = ProcessName.Split(New [Char]() {" "c})
        lblProcess.Text = ProcessName
        ' ProcessName needs at least one space: "Process 3" gives "3", but a name with no space
        ' throws here after the label has already been set.
        LastProcessName = ProcNameList(1).Trim

        ' Keeps the lvID column collapsed to zero width on every refresh.
        lvID.Width = 0
        lvResults.Items.Clear()
        lvToolTimes.Items.Clear()

        Dim count As Integer = 0
        Dim ToolEnum As IEnumerator
        ToolEnum = LastResults.GetEnumerator()
        While (ToolEnum.MoveNext())
            Dim T As IVisionTool = ToolEnum.Current

            'Vision Tool Times
            Try
                Dim ListItem As ListViewItem

                ListItem = New ListViewItem
                ListItem.Text = T.Name
                ' Each value is scaled by 1000 and shown to two decimals, for example 0.0123
                ' becomes "12.30".
                ListItem.SubItems.Add(Format(CDbl(ToolTimes(count)) * 1000, "0.00"))
                ListItem.SubItems.Add(Format(CDbl(ToolTimeStamp(count)) * 1000, "0.00"))
                Me.lvToolTimes.Items.Add(ListItem)

                count += 1
            Catch ex As Exception

            End Try

            'Vision Tool Results
            If Not T.Results Is Nothing Then 'CLayTeachTab non type processes have empty results lists...
                ' One row per result, with the property name as the row text. The column order
                ' must match the header in GetOutputStringFromLV, and the selection handler reads
                ' columns 3, 4 and 5 as X, Y and angle.
                Dim Result As Vs.VisionResult
                For Each Result In T.Results.Results
                    Dim ListItem As ListViewItem

                    ListItem = New ListViewItem
                    ListItem.Text = VsGlobal.vsGetPropertyName(T)
                    ListItem.SubItems.Add(Result.ObjectID)
                    ' ObjectIndex is shown one-based, so index 0 appears as 1.
                    ListItem.SubItems.Add(Result.ObjectIndex + 1)
                    ListItem.SubItems.Add(CSng(Result.Xpos))
                    ListItem.SubItems.Add(CSng(Result.Ypos))
                    ListItem.SubItems.Add(CSng(Result.Theta))
                    ListItem.SubItems.Add(CSng(Result.RobXPos))
                    ListItem.SubItems.Add(CSng(Result.RobYPos))
                    ListItem.SubItems.Add(CSng(Result.RobRollPos))

                    ' Only an InspectStatus of zero counts as Pass; any other value is shown as
                    ' Fail.
                    If Result.InspectStatus = 0 Then
                        ListItem.SubItems.Add("Pass")
                    Else
                        ListItem.SubItems.Add("Fail")
                    End If
                    ListItem.SubItems.Add(CSng(Result.InspectActual))

                    'Encapsulate misc additional data strings into one nice comma delimited list
                    If Not Result.sData Is Nothing Then
                        ' Joins sData with commas and no trailing comma, so {"a","b","c"} gives
                        ' "a,b,c". A Nothing sData adds an empty column, so every row keeps the
                        ' same column count.
                        Dim sMisc As String = ""
                        Dim x As Integer
                        For x = 0 To Result.sData.Length - 1
                            sMisc = sMisc & Result.sData(x).ToString
                            If x < (Result.sData.Length - 1) Then
                                sMisc = sMisc & ","
                            End If
                        Next
                        ListItem.SubItems.Add(sMisc)
                    Else
                        ListItem.SubItems.Add("")
                    End If

                    ListItem.SubItems.Add(Result.ObjectErrorCodeString)

                    Me.lvResults.Items.Add(ListItem)

                Next
            End If
        End While
        ' once all results have been updated in the listview
        ' set the last display results to invalid
        ' this is so that when a tool is "repeated" the display
        ' in CTeachSSGViewer is still refreshed
        ModuleGlobal.vsLastDisplayResultX = CSng(-1)
        ModuleGlobal.vsLastDisplayResultY = CSng(-1)
        ModuleGlobal.vsLastDisplayResultAngle = CSng(-1)

    End Sub

    ''' <summary>
    ''' Clears only the results rows; the timing rows and LastResults are left as they are.
    ''' </summary>
    Public Sub VsClearResults()

        lvResults.Items.Clear()

    End Sub

    ' to support highlighting the selection 
    ' default is a cross shape
    Public Event VsResultSelected(ByVal Pname As String, ByVal Xpos As Single, ByVal Ypos As Single, ByVal Angle As Single)

    ''' <summary>
    ''' Each button's Tag must hold an AppAction member name. A missing Tag or a failed Enum.Parse,
    ''' as well as any exception from saving or copying, is shown in an error message box.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            Dim action As AppAction

            'Get the action from the tag property
            action = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString), AppAction)

            ExecuteAppAction(action)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ExecuteAppAction(ByVal action As AppAction)
        Select Case action
            Case AppAction.FileCopy
                Call CopyToClipboard()

            Case AppAction.FileSave
                Call SaveToFile()
            Case AppAction.FileToggle
                ' Reads the toggle button's Pushed state after the click, so pressed shows timings
                ' and released shows results.
                If tbToggle.Pushed Then
                    lvResults.Visible = False
                    lvToolTimes.Visible = True
                Else
                    lvResults.Visible = True
                    lvToolTimes.Visible = False
                End If

        End Select
    End Sub

    Private Sub SaveToFile()

        SaveFileDialog1.Title = "Save Results Information:"
        SaveFileDialog1.Filter = "Comma Delimited (*.csv)|*.csv| All Files(*.*)|*.*"
        SaveFileDialog1.CheckPathExists = True

        Dim SaveResult As DialogResult = SaveFileDialog1.ShowDialog
        If SaveResult = Windows.Forms.DialogResult.OK Then
            Dim sFilename As String = SaveFileDialog1.FileName
            ' CreateText replaces any existing file. The writer is closed on both paths, and the
            ' rethrow sends the error to the toolbar handler's message box.
            Dim sw As StreamWriter = File.CreateText(sFilename)

            Try
                sw.WriteLine(GetOutputStringFromLV(True))
                sw.Close()
            Catch
                sw.Close()
                Throw
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds the text from the rows currently in lvResults, not from LastResults, which only
    ''' guards against exporting before any update. Errors while enumerating are swallowed and the
    ''' text built so far is returned.
    ''' </summary>
    Public Function GetOutputStringFromLV(ByVal IncludeHeader As Boolean, Optional ByVal IncludeTimeStamp As Boolean = False) As String
        Dim sRet As String = ""
        Dim EnumList As IEnumerator

        If IncludeHeader = True Then
            sRet = sRet & "Tool Name,Object ID,Object Index,Vis X,Vis Y,Vis Angle,Rob X, Rob Y, Rob Angle,Passed,Inspect Actual,Misc,Errors" & vbCrLf
        End If
        ' added for protection
        If LastResults Is Nothing Then
            Return sRet
        End If

        EnumList = lvResults.Items.GetEnumerator()
        Try
            While (EnumList.MoveNext())
                Dim item As ListViewItem = EnumList.Current
                If IncludeTimeStamp = True Then
                    ' Puts the current date and time at the start of each row when requested; the
                    ' header gets no matching column.
                    sRet = sRet & Now & ","
                End If
                Dim x As Integer
                For x = 0 To item.SubItems.Count - 1
                    sRet = sRet & item.SubItems(x).Text
                    If x < (item.SubItems.Count - 1) Then
                        sRet = sRet & ","
                    End If
                Next
                sRet = sRet & vbCrLf
            End While

        Catch ex As Exception
        End Try
        Return sRet
    End Function
    ''' <summary>
    ''' Always includes the header row, then confirms the copy with a message box.
    ''' </summary>
    Private Sub CopyToClipboard()

        Clipboard.SetDataObject(GetOutputStringFromLV(True))
        MessageBox.Show("Information stored in clipboard", "Copy To Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Places lblProcess on the toolbar just right of the separator and 3 pixels lower. Passing
    ''' False only repositions the label without adding it a second time.
    ''' </summary>
    Private Sub InitToolbar(ByVal initialize As Boolean)
        If initialize Then
            Me.ToolBar1.Controls.Add(Me.lblProcess)
        End If

        'If I do not include it the Seperate Width = 2 pixels. And I want it to move 3 pixels down.
        Me.lblProcess.Location = New System.Drawing.Point((Me.tbSeperate.Rectangle.X + Me.tbSeperate.Rectangle.Width), Me.tbSeperate.Rectangle.Y + 3)
        Me.lvID.Width = 0
    End Sub

    ' to support highlighting the selection 
    Private Sub lvResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvResults.SelectedIndexChanged

        Try
            If lvResults.SelectedItems.Count <= 0 Then
                Exit Sub
            End If
            Dim selItem As ListViewItem
            Dim Xpos As Single
            Dim Ypos As Single
            Dim Angle As Single

            selItem = lvResults.SelectedItems(0)
            ' Parses the displayed text back into numbers; if parsing fails, the exception is
            ' swallowed and no event is raised.
            Xpos = CSng(selItem.SubItems(3).Text)
            Ypos = CSng(selItem.SubItems(4).Text)
            Angle = CSng(selItem.SubItems(5).Text)

            ' Request the tool to refresh itself.
            RaiseEvent VsResultSelected(LastProcessName, Xpos, Ypos, Angle)

        Catch ex As Exception

        End Try

    End Sub

#Region "ApplicationActions"

    ''' <summary>
    ''' The member names must match the toolbar button Tag strings exactly, because they are looked
    ''' up with Enum.Parse.
    ''' </summary>
    Private Enum AppAction
        FileCopy
        FileSave
        FileToggle
    End Enum

#End Region

End Class
