Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace HyDrawCAD_AddSymbol

    ''' <summary>Turns selected entities into a subsystem: a block named by the GUID, referenced at the base point.</summary>
    Public Class SubSystemSymbol
        ''' <summary>
        ''' Returns False without touching the drawing when no entities are given or when a block
        ''' named by the GUID already exists. Returns True once the block and its reference are
        ''' committed.
        ''' </summary>
        Public Function CreateSubSystemSymbol(ByVal guid As String, ByVal ids As ObjectId(), ByVal insPt As Point3d) As Boolean
            If ids Is Nothing OrElse ids.Length = 0 Then Return False
            Dim doc As Document = AcApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using lk As DocumentLock = doc.LockDocument(), tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
                ' Returning here disposes the transaction uncommitted, so nothing is added to the
                ' drawing.
                If bt.Has(guid) Then Return False
                Dim btr As New BlockTableRecord With {.Name = guid, .Origin = Point3d.Origin}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                ' Cloned entities keep their world positions, so this displacement makes insPt the
                ' block's base point. For example, with insPt (10,5), an entity at (12,7) moves to
                ' (2,2).
                Dim toBase As Matrix3d = Matrix3d.Displacement(insPt.GetVectorTo(Point3d.Origin))
                Dim map As New IdMapping
                ' Clones go straight into the new definition. The originals are then erased and
                ' replaced by one reference at insPt, so the picture stays where it was.
                db.DeepCloneObjects(New ObjectIdCollection(ids), btr.ObjectId, map, False)
                For Each id As ObjectId In btr
                    CType(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(toBase)
                Next
                For Each id As ObjectId In ids
                    tr.GetObject(id, OpenMode.ForWrite).Erase()
                Next
                Dim blk As New BlockReference(insPt, btr.ObjectId)
                AddToModelSpace(blk, tr, db)
                SetXData(blk, tr, AppName, "SUBSYSTEM", "", "SubSystem")
                tr.Commit()
            End Using
            Return True
        End Function
    End Class

End Namespace
