Imports System.Reflection

''' <summary>
''' The program's title, version, build date, copyright, description and location, read from the
''' assembly's attributes (set in the project file); the build date is that of the assembly file.
''' </summary>
Public Class AssemblyInfo
    Private ReadOnly asm As [Assembly] = [Assembly].GetExecutingAssembly()

    Private Function Attribute(Of T As System.Attribute)() As T
        Return CType(System.Attribute.GetCustomAttribute(asm, GetType(T)), T)
    End Function

    Public ReadOnly Property Title() As String
        Get
            Return Attribute(Of AssemblyTitleAttribute)().Title
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return asm.GetName().Version.ToString
        End Get
    End Property

    Public ReadOnly Property BuildDate() As String
        Get
            Return System.IO.File.GetLastWriteTime(asm.Location).ToString
        End Get
    End Property

    Public ReadOnly Property Copyright() As String
        Get
            Return Attribute(Of AssemblyCopyrightAttribute)().Copyright
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return Attribute(Of AssemblyDescriptionAttribute)().Description
        End Get
    End Property

    Public ReadOnly Property CodeBase() As String
        Get
            Return asm.CodeBase
        End Get
    End Property
End Class
