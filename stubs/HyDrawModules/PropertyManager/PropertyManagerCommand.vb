' Plain stand-in for the product's companion module "HyDrawCAD PropertyManager.dll": the PropertyManager command,
' which shows the selected symbol's or connection's data (item ID, type, property groups, design note).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_InsertSymbol
Imports HyDrawStubModules

Namespace HyDrawCAD900_PropertyManager
    Public Class PropertyManagerCommand
        <CommandMethod("PropertyManager")> Public Sub PropertyManager()
            InDrawing(Function(tr)
                          Dim objs = Pick(tr, "Select a symbol or connection: ", "SC", OpenMode.ForRead)
                          If objs.Count = 0 Then Say("Property Manager: no symbol selected.") : Return False
                          Dim e = objs(0)
                          Dim sp As New SymbolProperty(Doc())
                          Say("Property Manager: " & Label(e) & If(TypeOf e Is BlockReference, ", component type " & sp.GetComponentType(e), ""))
                          Dim all = Props(e)
                          For Each p In all : Say(String.Format("  [{0}] {1} = {2}", p(0), p(1), p(2))) : Next
                          Dim note As String = sp.ReadDesignNote(e)
                          If Not String.IsNullOrEmpty(note) Then Say("  Design note: " & note)
                          Say(String.Format("Property Manager: {0} properties.", all.Count))
                          Return False
                      End Function)
        End Sub
    End Class
End Namespace
