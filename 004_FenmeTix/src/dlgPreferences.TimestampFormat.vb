Option Strict Off
Option Explicit On
Imports System.Object
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Globalization.CultureInfo
Imports System.Security.Cryptography
Imports PVCOMM
Partial Public Class dlgPreferences
    Inherits System.Windows.Forms.Form

    Private Sub txtTimestampFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTimestampFormat.TextChanged
        vsTimeStampFormat = txtTimestampFormat.Text
        ' Each edit stores the pattern and renders the current time with it, so the sample
        ' always matches what was typed. A pattern that is not a date format leaves it blank.
        Try
            txtTimestampExample.Text = Now.ToString(vsTimeStampFormat)
        Catch ex As FormatException
            txtTimestampExample.Text = ""
        End Try
    End Sub


End Class
