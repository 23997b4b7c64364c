' Turns a selection in the active AutoCAD drawing into a stored subsystem symbol. The selected
' entities are written into a new drawing opened from a metric or imperial template. That drawing
' is given the source drawing's display settings and, when missing, an ITEM# attribute, plus
' solenoid IDs, and is then saved as a DWG with a GIF preview and recorded in the symbol library
' database. GetSubsystemFileName or GetSymbolFileName must run before saving, because they set the
' shared strDwgName, DwgFilepath, strGifFilename and strDataPath fields. GetBoundingBox fills
' minBoundryExt and maxBoundryExt, which the item-ID placement, zoom and scaling code read
' afterwards.
Imports VestLocalization
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_CommonFunction.MiscMethods
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_AddSymbol

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matches the arguments AddSubSystem passes when it raises UpdateImageinLE: the selection
    ''' flag, the saved drawing name, the library type and the search flag.
    ''' </summary>
    Public Delegate Sub UpdateImageinLEEventHandler(ByVal SelectinLV As Boolean, ByVal SelectedDrawing As String, ByVal LibraryType As String, ByVal IsSearched As Boolean)

    ' this varible is used to store the path where all the pages are stored.
    ' this varible is used to store GIF file name.

    Private Function GetSymbolFileName() As String
        ' Builds the symbol folder for LibraryID and sets strDataPath, DwgFilepath, strDwgName and
        ' strGifFilename; it returns the chosen folder name. The folder is named after the current
        ' year, and when it already exists a numbered suffix is tried until a folder with room is
        ' found.
        Dim FolderName As String
        Dim GifFilepath As String
        Dim dtLibrary As DataTable
        Dim oGenData As HyDrawGenData
        Dim objCutility As New CUtility
        Dim FolderPath As String
        Dim SymbolsPath As String = objCutility.SymbolLibraryPath
        oGenData = New HyDrawGenData
        dtLibrary = oGenData.GetLibraryDetail(LibraryID)
        oGenData.Dispose()
        oGenData = Nothing
        ' Only the first row of the library detail table is used, so the library must exist or
        ' Rows(0) throws.
        SymbolsPath = SymbolsPath & "\" & dtLibrary.Rows(0)("SymbolLibraryPath") & "\Symbols"
        strDataPath = objCutility.SymbolLibraryPath & "\" & dtLibrary.Rows(0)("LibraryName") & "\MenuData\" & dtLibrary.Rows(0)("DataBaseName")
        FolderName = DateTime.Now.Year.ToString()
        FolderPath = SymbolsPath
        If Not Directory.Exists(FolderPath) Then Directory.CreateDirectory(FolderPath)
        FolderPath = FolderPath & "\" & FolderName
        If Not Directory.Exists(FolderPath) Then
            Directory.CreateDirectory(FolderPath)
        Else
            ' Index 0 tests the plain year folder itself. If it holds 1000 or more files, indexes
            ' 1 to 20 try "<year>-1", "<year>-2" and so on, stopping at the first folder that is
            ' missing or holds fewer than 1000 files. If all are full, the loop ends on
            ' "<year>-20".
            For FolderIndex As Integer = 0 To 20
                If FolderIndex <> 0 Then
                    FolderName = DateTime.Now.Year.ToString() & "-" & FolderIndex
                    FolderPath = SymbolsPath & "\" & FolderName
                    ' A missing suffixed folder is accepted as is; Directory.CreateDirectory on
                    ' the gif and dwg subfolders below creates it as their parent.
                    If Not Directory.Exists(FolderPath) Then Exit For
                End If
                If Directory.GetFiles(FolderPath, "*", SearchOption.AllDirectories).Length < 1000 Then
                    Exit For
                End If
            Next
        End If
        ' The subfolders repeat the folder name with a suffix, so folder "F" gets "F\Fgif\" and
        ' "F\Fdwg\", each with a trailing slash so a file name can be appended directly.
        GifFilepath = FolderPath & "\" & FolderName & "gif\"
        DwgFilepath = FolderPath & "\" & FolderName & "dwg\"
        If Not Directory.Exists(GifFilepath) Then Directory.CreateDirectory(GifFilepath)
        If Not Directory.Exists(DwgFilepath) Then Directory.CreateDirectory(DwgFilepath)
        ' An upper-cased new GUID is the shared base name of both the DWG and the GIF, so every
        ' call produces a fresh, non-colliding file name.
        strDwgName = Guid.NewGuid().ToString().ToUpper(resManager.GetEnCurrentCulture())
        strGifFilename = GifFilepath & strDwgName & ".gif"
        Return FolderName
    End Function

    ''' <summary>
    ''' Subsystem counterpart of GetSymbolFileName. It finds the library by the name "Subsystems",
    ''' always uses the fixed "001" folder under SubSystemDataPath with no file-count rollover, and
    ''' sets the same shared path and name fields.
    ''' </summary>
    Private Sub GetSubsystemFileName()
        Dim GifFilepath As String
        Dim dtLibrary As DataTable
        Dim oGenData As HyDrawGenData
        Dim SubsystemLibraryID As Integer
        Dim objCutility As New CUtility
        Dim FolderPath As String
        Dim SymbolsPath As String = objCutility.SubSystemDataPath
        oGenData = New HyDrawGenData
        SubsystemLibraryID = oGenData.GetLibraryID("Subsystems")
        dtLibrary = oGenData.GetLibraryDetail(SubsystemLibraryID)
        oGenData.Dispose()
        oGenData = Nothing
        SymbolsPath &= "\Symbols"
        ' strDataPath is later handed to SymbolLibraryData, so the subsystem record goes into this
        ' library's database.
        strDataPath = objCutility.SubSystemDataPath & "\MenuData\" & dtLibrary.Rows(0)("DataBaseName")
        FolderPath = SymbolsPath
        If Not Directory.Exists(FolderPath) Then Directory.CreateDirectory(FolderPath)
        FolderPath &= "\001"
        If Not Directory.Exists(FolderPath) Then Directory.CreateDirectory(FolderPath)
        GifFilepath = FolderPath & "\001gif\"
        DwgFilepath = FolderPath & "\001dwg\"
        If Not Directory.Exists(GifFilepath) Then Directory.CreateDirectory(GifFilepath)
        If Not Directory.Exists(DwgFilepath) Then Directory.CreateDirectory(DwgFilepath)
        strDwgName = Guid.NewGuid().ToString().ToUpper(resManager.GetEnCurrentCulture())
        strGifFilename = GifFilepath & strDwgName & ".gif"
    End Sub

    ''' <summary>
    ''' Creates and saves a subsystem from SelectedEntities. It picks an insertion point, copies the
    ''' entities into a template drawing, prepares solenoid and item-ID data, saves the DWG, GIF and
    ''' database record, and restores the original document. UpdateImageinLE is raised at the end
    ''' unless the user cancels the point prompt.
    ''' </summary>
    Public Sub AddSubSystem(ByVal IsBuildMode As Boolean, ByVal IsValidSymbol As Boolean, ByVal ApplicationType As String, Optional ByVal ValidSymbolObjID As ObjectId = Nothing)
        LibraryType = "SUBSYSTEM"
        ' Only an interactive add of a new, non-symbol selection takes the application type from
        ' the combo box and stores the form settings; build mode and valid-symbol calls keep the
        ' passed value.
        If Not IsValidSymbol And Not IsBuildMode Then
            ApplicationType = ComboSymbolType.Text.Trim()
            Call SavePreviousSettings(True)
        End If
        'Get Current Active Document
        oActiveDocument = Core.Application.DocumentManager.MdiActiveDocument
        'Save Current Document in a variable
        Dim oTargetDocument As Document = oActiveDocument
        Dim acObjIdColl As New ObjectIdCollection
        Dim IsSolExists As Boolean = False
        ' In build mode the target folder comes from user data stored in the document; otherwise
        ' it comes from the explorer's current subsystem folder.
        If IsBuildMode Then
            FolderID = GetUserDataFromDoc(oActiveDocument, "FolderID")
        Else
            'Obtain the folder ID
            FolderID = LibraryExplorer.mvrSubsystemFolderID
        End If
        'Get all the selected Entities
        For Each oId As ObjectId In SelectedEntities
            ' Wblock needs an ObjectIdCollection, and the same collection is reused later to count
            ' the selection and for the optional symbol insertion.
            acObjIdColl.Add(oId)
        Next
        'Update Handles 
        Call UpdateHandlesInSelfXdata(oActiveDocument, SelectedEntities)
        'Check if Component type is selected
        If Not ComponentType.Equals(resManager.GetString("AllComponentTypes")) Then
            Dim InsertionPoint As Point3d
            ' The base point is chosen in this order: build mode reads a DB point, a valid symbol
            ' uses its block reference base point, a checked box prompts the user, and otherwise
            ' the point is computed from the selection.
            If IsBuildMode Then
                InsertionPoint = GetInsertionPointFromDBPoint(oActiveDocument, ValidSymbolCount, SelectedEntities)
            Else
                If Not IsValidSymbol Then
                    'get and set the Model space base point (SS)
                    If ChkInsertionPoint.CheckState = CheckState.Checked Then
                        Dim updatedEditor As Editor = oActiveDocument.Editor
                        Dim SubSystemBPOptions As New PromptPointOptions(vbLf + resManager.GetString("SpecifyInsertionPoint"))
                        Dim BPResult_SubSystem As PromptPointResult = updatedEditor.GetPoint(SubSystemBPOptions)
                        ' Any status other than OK or Keyword, such as a cancel, shows the form
                        ' again and leaves without clearing SelectedEntities or raising the update
                        ' event.
                        If Not BPResult_SubSystem.Status = PromptStatus.OK And Not BPResult_SubSystem.Status = PromptStatus.Keyword Then
                            Me.Visible = True
                            Return
                        Else
                            Call acedPostCommandPrompt()
                        End If
                        'Get the value of insertionpoint
                        InsertionPoint = BPResult_SubSystem.Value
                        SubSystemBPOptions.BasePoint = InsertionPoint
                        SubSystemBPOptions.UseBasePoint = True
                    Else
                        InsertionPoint = GetSubSystemInsertionPoint(ValidSymbolCount, SelectedEntities)
                    End If
                Else
                    InsertionPoint = GetBasePointFromBlockRef(ValidSymbolObjID)
                End If
            End If

            ' Must run before strFilename is built, because it sets DwgFilepath and strDwgName and
            ' also strDataPath and strGifFilename for the later save steps.
            GetSubsystemFileName()
            Dim strFilename As String = DwgFilepath & strDwgName & ".dwg"
            Dim isImperial As Boolean = False
            Dim ScaleFactor As Double = 1.0
            Dim UpdatedSettings As Settings = CUtility.ReadData(oActiveDocument)
            ' The template follows the source drawing's unit setting, and the imperial choice also
            ' flows into item-ID insertion and image saving through isImperial.
            Dim Templatefile As String = "HyDraw Metric.dwt"
            If UpdatedSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                Templatefile = "HyDraw Imperial.dwt"
                isImperial = True
            End If

            Try
                Dim acTempDoc As Document
                Try
                    'Create New Drawing
                    oDocsManager = Core.Application.DocumentManager
                    ' The template is first opened by name alone; if that throws, the same file
                    ' name is tried under LocalSettingsPath, but only when that file exists.
                    acTempDoc = oDocsManager.Add(Templatefile)
                Catch ex As Exception
                    Dim objCutility As New CUtility
                    Dim TemplatePath As String = objCutility.LocalSettingsPath + "\" + Templatefile
                    objCutility = Nothing
                    If IO.File.Exists(TemplatePath) Then
                        acTempDoc = oDocsManager.Add(TemplatePath)
                    End If
                End Try

                Dim oSymbolProperty As New SymbolProperty(acTempDoc)

                Dim acTempDB As Database = acTempDoc.Database
                ' The transaction is started before the lock and both are disposed in the Finally
                ' block, lock first, so the new drawing is released on success and on error.
                Dim acTransaction As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()

                Dim acDocLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    'copy the entities
                    oActiveDocument.Database.Wblock(acTempDB, acObjIdColl, InsertionPoint, DuplicateRecordCloning.Replace)
                    'Refresh the graphics of the drawing.
                    acTempDoc.Editor.Regen()
                    'set the current drawing unit in the newly created drawing
                    AddDrawingUnitXData(acTempDoc, UpdatedSettings.DrawingUnit)

                    ' updating Connector size and Jumper properties
                    Dim tempSetting As Settings = CUtility.ReadData(acTempDoc)
                    ' The jumper, connector and balloon settings are copied from the source
                    ' drawing's data into the new drawing and saved, so the stored subsystem
                    ' displays like its source.
                    tempSetting.JumperOnIntersection = UpdatedSettings.JumperOnIntersection
                    tempSetting.JumperRadius = UpdatedSettings.JumperRadius
                    tempSetting.ConnectorSize = UpdatedSettings.ConnectorSize
                    ' updating annotation display property
                    tempSetting.BalloonType = UpdatedSettings.BalloonType
                    tempSetting.AccessoryBalloonType = UpdatedSettings.AccessoryBalloonType
                    tempSetting.HoseBalloonType = UpdatedSettings.HoseBalloonType
                    tempSetting.SubSystemBalloonType = UpdatedSettings.SubSystemBalloonType
                    Call CUtility.SaveData(tempSetting, acTempDoc)

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTransaction.GetObject(acTempDB.BlockTableId, OpenMode.ForRead)

                    'Get the block table record for model space.
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTransaction.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                    'Check if the inserted block is a Subsystem or augment file 
                    Dim acBlkTblRecEnum As BlockTableRecordEnumerator
                    Dim acEnt As Entity
                    acBlkTblRecEnum = acBlkTblRec.GetEnumerator()
                    ' Only when exactly one entity was selected is the first model-space entity
                    ' checked. If it is a valid symbol block reference, its solenoid IDs are read,
                    ' its display text removed, and it is exploded into model space and erased, so
                    ' the subsystem holds loose geometry instead of a nested symbol.
                    If acObjIdColl.Count = 1 Then
                        While acBlkTblRecEnum.MoveNext()
                            acEnt = acTransaction.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
                            If TypeOf acEnt Is BlockReference Then
                                Dim acBlkRef As BlockReference = acEnt
                                Dim TransformMatrix As Matrix3d
                                If oSymbolProperty.IsValidSymbol(acBlkRef) Then
                                    ReadSolenoidIDForComponent(acTransaction, acBlkRef, True, TransformMatrix, False)
                                    'remove the text in Subsystem after adding Solenoid ID.
                                    DeleteDisplayText(acTransaction, acBlkRef)
                                    acBlkRef.ExplodeToOwnerSpace()
                                    acBlkRef.Erase()
                                End If
                            End If
                            acEnt.DowngradeOpen()
                            acEnt.Dispose()
                            ' Leaves after the first entity, so the loop body runs at most once.
                            Exit While
                        End While
                    End If

                    ' Refreshes minBoundryExt and maxBoundryExt from the copied geometry;
                    ' ZoomToExtents below reads them.
                    GetBoundingBox(acBlkTblRec, acTransaction)
                    ' True means solenoid or function text was found and the user cancelled, in
                    ' which case nothing is saved.
                    IsSolExists = IsSolExistsInSubsystem(acBlkTblRec, acTransaction)
                    If Not IsSolExists Then
                        Dim ItemIDobjectID As ObjectId = Nothing
                        'insert Item Ids to the selected items in the subsystem
                        CheckAndInsertItemID(acTempDoc, acTransaction, acBlkTblRec, isImperial, ItemIDobjectID)
                        ' Solenoid IDs collected earlier are added to the new drawing before it is
                        ' saved.
                        AddSolenoid(acTempDoc)
                        ' The DWG and database record are written only when an ITEM# attribute
                        ' definition was found or inserted.
                        If Not ItemIDobjectID.IsNull Then
                            Dim SymLibData As New SymbolLibraryData(strDataPath)
                            'zoom to extents
                            ZoomToExtents(acTempDoc, minBoundryExt, maxBoundryExt)
                            'save the new drawing
                            acTempDoc.Database.SaveAs(strFilename, DwgVersion.Current)
                            'save the drawing data into data base
                            SymLibData.AddNewSymbolData(strDwgName, FolderID, "001", ComponentType, ApplicationType, False)
                            ' The new drawing name is what the closing UpdateImageinLE event
                            ' passes on.
                            SelectedDrawing = strDwgName
                        End If
                    End If


                    acBlkTblRec.Dispose()
                    ' The commit comes after SaveAs inside the same transaction.
                    acTransaction.Commit()
                Catch ex As Exception
                    ' On any error the transaction is rolled back and the message shown.
                    ' IsSolExists is set so the code below takes the discard branch and skips the
                    ' image and display-order steps.
                    acTransaction.Abort()
                    MsgBox(ex.ToString())
                    IsSolExists = True
                Finally
                    acDocLock.Dispose()
                    acTransaction.Dispose()
                End Try

                ' The preview is taken from the temporary drawing after the transaction ends, and
                ' only then is that drawing discarded, because the DWG was already saved via
                ' SaveAs.
                If Not IsSolExists Then
                    'Save Image From the newly created Drawing
                    SaveImage(acTempDoc, isImperial)

                    'Close the newly Inserted Drawing
                    MakePreviousDocumentCurrent()
                    acTempDoc.CloseAndDiscard()
                    'Revert the current drawing to its original state after saving the file
                    oActiveDocument = oTargetDocument

                    oActiveDocument.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
                    'Set the focus to corresponding document
                    oDocsManager.CurrentDocument = oActiveDocument

                    ' The new page's display order is set to the folder's page count after the
                    ' insert. For example, a folder with 5 pages including the new one gives it
                    ' order 5, placing it last.
                    Dim PageData As New SymbolLibraryData(strDataPath)
                    Dim dt As DataTable = PageData.GetPageData(FolderID)
                    Dim PagesCount = dt.Rows.Count
                    PageData.UpdateDisplayOrder(PagesCount, strDwgName)

                    PageData.Dispose()
                    PageData = Nothing

                    ' When requested, the original selection is replaced in the source drawing by
                    ' an inserted instance of the new symbol.
                    If ChkConvert.Checked Then
                        InsertSymbolInDrawing(acObjIdColl, ValidSymbolCount)
                    End If
                Else
                    ' On the failure or cancel path the temporary drawing is discarded without
                    ' saving, and focus returns to whichever document is now active.
                    MakePreviousDocumentCurrent()
                    acTempDoc.CloseAndDiscard()
                    'Revert the current drawing to its original state after saving the file
                    oActiveDocument = oDocsManager.MdiActiveDocument

                    oActiveDocument.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
                    'Set the focus to corresponding document
                    oDocsManager.CurrentDocument = oActiveDocument
                End If

                ' In build mode the source document was only a working copy, so it is closed
                ' without saving.
                If IsBuildMode Then
                    oTargetDocument.CloseAndDiscard()
                End If
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        Else
            ' A specific component type is required; with the "all types" entry selected nothing
            ' is created.
            MsgBox(resManager.GetString("SelectAComponentTypeForTheSubsystemAndTryAgain"), MsgBoxStyle.Exclamation, resManager.GetString("ManageSubsystems"))
        End If
        ' Cleared on every path that reaches here, so a later call needs a fresh selection.
        SelectedEntities = Nothing

        ' Runs on every path except the early return after a cancelled point prompt.
        RaiseEvent UpdateImageinLE(True, SelectedDrawing, LibraryType, False)
    End Sub

    Private Function GetItemID(ByVal btr As BlockTableRecord, ByVal oTrans As Transaction) As ObjectId
        ' Starts as a null ObjectId, which callers test with IsNull when no ITEM# definition is
        ' found.
        GetItemID = New ObjectId
        Dim BTREnum As BlockTableRecordEnumerator
        BTREnum = btr.GetEnumerator()
        While BTREnum.MoveNext()
            Dim oEnt As Entity = oTrans.GetObject(BTREnum.Current, OpenMode.ForRead)
            If TypeOf oEnt Is AttributeDefinition Then
                Dim attDef As AttributeDefinition = oEnt
                ' The tag comparison is exact and case-sensitive, and the first match wins.
                If attDef.Tag = "ITEM#" Then
                    GetItemID = attDef.ObjectId
                    Exit Function
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Returns the ITEM# attribute definition through ItemIDobjectID, inserting one when it is
    ''' missing. A new definition is placed at the bottom-right corner of the bounding box and then
    ''' moved so its text extents start one text height right of and above that corner.
    ''' </summary>
    Private Sub CheckAndInsertItemID(ByVal acTempDoc As Document, ByVal oTrans As Transaction, ByVal btr As BlockTableRecord, ByVal isImperial As Boolean, ByRef ItemIDobjectID As ObjectId)
        ItemIDobjectID = GetItemID(btr, oTrans)
        If ItemIDobjectID.IsNull Then
            ' Bounds are recomputed so the corner reflects the current model space.
            GetBoundingBox(btr, oTrans)
            Dim InsertionPoint = New Point3d(maxBoundryExt(0), minBoundryExt(1), 0)
            If InsertItemID(oTrans, acTempDoc, InsertionPoint, "AddSubsystem", isImperial) Then
                Dim BTREnum As BlockTableRecordEnumerator
                BTREnum = btr.GetEnumerator()
                While BTREnum.MoveNext()
                    Dim oEnt As Entity = oTrans.GetObject(BTREnum.Current, OpenMode.ForRead)
                    If TypeOf oEnt Is AttributeDefinition Then
                        Dim attDef As AttributeDefinition = oEnt
                        If attDef.Tag = "ITEM#" Then
                            ItemIDobjectID = attDef.ObjectId
                            ' The entity was opened for read, so it must be upgraded before
                            ' TransformBy.
                            attDef.UpgradeOpen()
                            Dim ExtentMinPt As Point3d = attDef.GeometricExtents.MinPoint
                            ' For example, with maxBoundryExt X = 100, minBoundryExt Y = 0 and a
                            ' height of 2.5, the extents' minimum point is moved to (102.5, 2.5).
                            Dim Displacement As New Point3d(maxBoundryExt(0) + attDef.Height, minBoundryExt(1) + attDef.Height, 0)

                            attDef.TransformBy(Matrix3d.Displacement(ExtentMinPt.GetVectorTo(Displacement)))
                            attDef.DowngradeOpen()
                            Exit While
                        End If
                    End If
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the scale from the first block reference named PORT, case-insensitively. It returns
    ''' True and writes the absolute X scale into Scalefactor; with no PORT it returns False and
    ''' leaves Scalefactor unchanged.
    ''' </summary>
    Private Function GetScaleFactor(ByVal btr As BlockTableRecord, ByVal oTrans As Transaction, ByRef Scalefactor As Double) As Boolean
        GetScaleFactor = False
        Dim BTREnum As BlockTableRecordEnumerator
        BTREnum = btr.GetEnumerator()
        While BTREnum.MoveNext()
            Dim oEnt As Entity = oTrans.GetObject(BTREnum.Current, OpenMode.ForRead)
            If TypeOf oEnt Is BlockReference Then
                Dim acBlkRef As BlockReference = oEnt
                If acBlkRef.Name.ToUpperInvariant() = "PORT" Then
                    Scalefactor = Math.Abs(acBlkRef.ScaleFactors.X)
                    GetScaleFactor = True
                    Exit Function
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Rescales every model-space entity about BasePoint. The factor is the PORT scale if one
    ''' exists; otherwise an imperial drawing uses a unit guess and a metric drawing keeps the
    ''' passed value.
    ''' </summary>
    Private Sub ScaleAllEntites(ByVal ScaleFactor As Double, ByVal BasePoint As Point3d, ByVal btr As BlockTableRecord, ByVal oTrans As Transaction, ByVal DrawingSetting As Settings)
        If Not GetScaleFactor(btr, oTrans, ScaleFactor) Then
            If DrawingSetting.DrawingUnit = Settings.EnumUnitType.Imperial Then
                ' if symbol size is less that 10 the factor is 1/25.4
                If (maxBoundryExt(0) - minBoundryExt(0)) <= 10 And (maxBoundryExt(1) - minBoundryExt(1)) <= 10 Then
                    ' Extents of 10 or less in both directions are taken as millimetre sizes:
                    ' 1/25.4 rounded to 6 places gives 0.03937.
                    ScaleFactor = Math.Round((1.0 / 25.4), 6)
                Else
                    'if symbol already defined in inches the factor is 1
                    ScaleFactor = 1
                End If
            End If
        End If
        ' Factors from 0.1 to 1 inclusive leave the geometry alone. Others scale by 1/factor
        ' rounded to one decimal: 0.03937 gives 25.4, and 5 gives 0.2.
        If Not (ScaleFactor <= 1 And ScaleFactor >= 0.1) Then
            Dim matrix As Matrix3d
            matrix = Matrix3d.Scaling(Math.Round(1 / ScaleFactor, 1), BasePoint)

            Dim BTREnum As BlockTableRecordEnumerator
            BTREnum = btr.GetEnumerator()
            While BTREnum.MoveNext()
                Dim oEnt As Entity = oTrans.GetObject(BTREnum.Current, OpenMode.ForWrite)
                oEnt.TransformBy(matrix)
                oEnt.DowngradeOpen()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Looks for DBText whose XData contains SOLENOID or FUNCTION in any case. The first match asks
    ''' the user once: OK erases that text and every later match, while Cancel erases nothing and
    ''' makes the result True, so the caller skips saving.
    ''' </summary>
    Private Function IsSolExistsInSubsystem(ByVal btr As BlockTableRecord, ByVal oTrans As Transaction)
        Dim IsSolExists As Boolean = False
        Dim SolDeleteChoice As Integer
        Dim SolExistsCount As Integer = 0
        Dim IsCancelCmd As Boolean = False
        Dim BTREnum As BlockTableRecordEnumerator
        BTREnum = btr.GetEnumerator()
        While BTREnum.MoveNext()
            Dim oEnt As Entity = oTrans.GetObject(BTREnum.Current, OpenMode.ForRead)
            If TypeOf oEnt Is DBText Then
                Dim acDBText As DBText = oEnt
                Dim xDataSym As ResultBuffer = acDBText.XData
                If Not xDataSym Is Nothing Then
                    For Each oTypedValue As TypedValue In xDataSym
                        If oTypedValue.Value.ToString.ToUpperInvariant().Contains("SOLENOID") Or oTypedValue.Value.ToString.ToUpperInvariant().Contains("FUNCTION") Then
                            If SolExistsCount = 0 Then
                                SolDeleteChoice = MessageBox.Show(resManager.GetString("SolenoidCanOnlyBeAddedToAComponent") & vbCrLf & resManager.GetString("ClickOKToContinueTheCommandSolenoidIDWillNotBeAdded") & vbCrLf & resManager.GetString("ClickCancelToCancelTheCommand"), resManager.GetString("AddSymbol"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                                SolExistsCount = 1
                            End If

                            ' A result of 1 is DialogResult.OK. IsCancelCmd latches that choice so
                            ' later matches are erased without asking again.
                            If SolDeleteChoice = 1 Or IsCancelCmd = True Then
                                IsCancelCmd = True
                                acDBText.UpgradeOpen()
                                acDBText.Erase()
                            Else
                                IsSolExists = True
                            End If
                            ' Only the first matching XData value of each text is acted on.
                            Exit For
                        End If
                    Next
                End If

            End If
        End While
        Return IsSolExists
    End Function

    ''' <summary>
    ''' Adds one solenoid ID per SolDictionary entry to the new drawing, after refreshing the bounds
    ''' for this document.
    ''' </summary>
    Private Sub AddSolenoid(ByVal acTempDoc As Document)
        GetBoundingBox(acTempDoc, False) 'for ss operation
        If SolDictionary.Count > 0 Then
            Dim SolenoidNo As New List(Of String)(SolDictionary.Keys)
            Dim SolPosition As List(Of Point3d)
            Dim SolDescription As New List(Of String)(SolDictionary.Values)
            SolPosition = New List(Of Point3d)(SolPositionDictionary.Values)

            For z As Integer = 0 To SolDictionary.Count - 1
                ' Keys and descriptions are paired by index with SolPositionDictionary's values,
                ' and alignment is looked up by key. So the position collection must list its
                ' entries in the same order and hold at least as many as SolDictionary.
                Call AddOrUpdateSolenoidID(acTempDoc, SolenoidNo(z), SolDescription(z), True, SolAlignmentDictionary(SolenoidNo(z)), SolPosition(z))
            Next
        End If
    End Sub
End Class
