' Plain stand-in for the product module HyDrawCAD_RefreshProperties: refresh rewrites the symbols' property texts
' from their stored properties, update sets one property on selected symbols, purge removes property texts whose
' property the symbol no longer has.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol
Imports HyDrawStubModules

Namespace HyDrawCAD_RefreshProperties
    Public Class clsRefreshProperties
        Private Shared Function Texts(tr As Transaction, b As BlockReference) As List(Of AttributeReference)
            Return b.AttributeCollection.Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).ToList()
        End Function

        Public Sub RefreshProperties()
            InDrawing(Function(tr)
                          Dim sp As New SymbolProperty(Doc())
                          Dim syms = Entities(tr, "S").Cast(Of BlockReference)().ToList()
                          Dim changed = 0
                          For Each b In syms
                              Dim before = Texts(tr, b).Select(Function(a) a.TextString).ToList()
                              sp.UpdateAllDisplayPropertyValue(b.ObjectId)
                              changed += Texts(tr, b).Where(Function(a, i) a.TextString <> before(i)).Count()
                          Next
                          Say(String.Format("Refresh properties: {0} symbols, {1} property texts changed.", syms.Count, changed))
                          Return True
                      End Function)
        End Sub

        Public Sub UpdateProperties()
            Dim name = AskString("Property (internal name)", "ModelCode")
            If name Is Nothing Then Return
            Dim value = AskString("Value", "")
            If value Is Nothing Then Return
            InDrawing(Function(tr)
                          Dim syms = Pick(tr, "Select symbols: ", "S")
                          Dim n = syms.Where(Function(b) SetProp(b, name, value)).Count()
                          Say(String.Format("Update properties: {0} set to ""{1}"" on {2} of {3} symbols.", name, value, n, syms.Count))
                          Return n > 0
                      End Function)
        End Sub

        Public Sub HyDrawPurgeProperties()
            InDrawing(Function(tr)
                          Dim n = 0
                          For Each b In Entities(tr, "S").Cast(Of BlockReference)()
                              Dim names = Props(b).Select(Function(p) p(1)).ToList()
                              For Each a In Texts(tr, b)
                                  If a.Tag.Equals("ITEM#", StringComparison.OrdinalIgnoreCase) OrElse names.Contains(a.Tag, StringComparer.OrdinalIgnoreCase) Then Continue For
                                  a.UpgradeOpen() : a.Erase() : n += 1
                              Next
                          Next
                          Say(String.Format("Purge properties: {0} texts of removed properties erased.", n))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
