' Opens AutoCAD symbols in the block editor in one of two ways: a symbol picked in the current
' drawing through the EditSymbol command, or a master symbol drawing from the library. The command
' path sorts a single selection into component, subsystem or port, stores the picked object in
' document user data and sets the palette fields to match. The master path needs dwgFilePath and
' LibraryType set first. It records state on the calling document, opens the master drawing,
' gathers and scales its entities, renames solenoid function labels in one transaction, builds a
' block from them and opens that block under a document lock.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_InsertSymbol

Public Class EditSymbol
    ''' <summary>
    ''' The drawing being edited. The constructor and the command set it to the active document, and
    ''' EditMasterSymbol replaces it with the opened master drawing.
    ''' </summary>
    Private WithEvents oDocs As Document
    Private dwgFilePath As String
    Public LibraryType As String = ""
    ''' <summary>
    ''' Shared, so the component type found by the last EditSymbol run is kept across instances and
    ''' is passed on again when a later selection is not a single object.
    ''' </summary>
    Public Shared ComponentType As String = ""

    ''' <summary>
    ''' Set only by the two-argument constructor and passed into the extension data written on the
    ''' master drawing.
    ''' </summary>
    Private IsSearchedSymbol As Boolean = False
    Dim oResmanager As New VestLocalization.ResManager
#Region "Constructors"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Needed before EditMasterSymbol, which opens filepath; LibraryType must also be set by the
    ''' caller, because it chooses the subsystem or symbol path.
    ''' </summary>
    Public Sub New(ByVal filepath As String, ByVal oSearchedSym As Boolean)
        dwgFilePath = filepath
        oDocs = Core.Application.DocumentManager.MdiActiveDocument
        IsSearchedSymbol = oSearchedSym
        oResmanager = New VestLocalization.ResManager
    End Sub
#End Region


#Region "Edit Symbol In Drawing"
    ''' <summary>
    ''' UsePickSet lets objects selected before the command is started feed the selection below.
    ''' </summary>
    <CommandMethodAttribute("EditSymbol", CommandFlags.UsePickSet)>
    Public Sub EditSymbolInDrawing()
        oDocs = Core.Application.DocumentManager.MdiActiveDocument

        ' Editing is refused inside the block editor unless IsOpenForEditing reports true, and
        ' always refused during in-place reference editing.
        If IsOpenINBE() And Not IsOpenForEditing() Then
            oDocs.Editor.WriteMessage("EditSymbol command not allowed when opened in Block editor" + vbCr)
            Return
        ElseIf IsRefEditMode(oDocs) Then
            oDocs.Editor.WriteMessage("EditSymbol command not allowed when opened in Edit Block In Place" + vbCr)
            Return
        End If
        If Not (HyDrawCAD_PropertyManager.HyDrawPropertyManager.PropManagerPaletteSet Is Nothing) Then
            ' Palette visibility is stored once per document; a value already stored by an earlier
            ' edit is kept.
            If Not oDocs.UserData.ContainsKey("PropManagerVisible") Then
                oDocs.UserData.Add("PropManagerVisible", CType(HyDrawCAD_PropertyManager.HyDrawPropertyManager.PropManagerPaletteSet, Autodesk.AutoCAD.Windows.PaletteSet).Visible)
            End If
        End If

        Dim oSymProperty As New SymbolProperty(oDocs)
        Dim selectionType As String = "COMPONENT"
        Dim oComm As New CCommand(oDocs)
        Dim ResManager As VestLocalization.ResManager = New VestLocalization.ResManager
        ' A result of Nothing means there is no usable selection, and then the method does nothing
        ' further.
        Dim oObjIdCol As ObjectIdCollection = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(oDocs, False, True, True, False, False, ResManager.GetString("SelectSymbolToEdit"))

        Dim AppType As String = ""
        Dim prevScale As Double = 0.0
        If Not oObjIdCol Is Nothing Then
            ' Only a single selected object is opened. With more, no block is opened, but the
            ' palette fields below are still set, with selectionType left as COMPONENT and AppType
            ' empty.
            If oObjIdCol.Count = 1 Then
                Dim oObjArray(oObjIdCol.Count) As ObjectId
                oObjIdCol.CopyTo(oObjArray, 0)
                ' Subsystem is tested before port, so an object passing both checks counts as a
                ' subsystem; anything passing neither stays COMPONENT.
                If oSymProperty.IsValidSubSystem(oObjArray(0)) Then
                    selectionType = "SUBSYSTEM"
                ElseIf oSymProperty.IsPortSymbol(oObjArray(0)) Then
                    selectionType = "PORT"
                End If
                ' The edited object's ID is stored only when no nested block edit is in progress.
                If GetNestedBlockListCount(oDocs) = 0 Then
                    AddUserDataInDoc(oDocs, "EditedSymbolObjectID", oObjArray(0))
                End If
                ComponentType = oSymProperty.GetComponentType(oObjIdCol(0))
                AppType = oSymProperty.GetApplicationType(oDocs, oObjIdCol(0))
                OpenSymbolInBlockEditor(oDocs, EditMode.IsEditSymbol, selectionType, ObjectId.Null, PublicModule.GetBlockTableRecord(oObjArray, oDocs))
            End If
            If selectionType.ToUpperInvariant().Equals("PORT") Then
                HideComponentAndApplicationType(ResManager)
            Else
                PublicModule.SetApplicationAndComponentTypeForEditInDrawing(selectionType, ComponentType, AppType, ResManager)
            End If
            PublicModule.SetDisplayFormatAndSolenoidButtonVisibility(False, "", ResManager)
            ResManager = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The edited drawing receives all of the calling drawing's settings except DrawingUnit, which
    ''' keeps its own value; PrevDrgSettings is changed in place.
    ''' </summary>
    Private Sub CopyDrawingSettingsToEditedDrawing(PrevDrgSettings As Settings, EditedDrawing As Document)
        Dim EditedDrgObj As Settings = CUtility.ReadData(EditedDrawing)
        PrevDrgSettings.DrawingUnit = EditedDrgObj.DrawingUnit
        CUtility.SaveData(PrevDrgSettings, EditedDrawing)
    End Sub

#End Region
#Region "Edit Master Symbol"
    ''' <summary>
    ''' Opens the master drawing at dwgFilePath, collects and scales its entities, renumbers
    ''' solenoid labels, wraps them in a block at the origin and opens that block for editing.
    ''' Exceptions are caught and reported, so a failure partway leaves earlier steps, such as
    ''' the opened drawing and the user data, in place.
    ''' </summary>
    Public Sub EditMasterSymbol()
        Try
            Dim osymbolCollection As ObjectIdCollection
            Dim prevScale As Double = 0.5
            Dim IsDrawInMeter As Boolean = False

            Dim oDocMngr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
            oDocMngr = Core.Application.DocumentManager

            AddUserDataInDoc(oDocMngr.CurrentDocument, "PrevDoc", True)
            If Not (HyDrawCAD_PropertyManager.HyDrawPropertyManager.PropManagerPaletteSet Is Nothing) Then
                AddUserDataInDoc(oDocMngr.CurrentDocument, "PropManagerVisible", CType(HyDrawCAD_PropertyManager.HyDrawPropertyManager.PropManagerPaletteSet, Autodesk.AutoCAD.Windows.PaletteSet).Visible)
            Else
                AddUserDataInDoc(oDocMngr.CurrentDocument, "PropManagerVisible", False)
            End If
            ' Settings are read from the calling drawing before it stops being current. An
            ' imperial drawing here has the symbol entities scaled to inches for the edit.
            Dim PrevDrgSettings As Settings = CUtility.ReadData(oDocMngr.CurrentDocument)
            If (PrevDrgSettings.DrawingUnit = Settings.EnumUnitType.Imperial) Then
                IsDrawInMeter = True
            End If
            ' The second argument false opens the master drawing writable, and it becomes oDocs
            ' for every later step.
            oDocs = oDocMngr.Open(dwgFilePath, False)
            ' Subsystem drawings keep their own settings.
            If LibraryType.ToUpperInvariant() <> "SUBSYSTEM" Then
                CopyDrawingSettingsToEditedDrawing(PrevDrgSettings, oDocs)
            End If
            AddExtensionData(oDocs, dwgFilePath, PublicModule.EditMode.IsEditMaster, LibraryType, IsSearchedSymbol)
            osymbolCollection = New ObjectIdCollection

            ' Subsystems and component symbols differ in how entities are gathered and scaled, and
            ' in which library folder ID is recorded.
            If LibraryType.ToUpperInvariant.Equals("SUBSYSTEM") Then
                osymbolCollection = GetAllEntitesAndScaleOldSubsys(oDocs)
                AddUserDataInDoc(oDocs, "FolderID", LibraryExplorer.mvrSubsystemFolderID)
            Else
                osymbolCollection = GetAllEntitesAndScaleSymbols(oDocs, IsDrawInMeter)
                AddUserDataInDoc(oDocs, "FolderID", LibraryExplorer.mvrComponentFolderID)
            End If
            AddUserDataInDoc(oDocs, "LibraryID", LibraryExplorer.oLibraryID)
            ' Runs before CreateBlk so that the renamed labels end up inside the block.
            ChangeSolenoidNameAndFunction(osymbolCollection, oDocs)

            Dim oMasterBlkId As ObjectId = CreateBlk(osymbolCollection, oDocs, New Point3d, False, "")
            If Not oMasterBlkId.IsNull Then
                ' The opened drawing is not the one the call started in, so it is locked
                ' explicitly while the block editor changes it.
                Using aclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = oDocs.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

                    OpenSymbolInBlockEditor(oDocs, EditMode.IsEditMaster, LibraryType, oMasterBlkId, Nothing)
                End Using
                ' Ports carry no component or application type, so those fields are hidden.
                If LibraryType.ToUpperInvariant().Equals("PORT") Then
                    HideComponentAndApplicationType(oResmanager)
                Else
                    SetApplicationAndComponentType(dwgFilePath, LibraryType, oResmanager)
                End If
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Pairs each solenoid label with a function label and renumbers the function label from the
    ''' solenoid's text. Labels are DBText whose first XData value contains SOLENOID, and those that
    ''' also contain FUNCTION are function labels. Example: a solenoid showing Y12 whose first value
    ''' holds digit 3 gives strnum 12 and fnnum 3. The first function label whose text contains 3
    ''' moves to the solenoid's X, keeps its Y and becomes S12Function.
    ''' </summary>
    Private Sub ChangeSolenoidNameAndFunction(ByVal ObjidCol As ObjectIdCollection, ByVal oDoc As Document)

        Dim oTran As Transaction = oDoc.TransactionManager.StartTransaction()
        Dim SolenoidColl As New ObjectIdCollection
        Dim FunctionColl As New ObjectIdCollection
        Try
            Dim oTextent As Entity
            For Each oObjid As ObjectId In ObjidCol
                oTextent = oTran.GetObject(oObjid, OpenMode.ForRead)
                If TypeOf oTextent Is DBText Then
                    Dim oText As DBText = oTextent
                    ' An error while reading one text's XData skips just that text.
                    Try
                        Dim xdata As ResultBuffer = oText.XData
                        If Not xdata Is Nothing Then
                            If (xdata.AsArray(0).Value).ToString().ToUpperInvariant().Contains("SOLENOID") Then

                                If (xdata.AsArray(0).Value).ToString().ToUpperInvariant().Contains("FUNCTION") Then
                                    FunctionColl.Add(oText.ObjectId)
                                Else
                                    SolenoidColl.Add(oText.ObjectId)
                                End If
                            End If

                        End If

                    Catch ex As System.Exception

                    End Try

                End If
            Next
            For Each oObjId As ObjectId In SolenoidColl
                Dim oText As DBText
                oText = oTran.GetObject(oObjId, OpenMode.ForRead)
                Dim solxdata As ResultBuffer = oText.XData
                Dim solnaem As String = (solxdata.AsArray(0).Value).ToString()
                Dim strnum As String = ""
                Dim fnnum As String = ""
                Dim oldSolPosition As Point3d = oText.Position
                For Each ch As Char In oText.TextString
                    If Char.IsDigit(ch) Then
                        strnum += ch
                    End If
                Next

                ' With no digits, fnnum is empty, and Contains then matches the first function
                ' label.
                For Each ch As Char In solnaem
                    If Char.IsDigit(ch) Then
                        fnnum += ch
                    End If
                Next
                ' Matched function labels stay in the list, so two solenoids with the same digits
                ' rewrite the same label.
                For Each oFonoid As ObjectId In FunctionColl
                    Dim onText As DBText
                    onText = oTran.GetObject(oFonoid, OpenMode.ForRead)
                    If onText.TextString.Contains(fnnum) Then
                        onText.UpgradeOpen()
                        onText.Position = New Point3d(oldSolPosition.X, onText.Position.Y, 0.0)
                        onText.TextString = "S" + strnum + "Function"
                        Exit For
                    End If
                Next
            Next

            ' All renames commit together; an error outside the per-text check aborts every
            ' change.
            oTran.Commit()
        Catch ex As System.Exception
            oTran.Abort()
        Finally
            oTran.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the X scale factor of the block reference, or 1.0 when the object cannot be opened
    ''' as one.
    ''' </summary>
    Private Function GetSymbolScale(ByVal oDoc As Document, ByVal blkrefid As ObjectId) As Double
        Dim oTran As Transaction = oDoc.TransactionManager.StartTransaction()
        Dim prevscale As Double = 1.0
        Try
            Dim blkref As BlockReference
            Try
                blkref = oTran.GetObject(blkrefid, OpenMode.ForRead)

                prevscale = blkref.ScaleFactors.X
                oTran.Commit()
            Catch ex As System.Exception
                oTran.Abort()
            End Try
        Finally
            oTran.Dispose()
        End Try
        Return prevscale
    End Function
#End Region

End Class
