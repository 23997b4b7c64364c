' Plain stand-in for the product module HyDrawCAD_ReAssignItemID: renumbers the symbols' item IDs in reading order
' (top to bottom, left to right) from a number the user gives, and rewrites the balloons from their owners' values.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_ReAssignItemID
    Public Class AutoRename
        Public Sub ReAssignItemID()
            Dim start = AskNumber("First item number", 1)
            If start Is Nothing Then Return
            InDrawing(Function(tr)
                          Dim syms = Entities(tr, "S", OpenMode.ForWrite).Cast(Of BlockReference)().OrderByDescending(Function(b) Math.Round(b.Position.Y, 3)).ThenBy(Function(b) b.Position.X).ToList()
                          Dim n = CInt(start.Value)
                          For Each b In syms
                              Dim old = ItemID(b)
                              If SetItemID(b, CStr(n)) Then Say(String.Format("{0} -> {1} ({2})", If(old = "", "-", old), n, b.Name)) : n += 1
                          Next
                          Say(String.Format("Assign item ID: {0} symbols numbered.", n - CInt(start.Value)))
                          Return True
                      End Function)
            UpdateItemIDBalloon()
        End Sub

        ' A balloon carries XData "HyDrawBalloon": owner handle (hex), property internal name.
        Public Sub UpdateItemIDBalloon()
            InDrawing(Function(tr)
                          Dim all = Entities(tr, "")
                          Dim byHandle = all.ToDictionary(Function(e) e.Handle.ToString().ToUpperInvariant())
                          Dim n = 0, orphans = 0
                          For Each t In all.OfType(Of DBText)()
                              Dim rb = t.GetXDataForApplication("HyDrawBalloon")
                              If rb Is Nothing Then Continue For
                              Dim v = rb.AsArray()
                              Dim owner As Entity = Nothing
                              If Not byHandle.TryGetValue(CStr(v(1).Value).ToUpperInvariant(), owner) Then orphans += 1 : Continue For
                              Dim name = If(v.Length > 2, CStr(v(2).Value), "ItemID")
                              Dim value = StandIn.Value(owner, name)
                              If t.TextString <> value Then t.UpgradeOpen() : t.TextString = value : n += 1
                          Next
                          Say(String.Format("Update balloons: {0} balloons rewritten, {1} without their symbol.", n, orphans))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
