' Plain stand-in for the product's companion module "HyDrawCAD Connections.dll": the connection line commands the
' ribbon and the connector context menu send (PresLine ... CustomLine, StretchCon, MatchConProp, MergeConnections).
' A line is a polyline marked as a HyDraw connector, on the layer, colour and pattern of its connection type.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD900_Utility
Imports HyDrawStubModules

Namespace HyDrawCAD900_Connections
    Public Class ConnectionCommands
        <CommandMethod("PresLine")> Public Sub PresLine()
            DrawLine(0)
        End Sub
        <CommandMethod("ReservoirLine")> Public Sub ReservoirLine()
            DrawLine(1)
        End Sub
        <CommandMethod("SuctLine")> Public Sub SuctLine()
            DrawLine(2)
        End Sub
        <CommandMethod("ControlLine")> Public Sub ControlLine()
            DrawLine(3)
        End Sub
        <CommandMethod("DrainLine")> Public Sub DrainLine()
            DrawLine(4)
        End Sub
        <CommandMethod("WorkingLine")> Public Sub WorkingLine()
            DrawLine(5)
        End Sub

        ' A custom type (configured after the six fixed ones), chosen by its internal name.
        <CommandMethod("CustomLine")> Public Sub CustomLine()
            Dim custom = New ConnectionConfig().ConnectionLines.ConnectionTypes.Skip(6).Select(Function(t) t.InternalName).ToArray()
            If custom.Length = 0 Then Say("Custom line: no custom connection type is configured.") : Return
            Dim name = AskKeyword("Connection type", custom(0), custom)
            If name IsNot Nothing Then Draw(name)
        End Sub

        Private Sub DrawLine(index As Integer)
            Draw(New ConnectionConfig().ConnectionLines.ConnectionTypes(index).InternalName)
        End Sub

        Private Sub Draw(internalName As String)
            Dim pts As New List(Of Point3d)
            Dim first = AskPoint("Start point of the " & internalName & " line: ")
            If first Is Nothing Then Return
            pts.Add(first.Value)
            Do
                Dim o As New PromptPointOptions(vbLf & "Next point <done>: ")
                o.UseBasePoint = True : o.BasePoint = pts.Last() : o.AllowNone = True
                Dim r = Doc().Editor.GetPoint(o)
                If r.Status <> PromptStatus.OK Then Exit Do
                pts.Add(r.Value)
            Loop
            If pts.Count < 2 Then Say("Connection line needs two points.") : Return
            InDrawing(Function(tr)
                          Dim pl = AddPolyline(tr, pts)
                          MakeConnector(tr, pl, internalName)
                          Say(String.Format("{0} connection drawn on layer {1}: {2} points, length {3}.", internalName, pl.Layer, pts.Count, Num(PathLength(pl))))
                          Return True
                      End Function)
        End Sub

        ' Moves the connector vertex nearest to the picked point to a new point.
        <CommandMethod("StretchCon")> Public Sub StretchCon()
            InDrawing(Function(tr)
                          Dim cons = Pick(tr, "Select a connection: ", "C")
                          If cons.Count = 0 Then Say("Stretch: no connection selected.") : Return False
                          Dim pl = CType(cons(0), Polyline)
                          Dim near = AskPoint("Point of the connection to move: ")
                          If near Is Nothing Then Return False
                          Dim v = Vertices(pl)
                          Dim i = Enumerable.Range(0, v.Count).OrderBy(Function(k) v(k).DistanceTo(near.Value)).First()
                          Dim o As New PromptPointOptions(vbLf & "New point: ")
                          o.UseBasePoint = True : o.BasePoint = v(i)
                          Dim r = Doc().Editor.GetPoint(o)
                          If r.Status <> PromptStatus.OK Then Return False
                          pl.SetPointAt(i, New Point2d(r.Value.X, r.Value.Y))
                          Say(String.Format("Stretch: point {0} of {1} moved to {2},{3}; length {4}.", i + 1, Label(pl), Num(r.Value.X), Num(r.Value.Y), Num(PathLength(pl))))
                          Return True
                      End Function)
        End Sub

        ' Gives the selected connections the connection type (and so layer, colour, pattern) of a source connection.
        <CommandMethod("MatchConProp")> Public Sub MatchConProp()
            InDrawing(Function(tr)
                          Dim src = Pick(tr, "Select the source connection: ", "C")
                          If src.Count = 0 Then Say("Match connection: no source connection.") : Return False
                          Dim type = ConnectionType(src(0))
                          Dim targets = Pick(tr, "Select connections to change: ", "C", , False).Where(Function(t) t.ObjectId <> src(0).ObjectId).ToList()
                          For Each t In targets : MakeConnector(tr, CType(t, Polyline), type) : Next
                          Say(String.Format("Match connection: {0} connections made {1}.", targets.Count, type))
                          Return targets.Count > 0
                      End Function)
        End Sub

        ' Joins connections of one type that end where another begins (the selection, or all when none is made).
        <CommandMethod("MergeConnections")> Public Sub MergeConnections()
            InDrawing(Function(tr)
                          Dim cons = Pick(tr, "Select connections to merge <all>: ", "C")
                          If cons.Count = 0 Then cons = Entities(tr, "C", OpenMode.ForWrite)
                          Dim lines = cons.Cast(Of Polyline)().ToList()
                          Dim merged = 0
                          Dim found = True
                          While found
                              found = False
                              For Each a In lines
                                  For Each b In lines
                                      If a Is b OrElse ConnectionType(a) <> ConnectionType(b) Then Continue For
                                      Dim pts = Join(Vertices(a), Vertices(b))
                                      If pts Is Nothing Then Continue For
                                      Dim pl = AddPolyline(tr, pts)
                                      MakeConnector(tr, pl, ConnectionType(a))
                                      a.Erase() : b.Erase()
                                      lines.Remove(a) : lines.Remove(b) : lines.Add(pl)
                                      merged += 1 : found = True
                                      Exit For
                                  Next
                                  If found Then Exit For
                              Next
                          End While
                          Say(String.Format("Merge connections: {0} joins, {1} connections left.", merged, lines.Count))
                          Return merged > 0
                      End Function)
        End Sub

        ' The points of a and b as one path when an end of one is an end of the other, else Nothing.
        Private Shared Function Join(a As List(Of Point3d), b As List(Of Point3d)) As List(Of Point3d)
            Dim same = Function(p As Point3d, q As Point3d) p.DistanceTo(q) < 0.001
            If same(a.Last(), b(0)) Then Return a.Concat(b.Skip(1)).ToList()
            If same(a.Last(), b.Last()) Then Return a.Concat(Enumerable.Reverse(b).Skip(1)).ToList()
            If same(a(0), b.Last()) Then Return b.Concat(a.Skip(1)).ToList()
            If same(a(0), b(0)) Then Return Enumerable.Reverse(a).Concat(b.Skip(1)).ToList()
            Return Nothing
        End Function
    End Class
End Namespace
