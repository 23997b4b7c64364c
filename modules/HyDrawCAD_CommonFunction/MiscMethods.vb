Namespace HyDrawCAD_CommonFunction

    Public Class MiscMethods
        ''' <summary>Shows the command prompt again after a dialog or a prompt sequence.</summary>
        Public Shared Sub acedPostCommandPrompt()
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If doc IsNot Nothing Then doc.Editor.WriteMessage(vbLf)
        End Sub
    End Class

End Namespace
