' Wraps a web browser control with an address combo box that keeps a list of visited URLs. Entries
' made by pressing Enter or by picking from the list go through Navigate, which sends any entry
' without "http" to a path on the host in IpAddress. After each navigation the combo box records
' the address, and the control raises NavigateComplete. Title changes are passed on as
' TitleChange. Both events carry a WebBrowserEventArgs that points back at this control.
Imports System.ComponentModel

Public Class GPL_WebBrowser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.Selectable, True)
    End Sub

    Public Event NavigateComplete As WebBrowserEventHandler
    Public Event TitleChange As WebBrowserEventHandler

    Private Sub browser_NavigateComplete2(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs) Handles browser.Navigated
        ' History is kept without duplicates, compared as exact strings, so the same page with a
        ' different case or trailing slash adds a new entry.
        If Not urlComboBox.Items.Contains(browser.Url.ToString()) Then
            urlComboBox.Items.Add(browser.Url.ToString())
        End If
        urlComboBox.Text = browser.Url.ToString()
        ' Raised only after the combo box shows the new address.
        RaiseEvent NavigateComplete(Me, New WebBrowserEventArgs(Me))
    End Sub

    Private Sub browser_TitleChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles browser.DocumentTitleChanged
        RaiseEvent TitleChange(Me, New WebBrowserEventArgs(Me))
    End Sub

    Private Sub urlComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles urlComboBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            Navigate(urlComboBox.Text)
        End If
    End Sub

    Private Sub urlComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles urlComboBox.SelectionChangeCommitted
        ' SelectionChangeCommitted fires only on a user's choice, so setting urlComboBox.Text
        ' after a navigation does not start another navigation.
        Navigate(urlComboBox.SelectedItem.ToString())
    End Sub

    Public ReadOnly Property LocationName() As String
        Get
            ' Returns the page title, not the address.
            Return browser.DocumentTitle
        End Get
    End Property

    Public Sub GplHideURL()
       urlComboBox.Visible = False
    End Sub

    Public ReadOnly Property LocationURL() As String
        Get
            Return browser.Url.ToString()
        End Get
    End Property

    Public Sub Navigate(ByVal url As String)
        If InStr(url, "http") = 0 Then
            ' An empty entry opens the controller's root page once IpAddress is
            ' set.
            If url.Length = 0 And IpAddress.Length <> 0 Then
                browser.Navigate("http://" & IpAddress & "/")
            Else
                ' Reached for any relative path, and for an empty entry, whenever IpAddress is
                ' empty.
                If IpAddress.Length = 0 Then
                    MessageBox.Show("Please set Client IP address in preferences.", "Set Client IP Address", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    browser.Navigate("http://" & IpAddress & "/" & url)
                End If
            End If
        Else
            browser.Navigate(url)
        End If
    End Sub

End Class

Public Class WebBrowserEventArgs
    ''' <summary>
    ''' Holds the control that raised the event, so handlers can read LocationURL or LocationName
    ''' from it.
    ''' </summary>
    Private webBrowserImpl As GPL_WebBrowser = Nothing

    Public Sub New(ByVal webBrowserImpl As GPL_WebBrowser)
        Me.webBrowserImpl = webBrowserImpl
    End Sub

    Public ReadOnly Property WebBrowser() As GPL_WebBrowser
        Get
            Return webBrowserImpl
        End Get
    End Property

End Class
