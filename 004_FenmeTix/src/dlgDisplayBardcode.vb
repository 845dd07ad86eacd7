''' <summary>
''' Dialog class that declares no members, fields or handlers of its own.
''' </summary>
Public Class dlgDisplayBardcode

End Class
