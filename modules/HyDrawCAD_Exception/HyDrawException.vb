Namespace HyDrawCAD_Exception

    ''' <summary>Shows a HyDraw notice on the command line of the active drawing.</summary>
    Public Class HyDrawException
        Public Sub ShowHyDrawMessage(ByVal message As String)
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If doc IsNot Nothing Then doc.Editor.WriteMessage(vbLf & message & vbLf)
        End Sub
    End Class

End Namespace
