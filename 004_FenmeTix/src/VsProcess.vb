' Holds a named process and the ArrayList of its tools as a serializable unit. vsKeyNumber is left
' out of serialization.
Imports ObmeRel
Imports System.Drawing.Design
Imports FenmeTix.ObmeRelInterface

<Serializable()> _
Public Class VsProcess
    Private vsProcessName As String
    Private vsProcessList As New ArrayList
    ''' <summary>
    ''' NonSerialized, so after deserialization this is 0.
    ''' </summary>
    <NonSerialized()> Public vsKeyNumber As Integer


    Public Property ProcessName() As System.String
        Get
            Return vsProcessName
        End Get
        Set(ByVal Value As System.String)
            vsProcessName = Value
        End Set

    End Property

    Public Property VisionToolList() As System.Collections.ArrayList
        Get
            ' Returns the live list, so edits by callers change this process.
            Return Me.vsProcessList
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            vsProcessList = Value
        End Set
    End Property


End Class

Public Delegate Sub WebBrowserEventHandler(ByVal sender As Object, ByVal e As WebBrowserEventArgs)
