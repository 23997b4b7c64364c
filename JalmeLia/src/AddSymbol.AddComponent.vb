' Turns entities from the active drawing into a new symbol library drawing and records it in the
' symbol data store. SelectAllEntitesForBuild gathers every entity into the shared
' SelectedEntities array, and AddValidSymbol later copies those entities into a new document.
' There they are moved so the chosen base point sits at the origin, scaled for imperial drawings
' and given an ITEM# attribute. The new drawing is then saved with a preview image and registered
' with the next display order. Form-level fields tie the steps together: oActiveDocument,
' SelectedEntities, ComponentType, FolderID, LibraryType and the bounding-box arrays.
' SelectedEntities must be filled before AddValidSymbol runs, and it is reset to Nothing
' afterwards.
#Region "Imports"


Imports System.Data.OleDb
Imports System.Windows.Forms.Form
Imports System.IO
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_DataInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDraw_UnitConverter
Imports VESTDataGridViewAutoFilter
Imports System.Drawing
Imports VestLocalization
Imports HyDrawCAD2021_LicenseCheck
#End Region

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'Declare an array to store the selected symbols bounding box coordinates

    'Variables for Selected LibraryType and Folder


#End Region

#Region "Methods"
    ''' <summary>
    ''' Selects every entity in the active drawing, stores the ids in SelectedEntities and shows
    ''' them as the editor's implied selection. Returns False when clearing the old selection throws
    ''' or the drawing yields no entities. ApplicationType is ByRef so that
    ''' GetApplicationAndComponentType can write a value back to the caller, together with
    ''' ComponentType.
    ''' </summary>
    Private Function SelectAllEntitesForBuild(ByRef ApplicationType As String) As Boolean
        Dim ids() As ObjectId = Nothing
        oActiveDocument = Application.DocumentManager.MdiActiveDocument
        Try
            ' Passing a Nothing array clears any existing pickfirst selection before the new one
            ' is set.
            oActiveDocument.Editor.SetImpliedSelection(ids)
        Catch ex As Exception
            Return False
        End Try


        Dim Result As PromptSelectionResult
        Dim SelectionOptions As PromptSelectionOptions = New PromptSelectionOptions()
        SelectionOptions.MessageForAdding = resManager.GetString("SelectSymbolToAdd")
        SelectionOptions.AllowDuplicates = False
        SelectionOptions.SingleOnly = False


        ' SelectAll takes every entity in the drawing without prompting the user; its status is
        ' not OK when the drawing is empty.
        Result = oActiveDocument.Editor.SelectAll()



        ' Runs before the status check, so the application and component types are resolved even
        ' when the selection fails.
        GetApplicationAndComponentType(ApplicationType, ComponentType, resManager)
        If Result.Status = PromptStatus.OK Then
            ' AddValidSymbol later copies this form-level array into an ObjectIdCollection for
            ' Wblock.
            SelectedEntities = Result.Value.GetObjectIds
            ' Highlighting the selection and regenerating shows the user exactly which entities
            ' will form the symbol.
            oActiveDocument.Editor.SetImpliedSelection(SelectedEntities)
            oActiveDocument.Editor.UpdateScreen()
            oActiveDocument.Editor.Regen()


        Else
            MsgBox(resManager.GetString("NoEntitiesArePresentInTheDrawing"), MsgBoxStyle.Exclamation, resManager.GetString("BuildSymbol"))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Calls functions to build subsystem or component
    ''' according to the parameter passed
    ''' </summary>
    ''' <param name="oLibraryType">specifies whether to create subsystem or component</param>
    Public Sub AddToLibrary(ByVal oLibraryType As String)
        ' The comparison is case-insensitive through invariant upper-casing; any value other than
        ' the three keywords does nothing.
        If oLibraryType.ToUpperInvariant.Equals("COMPONENT") Then
            AddValidSymbol(True)
        ElseIf oLibraryType.ToUpperInvariant.Equals("SUBSYSTEM") Then
            AddValidSubsystem(True)
        ElseIf oLibraryType.ToUpperInvariant.Equals("PORT") Then
            AddPort(True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the insertion point of a block reference. If the id does not open as a
    ''' BlockReference, the cast throws, the transaction is aborted and the origin (0,0,0) is
    ''' returned.
    ''' </summary>
    Private Function GetBasePointFromBlockRef(ByVal objid As ObjectId) As Point3d
        Dim tempPoint = New Point3d()
        Dim trans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
        Try
            Dim BlkRef As BlockReference = CType(trans.GetObject(objid, OpenMode.ForRead), BlockReference)
            tempPoint = BlkRef.Position
            trans.Commit()
        Catch ex As Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try


        Return tempPoint
    End Function

    ''' <summary>
    ''' Snaps a point to the nearest node of a grid spaced 2 units in X and Y. A point within 0.01
    ''' of a grid line on both axes is returned unchanged; otherwise the four surrounding grid
    ''' corners are built and the closest one wins.
    ''' </summary>
    Private Function RouteToNearestGrid(tempPoint As Point3d) As Point3d
        Dim ptzero As New Point2d(2, 2)
        ' Guards against a zero spacing, which would make Mod and the divisions below undefined.
        If ptzero.Equals(New Point2d()) Then
            Return tempPoint
        End If
        Dim xspc As Double = ptzero.X
        Dim yspc As Double = ptzero.Y
        ' VB's Mod keeps the sign of the dividend, hence Math.Abs. A remainder close to the
        ' spacing also counts as on the grid: X = 3.995 gives 1.995, which is at least 2 - 0.01.
        If (Math.Abs(tempPoint.X Mod xspc) < 0.01 Or Math.Abs(tempPoint.X Mod xspc) >= xspc - 0.01) And
         (Math.Abs(tempPoint.Y Mod yspc) < 0.01 Or Math.Abs(tempPoint.Y Mod yspc) >= yspc - 0.01) Then
            Return tempPoint
        End If
        Dim nearestPoint3dCollection = New Point3dCollection()
        ' A candidate replaces the current best only when it is strictly closer, so ties keep the
        ' earlier candidate in the order added.
        Dim closestDistance As Double = 1000
        Dim closestPoint As New Point3d()
        ' Rounding to three decimals before Ceiling/Floor keeps tiny float noise from pushing a
        ' value into the next cell. Example: (3.3, 5.1) yields (4,6), (4,4), (2,6) and (2,4), and
        ' (4,6) is nearest at about 1.14. All candidates have Z = 0.
        nearestPoint3dCollection.Add(New Point3d((Math.Ceiling(Math.Round(tempPoint.X, 3) / xspc)) * xspc, (Math.Ceiling(Math.Round(tempPoint.Y, 3) / yspc)) * yspc, 0))
        nearestPoint3dCollection.Add(New Point3d((Math.Ceiling(Math.Round(tempPoint.X, 3) / xspc)) * xspc, (Math.Floor(Math.Round(tempPoint.Y, 3) / yspc)) * yspc, 0))
        nearestPoint3dCollection.Add(New Point3d((Math.Floor(Math.Round(tempPoint.X, 3) / xspc)) * xspc, (Math.Ceiling(Math.Round(tempPoint.Y, 3) / yspc)) * yspc, 0))
        nearestPoint3dCollection.Add(New Point3d((Math.Floor(Math.Round(tempPoint.X, 3) / xspc)) * xspc, (Math.Floor(Math.Round(tempPoint.Y, 3) / yspc)) * yspc, 0))
        For Each pointNext As Point3d In nearestPoint3dCollection
            If pointNext.DistanceTo(tempPoint) < closestDistance Then
                closestDistance = pointNext.DistanceTo(tempPoint)
                closestPoint = pointNext
            End If
        Next
        Return closestPoint
    End Function

    ''' <summary>
    ''' Returns True, after warning the user, when every id is a DBText, AttributeDefinition,
    ''' AttributeReference or MText. An empty collection gives 0 = 0 and so also returns True. The
    ''' transaction is opened on oActiveDocument.
    ''' </summary>
    Private Function CheckOnlyTextEntitesPresent(oDoc As Document, objidcol As ObjectIdCollection, ByVal isBuildSymbol As Boolean) As Boolean
        Dim trans As Transaction
        trans = oActiveDocument.Database.TransactionManager.StartTransaction
        Dim _TextCount As Integer = 0
        ' Holds a resource key for the message box title, not the title text itself.
        Dim ErrTitle As String = "AddSymbol" 'by default, error heading is appropriate for AddSymbol
        If isBuildSymbol = True Then
            ErrTitle = "BuildSymbol"
        End If

        Try


            For Each ObjID As ObjectId In objidcol
                Dim TempEntity As Entity
                ' If opening an object throws, the loop stops and the transaction aborts. The
                ' partial count then normally falls short of the total, and the method returns
                ' False.
                TempEntity = trans.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf TempEntity Is DBText Or TypeOf TempEntity Is AttributeDefinition Or TypeOf TempEntity Is AttributeReference Or TypeOf TempEntity Is MText Then
                    _TextCount = _TextCount + 1
                End If

            Next
            trans.Commit()
        Catch ex As Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

        If _TextCount = objidcol.Count Then
            MsgBox(resManager.GetString("OnlyTextEntitiesCantBeAddedAsASymbolPleaseAddSomeMoreEntities"), , resManager.GetString(ErrTitle))
            Return True
        End If
        Return False

    End Function

    'Helper function to save last used user settings
    Private Sub SavePreviousSettings(ByVal isSubsystem As Boolean)
        ' Subsystem and symbol modes write to separate setting keys, so each mode restores its own
        ' last checkbox states and type.
        If isSubsystem = True Then
            My.Settings.ConvertToSubsystem = ChkConvert.Checked
            My.Settings.InsertionPointSubsystem = ChkInsertionPoint.Checked
            My.Settings.SubsystemType = ComponentType
            My.Settings.Save()
        Else
            My.Settings.InsertionPointSymbol = ChkInsertionPoint.Checked
            My.Settings.ConvertToSymbol = ChkConvert.Checked
            My.Settings.ComponentType = ComponentType
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Builds one component symbol from SelectedEntities. It rejects text-only selections,
    ''' duplicate solenoid IDs and the catch-all component type. It then picks a base point, Wblocks
    ''' the entities into a new document, normalises position and scale, ensures an ITEM# attribute
    ''' exists, saves the drawing and preview, updates the library data and restores the previous
    ''' document.
    ''' </summary>
    Public Sub AddValidSymbol(ByVal IsBuildMode As Boolean, ByVal isvalidSymbol As Boolean, ByVal ApplicationType As String, Optional ByVal ObjID As ObjectId = Nothing)
        Dim AttributeItemID As ObjectId
        LibraryType = "COMPONENT"
        oActiveDocument = Application.DocumentManager.MdiActiveDocument
        Dim basepoint As Point3d
        Dim IsAdd As Boolean
        Dim CurrentDoc As Document = oActiveDocument
        Dim objectidcollection As New ObjectIdCollection
        ' SelectedEntities must not be Nothing here; it is cleared at the end, so every call needs
        ' a fresh selection.
        For i As Integer = 0 To SelectedEntities.Length - 1
            objectidcollection.Add(SelectedEntities(i))
        Next
        ' Only interactive calls for a symbol that is not yet valid take the type from the combo
        ' box and persist the dialog settings.
        If isvalidSymbol = False And IsBuildMode = False Then
            ApplicationType = ComboSymbolType.Text.Trim()
            SavePreviousSettings(False) ' False as SymbolType is being saved.
        End If

        If IsBuildMode Then
            ' In build mode the target folder and library come from user data stored on the
            ' drawing itself.
            FolderID = CInt(GetUserDataFromDoc(oActiveDocument, "FolderID"))
            LibraryID = CInt(GetUserDataFromDoc(oActiveDocument, "LibraryID"))
        End If

        If CheckOnlyTextEntitesPresent(oActiveDocument, objectidcollection, IsBuildMode) = True Then
            Exit Sub
        End If
        ' A True result means duplicate solenoid IDs were found, which blocks the add and leads to
        ' the warning in the final Else.
        IsAdd = CheckDuplicateSolenoidID(ValidSymbolCount, SelectedEntities)
        If IsAdd = False Then
            ' The "all component types" entry is a filter choice rather than a concrete type, so
            ' it cannot be assigned to a symbol.
            If Not ComponentType.Equals(resManager.GetString("AllComponentTypes")) Then
                Dim objEditor As Editor
                objEditor = oActiveDocument.Editor
                If IsBuildMode = True Then
                    ' The base point comes from one of three places: a DB point in build mode, a
                    ' user pick or a computed point for a new symbol, or the block's own position
                    ' for a symbol that is already valid.
                    basepoint = GetInsertionPointFromDBPoint(oActiveDocument, ValidSymbolCount, SelectedEntities)
                Else
                    If isvalidSymbol = False Then
                        If ChkInsertionPoint.CheckState = CheckState.Checked Then
                            basepoint = GetInsertionPointFromUser(oActiveDocument, ValidSymbolCount, SelectedEntities)
                        Else
                            basepoint = GetInsertionPoint(ValidSymbolCount, SelectedEntities)
                        End If
                    Else
                        basepoint = GetBasePointFromBlockRef(ObjID)
                    End If
                End If
                Dim Origin As Point3d = basepoint
                ' Origin keeps the chosen point while basepoint is reset to (0,0,0). Wblock
                ' therefore uses the world origin, and the displacement from Origin to basepoint
                ' moves the chosen point there. A pick at (10,5) shifts every entity by (-10,-5).
                basepoint = New Point3d()
                Dim minExtents(1), maxExtents(1) As Double
                Dim strSymbolFName As String
                strSymbolFName = GetSymbolFileName()
                Dim strFilepath As String 'Path of the DWG file
                ' The output path combines form-level folder and drawing-name fields.
                strFilepath = DwgFilepath & strDwgName & ".dwg"
                Dim ISImperial As Boolean = False
                Dim DrawingScale As Double = 1.0
                Dim oUtility As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oActiveDocument)
                If oUtility.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.Imperial Then
                    ISImperial = True
                    ' Imperial gives 1/25.4 rounded to 0.03937, and the scale matrix uses its
                    ' rounded reciprocal 25.400051, applied about the origin. Metric keeps a
                    ' factor of 1.
                    DrawingScale = (Math.Round((1 / 25.4), 6))
                End If
                Dim matScale As Matrix3d = Matrix3d.Scaling((Math.Round((1 / DrawingScale), 6)), basepoint)
                Try

                    Dim oDocument As Document
                    Dim Path As String
                    Try
                        oDocsManager = Application.DocumentManager
                        ' If opening the template by name throws, the copy in the local settings
                        ' folder is tried. When that file is missing, oDocument stays Nothing, the
                        ' next use throws and the outer Catch reports it.
                        oDocument = oDocsManager.Add("HyDraw Metric.dwt")
                    Catch ex As Exception
                        Path = (New CUtility).LocalSettingsPath & "\HyDraw Metric.dwt"
                        If File.Exists(Path) Then
                            oDocument = oDocsManager.Add(Path)
                        End If

                    End Try

                    Dim objSymbolProperty As New SymbolProperty(oDocument)
                    Dim db As Database = oDocument.Database
                    Dim trans As Transaction = oDocument.Database.TransactionManager.StartTransaction
                    Dim saveError As Exception = Nothing
                    'Lock a document to be modified
                    Dim DocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

                    ' This command is used to create a drawing file from inforamation
                    ' present in current database to specfied file name.
                    Try
                        ' Clones the selected entities into the new database's model space;
                        ' Replace lets same-named records such as layers overwrite the template's.
                        oActiveDocument.Database.Wblock(db, objectidcollection, basepoint, DuplicateRecordCloning.Replace)
                        oDocument.Editor.Regen()
                        Dim bt As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                        Dim ent As Entity
                        Dim entEnumerator = btr.GetEnumerator()
                        Dim Matrix3d As Matrix3d = Matrix3d.Displacement(Origin.GetVectorTo(basepoint))

                        Dim rotation As Double = 0.0
                        ' With exactly one valid symbol selected, its block reference is mined for
                        ' solenoid IDs, stripped of display text, its rotation kept and then
                        ' exploded into loose entities. Only the first valid block is handled, and
                        ' other blocks are reopened read-only.
                        If ValidSymbolCount = 1 Then
                            While (entEnumerator.MoveNext())
                                ent = trans.GetObject(entEnumerator.Current, OpenMode.ForWrite)
                                If TypeOf ent Is BlockReference Then
                                    Dim BlkRef As BlockReference = CType(ent, BlockReference)
                                    If objSymbolProperty.IsValidSymbol(BlkRef) Then
                                        ReadSolenoidIDForComponent(trans, BlkRef, False, Matrix3d, ISImperial)
                                        DeleteDisplayText(trans, BlkRef)
                                        rotation = BlkRef.Rotation
                                        BlkRef.ExplodeToOwnerSpace()
                                        BlkRef.Erase()
                                        Exit While
                                    Else
                                        ent.DowngradeOpen()
                                    End If
                                End If

                            End While
                        End If
                        ' Rotation stays 0 when no block was exploded.
                        ChangeMirroredText(btr, trans, rotation)

                        ' 'Modify coordinates of entities  in All selected Except First Symbol to As of First Selected Symbol . 
                        Dim firstsymbbol As Boolean = True
                        Dim colWipeoutsTempSymbolID As New ObjectIdCollection
                        Try
                            entEnumerator = btr.GetEnumerator()

                            'Get Bounding box of symbol in selected drawing file

                            While entEnumerator.MoveNext()
                                ent = trans.GetObject(entEnumerator.Current(), OpenMode.ForRead)
                                ' The shift is skipped when the chosen base point was already the
                                ' origin.
                                If basepoint <> Origin Then
                                    ent.UpgradeOpen()
                                    ent.TransformBy(Matrix3d)
                                    ent.DowngradeOpen()
                                End If
                                colWipeoutsTempSymbolID.Add(entEnumerator.Current())
                                'Get Max and Min Bounding Box of Symbol 
                                If TypeOf ent Is AttributeDefinition Then
                                    Dim attrdef As AttributeDefinition = CType(ent, AttributeDefinition)
                                    ' Remembering an existing ITEM# definition stops a second one
                                    ' from being created further down.
                                    If attrdef.Tag = "ITEM#" Then
                                        AttributeItemID = attrdef.ObjectId
                                    End If
                                Else
                                    If ent.Visible Then
                                        Dim extents As Extents3d
                                        Try
                                            ' Entities whose extents cannot be computed
                                            ' (GeometricExtents throws) are left out of the
                                            ' bounding box.
                                            extents = ent.GeometricExtents
                                        Catch exExtents As Exception
                                            ent.Dispose()
                                            Continue While
                                        End Try
                                        ' The first visible entity seeds the box and later ones
                                        ' widen it: (0,0)-(4,2) followed by (-1,1)-(3,5) gives
                                        ' (-1,0)-(4,5).
                                        If firstsymbbol = True Then
                                            minExtents(0) = extents.MinPoint.X
                                            minExtents(1) = extents.MinPoint.Y
                                            maxExtents(0) = extents.MaxPoint.X
                                            maxExtents(1) = extents.MaxPoint.Y
                                            firstsymbbol = False
                                        Else
                                            If extents.MinPoint.X <= minExtents(0) Then
                                                minExtents(0) = extents.MinPoint.X
                                            End If
                                            If extents.MinPoint.Y <= minExtents(1) Then
                                                minExtents(1) = extents.MinPoint.Y
                                            End If
                                            If extents.MaxPoint.X >= maxExtents(0) Then
                                                maxExtents(0) = extents.MaxPoint.X
                                            End If
                                            If extents.MaxPoint.Y >= maxExtents(1) Then
                                                maxExtents(1) = extents.MaxPoint.Y
                                            End If
                                        End If
                                    End If
                                End If
                                ent.Dispose()
                            End While

                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try

                        'Scale the Symbols according to Drawing Metric, A Condition applies for Metric
                        entEnumerator = btr.GetEnumerator()
                        ' Every entity is scaled; polylines, circles and ellipses that carry XData
                        ' under the balloon application name are then erased.
                        While entEnumerator.MoveNext()
                            ent = trans.GetObject(entEnumerator.Current, OpenMode.ForWrite)
                            ent.TransformBy(matScale)
                            ent.DowngradeOpen()
                            If TypeOf ent Is Polyline2d Or TypeOf ent Is Circle Or TypeOf ent Is Ellipse Then
                                ' Binding through Object lets GetXDataForApplication, UpgradeOpen
                                ' and Erase be called late-bound on whichever of the three types
                                ' this is.
                                Dim objXdata As Object = ent
                                Dim resBufferXData As ResultBuffer = objXdata.GetXDataForApplication("HyDrawBalloon")
                                If Not resBufferXData Is Nothing Then
                                    objXdata.UpgradeOpen()
                                    objXdata.Erase()
                                End If
                            End If
                        End While

                        'Create AttributeDefinition for Symbol 
                        If AttributeItemID.IsNull = True Then
                            ' GetBoundingBox fills minBoundryExt and maxBoundryExt, and the new
                            ' attribute is first inserted at the box's lower-right corner.
                            GetBoundingBox(oDocument, True)
                            Dim Pnt As New Point3d(maxBoundryExt(0), minBoundryExt(1), 0.0)
                            If InsertItemID(trans, oDocument, Pnt, "AddSymbol", False) = True Then 'Add Attribute Definition
                                'Move the ITEM# near to Symbol
                                entEnumerator = btr.GetEnumerator()
                                While entEnumerator.MoveNext()
                                    ent = trans.GetObject(entEnumerator.Current, OpenMode.ForRead)
                                    If TypeOf ent Is AttributeDefinition Then
                                        Dim attrdef As AttributeDefinition = CType(ent, AttributeDefinition)
                                        If attrdef.Tag = "ITEM#" Then
                                            AttributeItemID = attrdef.ObjectId
                                            attrdef.UpgradeOpen() 'Change the location of AttributeItemID
                                            ' The attribute's own minimum corner is moved one text
                                            ' height right of and above the box corner: max X 10,
                                            ' min Y 0 and height 2.5 place it at (12.5, 2.5).
                                            Dim point As Point3d = New Point3d((maxBoundryExt(0) + attrdef.Height), (minBoundryExt(1) + attrdef.Height), 0.0)
                                            attrdef.TransformBy(Matrix3d.Displacement(attrdef.GeometricExtents.MinPoint.GetVectorTo(point)))
                                            attrdef.DowngradeOpen()
                                            attrdef.Dispose()
                                            Exit While
                                        End If
                                    End If
                                End While

                            End If
                        End If 'AttributeItemID = NULL 

                        AddSolenoid(oDocument)
                        Dim objSymbolData As New SymbolLibraryData(strDataPath)

                        ' The drawing is saved and registered only when an ITEM# attribute exists;
                        ' otherwise nothing is written, though the transaction still commits.
                        If AttributeItemID.IsNull = False Then
                            ZoomToExtents(oDocument, minBoundryExt, maxBoundryExt) '^ Zoom to the newly created Drawing

                            oDocument.Database.SaveAs(strFilepath, DwgVersion.Current)
                            ' Update Symbol Data
                            objSymbolData.AddNewSymbolData(strDwgName, FolderID, strSymbolFName, ComponentType, ApplicationType, False)
                            objSymbolData.Dispose()
                            objSymbolData = Nothing
                        Else
                            objSymbolData.Dispose()
                        End If
                        btr.Dispose()
                        trans.Commit()
                    Catch ex As Exception
                        trans.Abort()
                        saveError = ex
                    Finally
                        ' the outermost Dispose() call triggers the real unlock' So no need for a Using block for a 'DocumentLock
                        DocLock.Dispose()
                        trans.Dispose()
                    End Try
                    ' The preview image is produced only when the save block finished without an
                    ' exception.
                    If saveError Is Nothing Then SaveImage(oDocument, False)
                    ' The earlier document is made current before the new one closes; in build
                    ' mode the source drawing is closed as well, with changes discarded.
                    MakePreviousDocumentCurrent()
                    oDocument.CloseAndDiscard()
                    If IsBuildMode = True Then
                        oActiveDocument.CloseAndDiscard()
                    End If

                    oActiveDocument = oDocsManager.MdiActiveDocument
                    oActiveDocument.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
                    ' Rethrowing only after cleanup means neither document is left open; the outer
                    ' Catch then shows the exception.
                    If saveError IsNot Nothing Then Throw saveError
                    Dim SymbollibraryData As New SymbolLibraryData(strDataPath)
                    Dim ViewData As System.Data.DataTable = SymbollibraryData.GetPageData(FolderID)
                    Dim SymbolDisplayOrder As Integer = 0
                    Dim view As DataView
                    view = ViewData.DefaultView
                    ' The filter keeps the row or rows with the highest DisplayOrder, and the new
                    ' symbol gets that value plus 1: a maximum of 7 gives 8, and an empty folder
                    ' gives 1.
                    view.RowFilter = "DisplayOrder = Max(DisplayOrder)"
                    If Not view Is Nothing Then

                        If view.Count > 0 Then
                            SymbolDisplayOrder = view(0)("DisplayOrder")
                        End If
                    End If
                    SymbollibraryData.UpdateDisplayOrder(SymbolDisplayOrder + 1, strDwgName)
                    Me.SelectedDrawing = strDwgName
                    SymbollibraryData.Dispose()
                    SymbollibraryData = Nothing
                    ' When the convert option is checked, the original selection is replaced by an
                    ' inserted instance of the new symbol.
                    If ChkConvert.Checked = True Then
                        InsertSymbolInDrawing(objectidcollection, ValidSymbolCount)
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString())
                End Try

            Else
                MsgBox(resManager.GetString("SelectAComponentTypeForTheSymbolAndTryAgain"), MsgBoxStyle.Exclamation, MsgHeading)
            End If
        Else

            MsgBox(resManager.GetString("TwoOrMoreSameSolenoidIdsCannotBeAddedToASingleSymbol"), MsgBoxStyle.Exclamation, MsgHeading)

        End If

        ' Cleared so that the next add cannot reuse a stale selection.
        SelectedEntities = Nothing

        ' Raised after success and after each warning path, but the text-only exit near the start
        ' returns before reaching it.
        RaiseEvent UpdateImageinLE(True, SelectedDrawing, LibraryType, False)
    End Sub

#End Region

End Class
