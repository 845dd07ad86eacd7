''' <summary>
''' Mirrors a set of boolean options of a Vs.RobotCalibration object into checkboxes and writes
''' every change straight back to that object. VsSetForm stores the caller's object and calls
''' updateForm. updateForm copies the flags into the checkboxes and, when GPLCOMM is active, limits
''' which joint checkboxes are enabled based on a value read through ReadDataId. Each CheckedChanged
''' handler calls updateCalObject, which copies all twelve checkboxes back at once. The shared
''' noUpdate flag suppresses that write-back while the form itself is setting checkboxes.
''' </summary>
Public Class dlgAdvancedOptions
    ''' <summary>
    ''' Set by VsSetForm and dereferenced by every handler, so VsSetForm must run before the user
    ''' can toggle any checkbox.
    ''' </summary>
    Private localCalObject As Vs.RobotCalibration
    ''' <summary>
    ''' Starts True so that CheckedChanged events raised while the designer code sets initial states
    ''' do nothing while localCalObject is still Nothing.
    ''' </summary>
    Private noUpdate As Boolean = True

    Public Sub New()
        noUpdate = True
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        noUpdate = False
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub VsSetForm(ByVal CalObject As Vs.RobotCalibration)
        localCalObject = CalObject
        updateForm()
    End Sub

    Private Sub updateForm()
        Dim errCode As Integer
        ' Without this guard, the first assignment below would fire its handler, and
        ' updateCalObject would copy the other, still stale checkboxes into the object,
        ' overwriting flags before they are read.
        noUpdate = True
        chkAutoFree.Checked = localCalObject.vsAutoFreeRobot
        chkAutoLocate.Checked = localCalObject.vsAutoLocate
        chkAutoMove.Checked = localCalObject.vsAutoMoveRobot
        chkAvgZ.Checked = localCalObject.vsUseAvgZ
        chkUseZ.Checked = localCalObject.vsUseZ

        chkJt1.Checked = localCalObject.vsAutoFreeJt1
        chkJt2.Checked = localCalObject.vsAutoFreeJt2
        chkJt3.Checked = localCalObject.vsAutoFreeJt3
        chkJt4.Checked = localCalObject.vsAutoFreeJt4
        chkJt5.Checked = localCalObject.vsAutoFreeJt5
        chkJt6.Checked = localCalObject.vsAutoFreeJt6

        If (GPLCOMM.IsActive) Then
            Try
                Dim robotSize As Integer
                ' The value read is matched against 1 to 6 below, and for a value n the joint
                ' checkboxes above n are disabled. For example, 3 leaves chkJt1 to chkJt3 enabled,
                ' and any other value leaves all six enabled.
                robotSize = CInt(ReadDataId(2000, 1, 0, 0, errCode))
                ' All six are re-enabled first so that a smaller value from an earlier call does
                ' not leave extra boxes disabled.
                chkJt1.Enabled = True
                chkJt2.Enabled = True
                chkJt3.Enabled = True
                chkJt4.Enabled = True
                chkJt5.Enabled = True
                chkJt6.Enabled = True
                Select Case robotSize
                    Case 1
                        chkJt2.Enabled = False
                        chkJt3.Enabled = False
                        chkJt4.Enabled = False
                        chkJt5.Enabled = False
                        chkJt6.Enabled = False
                    Case 2
                        chkJt3.Enabled = False
                        chkJt4.Enabled = False
                        chkJt5.Enabled = False
                        chkJt6.Enabled = False
                    Case 3
                        chkJt4.Enabled = False
                        chkJt5.Enabled = False
                        chkJt6.Enabled = False
                    Case 4
                        chkJt5.Enabled = False
                        chkJt6.Enabled = False
                    Case 5
                        chkJt6.Enabled = False
                    Case 6
                End Select
            Catch ex As Exception

            End Try

        End If
        noUpdate = False

    End Sub

    ''' <summary>
    ''' Copies every flag whichever checkbox changed. Disabled joint checkboxes still contribute
    ''' their Checked value.
    ''' </summary>
    Private Sub updateCalObject()
        localCalObject.vsAutoFreeRobot = chkAutoFree.Checked
        localCalObject.vsAutoLocate = chkAutoLocate.Checked
        localCalObject.vsAutoMoveRobot = chkAutoMove.Checked
        localCalObject.vsUseAvgZ = chkAvgZ.Checked
        localCalObject.vsUseZ = chkUseZ.Checked

        localCalObject.vsAutoFreeJt1 = chkJt1.Checked
        localCalObject.vsAutoFreeJt2 = chkJt2.Checked
        localCalObject.vsAutoFreeJt3 = chkJt3.Checked
        localCalObject.vsAutoFreeJt4 = chkJt4.Checked
        localCalObject.vsAutoFreeJt5 = chkJt5.Checked
        localCalObject.vsAutoFreeJt6 = chkJt6.Checked
    End Sub
    Private Sub chkAutoFree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoFree.CheckedChanged
        ' Returns early while updateForm or the constructor is setting checkboxes, and each
        ' handler below follows the same rule.
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkAutoMove_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoMove.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkAutoLocate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoLocate.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkUseZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseZ.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkAvgZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAvgZ.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt1.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt2.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt3.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt4.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt5.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

    Private Sub chkJt6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJt6.CheckedChanged
        If (noUpdate) Then Exit Sub
        updateCalObject()
    End Sub

End Class
