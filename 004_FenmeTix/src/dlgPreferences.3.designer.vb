Partial Public Class dlgPreferences
    Inherits System.Windows.Forms.Form

End Class
