''' <summary>
''' What the controls hosted in the main window call on it: refresh its title, menus and status.
''' </summary>
Public Interface iVsm
    Sub UpdateStatus(Optional ByVal modifyOnly As Boolean = False)
End Interface
