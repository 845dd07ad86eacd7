Partial Class GPL_WebBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        Try
            MyBase.Dispose(disposing)
        Catch ex As Exception
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents browser As System.Windows.Forms.WebBrowser
    Friend WithEvents urlComboBox As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        browser = New System.Windows.Forms.WebBrowser
        urlComboBox = New System.Windows.Forms.ComboBox
        SuspendLayout()
        '
        'browser
        '
        browser.Dock = System.Windows.Forms.DockStyle.Fill
        browser.Location = New System.Drawing.Point(0, 21)
        browser.Size = New System.Drawing.Size(289, 273)
        browser.TabIndex = 0
        '
        'urlComboBox
        '
        urlComboBox.Dock = System.Windows.Forms.DockStyle.Top
        urlComboBox.Location = New System.Drawing.Point(0, 0)
        urlComboBox.Name = "urlComboBox"
        urlComboBox.Size = New System.Drawing.Size(289, 21)
        urlComboBox.TabIndex = 1
        '
        'WebBrowser
        '
        Controls.Add(browser)
        Controls.Add(urlComboBox)
        Name = "WebBrowser"
        Size = New System.Drawing.Size(289, 294)
        ResumeLayout(False)

    End Sub

End Class
