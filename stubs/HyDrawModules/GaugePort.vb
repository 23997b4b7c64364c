' Plain stand-in for the product module HyDrawCAD_GaugePort: puts a numbered gauge port (a square with "G<n>",
' XData "HyDrawGaugePort" = connection handle) on the picked connection, at the point of it nearest the pick.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_GaugePort
    Public Class EditSymbolPort
        Const App As String = "HyDrawGaugePort"

        Public Sub InsertGaugePort()
            InDrawing(Function(tr)
                          Dim cons = Pick(tr, "Select the connection: ", "C", OpenMode.ForRead)
                          If cons.Count = 0 Then Say("Gauge port: no connection selected.") : Return False
                          Dim spot = AskPoint("Gauge port location: ")
                          If spot Is Nothing Then Return False
                          Dim v = Vertices(CType(cons(0), Polyline))
                          Dim at = Enumerable.Range(1, v.Count - 1).Select(Function(i) Nearest(v(i - 1), v(i), spot.Value)).OrderBy(Function(p) p.DistanceTo(spot.Value)).First()
                          Dim n = Entities(tr, "").Where(Function(e) XValue(e, App) IsNot Nothing AndAlso TypeOf e Is DBText).Count() + 1
                          Dim sq = AddPolyline(tr, {New Point3d(at.X - 1.5, at.Y - 1.5, 0), New Point3d(at.X + 1.5, at.Y - 1.5, 0), New Point3d(at.X + 1.5, at.Y + 1.5, 0), New Point3d(at.X - 1.5, at.Y + 1.5, 0)})
                          sq.Closed = True
                          SetXValue(tr, sq, App, cons(0).Handle.ToString())
                          SetXValue(tr, AddText(tr, at + New Vector3d(2.5, 2.5, 0), "G" & n), App, cons(0).Handle.ToString())
                          Say(String.Format("Gauge port G{0} on {1} at {2},{3}.", n, Label(cons(0)), Num(at.X), Num(at.Y)))
                          Return True
                      End Function)
        End Sub

        Private Shared Function Nearest(a As Point3d, b As Point3d, p As Point3d) As Point3d
            Dim d = a.GetVectorTo(b)
            If d.Length < 0.000001 Then Return a
            Dim t = Math.Max(0, Math.Min(1, a.GetVectorTo(p).DotProduct(d) / d.DotProduct(d)))
            Return a + d * t
        End Function
    End Class
End Namespace
