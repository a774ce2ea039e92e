Imports IOLDT_C.modCommon

Public Class frmMain
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = cTitel
        Texts.SetLanguage(Me)
    End Sub
End Class
