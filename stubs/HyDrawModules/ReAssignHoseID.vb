' Plain stand-in for the product module HyDrawCAD_ReAssignHoseID: numbers the drawing's connectors H1, H2, ... in
' reading order of their start points, kept in their XData "HyDrawHoseID" (the hose list reads it).
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_ReAssignHoseID
    Public Class AutoRename
        Public Sub ReAssignHoseID()
            Dim prefix = AskString("Hose ID prefix", "H")
            If prefix Is Nothing Then Return
            InDrawing(Function(tr)
                          Dim cons = Entities(tr, "C", OpenMode.ForWrite).Cast(Of Polyline)().OrderByDescending(Function(p) Math.Round(p.GetPoint3dAt(0).Y, 3)).ThenBy(Function(p) p.GetPoint3dAt(0).X).ToList()
                          For i = 0 To cons.Count - 1
                              SetXValue(tr, cons(i), "HyDrawHoseID", prefix & (i + 1))
                          Next
                          Say(String.Format("Assign hose ID: {0} connectors numbered {1}1 to {1}{0}.", cons.Count, prefix))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
