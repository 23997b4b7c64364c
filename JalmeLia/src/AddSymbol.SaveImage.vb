' Produces bitmap previews of a symbol drawn in the model space of a temporary document.
' GetBoundingBox scans visible model-space entities into the form-level minBoundryExt and
' maxBoundryExt arrays, and can widen them for attribute or solenoid text near the lower-right
' corner. ZoomWin turns such extents into a padded current view. SaveImage and SavePortImage erase
' attribute definitions and work out a pixel size from extents. They then switch the model
' background to white and line smoothing off, call CaptureImage, and restore both settings in
' their Finally blocks.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD.Commons
Imports VestLocalization
Imports JalmeLia.Localization
Imports HyDrawCAD.LicenseCheck
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports HyDrawCAD.Classes.UnitConverter
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.PlottingServices
Imports System.Drawing.Imaging

Imports HyDrawCAD.BaseObjects
Imports HyDrawCAD.ObjectsDefinitions
Imports HyDrawCAD.Utility
Imports JalmeLia.Settings
Imports HyDrawCAD.DataInterface

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD.PublicClass


Imports AcadBase = Autodesk.AutoCAD.ApplicationServices
Imports JalmeLia.AddSymbol
Imports HyDrawCAD.SymbolEditor
Imports Autodesk.Internal.DatabaseServices
Imports Autodesk.Windows.QuickProperties
Imports HyDrawCAD.ObjectsManager
Imports System.Data.SqlClient
Imports System.Data.Common
Imports HyDrawCAD.PropertyManager
Imports HyDrawCAD.SmartComponentNameSpace

Imports VestLib.DefaultGridAutoFilter
Imports MetroFramework
Imports HyDrawCAD.BaseObjects.Polyline
Imports HyDrawCAD.CommonFunctions

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Computes the extents of all visible model-space entities of acDoc into minBoundryExt and
    ''' maxBoundryExt, with X at index 0 and Y at index 1. Attribute definitions, attribute
    ''' references and solenoid DBText are set aside instead of measured. When ForItemID is True,
    ''' those that touch a 10 by 3 rectangle at the lower-right corner of the extents are folded in
    ''' too. Any failure aborts the transaction and leaves the arrays with whatever values they had
    ''' reached.
    ''' </summary>
    Public Sub GetBoundingBox(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ForItemID As Boolean)
        ' Start a transaction in the Database
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        ' The document stays locked for the whole scan because model space is opened for write
        ' below; the lock and transaction are released in Finally whatever the outcome.
        Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim targetObjId As ObjectId
            Dim targetAttDefObjId As ObjectId

            ' Holds entities left out of the geometric extents that the ForItemID pass may still
            ' add back.
            Dim AttDefCollection As ObjectIdCollection = New ObjectIdCollection

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' The first measured entity seeds both arrays, so earlier contents of the fields never
            ' leak into the result; if nothing is measured the arrays keep their previous values.
            Dim isFirstObj As Boolean = True

            For Each targetObjId In acBlkTblRec

                Dim ent As Entity = CType(acTrans.GetObject(targetObjId, OpenMode.ForRead), Entity)

                ' Or, unlike OrElse, evaluates both type tests; the outcome is the same either
                ' way.
                If TypeOf ent Is AttributeDefinition Or TypeOf ent Is AttributeReference Then
                    AttDefCollection.Add(ent.ObjectId)
                Else
                    If ent.Visible = True Then
                        If TypeOf ent Is DBText Then
                            ' ****** Solenoid actual-value tag is now tagged as a DBText ******
                            ' ****** Exclude also from the bounding box                           ******
                            If IsSolenoidTextEntity(CType(ent, DBText)) Then
                                AttDefCollection.Add(ent.ObjectId)
                                Continue For
                            End If
                        End If

                        ' Target object
                        Dim targetObjExtents As Extents3d
                        ' GeometricExtents throws for entities whose extents can't be computed;
                        ' such entities are skipped rather than ending the scan.
                        Try
                            targetObjExtents = ent.GeometricExtents
                        Catch exExtents As System.Exception
                            Continue For
                        End Try

                        If isFirstObj = True Then

                            minBoundryExt(0) = targetObjExtents.MinPoint.X
                            minBoundryExt(1) = targetObjExtents.MinPoint.Y
                            maxBoundryExt(0) = targetObjExtents.MaxPoint.X
                            maxBoundryExt(1) = targetObjExtents.MaxPoint.Y
                            isFirstObj = False
                        Else

                            ' Each bound only moves outward, so after the loop the arrays hold the
                            ' lowest and highest coordinates seen. Example: entities spanning
                            ' (0,0)-(5,2) and (3,-1)-(8,1) give min (0,-1) and max (8,2).
                            If targetObjExtents.MinPoint.X <= minBoundryExt(0) Then
                                minBoundryExt(0) = targetObjExtents.MinPoint.X
                            End If

                            If targetObjExtents.MinPoint.Y <= minBoundryExt(1) Then
                                minBoundryExt(1) = targetObjExtents.MinPoint.Y
                            End If

                            If targetObjExtents.MaxPoint.X >= maxBoundryExt(0) Then
                                maxBoundryExt(0) = targetObjExtents.MaxPoint.X
                            End If

                            If targetObjExtents.MaxPoint.Y >= maxBoundryExt(1) Then
                                maxBoundryExt(1) = targetObjExtents.MaxPoint.Y
                            End If
                        End If
                    End If
                End If
            Next

            If ForItemID = True Then
                ' The probe rectangle is anchored at the lower-right corner of the extents (max X,
                ' min Y) and reaches 10 units right and 3 up from there, just outside the measured
                ' geometry.
                Dim pt3d As Point3d = New Point3d(maxBoundryExt(0), minBoundryExt(1), 0.0)

                Dim Boundaryheight As Double = 3.0
                Dim Boundarywidth As Double = 10.0

                ' Zero graphics-system markers are passed to IntersectWith, so whole entities are
                ' compared rather than sub-entities.
                Dim looparg As IntPtr = 0
                Dim vldarg As IntPtr = 0

                ' The polyline lives only in memory for intersection tests and is never appended
                ' to model space.
                Dim acPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                acPoly.AddVertexAt(0, New Point2d(pt3d.X, pt3d.Y), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(pt3d.X + Boundarywidth, pt3d.Y), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(pt3d.X + Boundarywidth, pt3d.Y + Boundaryheight), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(pt3d.X, pt3d.Y + Boundaryheight), 0, 0, 0)
                acPoly.Closed = True

                ' Each set-aside entity is tested once, against the rectangle as it stands at that
                ' point in the loop; an entity that would only meet the rectangle after a later
                ' move is not revisited.
                For Each targetAttDefObjId In AttDefCollection
                    Dim attEnt As Entity = acTrans.GetObject(targetAttDefObjId, OpenMode.ForRead)

                    Dim points As Point3dCollection = New Point3dCollection()

                    ' Only entities whose geometry meets the rectangle return points and go on to
                    ' widen the extents.
                    acPoly.IntersectWith(attEnt, Intersect.OnBothOperands, points, looparg, vldarg)
                    If points.Count > 0 Then

                        Dim AttTextExt As Extents3d = attEnt.GeometricExtents

                        If AttTextExt.MinPoint.X <= minBoundryExt(0) Then
                            minBoundryExt(0) = AttTextExt.MinPoint.X
                        End If

                        If AttTextExt.MinPoint.Y <= minBoundryExt(1) Then
                            minBoundryExt(1) = AttTextExt.MinPoint.Y
                        End If

                        If AttTextExt.MaxPoint.X >= maxBoundryExt(0) Then
                            maxBoundryExt(0) = AttTextExt.MaxPoint.X
                        End If

                        If AttTextExt.MaxPoint.Y >= maxBoundryExt(1) Then
                            maxBoundryExt(1) = AttTextExt.MaxPoint.Y
                        End If


                        ' After widening, the rectangle moves to the new lower-right corner.
                        ' Example: max X 20 and min Y 5 give a corner at (20,5); an attribute
                        ' reaching X 23 moves the rectangle to start at (23,5).
                        Dim minPt As Point3d = New Point3d(maxBoundryExt(0), minBoundryExt(1), 0.0)

                        If Not minPt.IsEqualTo(pt3d) Then
                            pt3d = minPt

                            acPoly.SetPointAt(0, New Point2d(pt3d.X, pt3d.Y))
                            acPoly.SetPointAt(1, New Point2d(pt3d.X + Boundarywidth, pt3d.Y))
                            acPoly.SetPointAt(2, New Point2d(pt3d.X + Boundarywidth, pt3d.Y + Boundaryheight))
                            acPoly.SetPointAt(3, New Point2d(pt3d.X, pt3d.Y + Boundaryheight))
                        End If

                    End If

                Next
            End If

            ' Model space was opened for write but nothing is written to it; it is downgraded and
            ' disposed before the commit.
            acBlkTblRec.DowngradeOpen()
            acBlkTblRec.Dispose()

            acTrans.Commit()
        Catch ex As System.Exception

            acTrans.Abort()
        Finally
            ' UpdateScreen runs before the lock is released, whether the scan succeeded or failed.
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
            acTrans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same extents scan as the public overload, but inside a transaction and model-space
    ''' record that the caller supplies and owns, so nothing is locked, committed or disposed here.
    ''' All attributes are ignored outright, and DBText, solenoid or not, is measured like any other
    ''' entity. Any exception is swallowed, leaving the arrays as far as they got.
    ''' </summary>
    Private Sub GetBoundingBox(ByVal acModelSpaceBlkTblRec As BlockTableRecord, ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction)
        Try
            Dim isFirstObj As Boolean = True

            ' Loop through all the objects in modelspace.
            For Each targetObjId As ObjectId In acModelSpaceBlkTblRec

                Dim ent As Entity = CType(acTrans.GetObject(targetObjId, OpenMode.ForRead), Entity)

                If TypeOf ent Is AttributeDefinition Or TypeOf ent Is AttributeReference Then
                    Continue For
                Else
                    If ent.Visible = True Then

                        ' Target object
                        Dim targetObjExtents As Extents3d
                        Try
                            targetObjExtents = ent.GeometricExtents
                        Catch exExtents As System.Exception
                            Continue For
                        End Try

                        If isFirstObj = True Then

                            minBoundryExt(0) = targetObjExtents.MinPoint.X
                            minBoundryExt(1) = targetObjExtents.MinPoint.Y
                            maxBoundryExt(0) = targetObjExtents.MaxPoint.X
                            maxBoundryExt(1) = targetObjExtents.MaxPoint.Y
                            isFirstObj = False
                        Else

                            If targetObjExtents.MinPoint.X <= minBoundryExt(0) Then
                                minBoundryExt(0) = targetObjExtents.MinPoint.X
                            End If

                            If targetObjExtents.MinPoint.Y <= minBoundryExt(1) Then
                                minBoundryExt(1) = targetObjExtents.MinPoint.Y
                            End If

                            If targetObjExtents.MaxPoint.X >= maxBoundryExt(0) Then
                                maxBoundryExt(0) = targetObjExtents.MaxPoint.X
                            End If

                            If targetObjExtents.MaxPoint.Y >= maxBoundryExt(1) Then
                                maxBoundryExt(1) = targetObjExtents.MaxPoint.Y
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As System.Exception

        End Try
    End Sub


    ''' <summary>
    ''' Renders a bitmap of the whole symbol in acTempDoc. The three Change calls run first. Then
    ''' attribute definitions and solenoid text are erased and committed, and the remaining visible
    ''' geometry is measured. That size is turned into a pixel size for CaptureImage. IsImperial
    ''' marks the drawing units as inches, which are scaled to millimetres before sizing.
    ''' </summary>
    Private Sub SaveImage(ByVal acTempDoc As Autodesk.AutoCAD.ApplicationServices.Document,
                Optional ByVal IsImperial As Boolean = False)
        ChangePortName(acTempDoc, IsImperial)
        ChangeSolinoidLayerState(acTempDoc, False, False) ' ****** Solenoid symbols belongs to a layer with no printing and no plotting ******
        ChangeSymbolToNonColor(acTempDoc)

        ' These are local extents, separate from the form-level arrays; if nothing is measured
        ' they stay zero, which falls into the smallest size class below.
        Dim minExt(1) As Double
        Dim maxExt(1) As Double

        Dim iImageWidth As UInteger
        Dim iImageHeight As UInteger

        Dim docLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
        Try
            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for read
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim acBlkRecEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()

            Dim isFirst As Boolean = True
            Do While (acBlkRecEnum.MoveNext())
                Dim ent As Entity = CType(acTrans.GetObject(acBlkRecEnum.Current, OpenMode.ForRead), Entity)

                ' Erasures belong to this transaction and take effect only if it commits; an
                ' exception anywhere in the loop aborts and restores them.
                If TypeOf ent Is AttributeDefinition Then
                    ' Erase needs write access, so the entity is upgraded from the read open
                    ' above.
                    ent.UpgradeOpen()
                    ent.Erase()
                Else
                    If TypeOf ent Is DBText Then
                        ' ****** Solenoid actual-value tag is now a DBText ******
                        ' ****** This will handle their deletion since they are not visible in the canvas ******
                        If IsSolenoidTextEntity(CType(ent, DBText)) Then
                            ent.UpgradeOpen()
                            ent.Erase()
                        End If
                    Else
                        ' Only non-DBText entities reach this measurement, so ordinary DBText is
                        ' neither erased nor counted in the extents, unlike in the GetBoundingBox
                        ' scans.
                        If ent.Visible = True Then
                            ' Target object
                            Dim targetObjExtents As Extents3d
                            Try
                                targetObjExtents = ent.GeometricExtents
                            Catch exExtents As System.Exception
                                Continue Do
                            End Try

                            If isFirst = True Then
                                minExt(0) = targetObjExtents.MinPoint.X
                                minExt(1) = targetObjExtents.MinPoint.Y
                                maxExt(0) = targetObjExtents.MaxPoint.X
                                maxExt(1) = targetObjExtents.MaxPoint.Y
                                isFirst = False
                            Else

                                If targetObjExtents.MinPoint.X <= minExt(0) Then
                                    minExt(0) = targetObjExtents.MinPoint.X
                                End If

                                If targetObjExtents.MinPoint.Y <= minExt(1) Then
                                    minExt(1) = targetObjExtents.MinPoint.Y
                                End If

                                If targetObjExtents.MaxPoint.X >= maxExt(0) Then
                                    maxExt(0) = targetObjExtents.MaxPoint.X
                                End If

                                If targetObjExtents.MaxPoint.Y >= maxExt(1) Then
                                    maxExt(1) = targetObjExtents.MaxPoint.Y
                                End If
                            End If
                        End If
                    End If
                End If

            Loop

            acBlkTbl.Dispose()
            acBlkTblRec.Dispose()

            acTrans.Commit()
        Catch ex As System.Exception

            acTrans.Abort()
        Finally
            docLock.Dispose()
            acTrans.Dispose()
        End Try

        ' CUInt rounds to the nearest whole unit with ties to even, so a span below 0.5 becomes 0.
        iImageWidth = CUInt(Math.Abs(maxExt(0) - minExt(0)))
        iImageHeight = CUInt(Math.Abs(maxExt(1) - minExt(1)))

        If IsImperial Then
            ' The UInteger times Double product is converted back to UInteger with the same
            ' rounding, e.g. 10 inches becomes 254.
            iImageWidth *= 25.4 ' Change Inch to Millimeter
            iImageHeight *= 25.4 'Change Inch to Millimeter
        End If

        Dim ratio As Double

        ' The width picks one of three size classes, and only the widest class changes the height.
        ' Example: width 15 gives 36, width 30 gives 46, and width 254 gives 54 with a ratio of
        ' about 0.214.
        If iImageWidth <= 20.32 Then 'handle symbol at least 8x8 inch
            iImageWidth = 36
        Else
            If iImageWidth < 45.72 Then 'handle symbol larger than 8x8 inch smaller than 18x18
                iImageWidth = 46
            Else
                ratio = 54.356 / iImageWidth 'for A size paper (8.5x11)

                iImageWidth = 54

                ' ****** iImageHeight *= ratio ****** WE INTENTIONALLY DID A FUDGE HERE
                If iImageHeight > iImageHeight * ratio Then
                    iImageHeight = CUInt(iImageHeight * ratio)
                End If
            End If
        End If

        ' The padded size is multiplied by 4 to get pixels. Example: 54 by 27 gives 218 by 110
        ' pixels; an empty drawing gives 146 by 2.
        iImageWidth = CUInt((iImageWidth + 0.508) * 4)  '1.52mm padding from the original
        iImageHeight = CUInt((iImageHeight + 0.508) * 4)

        Dim op As UInteger
        Dim smoothOption As Object = Nothing
        ' Failures while switching settings or capturing are caught and dropped, so an exception
        ' from CaptureImage does not reach the caller of SaveImage.
        Try
            ' Save the current Model Background Color
            op = CUInt(Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor)
            ' Set background to white
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.
               Display.GraphicsWinModelBackgrndColor =
               Convert.ToUInt32(ColorTranslator.ToOle(Color.White))

            smoothOption = AcadBase.Core.Application.GetSystemVariable("LINESMOOTHING")
            ' Line smoothing is switched off for the capture. The previous value is put back in
            ' Finally, whether or not CaptureImage returns normally.
            AcadBase.Core.Application.SetSystemVariable("LINESMOOTHING", 0)
            CaptureImage(CInt(iImageWidth), CInt(iImageHeight), False)

        Catch
        Finally
            ' If reading LINESMOOTHING failed, smoothOption stays Nothing and the variable is not
            ' written back.
            If smoothOption IsNot Nothing Then
                AcadBase.Core.Application.SetSystemVariable("LINESMOOTHING", smoothOption)
            End If
            ' op holds the colour read before the switch to white, and it is written back whether
            ' or not the capture succeeded.
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.
                Display.GraphicsWinModelBackgrndColor = op
        End Try

    End Sub

    ''' <summary>
    ''' Renders a port image sized from caller-supplied extents rather than by measuring the
    ''' drawing. Attribute definitions are erased and the capture runs inside the same open
    ''' transaction. If capture throws, the outer Catch aborts and the erasures are rolled back;
    ''' only a successful capture commits them.
    ''' </summary>
    Private Sub SavePortImage(ByVal acTempDoc As Autodesk.AutoCAD.ApplicationServices.Document,
            ByVal minExt() As Double, ByVal maxExt() As Double)

        Dim iImageWidth As UInteger = CUInt(Math.Abs(maxExt(0) - minExt(0)))
        Dim iImageHeight As UInteger = CUInt(Math.Abs(maxExt(1) - minExt(1)))

        ' Regen regenerates the display after ChangeSymbolToNonColor and before the lock and
        ' transaction below are taken.
        ChangeSymbolToNonColor(acTempDoc)
        acTempDoc.Editor.Regen()

        Dim docLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
        Try
            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for read
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim acBlkRecEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()

            Do While (acBlkRecEnum.MoveNext())
                Dim ent As Entity = CType(acTrans.GetObject(acBlkRecEnum.Current, OpenMode.ForRead), Entity)

                If TypeOf ent Is AttributeDefinition Then
                    ent.UpgradeOpen()
                    ent.Erase()
                End If

            Loop
            acBlkTbl.Dispose()
            acBlkTblRec.Dispose()

            ' The factor 3.9 turns drawing units into pixels, with each product rounded back to
            ' UInteger.
            iImageWidth *= 3.9
            iImageHeight *= 3.9

            ' The width is capped at 256, with the height scaled by the same factor, or else
            ' raised to at least 116; the height is then raised to at least 40. Example: extents
            ' 100 by 40 give 390 by 156, then 256 by 102 (156 × 256 / 390 = 102.4). Extents 20 by
            ' 5 give 78 by 20 (19.5 rounds to 20), then 116 by 40.
            If CUInt(iImageWidth) > 256 Then
                iImageHeight = iImageHeight * 256 / iImageWidth

                iImageWidth = 256
            Else
                If iImageWidth < 116 Then
                    iImageWidth = 116
                End If
            End If

            If iImageHeight < 40 Then
                iImageHeight = 40
            End If

            Dim op As UInteger
            Dim smoothOption As Object = Nothing

            Try
                ' Save the current Model Background Color
                op = CUInt(Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor)
                ' Set background to white
                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.
                   Display.GraphicsWinModelBackgrndColor =
                   Convert.ToUInt32(ColorTranslator.ToOle(Color.White))

                smoothOption = AcadBase.Core.Application.GetSystemVariable("LINESMOOTHING")
                AcadBase.Core.Application.SetSystemVariable("LINESMOOTHING", 0)

                CaptureImage(CInt(iImageWidth), CInt(iImageHeight), True)

            Catch
                ' The Finally below restores both settings before the rethrow reaches the outer
                ' Catch, which aborts the transaction.
                Throw
            Finally
                If smoothOption IsNot Nothing Then
                    AcadBase.Core.Application.SetSystemVariable("LINESMOOTHING", smoothOption)
                End If
                Autodesk.AutoCAD.ApplicationServices.Application.Preferences.
                    Display.GraphicsWinModelBackgrndColor = op
            End Try

            ' The commit is reached only after the capture returned normally.
            acTrans.Commit()

        Catch

            acTrans.Abort()
        Finally
            acTrans.Dispose()
            docLock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the editor's current view to the given extents plus a 0.55-unit margin on each side,
    ''' centred on the midpoint of the padded corners. Example: min (0,0) and max (10,4) give a view
    ''' centred at (5,2) that is 11.1 wide and 5.1 high.
    ''' </summary>
    Private Sub ZoomWin(ByVal odoc As Autodesk.AutoCAD.ApplicationServices.Document,
           ByVal minBoundryExt() As Double, ByVal maxBoundryExt() As Double)
        Const offset As Double = 0.55

        Dim minX As Double = minBoundryExt(0) - offset
        Dim minY As Double = minBoundryExt(1) - offset
        Dim maxX As Double = maxBoundryExt(0) + offset
        Dim maxY As Double = maxBoundryExt(1) + offset

        Dim acEd As Editor = odoc.Editor

        Dim ptMin As Point2d = New Point2d(minX, minY)
        Dim ptMax As Point2d = New Point2d(maxX, maxY)
        Dim acView As ViewTableRecord = New ViewTableRecord

        acView.CenterPoint = ptMin + (ptMax - ptMin) / 2.0
        acView.Height = ptMax.Y - ptMin.Y
        acView.Width = ptMax.X - ptMin.X

        acEd.SetCurrentView(acView)

    End Sub

End Class
