' Plain stand-in for the product's companion module "HyDrawCAD PropertyManager.dll": the PropertyManager command
' opens the Property Manager palette (HyDrawCAD_PropertyManager) on the selected symbol or connection and lists its
' data (item ID, type, property groups, design note) on the command line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_InsertSymbol
Imports HyDrawStubModules

Namespace HyDrawCAD900_PropertyManager
    Public Class PropertyManagerCommand
        <CommandMethod("PropertyManager")> Public Sub PropertyManager()
            InDrawing(Function(tr)
                          Dim objs = Pick(tr, "Select a symbol or connection: ", "SC", OpenMode.ForRead)
                          If objs.Count = 0 Then Say("Property Manager: no symbol selected.") : Show(Nothing) : Return False
                          Dim e = objs(0)
                          Show(e.ObjectId)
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

        Private Shared Sub Show(id As ObjectId?)
            Try
                HyDrawCAD_PropertyManager.HyDrawPropertyManager.LoadPropertyManager()
                If id.HasValue Then HyDrawCAD_PropertyManager.HyDrawPropertyManager.ShowSymbolProperty(id.Value)
            Catch ex As System.Exception
                Say("Property Manager palette not shown: " & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
