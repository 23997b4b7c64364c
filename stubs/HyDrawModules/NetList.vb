' Plain stand-in for the product module HyDrawCAD_NetList: finds the nets of the drawing (connectors joined end to
' end) and the symbol ports each one reaches, and shows them on the command line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_NetList
    Public Class CNetList
        Public Sub ShowNetList()
            InDrawing(Function(tr)
                          Dim cons = Entities(tr, "C").Cast(Of Polyline)().ToList()
                          Dim ports = Entities(tr, "S").Concat(Entities(tr, "P")).Cast(Of BlockReference)().SelectMany(Function(b) PortPoints(tr, b).Select(Function(p) New KeyValuePair(Of String, Point3d)(ItemID(b) & "." & p.Key, p.Value))).ToList()
                          Dim net(cons.Count - 1) As Integer
                          For i = 0 To cons.Count - 1 : net(i) = i : Next
                          Dim touches = Function(a As Polyline, b As Polyline) Vertices(a).Any(Function(p) Vertices(b).Any(Function(q) p.DistanceTo(q) < 0.001))
                          For i = 0 To cons.Count - 1
                              For j = i + 1 To cons.Count - 1
                                  If net(j) <> net(i) AndAlso touches(cons(i), cons(j)) Then
                                      Dim old = net(j)
                                      For k = 0 To cons.Count - 1
                                          If net(k) = old Then net(k) = net(i)
                                      Next
                                  End If
                              Next
                          Next
                          Dim nets = Enumerable.Range(0, cons.Count).GroupBy(Function(i) net(i)).ToList()
                          For n = 0 To nets.Count - 1
                              Dim pts = nets(n).SelectMany(Function(i) Vertices(cons(i))).ToList()
                              Dim reached = ports.Where(Function(p) pts.Any(Function(q) q.DistanceTo(p.Value) < 0.001)).Select(Function(p) p.Key).Distinct()
                              Say(String.Format("Net {0} ({1}, {2} connectors): {3}", n + 1, ConnectionType(cons(nets(n).First())), nets(n).Count(), If(reached.Any(), String.Join(", ", reached), "no ports")))
                          Next
                          Say(String.Format("Net list: {0} nets, {1} connectors.", nets.Count, cons.Count))
                          Return False
                      End Function)
        End Sub
    End Class
End Namespace
