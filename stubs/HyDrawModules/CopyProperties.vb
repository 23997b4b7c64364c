' Plain stand-in for the product module HyDrawCAD_CopyProperties: copies the property values of a source symbol
' (all but the item ID) to the symbols the user selects next, where they have the same properties.
Imports HyDrawStubModules

Namespace HyDrawCAD_CopyProperties
    Public Class ClsCopyProperty
        Public Sub CopyProperties()
            InDrawing(Function(tr)
                          Dim src = Pick(tr, "Select the source symbol: ", "S")
                          If src.Count = 0 Then Say("Copy properties: no source symbol.") : Return False
                          Dim values = Props(src(0)).Where(Function(p) Not p(1).Equals("ItemID", StringComparison.OrdinalIgnoreCase)).ToList()
                          Dim targets = Pick(tr, "Select target symbols: ", "S", , False).Where(Function(t) t.ObjectId <> src(0).ObjectId).ToList()
                          Dim n = 0
                          For Each t In targets
                              For Each p In values
                                  If SetProp(t, p(1), p(2)) Then n += 1
                              Next
                          Next
                          Say(String.Format("Copy properties: {0} values copied from {1} to {2} symbols.", n, Label(src(0)), targets.Count))
                          Return n > 0
                      End Function)
        End Sub
    End Class
End Namespace
