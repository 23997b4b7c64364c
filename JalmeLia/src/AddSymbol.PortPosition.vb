' Sorts the port blocks of a symbol into top, bottom, right and left dictionaries, each keyed by
' the port's position and holding the trimmed text of the port's fourth attribute. It also finds
' the lower-left base point of a selection. CheckPortPositionForBlockReference reads the outline
' from the block's definition and maps points to world space with BlockTransform.
' CheckPortPositionForExplodedBlock reads the outline from loose selected entities and uses their
' coordinates unchanged. Both methods write the same class-level dictionaries and need a
' transaction opened by the caller. GetBasePoint opens its own transaction and fills
' ConvertToSymbolBasePoint.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Exception
Imports HyDrawCAD_ObjectManager
Imports HyDrawCAD_SymbolEditor
Imports HyDrawLibraryManager_Utility
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_PropertyManager
Imports HyDrawCAD_Settings
Imports CADApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

    Private Sub CheckPortPositionForBlockReference(ByVal BlkRef As BlockReference,
                                                   ByVal PortCollection As ObjectIdCollection,
                                                   ByVal acTrans As Transaction)
        ' The definition's entities and the ports share the block's local space, so intersections
        ' are tested there and only the compared coordinates are mapped to world space.
        Dim btr As BlockTableRecord = acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)
        Dim refAtt As AttributeReference
        Dim PortMaxX, PortMinX, PortMaxY, PortMinY As Double
        Dim AttributeName As String
        Dim AttributeObjectId As ObjectId
        Dim PortPosition As Point3d
        ' Zero graphics-system markers are passed to IntersectWith, so whole entities are
        ' intersected rather than sub-entities.
        Dim newPt As IntPtr = IntPtr.Zero
        Dim alliPt As IntPtr = IntPtr.Zero
        For Each item As ObjectId In PortCollection
            Dim Port As BlockReference = acTrans.GetObject(item, OpenMode.ForRead)
            ' With a 90° rotation, a local box (0,0)-(2,1) maps its max corner to (-1,2) and its
            ' min corner to (0,0), so PortMaxX becomes -1 and PortMinX becomes 0 until the reorder
            ' below swaps them.
            PortMaxX = Port.GeometryExtentsBestFit.MaxPoint.TransformBy(BlkRef.BlockTransform).X
            PortMinX = Port.GeometryExtentsBestFit.MinPoint.TransformBy(BlkRef.BlockTransform).X
            PortMaxY = Port.GeometryExtentsBestFit.MaxPoint.TransformBy(BlkRef.BlockTransform).Y
            PortMinY = Port.GeometryExtentsBestFit.MinPoint.TransformBy(BlkRef.BlockTransform).Y

            'Reorder X and Y extents for a rotated Block Reference.
            If BlkRef.Rotation > 0 Then
                ' Rotation can leave the transformed corners inverted in X, Y or both. Reorder
                ' them so PortMaxX and PortMaxY always hold the larger world coordinates.
                Dim TempMax As Double = Math.Max(PortMaxX, PortMinX)
                PortMinX = Math.Min(PortMaxX, PortMinX)
                PortMaxX = TempMax
                TempMax = Math.Max(PortMaxY, PortMinY)
                PortMinY = Math.Min(PortMaxY, PortMinY)
                PortMaxY = TempMax
            End If

            'Find And Read Text Value of Attrubute Tag Alias
            AttributeObjectId = Port.AttributeCollection.Item(3)
            ' The fourth attribute of the port holds its name, so a port with fewer than four
            ' attributes makes Item(3) fail.
            refAtt = acTrans.GetObject(AttributeObjectId, OpenMode.ForRead)
            AttributeName = refAtt.TextString.Trim

            ' Every line and polyline in the definition is tested against the current port, and
            ' the first segment that classifies it wins.
            For Each ObjId As ObjectId In btr
                Dim entity As Entity = acTrans.GetObject(ObjId, OpenMode.ForRead)
                If TypeOf entity Is Line Or TypeOf entity Is Polyline Then
                    ' Holding the entity as Object lets IntersectWith, StartPoint and EndPoint
                    ' bind late for either Line or Polyline.
                    Dim entity2 As Object = entity

                    Dim pntCol As Point3dCollection = New Point3dCollection
                    ' OnBothOperands reports only real crossings, not crossings on extended
                    ' geometry, so only segments that touch the port are considered.
                    entity2.IntersectWith(Port, Intersect.OnBothOperands, pntCol, newPt, alliPt)
                    If pntCol.Count > 0 Then
                        ' For a polyline, only its first and last vertices are compared, not its
                        ' inner segments.
                        Dim pntStart As Point3d = entity2.StartPoint.TransformBy(BlkRef.BlockTransform)
                        Dim pntEnd As Point3d = entity2.EndPoint.TransformBy(BlkRef.BlockTransform)
                        ' A segment counts as vertical when its end X values differ by 0.1 or
                        ' less. For a segment from Y 0 to 10, a port spanning Y 9..11 is top
                        ' because 11 exceeds both ends, and a port spanning -1..1 is bottom
                        ' because -1 is below both ends.
                        If Math.Abs(pntStart.X - pntEnd.X) <= 0.1 Then
                            If PortMaxY > pntStart.Y And PortMaxY > pntEnd.Y Then
                                PortPosition = Port.Position.TransformBy(BlkRef.BlockTransform)
                                TopPortsDictionary.Add(PortPosition, AttributeName)
                                ' Leaving the scan here puts each port in one dictionary at most.
                                ' A port that sticks out past no touching segment, such as one
                                ' spanning Y 4..6, is placed in none.
                                Exit For
                            Else
                                If PortMinY < pntStart.Y And PortMinY < pntEnd.Y Then
                                    PortPosition = Port.Position.TransformBy(BlkRef.BlockTransform)
                                    BottomPortsDictionary.Add(PortPosition, AttributeName)
                                    Exit For
                                End If
                            End If
                        Else
                            ' A horizontal segment is tested the same way on X: a port whose right
                            ' edge passes both ends is right, and one whose left edge is below
                            ' both ends is left.
                            If Math.Abs(pntStart.Y - pntEnd.Y) <= 0.1 Then
                                If PortMaxX > pntStart.X And PortMaxX > pntEnd.X Then
                                    PortPosition = Port.Position.TransformBy(BlkRef.BlockTransform)
                                    RightPortsDictionary.Add(PortPosition, AttributeName)
                                    Exit For
                                Else
                                    If PortMinX < pntStart.X And PortMinX < pntEnd.X Then
                                        PortPosition = Port.Position.TransformBy(BlkRef.BlockTransform)
                                        LeftPortsDictionary.Add(PortPosition, AttributeName)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' This uses the same classification as the block version. The outline comes from the selected
    ''' entities, and coordinates stay as read, so it needs no transform or rotation reorder.
    ''' </summary>
    Private Sub CheckPortPositionForExplodedBlock(ByVal PortCollection As ObjectIdCollection,
                                                  ByVal acTrans As Transaction,
                                                  ByVal SelectedEntities() As ObjectId)
        Dim refAtt As AttributeReference
        Dim PortMaxX, PortMinX, PortMaxY, PortMinY As Double
        Dim AttributeName As String
        Dim AttributeObjectId As ObjectId
        Dim PortPosition As Point3d

        Dim newPt As IntPtr = IntPtr.Zero
        Dim alliPt As IntPtr = IntPtr.Zero
        For Each item As ObjectId In PortCollection
            Dim Port As BlockReference = acTrans.GetObject(item, OpenMode.ForRead)
            ' Extents are already in world space here, so no reordering is done.
            PortMaxX = Port.GeometryExtentsBestFit.MaxPoint.X
            PortMinX = Port.GeometryExtentsBestFit.MinPoint.X
            PortMaxY = Port.GeometryExtentsBestFit.MaxPoint.Y
            PortMinY = Port.GeometryExtentsBestFit.MinPoint.Y

            'Find And Read Text Value of Attrubute Tag Alias
            AttributeObjectId = Port.AttributeCollection.Item(3)
            refAtt = acTrans.GetObject(AttributeObjectId, OpenMode.ForRead)
            AttributeName = refAtt.TextString.Trim

            For Each ObjId As ObjectId In SelectedEntities
                Dim entity As Entity = acTrans.GetObject(ObjId, OpenMode.ForRead)
                ' Ports inside the selection are block references, so this type test skips them as
                ' outline candidates.
                If TypeOf entity Is Line Or TypeOf entity Is Polyline Then
                    Dim entity2 As Object = entity

                    Dim pntCol As Point3dCollection = New Point3dCollection
                    entity2.IntersectWith(Port, Intersect.OnBothOperands, pntCol, newPt, alliPt)
                    If pntCol.Count > 0 Then
                        Dim pntStart As Point3d = entity2.StartPoint
                        Dim pntEnd As Point3d = entity2.EndPoint
                        If Math.Abs(pntStart.X - pntEnd.X) <= 0.1 Then
                            If PortMaxY > pntStart.Y And PortMaxY > pntEnd.Y Then
                                ' The key is the untransformed insertion point of the port.
                                TopPortsDictionary.Add(Port.Position, AttributeName)
                                Exit For
                            Else
                                If PortMinY < pntStart.Y And PortMinY < pntEnd.Y Then
                                    BottomPortsDictionary.Add(Port.Position, AttributeName)
                                    Exit For
                                End If
                            End If
                        Else
                            If Math.Abs(pntStart.Y - pntEnd.Y) <= 0.1 Then
                                If PortMaxX > pntStart.X And PortMaxX > pntEnd.X Then
                                    RightPortsDictionary.Add(Port.Position, AttributeName)
                                    Exit For
                                Else
                                    If PortMinX < pntStart.X And PortMinX < pntEnd.X Then
                                        LeftPortsDictionary.Add(Port.Position, AttributeName)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Stores the smallest X and Y over the extents of visible entities. These may come from
    ''' different entities: min corners (2,5) and (4,1) give a base point of (2,1).
    ''' </summary>
    Private Sub GetBasePoint(ByVal objIdCol As ObjectIdCollection)

        Dim acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
        ' The document is locked because the transaction is started from form code rather than
        ' from a command.
        Dim oDocLock As DocumentLock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim entity As Entity
            ' The first counted entity seeds both values, so earlier contents are overwritten. If
            ' no entity is counted, ConvertToSymbolBasePoint keeps its previous values.
            Dim mFirstTime As Boolean = True
            For Each objId As ObjectId In objIdCol
                entity = acTrans.GetObject(objId, OpenMode.ForRead)
                If entity.Visible = True Then
                    If TypeOf entity Is BlockReference Then
                        Dim blockRef As BlockReference = entity
                        ' Block references use best-fit extents, which can be tighter than
                        ' GeometricExtents.
                        Dim blkext As Extents3d = blockRef.GeometryExtentsBestFit
                        If mFirstTime = True Then
                            ConvertToSymbolBasePoint(0) = blkext.MinPoint.X
                            ConvertToSymbolBasePoint(1) = blkext.MinPoint.Y
                            mFirstTime = False
                        Else
                            If blkext.MinPoint.X <= ConvertToSymbolBasePoint(0) Then ConvertToSymbolBasePoint(0) = blkext.MinPoint.X
                            If blkext.MinPoint.Y <= ConvertToSymbolBasePoint(1) Then ConvertToSymbolBasePoint(1) = blkext.MinPoint.Y
                        End If
                    Else
                        ' Text and attribute references are excluded, so their extents never move
                        ' the base point.
                        If Not TypeOf entity Is DBText And Not TypeOf entity Is AttributeReference Then
                            Dim entext As Extents3d = entity.GeometricExtents
                            If mFirstTime = True Then
                                ConvertToSymbolBasePoint(0) = entext.MinPoint.X
                                ConvertToSymbolBasePoint(1) = entext.MinPoint.Y
                                mFirstTime = False
                            Else
                                If entext.MinPoint.X <= ConvertToSymbolBasePoint(0) Then ConvertToSymbolBasePoint(0) = entext.MinPoint.X
                                If entext.MinPoint.Y <= ConvertToSymbolBasePoint(1) Then ConvertToSymbolBasePoint(1) = entext.MinPoint.Y
                            End If
                        End If
                    End If
                End If
            Next
            ' Nothing is modified, so committing simply ends the read-only transaction.
            acTrans.Commit()
        Catch ex As System.Exception
            ' Any failure aborts the transaction and is rethrown to the caller.
            acTrans.Abort()
            Throw

        Finally
            ' The lock is released before the transaction is disposed, whether or not an error
            ' occurred.
            oDocLock.Dispose()
            acTrans.Dispose()
        End Try

    End Sub

End Class
