''' <summary>
''' Edits a finder template's mask over its image: the left mouse button paints parts out of the
''' template (tinted), the right button paints them back in. OK keeps the edited mask.
''' </summary>
Public Class dlgEditTemplate
    Inherits System.Windows.Forms.Form

    Private picTemplate As New PictureBox
    Private templateImage() As Byte
    Private templateMask(,) As Byte
    Private imageWidth As Integer
    Private imageHeight As Integer

    Public Sub New()
        MyBase.New()
        Me.Text = "Edit Template Mask"
        Me.ClientSize = New Size(400, 400)
        picTemplate.SizeMode = PictureBoxSizeMode.StretchImage
        picTemplate.SetBounds(0, 0, 400, 360)
        picTemplate.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        AddHandler picTemplate.MouseDown, AddressOf picTemplate_Mouse
        AddHandler picTemplate.MouseMove, AddressOf picTemplate_Mouse
        Dim btnOK As New Button
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(230, 368, 75, 24)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Dim btnCancel As New Button
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(315, 368, 75, 24)
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {picTemplate, btnOK, btnCancel})
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>Image holds Width x Height gray bytes, row by row; Mask is (row, column), 0 leaves a pixel out.</summary>
    Public Sub GPLInitData(ByVal Image() As Byte, ByVal Mask(,) As Byte, ByVal Width As Integer, ByVal Height As Integer)
        templateImage = Image
        templateMask = CType(Mask.Clone, Byte(,))
        imageWidth = Width
        imageHeight = Height
        DrawTemplate()
    End Sub

    Public Sub GplGetMask(ByRef Mask(,) As Byte)
        Mask = templateMask
    End Sub

    Private Sub DrawTemplate()
        Dim bmp As New Bitmap(Math.Max(imageWidth, 1), Math.Max(imageHeight, 1))
        For y As Integer = 0 To imageHeight - 1
            For x As Integer = 0 To imageWidth - 1
                Dim v As Integer = templateImage(y * imageWidth + x)
                bmp.SetPixel(x, y, If(templateMask(y, x) = 0, Color.FromArgb(v \ 2 + 128, v \ 2, v \ 2), Color.FromArgb(v, v, v)))
            Next
        Next
        picTemplate.Image = bmp
    End Sub

    Private Sub picTemplate_Mouse(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left AndAlso e.Button <> MouseButtons.Right Then Exit Sub
        Dim cx As Integer = e.X * imageWidth \ Math.Max(picTemplate.Width, 1)
        Dim cy As Integer = e.Y * imageHeight \ Math.Max(picTemplate.Height, 1)
        For y As Integer = Math.Max(cy - 2, 0) To Math.Min(cy + 2, imageHeight - 1)
            For x As Integer = Math.Max(cx - 2, 0) To Math.Min(cx + 2, imageWidth - 1)
                templateMask(y, x) = If(e.Button = MouseButtons.Left, CByte(0), CByte(255))
            Next
        Next
        DrawTemplate()
    End Sub
End Class
