''' <summary>
''' What the controls hosted in the main window call on it: refresh its title, menus and status.
''' </summary>
Public Interface iVsm
    Sub UpdateStatus(ByVal modifyOnly As Boolean)
End Interface
