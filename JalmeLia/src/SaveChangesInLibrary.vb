' Saves a library symbol after it has been edited in the block editor, then regenerates its
' preview image. The parameterized constructor stores the drawing path, library type and search
' flag in shared fields, so the instance AutoCAD creates for the SaveChangesPart command can see
' them. SaveAfterEdit prepares the drawing by turning off two named layers, optionally scaling by
' 25.4 and setting INSBASE, then queues BSAVE, BCLOSE, a zoom and SaveChangesPart. SaveChangesPart
' explodes the edited block reference and saves the file. It then strips attribute definitions and
' tagged text, measures the remaining visible geometry, captures an image, closes the document and
' raises UpdateImageInLE. LTS carries the line-type scale from the constructor, through
' SaveAfterEdit's unit adjustment, into the capture.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows
Imports system.IO
Imports System.IO.Path
Imports Autodesk.AutoCAD.Interop
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD2021_Utility
Imports System.Text.RegularExpressions
Imports HyDrawCAD_PnID_Settings
Imports HyDrawLibraryManager.Utility
Imports acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry

Public Class SaveChangesInLibrary

    ''' <summary>
    ''' Reassigned to the active document at the start of SaveAfterEdit and SaveChangesPart.
    ''' CopyAllBEditEntitesToDrawing reads it for the subsystem handle update.
    ''' </summary>
    Private oActiveDocument As Document
    ''' <summary>
    ''' Set only in SaveChangesPart, and read by CaptureImage and CreatePreviewImage as their output
    ''' path. On an instance where SaveChangesPart has not run, it is still empty.
    ''' </summary>
    Private strGifFilename As String = String.Empty
    ''' <summary>
    ''' Line-type scale that CaptureImage applies as LTSCALE. The constructor copies it from the
    ''' editing drawing, and SaveAfterEdit rescales it for DrawingUnit 1. For example, 4 becomes
    ''' 101.6 for a part, or about 0.157 for a subsystem.
    ''' </summary>
    Private Shared LTS As Double = 4
    ''' <summary>
    ''' Raised once at the end of every SaveChangesPart run, whether or not the save succeeded. It
    ''' carries the symbol's file name without extension.
    ''' </summary>
    Public Shared Event UpdateImageInLE(ByVal SelectinLV As Boolean, ByVal SelectedDrawing As String, ByVal LibraryType As String, ByVal IsSearched As Boolean)
    ''' <summary>
    ''' These fields are Shared because the parameterized constructor sets them, while
    ''' SaveChangesPart runs on an instance AutoCAD creates itself for the command.
    ''' </summary>
    Shared dwgFilePath As String
    ''' <summary>
    ''' Compared case-insensitively with "SUBSYSTEM". Any other value, including empty, takes the
    ''' part path, where entities are scaled and LTS is multiplied.
    ''' </summary>
    Shared LibraryType As String = ""
    Shared IsSearchedSymbol As Boolean = False
    ''' <summary>
    ''' The document that was active when the class was constructed; CopyAllBEditEntitesToDrawing
    ''' copies its model space out.
    ''' </summary>
    Private Shared EditingDocument As Document

    ''' <summary>
    ''' Prepares the drawing open in the block editor and queues the commands that finish the save.
    ''' The insertion point is read before any scaling, then multiplied by the same factor.
    ''' DrawingUnit is rewritten to 0 only after ScaleUpEntites succeeds; if scaling throws, the
    ''' settings keep 1 and nothing is queued.
    ''' </summary>
    Public Function SaveAfterEdit()
        oActiveDocument = Application.DocumentManager.MdiActiveDocument
        Dim iSettings As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oActiveDocument)
        Dim bisMM As Boolean = False
        ' bisMM is True only for DrawingUnit 1, and is passed on to CheckAndInsertItemID.
        If iSettings.DrawingUnit = 1 Then
            bisMM = True
        End If
        ChangeSolenoidLayer(oActiveDocument)
        Dim InsertionPoint As Point3d = GetInsertionPointFromDBPoint(oActiveDocument)
        Dim oldEnts As ObjectId() = SelectEntities(oActiveDocument)
        ' For subsystems only, UpdateHandlesInSelfXdata runs on the selected entities before
        ' CheckAndInsertItemID sees the same array.
        If LibraryType.ToUpperInvariant.Equals("SUBSYSTEM") Then UpdateHandlesInSelfXdata(oActiveDocument, oldEnts)
        CheckAndInsertItemID(oActiveDocument, oldEnts, bisMM)

        Dim Scale_ As Double = 1
        ' Parts with DrawingUnit 1 are scaled by 25.4 about the origin, so the insertion point and
        ' LTS get the same factor. For example, an insertion point of (2,1,0) becomes
        ' (50.8,25.4,0). Subsystems keep their geometry and only divide LTS.
        If LibraryType.ToUpperInvariant <> "SUBSYSTEM" Then
            If iSettings.DrawingUnit = 1 Then
                ScaleUpEntites(oActiveDocument)
                iSettings.DrawingUnit = 0
                HyDrawCAD2021_Utility.CUtility.SaveData(iSettings, oActiveDocument)

                LTS = LTS * 25.4
                InsertionPoint = InsertionPoint * 25.4
            End If
        Else
            If iSettings.DrawingUnit = 1 Then LTS = LTS / 25.4
        End If
        ' INSBASE is written under a document lock; it is the base point used when the saved
        ' drawing is inserted as a block.
        Using odoclock As DocumentLock = oActiveDocument.LockDocument

            oActiveDocument.Database.Insbase = InsertionPoint
        End Using

        ' SendStringToExecute only queues these strings; they run in order after this method
        ' returns, and the trailing space ends each command. SaveChangesPart comes last because it
        ' explodes the block reference that BSAVE and BCLOSE leave in the drawing.
        oActiveDocument.SendStringToExecute("BSAVE ", True, False, False)
        oActiveDocument.SendStringToExecute("BCLOSE ", True, False, False)
        oActiveDocument.SendStringToExecute("_ZOOM" & vbCr & "_E" & vbCr, True, False, False)
        oActiveDocument.SendStringToExecute("SaveChangesPart ", True, False, False)
    End Function

    ''' <summary>
    ''' The Session flag runs the command in application context, where it locks the document itself
    ''' and can close it at the end.
    ''' </summary>
    <CommandMethod("SaveChangesPart", CommandFlags.Session)>
    Public Sub SaveChangesPart()
        ' For example, "C:\Lib\Valve.dwg" becomes "C:\Lib\Valve.gif"; every lower-case "dwg" in
        ' the path is replaced, not only the extension.
        strGifFilename = dwgFilePath.Replace("dwg", "gif")
        ' Min2 and Max2 hold the X,Y bounding box of the measured entities. If none is visible,
        ' they stay at zero, and CalculateImageSize turns 0 x 0 into 146 x 2.
        Dim Min2 As Double() = {0, 0}
        Dim Max2 As Double() = {0, 0}
        oActiveDocument = Application.DocumentManager.MdiActiveDocument
        Dim acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
        ' The lock is taken explicitly because a session command does not hold one on its own.
        Dim acDocLck As DocumentLock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim drgSettings As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oActiveDocument)
        Dim IsSuccess As Boolean = True
        Try
            'Exploding and erasing BlockReference
            Dim blockreferenceID_ As ObjectId = SelectEntities(oActiveDocument)(0)
            Dim BlkReference As BlockReference = acTrans.GetObject(blockreferenceID_, OpenMode.ForWrite)
            ' The reference's entities are added to model space and the reference is erased, both
            ' before the SaveAs below.
            BlkReference.ExplodeToOwnerSpace()
            BlkReference.Erase()
            'saving drawing after erasing blockreference
            oActiveDocument.Database.SaveAs(dwgFilePath, True, DwgVersion.Current, oActiveDocument.Database.SecurityParameters)
            Dim bltb As BlockTable = acTrans.GetObject(oActiveDocument.Database.BlockTableId, OpenMode.ForRead)
            Dim bltbr As BlockTableRecord = acTrans.GetObject(bltb(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim eList As BlockTableRecordEnumerator = bltbr.GetEnumerator
            Dim IsFirstEntity As Boolean = True
            ' Attribute definitions, and text matched by IsSolenoidTextEntity, are erased and not
            ' measured. Every other visible entity widens the box; for example, boxes (0,0)-(10,5)
            ' and (-2,1)-(8,9) give (-2,0)-(10,9).
            While eList.MoveNext
                Dim drgEnty As Entity = acTrans.GetObject(eList.Current, OpenMode.ForRead)
                If TypeOf drgEnty Is AttributeDefinition Then
                    drgEnty.UpgradeOpen()
                    drgEnty.Erase()
                ElseIf TypeOf drgEnty Is DBText Then
                    If IsSolenoidTextEntity(CType(drgEnty, DBText)) Then
                        drgEnty.UpgradeOpen()
                        drgEnty.Erase()
                    End If
                ElseIf drgEnty.Visible Then
                    Dim bntBBox As Extents3d = drgEnty.GeometricExtents

                    If IsFirstEntity = True Then
                        Min2(0) = bntBBox.MinPoint.X : Min2(1) = bntBBox.MinPoint.Y
                        Max2(0) = bntBBox.MaxPoint.X : Max2(1) = bntBBox.MaxPoint.Y
                        IsFirstEntity = False
                    Else
                        If bntBBox.MinPoint.X <= Min2(0) Then Min2(0) = bntBBox.MinPoint.X
                        If bntBBox.MinPoint.Y <= Min2(1) Then Min2(1) = bntBBox.MinPoint.Y
                        If bntBBox.MaxPoint.X >= Max2(0) Then Max2(0) = bntBBox.MaxPoint.X
                        If bntBBox.MaxPoint.Y >= Max2(1) Then Max2(1) = bntBBox.MaxPoint.Y
                    End If
                    ' An HyDrawNetListErrorDot reference is erased only after its extents were
                    ' added, so it still counts toward the image size.
                    If TypeOf drgEnty Is BlockReference Then
                        Dim blkref As BlockReference = CType(drgEnty, BlockReference)
                        If blkref.Name = "HyDrawNetListErrorDot" Then
                            blkref.UpgradeOpen() : blkref.Erase()
                        End If
                    End If


                End If
            End While

            ChangeSymbolToNonColor(oActiveDocument)

            acTrans.Commit()
        Catch ex As System.Exception
            ' Any failure undoes this transaction, is shown, and skips the image and the date
            ' update. Closing and the refresh event below still happen.
            acTrans.Abort() : IsSuccess = False
            MsgBox(ex.Message)
        Finally
            acDocLck.Dispose()
            acTrans.Dispose()
        End Try

        ' The image is taken with a white model background and LINESMOOTHING off. The old
        ' background is restored in Finally, but LINESMOOTHING is restored only if capture
        ' completes, and any exception here is ignored.
        If IsSuccess Then
            Dim oldbgRGB As UInteger
            Try
                oldbgRGB = Application.Preferences.Display.GraphicsWinModelBackgrndColor
                Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))

                Dim lineSmooth As Object = Application.GetSystemVariable("LINESMOOTHING")
                Application.SetSystemVariable("LINESMOOTHING", 0)

                ' Storing the double difference in a UInteger rounds it to a whole number; for
                ' example, 12.6 becomes 13.
                Dim owidth As UInteger = Math.Abs(Max2(0) - Min2(0))
                Dim oheight As UInteger = Math.Abs(Max2(1) - Min2(1))

                ' Settings are re-read here; DrawingUnit 1 multiplies the measured size by 25.4,
                ' so a width of 2 becomes 50.8, stored as 51.
                If drgSettings.DrawingUnit = 1 Then
                    owidth = owidth * 25.4 : oheight = oheight * 25.4
                End If


                ' CalculateImageSize turns the box into pixel sizes before CaptureImage sizes the
                ' window to them.
                CalculateImageSize(owidth, oheight)
                CaptureImage(owidth, oheight, LTS, oActiveDocument)
                Application.SetSystemVariable("LINESMOOTHING", lineSmooth)
            Catch

            Finally
                Application.Preferences.Display.GraphicsWinModelBackgrndColor = oldbgRGB
            End Try
        End If

        Try
            ' Closing and switching back happen even after a failed save. Errors here are ignored
            ' so the event below is still raised.
            DocumentExtension.CloseAndDiscard(oActiveDocument) : MakePreviousDocumentCurrent()
        Catch ex As System.Exception

        End Try
        Dim SymbolName As String = System.IO.Path.GetFileNameWithoutExtension(dwgFilePath)
        ' The component type and date are updated only when the transaction committed.
        If IsSuccess Then UpdateComponentTypeAndDateModified(SymbolName, LibraryType)
        RaiseEvent UpdateImageInLE(True, SymbolName, LibraryType, IsSearchedSymbol)

    End Sub

    ''' <summary>
    ''' Scales every model-space entity by 25.4 about the origin in one transaction; for example, a
    ''' line (1,0)-(2,0) becomes (25.4,0)-(50.8,0). An error aborts all of them and is rethrown to
    ''' SaveAfterEdit.
    ''' </summary>
    Private Sub ScaleUpEntites(ByVal odoc As Document)
        Dim AtMat As Autodesk.AutoCAD.Geometry.Matrix3d = Matrix3d.Scaling(25.4, New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0))
        Dim odoctrans As Transaction = odoc.Database.TransactionManager.StartTransaction
        Dim odocLock As DocumentLock = odoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            ' Mode 0 is OpenMode.ForRead; each entity is opened for write separately below.
            Dim oTable As BlockTable = odoctrans.GetObject(odoc.Database.BlockTableId, 0)
            Dim oRec As BlockTableRecord = odoctrans.GetObject(oTable(BlockTableRecord.ModelSpace), 0)
            Dim listrcrds As BlockTableRecordEnumerator = oRec.GetEnumerator
            While listrcrds.MoveNext
                Dim drgenty As Entity = odoctrans.GetObject(listrcrds.Current, OpenMode.ForWrite)
                drgenty.TransformBy(AtMat) : drgenty.DowngradeOpen()
            End While
            odoctrans.Commit()
        Catch ex As System.Exception
            odoctrans.Abort()
            Throw
        Finally
            odoctrans.Dispose() : odocLock.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Puts the width into one of three bands, adds a margin, then multiplies by 4. Widths up to 20
    ''' become 36, 21 to 45 become 46, and larger widths become 54 with their height scaled by
    ''' 54.356/width. For example, 100 x 50 gives ratio 0.54356, height 27.178 stored as 27, then
    ''' 218 x 110. Because the arguments are UInteger, the 20.32 and 45.72 tests split at 20 and 45.
    ''' </summary>
    Private Sub CalculateImageSize(ByRef owidth As UInteger, ByRef oheight As UInteger)
        Dim Ratio As Double
        If owidth <= 20.32 Then
            owidth = 36
        ElseIf owidth < 45.72 Then
            owidth = 46
        Else
            Ratio = 54.356 / owidth
            owidth = 54
            ' True only when Ratio is below 1 and the height is above zero, that is for widths of
            ' 55 and up. Widths 46 to 54 keep their height.
            If oheight > (oheight * Ratio) Then oheight = oheight * Ratio
        End If

        ' Rounded when stored back; for example, (36 + 0.508) * 4 = 146.032 becomes 146.
        owidth = (owidth + (0.508)) * 4
        oheight = (oheight + (0.508)) * 4
    End Sub
    ''' <summary>
    ''' Example: 100 x 20 becomes 390 x 78, then is capped to a width of 256 with height 78*256/390
    ''' ≈ 51. A width of 20 becomes 78 and is raised to 116. Height is never below 40.
    ''' </summary>
    Private Sub CalculatePortImageSize(ByRef owidth As UInteger, ByRef oheight As UInteger)
        owidth = owidth * 3.9 : oheight = oheight * 3.9
        If owidth > 256 Then
            ' The height is scaled using the uncapped width, and only then is the width set to
            ' 256.
            oheight = oheight * 256 / owidth : owidth = 256
        ElseIf owidth < 116 Then
            owidth = 116
        End If
        If oheight < 40 Then oheight = 40
    End Sub

    ''' <summary>
    ''' Sets the PORT_NAME attribute height on every PORT block reference in model space; the block
    ''' name is compared case-insensitively and the tag exactly. For DrawingUnit 1 the height is
    ''' 0.0787..., which equals 2 divided by 25.4. Any error aborts quietly.
    ''' </summary>
    Private Sub ChangePortName(ByVal acTemp As Document, ByVal drgSettings As HyDrawCAD2021_Utility.Settings)
        Dim acDocLock2 As DocumentLock = acTemp.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acDatTrans2 As Transaction = acTemp.Database.TransactionManager.StartTransaction()
        Try
            Dim PortTextHeight As Double = 2
            If drgSettings.DrawingUnit = 1 Then PortTextHeight = 0.07874015748031496
            Dim acTempBlockTable As BlockTable = acDatTrans2.GetObject(acTemp.Database.BlockTableId, OpenMode.ForRead)
            Dim blktblrd_DwgIm As BlockTableRecord = acDatTrans2.GetObject(acTempBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim oblktblrd_Enum As BlockTableRecordEnumerator = blktblrd_DwgIm.GetEnumerator


            While oblktblrd_Enum.MoveNext
                Dim idBlockRef_Pt As DBObject = acDatTrans2.GetObject(oblktblrd_Enum.Current, OpenMode.ForRead)
                If TypeOf idBlockRef_Pt Is BlockReference Then
                    Dim oHTY As BlockReference = idBlockRef_Pt
                    If oHTY.Name.ToUpperInvariant = "PORT" Then
                        Dim acAttColl_Blk As AttributeCollection = oHTY.AttributeCollection
                        For i = 0 To acAttColl_Blk.Count - 1
                            Dim blkad_Text_attr As AttributeReference = acDatTrans2.GetObject(acAttColl_Blk(i), OpenMode.ForRead)
                            If blkad_Text_attr.Tag = "PORT_NAME" Then
                                blkad_Text_attr.UpgradeOpen()
                                blkad_Text_attr.Height = PortTextHeight
                                blkad_Text_attr.DowngradeOpen()
                            End If
                        Next
                    End If
                End If
            End While
            acDatTrans2.Commit()
        Catch ex As System.Exception
            acDatTrans2.Abort()
        Finally
            acDocLock2.Dispose()
            acDatTrans2.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Turns off only the layers named exactly ISO_TEX_DES_EU and ISO_TEX_DES_US. Other layers are
    ''' untouched, and errors abort quietly.
    ''' </summary>
    Private Sub ChangeSolenoidLayer(ByVal acTempDoc As Document)
        Dim AcDatTrans3 As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
        Dim acDocLock3 As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim LayerTable1 As LayerTable = AcDatTrans3.GetObject(acTempDoc.Database.LayerTableId, OpenMode.ForRead)
            Using AcSymbTblEnum1 As SymbolTableEnumerator = LayerTable1.GetEnumerator
                While AcSymbTblEnum1.MoveNext
                    Dim layerID_1 As ObjectId = AcSymbTblEnum1.Current
                    Dim layer1 As LayerTableRecord = AcDatTrans3.GetObject(layerID_1, OpenMode.ForRead)
                    If layer1.Name = "ISO_TEX_DES_EU" Or layer1.Name = "ISO_TEX_DES_US" Then
                        layer1.UpgradeOpen()
                        layer1.IsOff = True
                        layer1.DowngradeOpen()
                    End If
                End While
            End Using
            AcDatTrans3.Commit()
        Catch ex As System.Exception
            AcDatTrans3.Abort()
        Finally
            AcDatTrans3.Dispose()
            acDocLock3.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Recursively sets color index 7 on the reference, its attribute references and every entity
    ''' in its block definition, descending into nested references. Because the definition itself is
    ''' edited, every other reference to the same block changes too. The caller's transaction must
    ''' be open.
    ''' </summary>
    Private Sub ChangeBlockEnityColorToMonoChrome(ByVal acTrans As Transaction, ByVal Blkref As BlockReference)
        Blkref.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.None, 7)
        Dim acBlkTblRec As BlockTableRecord
        Dim acBlkTableRecEnum As BlockTableRecordEnumerator
        Dim acAttColl_Blk As AttributeCollection = Blkref.AttributeCollection
        For i = 0 To acAttColl_Blk.Count - 1
            Dim blkad_Text_attr As AttributeReference = acTrans.GetObject(acAttColl_Blk(i), OpenMode.ForWrite)
            blkad_Text_attr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.None, 7)
            blkad_Text_attr.DowngradeOpen()
            blkad_Text_attr.Dispose()
        Next
        acBlkTblRec = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForWrite)
        acBlkTableRecEnum = acBlkTblRec.GetEnumerator
        While acBlkTableRecEnum.MoveNext
            Dim existing_Entity As Entity = acTrans.GetObject(acBlkTableRecEnum.Current, OpenMode.ForWrite)
            existing_Entity.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.None, 7)
            If TypeOf existing_Entity Is BlockReference Then
                ChangeBlockEnityColorToMonoChrome(acTrans, existing_Entity)
            End If
            existing_Entity.DowngradeOpen() : existing_Entity.Dispose()
        End While
        acBlkTblRec.DowngradeOpen() : acBlkTblRec.Dispose()

    End Sub
    ''' <summary>
    ''' Sizes the document window, applies LTS as LTSCALE, zooms to extents and exports every
    ''' model-space entity as a BMP through the COM interface. It then trims the image with
    ''' RemoveWhiteSpaceFromImage, writes it PNG-encoded to strGifFilename and deletes the BMP.
    ''' Every exception is swallowed, so a failure leaves no new image and shows no message.
    ''' </summary>
    Public Sub CaptureImage(ByVal owidth As UInteger, ByVal oheight As UInteger, ByVal LTS As Double, ByVal odoc As Document)

        Try
            odoc.Window.Visible = False
            Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = DocumentExtension.GetAcadDocument(odoc)
            Try
                ' The 40 and 20 pixel margins are passed through ChangeDimValueAccordingToDPI; if
                ' that throws, the unadjusted margins are used instead.
                acadDoc.Height = oheight + ChangeDimValueAccordingToDPI(40, VESTCommands.mypalete)
                acadDoc.Width = owidth + ChangeDimValueAccordingToDPI(20, VESTCommands.mypalete)
            Catch ex As System.Exception
                acadDoc.Height = oheight + 40
                acadDoc.Width = owidth + 20
            End Try

            Application.SetSystemVariable("LTSCALE", LTS)
            acadDoc.SendCommand("_ZOOM" & vbCr & "_E" & vbCr)
            acadDoc.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acAllViewports)

            ' A selection set with this name left from an earlier run is deleted first, because
            ' SelectionSets.Add fails on an existing name.
            If acadDoc.SelectionSets IsNot Nothing Then
                For Each ss As Autodesk.AutoCAD.Interop.AcadSelectionSet In acadDoc.SelectionSets
                    If ss.Name = "EXportImage" Then
                        ss.Delete()
                        Exit For
                    End If
                Next
            End If
            Dim ac_ss As Autodesk.AutoCAD.Interop.AcadSelectionSet = acadDoc.SelectionSets.Add("EXportImage")


            Dim oEntityCollect(acadDoc.ModelSpace.Count - 1) As Autodesk.AutoCAD.Interop.Common.AcadEntity

            For i As Integer = 0 To acadDoc.ModelSpace.Count - 1
                oEntityCollect(i) = acadDoc.ModelSpace.Item(i)
            Next

            ac_ss.AddItems(oEntityCollect)
            ' Export takes the path without extension and writes "<name>.bmp"; for example,
            ' "C:\Lib\Valve.gif" is exported as "C:\Lib\Valve.bmp", which is read back below.
            Dim strFile As String = strGifFilename.Replace(".gif", String.Empty)
            acadDoc.Export(strFile, "BMP", ac_ss)

            ac_ss.Delete() : ac_ss = Nothing : acadDoc = Nothing

            Dim oBitmap As System.Drawing.Image
            Using fs As FileStream = New FileStream(strFile & ".bmp", FileMode.Open, FileAccess.Read)
                Dim oSource As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                Try
                    ' The source is disposed only when RemoveWhiteSpaceFromImage returned a
                    ' different image; otherwise it is the image saved below.
                    oBitmap = RemoveWhiteSpaceFromImage(oSource)
                Finally
                    If oSource IsNot oBitmap Then oSource.Dispose()
                End Try
            End Using

            File.Delete(strFile & ".bmp")
            Using gif As New FileStream(strGifFilename, FileMode.Create) : oBitmap.Save(gif, System.Drawing.Imaging.ImageFormat.Png) : End Using : oBitmap.Dispose()

        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Sets the window to an adjusted size, regenerates, sets LTSCALE to 4, zooms to the stored
    ''' extents and saves a GIF to strGifFilename. For example, 150 x 100 gives width 125, which is
    ''' under 180 and becomes 170, and height 140. A width below 25 overflows the UInteger
    ''' subtraction and throws.
    ''' </summary>
    Public Sub CreatePreviewImage(ByVal acTempDoc As Document, ByVal owidth As UInteger, ByVal oheight As UInteger)
        'Creating preview image of step documents after modifing them.

        If acTempDoc Is Nothing Then Exit Sub
        oheight = oheight + 40
        owidth = owidth - 25
        If owidth < 180 Then owidth = owidth + 45
        Dim szDoc As system.Windows.Size = New system.Windows.Size(owidth, oheight)
        acTempDoc.Window.DeviceIndependentSize = szDoc
        acTempDoc.Editor.Regen()
        Application.SetSystemVariable("LTSCALE", 4)
        ZoomToWindow(acTempDoc)
        Dim oBitmap As Bitmap = DocumentExtension.CapturePreviewImage(acTempDoc, owidth, oheight)
        oBitmap.Save(strGifFilename, System.Drawing.Imaging.ImageFormat.Gif)
        oBitmap.Dispose()
    End Sub
    ''' <summary>
    ''' Erases every model-space entity using the caller's transaction. Nothing is committed here,
    ''' so the caller's commit or abort decides whether the erasure stays.
    ''' </summary>
    Private Sub DeleteAllEntites(ByVal odoc As Document, ByVal oTrans As Transaction)
        Dim oTable As BlockTable = oTrans.GetObject(odoc.Database.BlockTableId, 0)
        Dim oRec As BlockTableRecord = oTrans.GetObject(oTable(BlockTableRecord.ModelSpace), 0)
        Dim listrcrds As BlockTableRecordEnumerator = oRec.GetEnumerator
        While listrcrds.MoveNext
            Dim drgenty As Entity = oTrans.GetObject(listrcrds.Current, OpenMode.ForWrite)

            drgenty.Erase()
        End While
    End Sub
    ''' <summary>
    ''' Copies EditingDocument's model space into NewDocument's database with Wblock, replacing
    ''' duplicate records. A DBPoint carrying "InsertionPoint" xdata is left out and supplies the
    ''' base point, otherwise the origin is used. Its second and third xdata values set PDMODE and
    ''' PDSIZE, and failures there are ignored. For subsystems, the handle update then runs on
    ''' oActiveDocument.
    ''' </summary>
    Private Sub CopyAllBEditEntitesToDrawing(ByVal NewDocument As Document, ByVal acTrans As Transaction)
        Dim myObjIdColl As New ObjectIdCollection
        Dim acBlkTbl As BlockTable = acTrans.GetObject(NewDocument.Database.BlockTableId, OpenMode.ForRead)
        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        Dim odocLock As DocumentLock = EditingDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim odoctrans As Transaction = EditingDocument.Database.TransactionManager.StartTransaction
        Try

            Dim myObjIdColl_ As New ObjectIdCollection
            Dim oTable As BlockTable = odoctrans.GetObject(EditingDocument.Database.BlockTableId, 0)
            Dim oRec As BlockTableRecord = odoctrans.GetObject(oTable(BlockTableRecord.ModelSpace), 0)
            Dim Pt As Point3d = New Point3d
            Dim listrcrds As BlockTableRecordEnumerator = oRec.GetEnumerator
            While listrcrds.MoveNext
                Dim drgenty As Entity = odoctrans.GetObject(listrcrds.Current, OpenMode.ForRead)

                If TypeOf drgenty Is DBPoint Then
                    Dim BPt As DBPoint = drgenty
                    Dim ptres As ResultBuffer = drgenty.GetXDataForApplication("InsertionPoint")
                    If Not ptres Is Nothing Then
                        ' Index 0 of an application's xdata is its registered name, so the values
                        ' start at index 1.
                        Dim ptresr As TypedValue() = ptres.AsArray
                        Try
                            EditingDocument.Database.Pdmode = CInt(ptresr(1).Value)
                            EditingDocument.Database.Pdsize = CDbl(ptresr(2).Value)
                        Catch ex As System.Exception

                        End Try
                        Pt = BPt.Position
                    Else
                        myObjIdColl_.Add(listrcrds.Current)
                    End If
                Else
                    myObjIdColl_.Add(listrcrds.Current)
                End If
            End While
            EditingDocument.Database.Wblock(NewDocument.Database, myObjIdColl_, Pt, DuplicateRecordCloning.Replace)
            odoctrans.Commit()
        Catch ex As System.Exception
            odoctrans.Abort()
        Finally
            odoctrans.Dispose() : odocLock.Dispose()
        End Try
        If LibraryType.ToUpperInvariant.Equals("SUBSYSTEM") Then
            Dim EntityID_ As ObjectId() = SelectEntities(oActiveDocument)
            UpdateHandlesInSelfXdata(oActiveDocument, EntityID_)
        End If

    End Sub

    ''' <summary>
    ''' Fits the viewport record's view to the database extents while keeping its width-to-height
    ''' ratio. The extents are first moved into view coordinates by inverting direction, target and
    ''' twist, so the fit also holds for non-plan views. For example, ratio 2 and extents 10 x 3
    ''' give 10 &gt; 6, so height 5 and width 10.
    ''' </summary>
    Private Sub SetViewportToExtents(db As Database, viewportTableRec As ViewportTableRecord)

        ' update extent of all sapces of file
        db.UpdateExt(True)

        Dim width As Double
        Dim height As Double
        Dim center As Point2d
        Dim aspectRatio As Double = viewportTableRec.Width / viewportTableRec.Height
        Dim viewMatrix As Matrix3d = Matrix3d.PlaneToWorld(viewportTableRec.ViewDirection)
        viewMatrix = Matrix3d.Displacement(viewportTableRec.Target - Point3d.Origin) * viewMatrix
        viewMatrix = Matrix3d.Rotation(-viewportTableRec.ViewTwist, viewportTableRec.ViewDirection, viewportTableRec.Target) * viewMatrix

        viewMatrix = viewMatrix.Inverse()

        Dim limmin As New Point3d(db.Limmin.X, db.Limmin.Y, 0.0)
        Dim limmax As New Point3d(db.Limmax.X, db.Limmax.Y, 0.0)

        Dim extents As New Extents3d(db.Extmin, db.Extmax)

        extents.TransformBy(viewMatrix)

        Dim extWidth As Double = extents.MaxPoint.X - extents.MinPoint.X
        Dim extHeight As Double = extents.MaxPoint.Y - extents.MinPoint.Y
        center = New Point2d((extents.MaxPoint.X + extents.MinPoint.X) * 0.5, (extents.MaxPoint.Y + extents.MinPoint.Y) * 0.5)

        If (extWidth > (extHeight * aspectRatio)) Then
            height = extWidth / aspectRatio
        Else
            height = extHeight
        End If

        viewportTableRec.Height = height
        viewportTableRec.Width = height * aspectRatio
        viewportTableRec.CenterPoint = center

    End Sub

    ''' <summary>
    ''' Sets the viewport to a square as wide as the window height, centred at half the window size;
    ''' for example, 400 x 300 gives 300 x 300 at (200,150).
    ''' </summary>
    Private Sub SetViewportToExtentsTest(SzDoc As system.Windows.Size, viewportTableRec As ViewportTableRecord)

        Dim width As Double = SzDoc.Width
        Dim height As Double = SzDoc.Height
        Dim center As Point2d = New Point2d(width / 2, height / 2)
        viewportTableRec.Height = height
        viewportTableRec.Width = height
        viewportTableRec.CenterPoint = center

    End Sub
    ''' <summary>
    ''' Uses the database's stored EXTMIN and EXTMAX without recalculating them. For example,
    ''' extents (0,0)-(100,50) give a 100 x 50 view centred at (50,25).
    ''' </summary>
    Public Sub ZoomToWindow(ByVal acTemp As Document)
        ' Get the current document editor
        Dim acDocEd As Editor = acTemp.Editor

        ' Get the current database
        Dim acCurDb As Database = acTemp.Database

        ' Get the extents of the current space
        Dim ptMin As Point2d = New Point2d(acCurDb.Extmin.X, acCurDb.Extmin.Y)
        Dim ptMax As Point2d = New Point2d(acCurDb.Extmax.X, acCurDb.Extmax.Y)

        ' Get the current view
        Dim acView As ViewTableRecord = acDocEd.GetCurrentView()

        ' Updating the view in the database
        Using objTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Set the width and height of the view to
            ' match the extents of the current space
            acView.Width = ptMax.X - ptMin.X
            acView.Height = ptMax.Y - ptMin.Y

            ' Set the center of the view to the midpoint
            ' of the current space
            acView.CenterPoint = New Point2d((ptMin.X + _
                (acView.Width / 2.0)), ptMin.Y + (acView.Height / 2.0))

            ' Set the current view
            acDocEd.SetCurrentView(acView)
            objTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Finds the "*Active" viewport record and changes only the first match. The editor's tiled
    ''' viewports are written to the database before the change and read back after it, so the
    ''' display shows SetViewportToExtentsTest's values. Errors abort quietly.
    ''' </summary>
    Private Sub ModelZoomExtents(ByVal acTempDoc As Document, SzDoc As system.Windows.Size)


        Dim acCurDb As Database = acTempDoc.Database
        Dim AcDocEd As Editor = acTempDoc.Editor
        Dim AcDocLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTmTrnsct As Transaction = acCurDb.TransactionManager.StartTransaction
        Try
            Dim acViTbl As ViewportTable = acTmTrnsct.GetObject(acCurDb.ViewportTableId, OpenMode.ForRead)
            Using AcTblEnmrstr As SymbolTableEnumerator = acViTbl.GetEnumerator
                While AcTblEnmrstr.MoveNext
                    Dim AcObjID As ObjectId = AcTblEnmrstr.Current
                    Dim AcTbRec As ViewportTableRecord = acTmTrnsct.GetObject(AcObjID, OpenMode.ForRead)
                    If AcTbRec.Name = "*Active" Then
                        AcDocEd.UpdateTiledViewportsInDatabase()
                        AcTbRec.UpgradeOpen()
                        SetViewportToExtentsTest(SzDoc, AcTbRec)
                        AcDocEd.UpdateTiledViewportsFromDatabase()
                        Exit While
                    End If
                End While
            End Using
            acTmTrnsct.Commit()
        Catch ex As System.Exception
            acTmTrnsct.Abort()
        Finally
            acTmTrnsct.Dispose() : AcDocLock.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when any xdata application name (group code 1001) contains "ID" or "Function",
    ''' matched case-sensitively, and xdata can be read for that name. Text without xdata returns
    ''' False, and SaveChangesPart erases every text it matches.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As DBText) As Boolean
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If Not blkEntity.XData Is Nothing Then
            Dim rb As ResultBuffer = blkEntity.XData
            For Each rxObj In rb
                If rxObj.TypeCode = 1001 Then
                    If rxObj.Value.ToString.Contains("ID") Then
                        Dim rxField As ResultBuffer = blkEntity.GetXDataForApplication(rxObj.Value.ToString)
                        If Not rxField Is Nothing Then
                            Return True
                        End If
                    End If
                    If rxObj.Value.ToString.Contains("Function") Then
                        Dim rxField As ResultBuffer = blkEntity.GetXDataForApplication(rxObj.Value.ToString)
                        If Not rxField Is Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Used when AutoCAD creates the instance for the SaveChangesPart command; it leaves the shared
    ''' fields as they are.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Must run before SaveAfterEdit. It stores the path, library type and search flag in shared
    ''' fields, and records the active document and its LTSCALE as LTS, which resets any factor
    ''' applied by an earlier save.
    ''' </summary>
    Sub New(ByVal filepath As String, ByVal oLibType As String, ByVal IsSearched As Boolean)
        dwgFilePath = filepath : LibraryType = oLibType : IsSearchedSymbol = IsSearched
        EditingDocument = Application.DocumentManager.MdiActiveDocument
        LTS = EditingDocument.Database.Ltscale
    End Sub
End Class
