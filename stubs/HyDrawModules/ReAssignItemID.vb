' Plain stand-in for the product module HyDrawCAD_ReAssignItemID: renumbers the symbols' item IDs in reading order
' (top to bottom, left to right) from a number the user gives, and redraws the balloons.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol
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

        ' Redraws the item-ID balloon of every symbol and port and erases the balloons whose owner is gone.
        Public Sub UpdateItemIDBalloon()
            InDrawing(Function(tr)
                          Dim sp As New SymbolProperty(Doc())
                          Dim syms = Entities(tr, "").Where(AddressOf sp.IsValidSymbol).Cast(Of BlockReference)().ToList()
                          For Each b In syms : sp.ReDrawSymbolsBalloons(tr, b, False) : Next
                          sp.DeleteAllUnUsedBalloons(tr)
                          Say(String.Format("Update balloons: balloons of {0} symbols redrawn.", syms.Count))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
