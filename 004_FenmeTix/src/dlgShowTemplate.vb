''' <summary>
''' Shows a trained finder template: its pixels, the parts its mask leaves out (tinted) and the
''' points the finder uses.
''' </summary>
Public Class dlgShowTemplate
    Inherits System.Windows.Forms.Form

    Private picTemplate As New PictureBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Finder Template"
        Me.ClientSize = New Size(320, 320)
        picTemplate.Dock = DockStyle.Fill
        picTemplate.SizeMode = PictureBoxSizeMode.Zoom
        Me.Controls.Add(picTemplate)
    End Sub

    ''' <summary>
    ''' Image holds Width x Height gray bytes, row by row; UsedPoints holds the points' x and y in
    ''' its rows, as many as the three counts (each a last index) give.
    ''' </summary>
    Public Sub GPLPlotData(ByVal UsedPoints(,) As Integer, ByVal Image() As Byte, ByVal Mask(,) As Byte, ByVal Width As Integer, ByVal Height As Integer, ByVal Points0 As Integer, ByVal Points1 As Integer, ByVal Points2 As Integer)
        Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
        For y As Integer = 0 To Height - 1
            For x As Integer = 0 To Width - 1
                Dim v As Integer = Image(y * Width + x)
                Dim masked As Boolean = Mask IsNot Nothing AndAlso y < Mask.GetLength(0) AndAlso x < Mask.GetLength(1) AndAlso Mask(y, x) = 0
                bmp.SetPixel(x, y, If(masked, Color.FromArgb(v \ 2 + 128, v \ 2, v \ 2), Color.FromArgb(v, v, v)))
            Next
        Next
        Dim count As Integer = (Points0 + 1) + (Points1 + 1) + (Points2 + 1)
        If UsedPoints IsNot Nothing Then
            For i As Integer = 0 To Math.Min(count, UsedPoints.GetLength(0)) - 1
                Dim px As Integer = UsedPoints(i, 0), py As Integer = UsedPoints(i, 1)
                If px >= 0 AndAlso py >= 0 AndAlso px < bmp.Width AndAlso py < bmp.Height Then bmp.SetPixel(px, py, Color.Lime)
            Next
        End If
        picTemplate.Image = bmp
    End Sub
End Class
