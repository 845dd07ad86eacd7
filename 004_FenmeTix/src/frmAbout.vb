Imports System.ComponentModel
Imports System.Reflection

Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        InitForm()
    End Sub

    Private Sub InitForm()
        lblCopyRight.Text = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetEntryAssembly.Location).LegalCopyright

        Dim currentAssembly As [Assembly]
        Dim s As String
        Dim ver As String = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion
        s = "Version: " + ver
        ' Reports the bitness of the running process, not of the operating system.
        If Environment.Is64BitProcess Then
            s &= " 64-bit"
        Else
            s &= " 32-bit"
        End If
        lblInfo.Text = s

        ' The LegalTrademarks field carries the build date here.
        ver = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LegalTrademarks
        lblBuildDate.Text = "Build Date: " + ver

        Try
            ' A missing or unreadable logo file is ignored, and the designer's image stays.
            PreciseLogo.Image = System.Drawing.Image.FromFile(AppDir + "\Oem\oem_logo.jpg")
        Catch ex As Exception

        End Try

        Dim assemblies As AppDomain = AppDomain.CurrentDomain
        Dim sAssemblies As String = ""
        For Each currentAssembly In assemblies.GetAssemblies()
            ' A full name such as "Name, Version=…, Culture=…, PublicKeyToken=…" yields four
            ' lines, and every line after the first keeps its leading space.
            Dim assemblyToken() As String = currentAssembly.FullName.Split(","c)
            Dim i As Integer
            For i = 0 To assemblyToken.Length - 1
                sAssemblies &= assemblyToken(i) & vbCrLf
            Next i
            ' An assembly with no file (a dynamic or in-memory one) has no build date to read.
            Dim assemblyBuildDate As String = ""
            If Not currentAssembly.IsDynamic AndAlso currentAssembly.Location <> "" Then assemblyBuildDate = FileVersionInfo.GetVersionInfo(currentAssembly.Location).LegalTrademarks
            ' Trimming makes a whitespace-only field count as no date.
            assemblyBuildDate = assemblyBuildDate.Trim()
            If assemblyBuildDate <> "" Then
                sAssemblies &= " Build Date=" & assemblyBuildDate & vbCrLf
            End If
            ' A blank line separates each assembly's block.
            sAssemblies &= vbCrLf
        Next
        txtInfo.Text = sAssemblies
    End Sub
    Public Sub PvMultiInstance(ByVal isMulti As Boolean)
        ' False leaves the label's designer text unchanged.
        If isMulti = True Then
            lblMultiInstance.Text = "Multi Instance Enabled"
        End If
    End Sub
End Class
