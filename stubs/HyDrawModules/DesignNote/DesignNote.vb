' Plain stand-in for the product's companion module "HyDrawCAD DesignNote.dll" (namespace HyDrawCAD_DesignNote):
' a design-note icon is a DBText "N" beside its object, with XData "HyDrawDesignNote" = owner handle (hex).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports HyDrawStubModules

Namespace HyDrawCAD_DesignNote
    Public Class ClsDesignNote
        Friend Const App As String = "HyDrawDesignNote"

        ' Shows an icon beside every object that has a design note; when icons are shown, removes them.
        Public Sub ShowHideDesignNotes()
            InDrawing(Function(tr)
                          Dim icons = Entities(tr, "", OpenMode.ForWrite).Where(Function(e) XValue(e, App) IsNot Nothing).ToList()
                          If icons.Count > 0 Then
                              For Each i In icons : i.Erase() : Next
                              Say(String.Format("Design notes hidden: {0} icons removed.", icons.Count))
                              Return True
                          End If
                          Dim sp As New SymbolProperty(Doc())
                          Dim n = 0
                          For Each e In Entities(tr, "SC")
                              If String.IsNullOrEmpty(sp.ReadDesignNote(e)) Then Continue For
                              Dim br = TryCast(e, BlockReference)
                              Dim at = If(br IsNot Nothing, br.Position, CType(e, Polyline).GetPoint3dAt(0))
                              SetXValue(tr, AddText(tr, at + New Vector3d(3, 3, 0), "N"), App, e.Handle.ToString())
                              n += 1
                          Next
                          Say(String.Format("Design notes shown: {0} icons.", n))
                          Return n > 0
                      End Function)
        End Sub
    End Class

    Public Class HelperClass
        ' Moves the design-note icon of ent by the displacement (ent moved, its icon follows).
        Public Shared Sub RelocateDesignNoteIcon(tr As Transaction, ent As Entity, displacement As Matrix3d)
            Dim h = ent.Handle.ToString()
            For Each id As ObjectId In HyDrawStubModules.StandIn.ModelSpace(tr)
                Dim t = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                If t Is Nothing OrElse XValue(t, ClsDesignNote.App) <> h Then Continue For
                t.UpgradeOpen()
                t.TransformBy(displacement)
            Next
        End Sub
    End Class
End Namespace
