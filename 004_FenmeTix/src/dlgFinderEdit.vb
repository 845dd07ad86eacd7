''' <summary>
''' Each toolbar click becomes a Modes value raised through FinderMethod, so event handlers do the
''' finder work, not this form. Closing only hides the form, keeping the instance reusable.
''' </summary>
Public Class dlgFinderEdit
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Toolbar Modes "
    Public Enum Modes
        FinderTrainMode = 0
        FinderFindMode = 1
        FinderTeach = 2
        FinderReTeach = 3
        FinderExecute = 4
    End Enum

    Public Event FinderMethod(ByVal Operation As Modes)

    Public Sub UpdateConditionals()

    End Sub

    Private Sub ExecuteAppAction(ByVal action As Modes)
        RaiseEvent FinderMethod(action)
        UpdateConditionals()
    End Sub

#End Region

    Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Try
            ' The button Tag text must be a Modes name or number, such as "FinderTeach" or "2"; a
            ' missing or unmatched Tag throws and ends in the message box below.
            Dim action As Modes = CType(CInt(System.Enum.Parse(GetType(Modes), e.Button.Tag.ToString)), Modes)
            ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub dlgFinderEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Hide()
        ' Cancelling the close stops the form from being disposed.
        e.Cancel = True
    End Sub
End Class
