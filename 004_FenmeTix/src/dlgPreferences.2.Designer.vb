Partial Class dlgPreferences
    Inherits System.Windows.Forms.Form

End Class
