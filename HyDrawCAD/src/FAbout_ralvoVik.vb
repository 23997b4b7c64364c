' A dialog that closes on Button1 and, once displayed, passes itself to
' CUtility.GetFormLocationAsPerScreen.
Imports VB = Microsoft.VisualBasic


Public Class FAbout_ralvoVik
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub fAbout_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Shown fires after the form first appears, later than Load, so the utility receives a
    ''' displayed form.
    ''' </summary>
    Private Sub fAbout_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD900_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
