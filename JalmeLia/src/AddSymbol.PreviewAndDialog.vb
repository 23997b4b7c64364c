' Gathers the details for adding a drawing to a symbol library and produces that drawing's preview
' image. CaptureImage works through the COM document: it resizes the window, sets LTSCALE via
' SetLTS, zooms, exports every model space entity to a temporary BMP, crops it and writes the
' result to strGifFilename. CreatePreviewImage instead resizes a given document's window, fits the
' view to the drawing extents with ZoomToWindow and saves a captured bitmap as GIF. The OK button
' hides the form, returns focus to the drawing and then calls AddSubSystem or AddValidSymbol,
' depending on the flag fixed in the constructor. The remaining helpers check text xdata, resize
' port name attributes and find the centre of selected geometry.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports VestLocalization
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports System.IO
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept equal to the combo text by both the SelectedIndexChanged and the TextChanged handlers,
    ''' so a typed value is captured as well as a picked one.
    ''' </summary>
    Private ComponentType As String = String.Empty
    Private ExistingCompType As String = String.Empty
    Private SolDictionary As New Dictionary(Of String, String)
    Private SolAlignmentDictionary As New Dictionary(Of String, String)
    Private SolPositionDictionary As New Dictionary(Of String, Point3d)
    Dim minBoundryExt As Double() = New Double(1) {}
    Dim maxBoundryExt As Double() = New Double(1) {}
    Dim TopPortsDictionary As New Dictionary(Of Point3d, String)
    Dim BottomPortsDictionary As New Dictionary(Of Point3d, String)
    Dim LeftPortsDictionary As New Dictionary(Of Point3d, String)
    Dim RightPortsDictionary As New Dictionary(Of Point3d, String)
    Dim SelectedDrawing As String = ""
    Dim MsgHeading As String = String.Empty
    Dim strDwgName As String = String.Empty
    Dim DwgFilepath As String = String.Empty
    Dim strDataPath As String = String.Empty
    Private ConvertToSymbolBasePoint As Double() = New Double(1) {}
    ''' <summary>
    ''' Output path for both preview methods; CaptureImage also builds its temporary BMP name from
    ''' it by removing ".gif".
    ''' </summary>
    Private strGifFilename As String = String.Empty
    ''' <summary>
    ''' Set once in the constructor; cmdOk_Click uses it to choose between AddSubSystem and
    ''' AddValidSymbol.
    ''' </summary>
    Private IsSubsystem As Boolean = False
    Private LibraryType As String = ""
    Public FolderID As Integer = 0
    Public LibraryID As Integer = 0
    Private ValidSymbolCount As Integer = 0
    ''' <summary>
    ''' The window is sized to the requested image plus DPI-scaled margins, so the exported bitmap
    ''' has room for the zoomed geometry. Any exception ends the method without being rethrown, so
    ''' the caller gets no signal.
    ''' </summary>
    Public Sub CaptureImage(ByVal width As Integer, ByVal height As Integer, ByVal IsPort As Boolean)
        Try
            Dim acadApp As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ActiveDocument

            acadApp.Height = height + ChangeDimValueAccordingToDPI(40, Me)
            acadApp.Width = width + ChangeDimValueAccordingToDPI(20, Me)
            SetLTS()

            ' Chr(13) acts as Enter after each command and option. A zoom to extents comes first,
            ' and for ports "0.65x" then zooms out from that view to leave a border around the
            ' port.
            acadApp.SendCommand("_ZOOM" + Chr(13) + "_E" + Chr(13))
            If IsPort Then
                acadApp.SendCommand("_ZOOM" + Chr(13) + "0.65x" + Chr(13))
            End If
            acadApp.Regen(AcRegenType.acAllViewports)
            Dim acSSet As Autodesk.AutoCAD.Interop.AcadSelectionSet

            ' A set left over under the same name is removed first, because SelectionSets.Add
            ' raises an error when the name already exists.
            If Not acadApp.SelectionSets Is Nothing Then
                For Each ss1 As AcadSelectionSet In acadApp.SelectionSets
                    If (ss1.Name = ("EXportImage")) Then
                        ss1.Delete()
                        Exit For
                    End If
                Next
            End If
            acSSet = acadApp.SelectionSets.Add("EXportImage")
            Dim i As Integer
            ' The array holds exactly one slot per model space item; an empty model space gives a
            ' zero-length array.
            Dim entities(acadApp.ModelSpace.Count - 1) As Autodesk.AutoCAD.Interop.Common.AcadEntity
            For i = 0 To (acadApp.ModelSpace.Count - 1)
                entities(i) = acadApp.ModelSpace.Item(i)
            Next
            acSSet.AddItems(entities)
            ' For "sym.gif" this gives "sym", Export writes "sym.bmp", and that file is read and
            ' deleted below. Replace removes every ".gif" in the path, not only the extension.
            Dim filepath As String = Me.strGifFilename.Replace(".gif", String.Empty)
            acadApp.Export(filepath, "BMP", acSSet)
            acSSet.Delete()
            acSSet = Nothing
            acadApp = Nothing
            ' The stream is closed before File.Delete so that the temporary BMP is not locked when
            ' it is removed.
            Dim fs As New FileStream(filepath + ".bmp", FileMode.Open, FileAccess.Read)
            Dim img1 As System.Drawing.Image
            img1 = RemoveWhiteSpaceFromImage((System.Drawing.Image.FromStream(fs)))
            fs.Close()
            fs.Dispose()
            System.IO.File.Delete(filepath + ".bmp")
            ' The cropped image is encoded as PNG but written to the path held in strGifFilename.
            Using gif As New FileStream(Me.strGifFilename, FileMode.Create) : img1.Save(gif, System.Drawing.Imaging.ImageFormat.Png) : End Using
            img1.Dispose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' LTSCALE starts from the drawing's current value. If a DASHED linetype exists, it becomes 2
    ''' divided by that linetype's first dash length: a length of 0.5 gives 4, and 0.25 gives 8,
    ''' which the cap then lowers to 4. A zero length yields Infinity, which the cap also reduces to
    ''' 4.
    ''' </summary>
    Private Sub SetLTS()
        Dim curDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ltScale As Double = curDoc.Database.Ltscale
        Dim transaction As Transaction = curDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim lineTypeTable As LinetypeTable = CType(transaction.GetObject(curDoc.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            For Each lineTypeTableId As ObjectId In lineTypeTable
                Dim linetypeTableRecord As LinetypeTableRecord = CType(transaction.GetObject(lineTypeTableId, OpenMode.ForRead), LinetypeTableRecord)
                If linetypeTableRecord.Name.ToUpperInvariant() = "DASHED" Then
                    Dim patternLength As Double = linetypeTableRecord.DashLengthAt(0)
                    ltScale = 2 / patternLength
                    Exit For
                End If

            Next
            ' The transaction only reads, but committing it ends it normally before Dispose.
            transaction.Commit()
        Catch ex As System.Exception
            ' On failure no DASHED value is used, so the current LTSCALE, capped at 4, is what
            ' gets applied.
            transaction.Abort()
        Finally
            transaction.Dispose()
        End Try
        If ltScale > 4 Then ltScale = 4
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LTSCALE", ltScale)
    End Sub
    ''' <summary>
    ''' The requested size is adjusted before capture. For example, 200x100 becomes 175x140, and
    ''' 190x100 becomes 165, which is under 180, so the result is 210x140. A width below 25 makes
    ''' the UInteger subtraction throw OverflowException, because VB checks integer overflow by
    ''' default.
    ''' </summary>
    Public Sub CreatePreviewImage(ByVal acTempDoc As Document, ByVal owidth As UInteger, ByVal oheight As UInteger)
        If acTempDoc Is Nothing Then
            Exit Sub
        End If
        oheight = oheight + 40
        owidth = owidth - 25
        If owidth < 180 Then
            owidth = owidth + 45
        End If
        Dim sz = New System.Windows.Size(owidth, oheight)
        ' The window is resized before the regen and zoom so that the view is fitted to the size
        ' that will be captured.
        acTempDoc.Window.DeviceIndependentSize = sz
        acTempDoc.Editor.Regen()

        ' Unlike CaptureImage, this path uses a fixed LTSCALE of 4 instead of SetLTS.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LTSCALE", 4)
        ZoomToWindow(acTempDoc)
        Dim bmp As System.Drawing.Bitmap = acTempDoc.CapturePreviewImage(owidth, oheight)
        bmp.Save(strGifFilename, System.Drawing.Imaging.ImageFormat.Gif)
        bmp.Dispose()

    End Sub
    ''' <summary>
    ''' Fits a viewport record to the drawing extents while keeping its aspect ratio. The extents
    ''' are moved from world coordinates into the view's own display plane, and only the height is
    ''' then enlarged when needed. With a ratio of 2, extents of 10x8 give a view of 16x8, and
    ''' extents of 30x8 give 30x15.
    ''' </summary>
    Private Sub SetViewportToExtents(db As Database, ByVal viewportTableRec As ViewportTableRecord)
        db.UpdateExt(True) ' Get the current extents

        ' Calculate the ratio between the width and height of the current viewport

        Dim viewRatio As Double
        viewRatio = viewportTableRec.Width / viewportTableRec.Height

        ' Tranform the extents of the view 

        Dim matUCS As New Matrix3d


        ' The view-to-world matrix is built as plane, then target offset, then twist; its inverse
        ' maps the world extents into the view plane so that width and height are measured as seen
        ' on screen.
        matUCS = Matrix3d.PlaneToWorld(viewportTableRec.ViewDirection)

        matUCS = Matrix3d.Displacement(viewportTableRec.Target - Point3d.Origin) * matUCS

        matUCS = Matrix3d.Rotation(-viewportTableRec.ViewTwist, viewportTableRec.ViewDirection, viewportTableRec.Target) * matUCS
        matUCS = matUCS.Inverse()

        Dim min3d As New Point3d(db.Limmin.X, db.Limmin.Y, 0)
        Dim max3d As New Point3d(db.Limmax.X, db.Limmax.Y, 0)

        Dim extents As New Extents3d(db.Extmin, db.Extmax)
        extents.TransformBy(matUCS)

        ' Calculate the new width and height of the current view

        Dim width As Double
        Dim height As Double
        Dim center As Point2d

        width = extents.MaxPoint.X - extents.MinPoint.X
        height = extents.MaxPoint.Y - extents.MinPoint.Y
        center = New Point2d((extents.MaxPoint.X + extents.MinPoint.X) * 0.5, (extents.MaxPoint.Y + extents.MinPoint.Y) * 0.5)

        ' Check to see if the new width fits in the current window

        If width > (height * viewRatio) Then height = width / viewRatio

        ' Resize and center the view

        viewportTableRec.Height = height
        viewportTableRec.Width = height * viewRatio
        viewportTableRec.CenterPoint = center

    End Sub
    ''' <summary>
    ''' Uses the window size directly, not the drawing extents. A 300x200 size gives centre
    ''' (150,100) with height and width both 200, so the resulting view is always square.
    ''' </summary>
    Private Sub SetViewportToExtentsTest(ByVal SzDoc As System.Windows.Size, ByVal viewportTableRec As ViewportTableRecord)
        Dim wdth As Double = SzDoc.Width
        Dim ht As Double = SzDoc.Height
        Dim center As Point2d = New Point2d(wdth / 2, ht / 2)

        ' Resize and center the view

        viewportTableRec.Height = ht
        viewportTableRec.Width = ht
        viewportTableRec.CenterPoint = center

    End Sub

    ''' <summary>
    ''' Sets the current view to the stored database extents with no margin, and does not call
    ''' UpdateExt first. Extents of (0,0) to (10,4) give width 10, height 4 and centre (5,2).
    ''' </summary>
    Public Sub ZoomToWindow(acTemp As Document)

        Dim acDoc As Document = acTemp
        Dim acCurDb As Database = acDoc.Database
        Dim acMinExt As Point2d = New Point2d(acCurDb.Extmin.X, acCurDb.Extmin.Y)
        Dim acMaxExt As Point2d = New Point2d(acCurDb.Extmax.X, acCurDb.Extmax.Y)
        Dim acCurView As Editor = acDoc.Editor
        Dim acView As ViewTableRecord = acCurView.GetCurrentView()


        ' Start a transaction

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Calculate the width and height of the drawing

            acView.Width = acMaxExt.X - acMinExt.X
            acView.Height = acMaxExt.Y - acMinExt.Y
            acView.CenterPoint = New Point2d((acMinExt.X + (acView.Width / 2.0)), (acMinExt.Y + (acView.Height / 2.0)))

            ' Set the current view

            acCurView.SetCurrentView(acView)

            ' Commit the changes and flush the graphics buffer

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Locks the document, changes only the first viewport record named "*Active", and releases the
    ''' lock in Finally even when the change fails.
    ''' </summary>
    Private Sub ModelZoomExtents(acTempDoc As Document, SzDoc As System.Windows.Size)
        Dim db As Database = acTempDoc.Database
        Dim ed As Editor = acTempDoc.Editor
        ' Lock the new document

        Dim docLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        ' Start a transaction

        Dim acTrans As Transaction = db.TransactionManager.StartTransaction()
        Try

            Dim acVportTable As ViewportTable
            acVportTable = acTrans.GetObject(db.ViewportTableId, OpenMode.ForRead)
            For Each acVportTableId As ObjectId In acVportTable
                Dim acVportTableRec As ViewportTableRecord
                acVportTableRec = acTrans.GetObject(acVportTableId, OpenMode.ForRead)
                If acVportTableRec.Name = "*Active" Then
                    ' Tiled viewport state is pushed into the database before the record is edited
                    ' and pulled back afterwards, so that the editor shows the new size and
                    ' centre.
                    ed.UpdateTiledViewportsInDatabase()
                    ' Make the changes and update the views
                    acVportTableRec.UpgradeOpen()
                    SetViewportToExtentsTest(SzDoc, acVportTableRec)
                    ed.UpdateTiledViewportsFromDatabase()
                    Exit For

                End If
            Next

            ' Commit the changes

            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            docLock.Dispose()
        End Try
        Return

    End Sub
    ''' <summary>
    ''' Code 1001 entries in xdata are registered application names. The text counts as solenoid
    ''' text when a name containing "ID" or "Function" (case-sensitive) returns xdata for that
    ''' application.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As _
                                          DBText) As Boolean
        If Not blkEntity.XData Is Nothing Then

            Dim oResultBuffer As ResultBuffer = blkEntity.XData
            For Each oTypedValue As TypedValue In oResultBuffer

                If oTypedValue.TypeCode = 1001 Then

                    If oTypedValue.Value.ToString.Contains("ID") Then
                        Dim oResBuf As ResultBuffer = blkEntity.GetXDataForApplication(oTypedValue.Value.ToString)
                        If Not oResBuf Is Nothing Then
                            Return True
                        End If
                    End If

                    If oTypedValue.Value.ToString.Contains("Function") Then
                        Dim oResBuf As ResultBuffer = blkEntity.GetXDataForApplication(oTypedValue.Value.ToString)
                        If Not oResBuf Is Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next

        End If
        Return False
    End Function
    ''' <summary>
    ''' Same scan as IsSolenoidTextEntity, but only application names containing "Function" are
    ''' accepted.
    ''' </summary>
    Private Function IsSolenoidFunctionTextEntity(ByVal blkEntity As _
                                     DBText) As Boolean
        If Not blkEntity.XData Is Nothing Then

            Dim oResultBuffer As ResultBuffer = blkEntity.XData
            For Each oTypedValue As TypedValue In oResultBuffer
                If oTypedValue.TypeCode = 1001 Then

                    If oTypedValue.Value.ToString.Contains("Function") Then
                        Dim oResBuf As ResultBuffer = blkEntity.GetXDataForApplication(oTypedValue.Value.ToString)
                        If Not oResBuf Is Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets the height of every PORT_NAME attribute on "PORT" block references in model space. The
    ''' height is 2, or 0.0787 when IsImperial is set. The block name is compared without regard to
    ''' case, but the tag must match exactly.
    ''' </summary>
    Private Sub ChangePortName(ByVal acTemp As Document, ByVal IsImperial As Boolean)

        Dim docLock As DocumentLock = acTemp.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)


        Dim acTrans As Transaction = acTemp.Database.TransactionManager.StartTransaction()
        Try
            Dim itemHeight As Double = 2
            If IsImperial Then
                itemHeight = 0.0787
            End If
            ' Get the block table for the document
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acTemp.Database.BlockTableId, OpenMode.ForRead)

            ' Get the model space block table record
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            For Each acObjId As ObjectId In acBlkTblRec

                Dim acEnt As DBObject = acTrans.GetObject(acObjId, OpenMode.ForRead)
                If TypeOf (acEnt) Is BlockReference Then
                    Dim accbrp As BlockReference = CType(acEnt, BlockReference)
                    If accbrp.Name.ToUpperInvariant = "PORT" Then
                        Dim abc As AttributeCollection = accbrp.AttributeCollection
                        For i As Integer = 0 To abc.Count - 1

                            Dim attRef As DBObject = acTrans.GetObject(abc(i), OpenMode.ForRead)
                            Dim attDef As AttributeReference = CType(attRef, AttributeReference)
                            If attDef.Tag = "PORT_NAME" Then
                                ' Each attribute is opened for read and upgraded only when it
                                ' matches, so the other attributes are never opened for write.
                                attDef.UpgradeOpen()
                                attDef.Height = itemHeight
                                attDef.DowngradeOpen()
                                attDef.Dispose()

                            End If
                        Next
                    End If
                End If
            Next

            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            docLock.Dispose()
            acTrans.Dispose()
        End Try

    End Sub
    Private Sub ComboCompType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCompType.SelectedIndexChanged
        ComponentType = ComboCompType.Text
    End Sub


    Private Sub ComboCompType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCompType.TextChanged
        ComponentType = ComboCompType.Text
    End Sub

    ''' <summary>
    ''' The form is hidden and focus is moved to the drawing before the add routine runs, so that
    ''' routine works in the drawing view while the dialog is out of the way.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Me.Visible = False
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        If IsSubsystem Then
            AddSubSystem(False, False, "", Nothing)
        Else
            AddValidSymbol(False, False, "", Nothing)
        End If
        Me.Close()
    End Sub
    Private Sub FAddSymbol_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The active document, document manager and resource manager are captured here, and the
    ''' localized heading and control texts are loaded, before any handler runs.
    ''' </summary>
    Public Sub New(IsSubsys As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        IsSubsystem = IsSubsys

        oActiveDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oDocsManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        resManager = New ResManager
        MsgHeading = resManager.GetString("LibraryExplorer")

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oActiveDocument)

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Returns the centre of the combined bounding box of the selection. "PORT" blocks, attribute
    ''' references and DBText are left out. Other blocks use their best-fit extents, and all other
    ''' entities use GeometricExtents. Boxes (0,0)-(10,4) and (2,-2)-(6,1) give (5,1,0). If nothing
    ''' counts or an exception occurs first, the default Point3d (0,0,0) is returned.
    ''' </summary>
    Private Function GetPortInsertionPoint(ByVal SelectedEntities() As ObjectId) As Point3d
        Dim InsPoint As Point3d = Nothing

        Dim AllXPoint As New List(Of Double)
        Dim AllYPoint As New List(Of Double)
        Dim PointsDict As New Dictionary(Of String, Point3d)

        Dim dictBlk As New Dictionary(Of String, Point3d)
        Dim ptUpRight As New Point3d()
        Dim ptBottomLeft As New Point3d()
        Using acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
            Try
                For i As Integer = 0 To SelectedEntities.Length - 1
                    Dim ent As Entity = DirectCast(acTrans.GetObject(SelectedEntities(i), OpenMode.ForRead), Entity)
                    If TypeOf ent Is BlockReference Then
                        Dim oblk As BlockReference = DirectCast(ent, BlockReference)
                        If Not oblk.Name.ToUpperInvariant = "PORT" Then
                            Dim exts As Extents3d = oblk.GeometryExtentsBestFit()
                            ptUpRight = exts.MaxPoint
                            exts = oblk.GeometryExtentsBestFit()
                            ptBottomLeft = exts.MinPoint
                            AllXPoint.Add(ptUpRight.X)
                            AllXPoint.Add(ptBottomLeft.X)
                            AllYPoint.Add(ptUpRight.Y)
                            AllYPoint.Add(ptBottomLeft.Y)
                        End If
                    Else
                        If Not TypeOf ent Is AttributeReference And Not TypeOf ent Is DBText Then
                            Dim exts As Extents3d = ent.GeometricExtents
                            ptUpRight = exts.MaxPoint
                            exts = ent.GeometricExtents
                            ptBottomLeft = exts.MinPoint
                            AllXPoint.Add(ptUpRight.X)
                            AllXPoint.Add(ptBottomLeft.X)
                            AllYPoint.Add(ptUpRight.Y)
                            AllYPoint.Add(ptBottomLeft.Y)
                        End If

                    End If
                Next

                ' Sorting puts the smallest X and Y values at index 0 and the largest at the end,
                ' so both ends of each list mark the edges of the overall box.
                If AllXPoint.Count <> 0 And AllYPoint.Count <> 0 Then
                    AllXPoint.Sort()
                    AllYPoint.Sort()
                    Dim X1 = AllXPoint.Item(AllXPoint.Count - 1)
                    Dim Y1 = AllYPoint.Item(AllYPoint.Count - 1)
                    Dim XP1 = AllXPoint.Item(0)
                    Dim YP1 = AllYPoint.Item(0)
                    Dim ptUpRight1 = New Point3d(X1, Y1, 0)
                    Dim ptBottomLeft1 = New Point3d(XP1, YP1, 0)
                    InsPoint = New Point3d((ptUpRight1.X + ptBottomLeft1.X) / 2, (ptUpRight1.Y + ptBottomLeft1.Y) / 2, 0)

                End If

                acTrans.Commit()

            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using
        Return InsPoint

    End Function
End Class
