Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol

Namespace HyDrawCAD_CommonFunctions

    ''' <summary>Makes symbols take their colour from their layer: the reference ByLayer, its definition's entities ByBlock.</summary>
    Public Class LayerSettings
        ''' <summary>
        ''' Recolours one reference only; the id list ignores the transaction it is handed.
        ''' </summary>
        Public Sub ChangeSymbolToNonColorForInsert(ByVal doc As Document, ByVal id As ObjectId)
            Recolour(doc, Function(tr) New List(Of ObjectId) From {id})
        End Sub

        ''' <summary>
        ''' Recolours every block reference in the drawing for which Kind gives a non-empty value.
        ''' </summary>
        Public Sub ChangeSymbolToNonColor(ByVal doc As Document)
            Recolour(doc, Function(tr) FindAll(doc.Database, tr, Function(e) TypeOf e Is BlockReference AndAlso Kind(e) <> "").Select(Function(e) e.ObjectId).ToList())
        End Sub

        ''' <summary>
        ''' The ids come from a function so they are gathered inside the same lock and transaction;
        ''' all changes are kept by the single Commit at the end.
        ''' </summary>
        Private Sub Recolour(ByVal doc As Document, ByVal ids As Func(Of Transaction, List(Of ObjectId)))
            Using lk As DocumentLock = doc.LockDocument()
                Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                    For Each id As ObjectId In ids(tr)
                        Dim blk As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForWrite), BlockReference)
                        If blk Is Nothing Then Continue For
                        ' 256 is ByLayer for the reference and 0 is ByBlock for the definition's
                        ' entities; since a definition is shared, every reference of that block
                        ' follows the change.
                        blk.ColorIndex = 256
                        Dim btr As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead)
                        For Each eid As ObjectId In btr
                            CType(tr.GetObject(eid, OpenMode.ForWrite), Entity).ColorIndex = 0
                        Next
                    Next
                    tr.Commit()
                End Using
            End Using
        End Sub
    End Class

End Namespace
