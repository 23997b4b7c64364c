' Adds one external port, chosen by the user or taken from the whole drawing in build mode, to the
' custom symbol library. The selection is checked and the user picks Plugged or Open. The
' selection is copied into a new temporary drawing, where valid symbol blocks are exploded and
' everything is moved so the port insertion point sits at the origin. It is scaled to unit size,
' measured, given an ITEM# attribute if it lacks one, and saved as a dwg. An image is then saved,
' the previous drawing is made current again, and UpdateImageinLE is raised. A second function
' finds an insertion point from the combined extents of the selected block references. When an
' envelope is present it uses the class-level port dictionaries instead, and it clears them before
' returning.
Imports System.IO
Imports System.Drawing.Imaging
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports VestLocalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports MetroFramework.Controls
Imports Autodesk.AutoCAD.Colors

Imports JalmeLia.PublicModule
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class AddSymbol
    Inherits Form

    ''' <summary>
    ''' Add port to library
    ''' </summary>
    ''' <param name="isBuildMode"></param>
    ''' <remarks></remarks>
    Public Sub AddPort(Optional ByVal isBuildMode As Boolean = False)
        Dim emptySelection() As ObjectId
        ' IsProcessing is shared class state. It is set here and cleared again before each early
        ' Exit Sub below, so the form can tell a port add is in progress.
        IsProcessing = True
        LibraryType = "PORT"
        oActiveDocument = Application.DocumentManager.MdiActiveDocument
        ' The ContainsKey guard lets AddPort run again on the same document, because Hashtable.Add
        ' throws on a key that is already present.
        If Not oActiveDocument.UserData.ContainsKey("PrevDoc") Then
            oActiveDocument.UserData.Add("PrevDoc", True)
        End If

        Dim oCurrentDoc As Document = oActiveDocument
        Dim strSymbolName As String
        Dim strSymbolOriginalName As String
        Dim gifDir As String
        Dim dwgDir As String
        Dim gifFile As String
        Dim dwg_file As String
        Dim strFiles() As String
        Dim Openfilename As Integer
        Dim Pluggedfilename As Integer
        Dim IsolationFlag As Boolean
        Dim SelectedEntities() As ObjectId
        Dim ValidSymbolCount As Integer

        strSymbolName = ""

        ' Focus moves from the form to the drawing view so that the selection and keyword prompts
        ' below are answered in the drawing.
        Application.MainWindow.Focus()
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

        oActiveDocument.Window.Focus()
        oActiveDocument.Editor.SetImpliedSelection(emptySelection)
        Dim ResObj As New VestLocalization.ResManager
        Dim options As New PromptSelectionOptions
        options.MessageForAdding = ResObj.GetString("SelectExternalPortToAdd")
        options.AllowDuplicates = False
        options.SingleOnly = False

        Dim objSelectionResult As PromptSelectionResult
        ' Build mode takes every object in the drawing without prompting. Otherwise the user picks
        ' the objects.
        If Not isBuildMode Then
            objSelectionResult = oActiveDocument.Editor.GetSelection(options)
        Else
            objSelectionResult = oActiveDocument.Editor.SelectAll
        End If
        ' A cancelled or failed prompt ends the command quietly.
        If objSelectionResult.Status = PromptStatus.OK Then
            SelectedEntities = objSelectionResult.Value.GetObjectIds
        Else
            IsProcessing = False
            Exit Sub
        End If

        If SelectedEntities.Length = 0 Then
            MsgBox(ResObj.GetString("SelectPortToAddIntoLibrary"), , ResObj.GetString("AddPort"))
            IsProcessing = False
            Exit Sub
        End If

        ' Validating the user selection for Symbols.
        Dim objSelectedObjId As ObjectId
        ' Only port symbols are counted, and zero of them is still accepted here. The loop stops
        ' with a message as soon as a second one is found.
        ValidSymbolCount = 0

        For Each objSelectedObjId In SelectedEntities
            If oSymbolProperty.IsPortSymbol(objSelectedObjId) = True Then
                ValidSymbolCount = ValidSymbolCount + 1
                If ValidSymbolCount > 1 Then
                    MsgBox(ResObj.GetString("OnlyASingleValidExternalPortCanBeAddedToTheLibraryAtATime"), MsgBoxStyle.Exclamation, MsgHeading)
                    IsProcessing = False
                    Exit Sub
                End If
            End If
        Next

        Dim ed As Editor = oActiveDocument.Editor
        Dim isGAPluggedPort As Boolean = False
        ' The keywords come from the resource manager, so the comparison below uses the same
        ' localized text. Pressing Enter gives the Open default.
        Dim pKeyObjOptions As New PromptKeywordOptions(vbCrLf & ResObj.GetString("PortType"))
        pKeyObjOptions.Keywords.Add(ResObj.GetString("Plugged"))
        pKeyObjOptions.Keywords.Add(ResObj.GetString("Open"))
        pKeyObjOptions.Keywords.Default = ResObj.GetString("Open")

        Dim pKeyObjResult As PromptResult = oActiveDocument.Editor.GetKeywords(pKeyObjOptions)
        If pKeyObjResult.Status = PromptStatus.OK Then
            Dim UserSelectedKeyWord As String
            UserSelectedKeyWord = pKeyObjResult.StringResult
            ' Any keyword other than the plugged keyword, including the default, gives an
            ' open port.
            If UserSelectedKeyWord.Equals(ResObj.GetString("Plugged")) Then
                isGAPluggedPort = True
            End If
        Else
            IsProcessing = False
            Exit Sub
        End If
        ' The flag is already cleared here, before the geometry and file work. The solenoid and
        ' connection-point exits below clear it again anyway.
        IsProcessing = False

        ' The ids are copied into an ObjectIdCollection because Wblock and the solenoid and
        ' connection-point checks take a collection, not an array.
        Dim ObjIDColl As New ObjectIdCollection
        For Each SelectedEntityId As ObjectId In SelectedEntities
            ObjIDColl.Add(SelectedEntityId)
        Next
        Dim PortInsertionPnt As Point3d = New Point3d
        ' Interactive use derives the point from the selection. Build mode reads it from the
        ' drawing's DBPoint at index 0.
        If Not isBuildMode Then
            PortInsertionPnt = GetPortInsertionPoint(SelectedEntities)
        Else
            PortInsertionPnt = GetInsertionPointFromDBPoint(oActiveDocument, 0, SelectedEntities)
        End If

        ' The later displacement runs from this point to InsPnt, which is the default origin. For
        ' example, an insertion point of (10,5,0) moves every entity by (-10,-5,0).
        Dim IntialInsPoint As Point3d = PortInsertionPnt
        Dim InsPnt As Point3d = New Point3d

        Dim CentralValues(1) As Double
        Dim maxValue(1) As Double

        ' A solenoid in the selection ends the command with no message from this method.
        Dim IsSolenoid As Boolean = IsSolenoidPresent(ObjIDColl)

        If IsSolenoid Then
            IsProcessing = False
            Exit Sub
        End If

        If Not CheckConnectionPoint(ObjIDColl) Then
            MsgBox(ResObj.GetString("SymbolsDoNotHaveAConnectionPointAddAConnectionPoint"), , ResObj.GetString("AddPort"))
            IsProcessing = False
            Exit Sub
        End If

        strSymbolOriginalName = "PORT"
        strSymbolName = "PORT"
        '' ''Sub Directory of Family Symbol
        Dim strFamilyDir As String
        Dim strFamilySymDir As String
        Dim Sym_Sub_Dir_array As New CUtility()
        ' Custom ports go under the library path in a custom folder. The folder and its gif and
        ' dwg subfolders are created when they are missing.
        strFamilySymDir = Sym_Sub_Dir_array.SymbolLibraryPath & "\Miscellaneous Symbols\custom"

        strFamilyDir = strFamilySymDir
        If Not System.IO.Directory.Exists(strFamilyDir) Then
            System.IO.Directory.CreateDirectory(strFamilyDir)
        End If

        gifDir = strFamilyDir & "\gif\"
        dwgDir = strFamilyDir & "\dwg\"
        If Not System.IO.Directory.Exists(gifDir) Then
            System.IO.Directory.CreateDirectory(gifDir)
        End If
        If Not System.IO.Directory.Exists(dwgDir) Then
            System.IO.Directory.CreateDirectory(dwgDir)
        End If
        strFiles = System.IO.Directory.GetFiles(dwgDir, "*.dwg")

        ' Each counter goes up only when a file name contains the current number. For example,
        ' files containing Open1 and Open2, listed in that order, leave Openfilename at 3.
        Openfilename = 1
        Pluggedfilename = 1
        For Each sName As String In strFiles
            If sName.Contains("Open" & Openfilename) Then
                Openfilename = Openfilename + 1

            End If
            If sName.Contains("Plugged" & Pluggedfilename) Then
                Pluggedfilename = Pluggedfilename + 1
            End If
        Next

        If isGAPluggedPort Then
            ' The upper-cased GUID makes the name unique whatever the counter is. The suffix
            ' records the port type and its running number.
            strSymbolName = "Custom_" & Guid.NewGuid.ToString.ToUpper(ResObj.GetEnCurrentCulture) & "_Plugged" & Pluggedfilename
        Else
            strSymbolName = "Custom_" & Guid.NewGuid.ToString.ToUpper(ResObj.GetEnCurrentCulture) & "_Open" & Openfilename
        End If

        gifFile = gifDir & strSymbolName & ".gif"
        ' The gif path is kept in the class field strGifFilename as well as in the local.
        strGifFilename = gifFile

        dwg_file = dwgDir & strSymbolName & ".dwg"
        Dim oTempDoc As Document
        Dim IsolatedDb As Database

        ' IsolationFlag is never changed from False in this method, so the explode pass below
        ' always runs.
        IsolationFlag = False
        ' dibScale stays 1.0 if no PORT block reference is found, and then the scaling matrix
        ' leaves sizes unchanged.
        Dim dibScale As Double = 1.0
        Dim isSymbolSaved As Boolean = False
        Dim isTempDocClosed As Boolean = False

        '' Wblock to transfer selected symbol into new drawing 
        Try
            oDocsManager = Application.DocumentManager
            ' The temporary drawing is created from the template named here. It is closed later,
            ' without saving, by CloseAndDiscard.
            oTempDoc = oDocsManager.Add("HyDraw Metric.dwt")

            '' To get the denormalized coordinates
            Dim oTempSymbolProperty As New SymbolProperty(oTempDoc)

            IsolatedDb = oTempDoc.Database

            Dim Start As Transaction = oTempDoc.Database.TransactionManager.StartTransaction

            ' The temporary document is locked for writing while the transaction edits it. The
            ' Finally block disposes both the lock and the transaction.
            Dim objLock As DocumentLock = oTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try

                ' Wblock copies the selected objects into the temporary database using the origin
                ' as base point. On duplicate records, the entries already in the target are kept.
                oActiveDocument.Database.Wblock(IsolatedDb, ObjIDColl, InsPnt, DuplicateRecordCloning.Ignore)

                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                Dim objEntity As Entity
                ' '' ''New part added to avoid the block definiton issue
                'Open the Block table for read
                acBlkTbl = Start.GetObject(IsolatedDb.BlockTableId, OpenMode.ForRead)

                ' Model space is opened for write because exploding adds entities to it.
                acBlkTblRec = Start.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim objBTR As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
                Dim blkRef As BlockReference

                ' The first pass explodes each valid symbol reference into model space and erases
                ' the reference. DeleteDisplayText runs on it first. HidePortText is called for
                ' every entity visited, and the enumerator is then recreated so the next pass
                ' starts from the first entity.
                If Not IsolationFlag Then
                    While objBTR.MoveNext
                        objEntity = Start.GetObject(objBTR.Current, OpenMode.ForWrite)
                        If TypeOf objEntity Is BlockReference Then
                            blkRef = objEntity
                            If oTempSymbolProperty.IsValidSymbol(blkRef) Then
                                DeleteDisplayText(Start, blkRef)
                                blkRef.ExplodeToOwnerSpace()
                                blkRef.Erase()
                            End If
                        End If
                        HidePortText(objEntity.ObjectId, oTempDoc)
                        objEntity.DowngradeOpen()
                    End While
                    objBTR = acBlkTblRec.GetEnumerator()
                End If

                ' Only the first PORT block reference found sets the scale, and its X factor is
                ' used alone.
                While objBTR.MoveNext
                    objEntity = Start.GetObject(objBTR.Current, OpenMode.ForRead)
                    If TypeOf objEntity Is BlockReference Then
                        Dim objBr As BlockReference = objEntity
                        If objBr.Name.ToUpperInvariant = "PORT" Then

                            dibScale = objBr.ScaleFactors.X
                            Exit While

                        End If
                    End If
                End While

                Dim TansMatRot As Matrix3d = Matrix3d.Displacement(IntialInsPoint.GetVectorTo(InsPnt))
                ' The factor is the reciprocal of the PORT block's X scale, so the symbol is saved
                ' at unit size. A scale of 2.5 gives 0.4.
                Dim scaleMatrix As Matrix3d = Matrix3d.Scaling(1.0 / dibScale, InsPnt)

                ' Each entity is translated and then scaled about the origin, so the insertion
                ' point stays at the origin. With a scale of 2.5, a point 12.5 units right of the
                ' insertion point ends 5 units right of the origin.
                objBTR = acBlkTblRec.GetEnumerator()
                While objBTR.MoveNext
                    objEntity = Start.GetObject(objBTR.Current, OpenMode.ForWrite)
                    objEntity.TransformBy(TansMatRot)
                    objEntity.TransformBy(scaleMatrix)
                    objEntity.DowngradeOpen()
                End While
                ' This builds the bounding box of the visible entities other than attribute
                ' definitions. CentralValues holds the minimum X and Y and maxValue the maximum.
                ' For example, extents (0,0)-(4,2) and (-1,1)-(3,5) give a minimum of (-1,0) and a
                ' maximum of (4,5). Any ITEM# attribute definition seen here is remembered.
                Dim IsFirstTime As Boolean = True
                objBTR = acBlkTblRec.GetEnumerator()
                Dim attdefItemNumID As ObjectId = New ObjectId()
                While objBTR.MoveNext
                    objEntity = Start.GetObject(objBTR.Current, OpenMode.ForRead)
                    If TypeOf objEntity Is AttributeDefinition Then
                        Dim attdefItemNum As AttributeDefinition = CType(objEntity, AttributeDefinition)
                        If attdefItemNum.Tag = "ITEM#" Then
                            attdefItemNumID = attdefItemNum.ObjectId
                        End If
                    Else
                        If objEntity.Visible Then
                            Dim ent_ext As Extents3d = objEntity.GeometricExtents
                            If IsFirstTime Then
                                CentralValues(0) = ent_ext.MinPoint.X
                                CentralValues(1) = ent_ext.MinPoint.Y
                                maxValue(0) = ent_ext.MaxPoint.X
                                maxValue(1) = ent_ext.MaxPoint.Y
                                IsFirstTime = False
                            Else
                                If ent_ext.MinPoint.X <= CentralValues(0) Then
                                    CentralValues(0) = ent_ext.MinPoint.X
                                End If
                                If ent_ext.MinPoint.Y <= CentralValues(1) Then
                                    CentralValues(1) = ent_ext.MinPoint.Y
                                End If
                                If ent_ext.MaxPoint.X >= maxValue(0) Then
                                    maxValue(0) = ent_ext.MaxPoint.X
                                End If
                                If ent_ext.MaxPoint.Y >= maxValue(1) Then
                                    maxValue(1) = ent_ext.MaxPoint.Y
                                End If
                            End If
                        End If
                    End If
                End While

                ' ''Second pass for getting item number due to geometric exents negative value change
                If attdefItemNumID.IsNull Then
                    ' When no ITEM# is present, InsertItemID is asked to place one at the box's
                    ' lower-right corner. The new definition is then found and moved so its
                    ' extents' minimum lies at (maxX - h/2, minY + 2h). With maxX 4, minY 0 and
                    ' height 1, that is (3.5,2).
                    Dim NewtextInsertPoint As New Point3d(maxValue(0), CentralValues(1), 0)
                    If InsertItemID(Start, oTempDoc, NewtextInsertPoint, "AddPort", False) Then
                        objBTR = acBlkTblRec.GetEnumerator()
                        While objBTR.MoveNext
                            objEntity = Start.GetObject(objBTR.Current, OpenMode.ForRead)
                            If TypeOf objEntity Is AttributeDefinition Then
                                Dim attdefItemNum As AttributeDefinition = CType(objEntity, AttributeDefinition)
                                If attdefItemNum.Tag = "ITEM#" Then
                                    attdefItemNumID = attdefItemNum.ObjectId
                                    attdefItemNum.UpgradeOpen()
                                    attdefItemNum.TransformBy(Matrix3d.Displacement(attdefItemNum.GeometricExtents.MinPoint.GetVectorTo(New Point3d(maxValue(0) - attdefItemNum.Height / 2, CentralValues(1) + (2 * attdefItemNum.Height), 0))))
                                    attdefItemNum.DowngradeOpen()
                                    Exit While
                                End If
                            End If
                        End While
                    End If

                End If


                ' The dwg is saved before ITEM# is erased, so the library file keeps the
                ' attribute. The temporary drawing used for the image next no longer has it.
                oTempDoc.Database.SaveAs(dwg_file, DwgVersion.Current)
                If Not attdefItemNumID.IsNull Then
                    Dim entItem As Entity = Start.GetObject(attdefItemNumID, OpenMode.ForWrite)
                    entItem.Erase()
                End If
                Start.Commit()
                ' This is set only after the commit succeeds, and it alone decides whether the
                ' library update event is raised.
                isSymbolSaved = True
            Catch ex As Exception
                ' A failure aborts the transaction and shows the message. The Finally block then
                ' disposes the lock before the transaction.
                Start.Abort()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MsgHeading)
            Finally
                objLock.Dispose()
                Start.Dispose()
            End Try

            ' Errors in the outer Try are swallowed. The update event below is raised only when
            ' the drawing was saved.
            Try

                ' The image uses the bounds measured above. The previous drawing is made current
                ' before the temporary one is closed. In build mode the source drawing is closed
                ' too, and the current document is read again and maximized.
                SavePortImage(oTempDoc, CentralValues, maxValue)
                MakePreviousDocumentCurrent()
                oTempDoc.CloseAndDiscard()
                isTempDocClosed = True
                If isBuildMode Then
                    oActiveDocument.CloseAndDiscard()
                End If
                oActiveDocument = oDocsManager.CurrentDocument
                oActiveDocument.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, MsgHeading)
                ' isTempDocClosed stops the temporary drawing from being closed a second time when
                ' the failure came after it was already closed.
                If Not isTempDocClosed Then
                    oTempDoc.CloseAndDiscard()
                End If
            End Try

        Catch

        End Try

        IsProcessing = False
        SelectedEntities = Nothing
        If isSymbolSaved Then
            ' The event passes the generated symbol name and the PORT library type.
            RaiseEvent UpdateImageinLE(True, strSymbolName, LibraryType, False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the centre of the combined best-fit extents of the selected block references,
    ''' ignoring other entity types. If any reference is an envelope, the point comes from the port
    ''' dictionaries instead. PORT references are gathered from the selection itself and, when
    ''' ValidSymbolCount is above 1, also from inside blocks that carry EnvelopeData XData.
    ''' </summary>
    Private Function GetSubSystemInsertionPoint(ByVal ValidSymbolCount As Integer, _
                                                ByVal SelectedEntities() As ObjectId) As Point3d

        Dim ppObjColl As New ObjectIdCollection
        Dim pnt1 As New Point3d
        Dim pnt2 As New Point3d
        Dim insertionPoint As New Point3d
        Dim lstGetMaxX As List(Of Double)
        Dim lstGetMaxY As List(Of Double)
        Dim Envelope As Boolean
        Dim tPnt As Point3d
        Dim lPnt As Point3d

        Dim envcount As Integer

        lstGetMaxX = New List(Of Double)
        lstGetMaxY = New List(Of Double)
        Dim Pnt1Collection As New Dictionary(Of String, Point3d)
        Dim Pnt2Collection As New Dictionary(Of String, Point3d)

        tPnt = New Point3d
        lPnt = New Point3d
        Envelope = False

        Using tr As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
            Try
                For envcount = 0 To SelectedEntities.Length - 1
                    Dim selectedent As Entity = tr.GetObject(SelectedEntities(envcount), OpenMode.ForRead)

                    If TypeOf selectedent Is BlockReference Then
                        Dim selectedblkrref As BlockReference = CType(selectedent, BlockReference)
                        If oSymbolProperty.IsEnvelope(selectedent) Then

                            Envelope = True

                        End If
                        ' Both corners go into the X and Y lists, so after sorting the first item
                        ' is the overall minimum and the last is the overall maximum.
                        tPnt = selectedblkrref.GeometryExtentsBestFit.MaxPoint
                        lPnt = selectedblkrref.GeometryExtentsBestFit.MinPoint
                        lstGetMaxX.Add(tPnt.X)
                        lstGetMaxX.Add(lPnt.X)
                        lstGetMaxY.Add(tPnt.Y)
                        lstGetMaxY.Add(lPnt.Y)

                        If selectedblkrref.Name.ToUpperInvariant = "PORT" Then
                            ppObjColl.Add(selectedblkrref.ObjectId)
                        Else
                            ' Nested PORT references are read from the block definition. The
                            ' growing ppObjColl is passed with this reference to
                            ' CheckPortPositionForBlockReference.
                            If ValidSymbolCount > 1 Then
                                ' Checking whether the selected block refrence have the envelope data in its Xrecord or not
                                Dim xrecEnvelopeData As ResultBuffer = selectedblkrref.GetXDataForApplication("EnvelopeData")

                                ' If there is envelope data then get the best fit geometry and try to find out the nearest port
                                If IsNothing(xrecEnvelopeData) = False Then

                                    tPnt = selectedblkrref.GeometryExtentsBestFit.MaxPoint
                                    lPnt = selectedblkrref.GeometryExtentsBestFit.MinPoint

                                    ' Calculating the mid point of upper point and lower point.
                                    insertionPoint = New Point3d(((tPnt.X + lPnt.X) / 2), ((tPnt.Y + lPnt.Y) / 2), 0)

                                    Dim btr As BlockTableRecord = CType(tr.GetObject(selectedblkrref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                                    Dim objBtrItr As BlockTableRecordEnumerator = btr.GetEnumerator()

                                    While objBtrItr.MoveNext()
                                        Dim objEntity As DBObject = tr.GetObject(objBtrItr.Current, OpenMode.ForRead)

                                        If TypeOf objEntity Is BlockReference Then
                                            Dim objBR As BlockReference = CType(objEntity, BlockReference)

                                            If objBR.Name.ToUpperInvariant = "PORT" Then
                                                ppObjColl.Add(objBR.ObjectId)
                                            End If
                                        End If
                                    End While

                                    CheckPortPositionForBlockReference(selectedblkrref, ppObjColl, tr)
                                End If
                            End If
                        End If

                    End If
                Next

                ' For example, extents (0,0)-(4,2) and (6,-1)-(8,1) sort to X [0,4,6,8] and Y
                ' [-1,0,1,2], giving the midpoint (4,0.5). If no block reference was selected the
                ' lists are empty, indexing throws, and the Catch aborts.
                lstGetMaxX.Sort()
                lstGetMaxY.Sort()
                Dim XMax As Double = lstGetMaxX.Item(lstGetMaxX.Count - 1)
                Dim YMax As Double = lstGetMaxY.Item(lstGetMaxY.Count - 1)
                Dim XMin As Double = lstGetMaxX.Item(0)
                Dim YMin As Double = lstGetMaxY.Item(0)

                pnt1 = New Point3d(XMax, YMax, 0)
                pnt2 = New Point3d(XMin, YMin, 0)
                ' Calculating the mid point of upper point and lower point.
                insertionPoint = New Point3d(((pnt1.X + pnt2.X) / 2), ((pnt1.Y + pnt2.Y) / 2), 0)

                ' Without an envelope, the extents midpoint is the result.
                If Not Envelope Then
                    GetSubSystemInsertionPoint = insertionPoint
                Else
                    ' CheckPortPositionForExplodedBlock is called only when ports were collected
                    ' and all four dictionaries are still empty. Both branches then pick by the
                    ' same priority, bottom, top, left, right, and fall back to the midpoint.
                    If ppObjColl.Count > 0 And BottomPortsDictionary.Count = 0 And TopPortsDictionary.Count = 0 And LeftPortsDictionary.Count = 0 And RightPortsDictionary.Count = 0 Then
                        CheckPortPositionForExplodedBlock(ppObjColl, tr, SelectedEntities)
                        If BottomPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointBottomAndTop(BottomPortsDictionary, insertionPoint)

                        ElseIf TopPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointBottomAndTop(TopPortsDictionary, insertionPoint)

                        ElseIf LeftPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointLeftAndRight(LeftPortsDictionary, insertionPoint)

                        ElseIf RightPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointLeftAndRight(RightPortsDictionary, insertionPoint)

                        Else
                            GetSubSystemInsertionPoint = insertionPoint
                        End If
                    Else
                        If BottomPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointBottomAndTop(BottomPortsDictionary, insertionPoint)

                        ElseIf TopPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointBottomAndTop(TopPortsDictionary, insertionPoint)

                        ElseIf LeftPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointLeftAndRight(LeftPortsDictionary, insertionPoint)

                        ElseIf RightPortsDictionary.Count > 0 Then
                            GetSubSystemInsertionPoint = FindInsertionPointLeftAndRight(RightPortsDictionary, insertionPoint)

                        Else
                            GetSubSystemInsertionPoint = insertionPoint
                        End If
                    End If
                End If

                tr.Commit()
            Catch ex As Exception
                ' After an exception the function returns whatever was assigned before it, which
                ' is the default origin point if nothing was assigned.
                tr.Abort()
            End Try
        End Using

        ' The four dictionaries are class-level state. They are replaced with empty ones after
        ' every call, including a failed one, so the next call starts clean.
        BottomPortsDictionary = New Dictionary(Of Point3d, String)
        TopPortsDictionary = New Dictionary(Of Point3d, String)
        LeftPortsDictionary = New Dictionary(Of Point3d, String)
        RightPortsDictionary = New Dictionary(Of Point3d, String)
    End Function


End Class
