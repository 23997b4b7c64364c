' Plain stand-in for the product module HyDrawCAD_CheckDesignStatus (log in, check the submitted design): compares
' the submission HyDrawCAD_CalneVelInterface keeps in the drawing with the drawing now.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_CheckDesignStatus.DesignJobs
    Public Class LoginFormInterface
        Public Sub ShowLoginForm()
            Dim user = AskString("QuickManifolds user name", Environment.UserName)
            If String.IsNullOrEmpty(user) Then Return
            InDrawing(Function(tr)
                          Dim rec = HyDrawCAD_CalneVelInterface.LoginFormInterface.Record(tr, False)
                          Dim v = If(rec Is Nothing OrElse rec.Data Is Nothing, New TypedValue() {}, rec.Data.AsArray())
                          If v.Length < 4 Then Say("Design status: no design of this drawing has been submitted.") : Return False
                          Dim syms = Entities(tr, "S").Count, cons = Entities(tr, "C").Count
                          Dim same = CInt(v(2).Value) = syms AndAlso CInt(v(3).Value) = cons
                          Say(String.Format("Design status for {0}: submitted by {1} on {2} with {3} symbols and {4} connections; the drawing now has {5} and {6}: {7}.",
                                            user, v(0).Value, v(1).Value, v(2).Value, v(3).Value, syms, cons, If(same, "unchanged", "changed since, submit again")))
                          Return False
                      End Function)
        End Sub
    End Class
End Namespace
