' Implements the AutoCAD commands that end a symbol edit or build session: DiscardChanges,
' SaveChanges, SaveAsNew and the internally queued BuildSymbolPart. Each command first reads the
' edit state stored with the drawing through GetEditXData and branches on its EditMode. It then
' closes the block editor with a LISP BCLOSE expression sent through SendCommand and restores the
' application and component type settings. Building a new symbol takes two steps: SaveAsNew hands
' every model-space entity to CreateBlk under the shared BlockName, closes the editor and queues
' BuildSymbolPart, which inserts that block and selects it. Saving an edited master outside the
' symbol editor goes through SaveChanges, which for subsystems first checks for solenoid texts
' with IsSolenoidDBTextExists.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Public Class CommonCommandForBuild_Edit
    ''' <summary>
    ''' Assigned from the active document by EntitesPresentinDrawing, SaveAsNew and SaveChanges, and
    ''' read later by InsertBuiltSymbol, SelectSymbol and IsSolenoidDBTextExists, so those readers
    ''' depend on an assigning method having run earlier on this instance.
    ''' </summary>
    Public EditingDocument As Document
    ''' <summary>
    ''' Recreated on each library add, so every add starts from a fresh AddSymbol built with False.
    ''' </summary>
    Private AddSymbolObj As AddSymbol
    ''' <summary>
    ''' Shared, so the id that CreateBlk returns in SaveAsNew holds the same value for every
    ''' instance of this class.
    ''' </summary>
    Private Shared BuiltSymbolID As ObjectId
    ''' <summary>
    ''' Created in the constructor; supplies the localized message texts and is passed to the
    ''' helpers that set the type settings.
    ''' </summary>
    Private resManager As RenneRo.ResManager

    ''' <summary>
    ''' Native entry points in accore.dll, called with the C calling convention; acedPostCommand is
    ''' bound by its decorated C++ export name, so that name must match the export exactly or the
    ''' call throws EntryPointNotFoundException.
    ''' </summary>
    <System.Security.SuppressUnmanagedCodeSecurity>
    <DllImport("accore.dll", EntryPoint:="?acedPostCommand@@YA_NPEB_W@Z", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function acedPostCommand(ByVal strExpr As String) As Integer
    End Function

    <DllImport("accore.dll", EntryPoint:="ads_queueexpr", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ads_queueexpr(ByVal strExpr As String) As Integer
    End Function

    ''' <summary>
    ''' Shared name of the block built by SaveAsNew. CreateBlk receives it, and InsertBuiltSymbol
    ''' looks it up in the block table and forms the drawing name from it, so both must see the same
    ''' value.
    ''' </summary>
    Private Shared BlockName As String = ""

    <CommandMethod("DiscardChanges", CommandFlags.Session)>
    Public Sub CustomCommand5()    'discard changes command
        Dim document As Document = Application.DocumentManager.MdiActiveDocument
        Dim EditedSybolNmae As String = ""
        Dim eEditorType As EditorType = EditorType.None
        Dim FilePath As String = ""
        Dim dLayerScaleforEdit As Double = 0
        Dim eEditMode As EditMode = EditMode.None
        Dim strSymbolName As String = ""      'symbol name
        Dim sCompName As String = ""

        ' Only the mode, the second and fourth values and the editor type are used here; a mode of
        ' None means no edit session is recorded in the drawing.
        GetEditXData(eEditMode, sCompName, FilePath, EditedSybolNmae, False, dLayerScaleforEdit, strSymbolName, eEditorType)
        If Not eEditMode = EditMode.None Then
            ' Only an OK result in Discard leads to closing; any other answer leaves the editor
            ' open with its changes.
            Dim objForm As New SaveForm(False)
            If objForm.Discard = Windows.Forms.DialogResult.OK Then
                ' For an added or edited master, the library editor only sends the close with
                ' SendCommand's second argument set to True; otherwise the master's own type
                ' settings are restored after the close.
                If eEditMode = EditMode.IsEditMaster Or eEditMode = EditMode.IsAddMaster Then
                    If eEditorType = EditorType.IsLibraryEditor Then
                        SendCommand("(command ""_.bclose"" ""_discard"")(princ)", True)
                    Else
                        SendCommand("(command ""_.bclose"" ""_discard"")(princ)", False)
                        SetApplicationAndComponentType(sCompName, EditedSybolNmae, resManager)
                    End If
                Else
                    ' In the other modes the editor is closed, the extension data written for the
                    ' edit is removed, and the types are taken back from the symbol that was
                    ' opened for edit.
                    SendCommand("(command ""_.bclose"" ""_discard"")(princ)", False)
                    DeleteExtensionData(document)
                    SetParentApplicationAndComponentType(document, EditedSybolNmae)
                End If
            End If
        Else
            Call document.Editor.WriteMessage("Command not allowed unless open in Edit" & vbCr)
        End If
    End Sub


    <CommandMethod("SaveChanges", CommandFlags.Session)>
    Public Sub CommandSaveChanges()
        Dim document As Document = Application.DocumentManager.MdiActiveDocument
        Dim eEditMode As EditMode = EditMode.None
        Dim CompType As String = String.Empty
        Dim EditedSymbolName As String = String.Empty
        Dim IsSearchedSymbol As Boolean = False
        Dim layerScale As Double = 0.0
        Dim symbolName As String = String.Empty
        Dim eEditorType As EditorType = EditorType.None
        Dim AppType As String = String.Empty
        Dim EditorID As ObjectId()
        ' The fifth value, IsSearchedSymbol, is only needed when a master is saved outside the
        ' symbol editor.
        GetEditXData(eEditMode, CompType, AppType, EditedSymbolName, IsSearchedSymbol, layerScale, symbolName, eEditorType)
        If eEditMode = EditMode.IsAddMaster Then
            HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
            AddSymbolObj = New AddSymbol(False)
            AddSymbolObj.AddToLibrary(EditedSymbolName)
        ElseIf eEditMode = EditMode.IsEditMaster Then   'save changes in edit symbol
            HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
            ' Inside the symbol editor the insertion point is changed before BCLOSE saves, so that
            ' change is part of the save. Outside it the library path in SaveChanges is used, with
            ' CompType passed as its first argument.
            If eEditorType = EditorType.IsSymbolEditor Then

                ChangeInsertionPointInEditSymbol(document, False)

                SendCommand("(command ""_.bclose"" ""_save"")(princ)", False)
                SetApplicationAndComponentType(CompType, EditedSymbolName, resManager)
                SetDisplayFormatAndSolenoidButtonVisibility(True, "", resManager)
            Else
                SaveChanges(CompType, EditedSymbolName, IsSearchedSymbol)
            End If
        ElseIf eEditMode = EditMode.IsEditSymbol Then ' save edit symbol
            HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
            ChangeInsertionPointInEditSymbol(document, False)
            ' For a subsystem, the handles in its own xdata are updated from the selected entities
            ' before the save, so the updated handles are saved with the block.
            If EditedSymbolName.ToUpperInvariant().Equals("SUBSYSTEM") Then
                EditorID = SelectEntities(document)
                UpdateHandlesInSelfXdata(document, EditorID)
            End If
            SendCommand("(command ""_.bclose"" ""_save"")(princ)", False)
            DeleteExtensionData(document)
            ' A nested-block count above one restores the types from the originally edited symbol;
            ' a count of one or zero resets the component and application type state instead.
            If GetNestedBlockListCount(document) > 1 Then
                SetParentApplicationAndComponentType(document, EditedSymbolName)
            Else
                SetComponentAndApplicationTypeState(True, resManager)
                SetDisplayFormatAndSolenoidButtonVisibility(True, "", resManager)
            End If
        ElseIf eEditMode = EditMode.IsBuildSymbol Then  'save changes in build symbol
            ' Either check can end the command: a model space with fewer than two entities, or a
            ' None component type the user declines. Both return before the palette is hidden or
            ' anything is changed.
            Dim isSymbolExists As Boolean = EntitesPresentinDrawing()
            If Not isSymbolExists Then
                Exit Sub
            End If
            If IsNoneCompTypeSelected() Then
                Exit Sub
            End If
            HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
            ChangeInsertionPointInEditSymbol(document, False)
            SaveAsNew()
        Else
            Call document.Editor.WriteMessage("Command not allowed unless open in Edit" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Takes the component and application type from the symbol recorded under the
    ''' "EditedSymbolObjectID" user data and applies them with oLibType; with no recorded id,
    ''' nothing changes.
    ''' </summary>
    Private Sub SetParentApplicationAndComponentType(doc As Document, oLibType As String)
        Dim objSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(doc)
        Dim objOriginalSymbolID As ObjectId = GetUserDataFromDoc(doc, "EditedSymbolObjectID")
        If objOriginalSymbolID.IsNull Then
            Exit Sub
        End If
        Dim ComponentType = objSymbolProperty.GetComponentType(objOriginalSymbolID)
        Dim AppType = objSymbolProperty.GetApplicationType(doc, objOriginalSymbolID)
        SetApplicationAndComponentTypeForEditInDrawing(oLibType, ComponentType, AppType, resManager)
    End Sub

    ''' <summary>
    ''' Returns the block name reported by AcAeUtilities, and falls back to the given path when that
    ''' call throws.
    ''' </summary>
    Private Function GetBlockName(dwgFilePath As String) As String
        GetBlockName = dwgFilePath
        Try
            GetBlockName = Autodesk.AutoCAD.Internal.AcAeUtilities.GetBlockName()
        Catch ex As System.Exception
        End Try
    End Function


    ''' <summary>
    ''' Adds the edited master symbol to the library as a new entry through AddSymbol; any other
    ''' mode only prints a message.
    ''' </summary>
    <CommandMethod("SaveAsNew", CommandFlags.Session)>
    Public Sub CommandSaveAsNew() 'Save As New
        Dim document As Document = Application.DocumentManager.MdiActiveDocument
        Dim strCmd As String = String.Empty
        Dim eEditMode As EditMode
        Dim strSymbolName As String = "" 'symbol name
        Dim sSymbolName As String = ""
        Dim dLayerScaleforEdit As Double = 0
        Dim strSymbolPath As String = ""
        Dim strCompName As String = ""
        Dim eEditorType As EditorType

        ' The arguments are positional, so only eEditMode and the fourth value, the edited symbol
        ' name, are used here.
        GetEditXData(eEditMode, strCmd, strSymbolName, sSymbolName, strCompName, dLayerScaleforEdit, strSymbolPath, eEditorType)
        If eEditMode = EditMode.IsEditMaster Then
            AddSymbolObj = New AddSymbol(False)
            AddSymbolObj.AddToLibrary(sSymbolName)
        Else
            document.Editor.WriteMessage("Command only allowed while editing master symbol.")
        End If
    End Sub

    ''' <summary>
    ''' Returns True, which stops the build, only when the current component type equals the
    ''' localized "None" text and the user answers No. A Yes answer or any other type returns False.
    ''' </summary>
    Private Function IsNoneCompTypeSelected() As Boolean
        Dim resManager As New RenneRo.ResManager
        Dim sComponentType As String = ""
        Dim Result As DialogResult
        GetApplicationAndComponentType("", sComponentType, resManager)
        If sComponentType.Equals(resManager.GetString("None")) Then
            Result = MessageBox.Show(resManager.GetString("NoneComponentTypeWillBeAssignedToTheSymbol") & vbCrLf & vbCrLf _
                                         & resManager.GetString("AreYouSureYouWantToContinue"),
                                         resManager.GetString("BuildSymbol"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If Result = DialogResult.Yes Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as model space yields a second entity. For example, one entity leaves
    ''' the count at 1, so the loop ends, a warning is shown and False is returned. An exception
    ''' aborts the transaction without a message.
    ''' </summary>
    Private Function EntitesPresentinDrawing() As Boolean
        Dim NestedBlockCount As Integer
        EditingDocument = Application.DocumentManager.MdiActiveDocument
        Dim foundEntites As Boolean = False
        Using tr As Transaction = EditingDocument.Database.TransactionManager.StartTransaction
            Try
                NestedBlockCount = 0
                Dim objIdCollection As New ObjectIdCollection
                Dim blk_Table As BlockTable
                Dim blk_TableRec_ModelSp As BlockTableRecord
                blk_Table = DirectCast(tr.GetObject(EditingDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                blk_TableRec_ModelSp = DirectCast(tr.GetObject(blk_Table(BlockTableRecord.ModelSpace), OpenMode.ForRead),
                                        BlockTableRecord)


                For Each EntID As ObjectId In blk_TableRec_ModelSp
                    NestedBlockCount += 1
                    ' Stops at the second entity, so a large model space is not walked in full.
                    If NestedBlockCount > 1 Then        'check the block has more than one entities in it
                        foundEntites = True
                        Exit For
                    End If
                Next
                If foundEntites = False Then
                    MsgBox(resManager.GetString("NoEntitiesArePresentInTheDrawing"), MsgBoxStyle.Exclamation, resManager.GetString("BuildSymbol"))
                End If
                tr.Commit()
            Catch ex As System.Exception
                tr.Abort()
            End Try
        End Using
        Return foundEntites
    End Function

    Private Sub SaveAsNew()
        EditingDocument = Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = EditingDocument.Database.TransactionManager.StartTransaction
            Try
                Dim objIdCollection As New ObjectIdCollection
                Dim blk_Table As BlockTable
                Dim blk_TableRec_ModelSp As BlockTableRecord
                blk_Table = DirectCast(tr.GetObject(EditingDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                blk_TableRec_ModelSp = DirectCast(tr.GetObject(blk_Table(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                ' Every model-space id is collected, so the block receives all entities, not a
                ' user selection.
                Dim EntID As BlockTableRecordEnumerator = blk_TableRec_ModelSp.GetEnumerator
                While EntID.MoveNext
                    objIdCollection.Add(EntID.Current)
                End While
                ' The origin, New Point3d(), is passed together with BlockName; the returned id is
                ' kept in the shared BuiltSymbolID.
                BuiltSymbolID = CreateBlk(objIdCollection, EditingDocument, New Point3d(), True, BlockName)
                tr.Commit()
            Catch ex As System.Exception
                ' On failure the message is printed and the method returns before the editor is
                ' closed, so the user stays in the editor with the entities untouched.
                tr.Abort()
                EditingDocument.Editor.WriteMessage(ex.Message & vbCr)
                Exit Sub
            End Try
        End Using

        ' Reached only after a successful commit. SendStringToExecute runs BuildSymbolPart after
        ' the current command returns, and the trailing space acts as Enter.
        Call DeleteExtensionData(EditingDocument)
        SendCommand("(command ""_.bclose"" ""_discard"")(princ)", False)
        EditingDocument.SendStringToExecute("BuildSymbolPart ", True, False, False)
    End Sub

    ''' <summary>
    ''' NoHistory keeps this internal step out of the command history, so pressing Enter afterwards
    ''' does not repeat the insert.
    ''' </summary>
    <CommandMethod("BuildSymbolPart", CommandFlags.NoHistory)>
    Public Sub InsertBuiltSymbol()
        Dim document As Document = Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = document.Database.TransactionManager.StartTransaction
            Dim SymbolBlockID As ObjectId
            Try
                Dim blk_Table As BlockTable
                Dim blk_TableRec_ModelSp As BlockTableRecord
                ' The table is read through EditingDocument, which SaveAsNew set before queuing
                ' this command, while the transaction belongs to the active document.
                blk_Table = DirectCast(tr.GetObject(EditingDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                blk_TableRec_ModelSp = DirectCast(tr.GetObject(blk_Table(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                ' If BlockName is not in the table, SymbolBlockID stays null and InsertSymbol
                ' receives a null block id.
                If blk_Table.Has(BlockName) Then
                    SymbolBlockID = blk_Table.Item(BlockName)
                End If
                Dim objInsert = New HyDrawCAD_InsertSymbol.CInsertSymbol
                Dim strSymbolType As String = ""
                Dim sComponentType As String = ""
                ' The insert uses the current application and component type, asks the user for a
                ' point, and is marked as following a build; DrawingName is BlockName plus ".dwg".
                GetApplicationAndComponentType(strSymbolType, sComponentType, resManager)
                objInsert.SymbolType = strSymbolType
                objInsert.ComponentType = sComponentType
                objInsert.AskInsertionPoint = True
                objInsert.IsInsertAfterBuildSymbol = True
                objInsert.DrawingName = BlockName & ".dwg"
                objInsert.DataLibrary = String.Empty
                Dim NewEntityHandle As New Autodesk.AutoCAD.DatabaseServices.ObjectId
                If Not objInsert.InsertSymbol(NewEntityHandle, "", SymbolBlockID) Then
                    MsgBox("", MsgBoxStyle.OkOnly, "")
                End If
                ' Called whether or not the insert succeeded; SelectSymbol does nothing when no id
                ' came back.
                SelectSymbol(NewEntityHandle)
                tr.Commit()
            Catch ex As System.Exception
                tr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Makes the new symbol the implied selection, redraws the screen, and points the objects
    ''' manager and property palette at it.
    ''' </summary>
    Private Sub SelectSymbol(SymbolID As ObjectId)
        If Not SymbolID.IsNull Then
            Dim IDs() As ObjectId = {SymbolID}
            EditingDocument.Editor.SetImpliedSelection(IDs)
            EditingDocument.Editor.UpdateScreen()
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolID)
            HyDrawCAD_PropertyManager.HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        End If
    End Sub

    ''' <summary>
    ''' Acts only while SAVECHANGES is the command in progress. In any other command, two ChrW(3)
    ''' characters cancel what is running and _CLOSE closes the drawing.
    ''' </summary>
    Private Sub SaveChanges(dwgFilepath As String, LibraryTpe As String, IsSearchedSymbol As Boolean)
        EditingDocument = Application.DocumentManager.MdiActiveDocument
        If EditingDocument IsNot Nothing Then
            If EditingDocument.CommandInProgress.ToUpperInvariant = "SAVECHANGES" Then
                If LibraryTpe.ToUpperInvariant.Equals("SUBSYSTEM") Then
                    ' A subsystem keeps solenoid texts when the user cancels in
                    ' IsSolenoidDBTextExists or erasing them fails. In that case the drawing is closed instead of being
                    ' saved to the library.
                    If IsSolenoidDBTextExists() Then
                        EditingDocument.SendStringToExecute(ChrW(3) & ChrW(3), True, False, False)
                        EditingDocument.SendStringToExecute("_CLOSE" & ChrW(32), True, False, False)
                        Exit Sub
                    End If
                End If

                Dim objSaveChanges As New SaveChangesInLibrary(dwgFilepath, LibraryTpe, IsSearchedSymbol)
                objSaveChanges.SaveAfterEdit()
            Else
                EditingDocument.SendStringToExecute(ChrW(3) & ChrW(3), True, False, False)
                EditingDocument.SendStringToExecute("_CLOSE" & ChrW(32), True, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when matching texts exist and the user chose Cancel, or when the check fails. On OK they are erased
    ''' and the result is False. If SelectAll fails, for example on an empty drawing, the result is
    ''' False.
    ''' </summary>
    Private Function IsSolenoidDBTextExists() As Boolean
        Dim collResult As DialogResult
        Dim Doc As Document = Me.EditingDocument
        Dim ed As Editor = Doc.Editor
        ' SelectAll supplies the entities to check; any status other than OK returns False before
        ' a transaction or lock is taken.
        Dim Result As PromptSelectionResult = ed.SelectAll
        Dim EntIdCollection As ObjectId()
        Dim SelSet As SelectionSet
        Dim isSolenoidPresent = False
        If Result.Status = PromptStatus.OK Then
            SelSet = Result.Value
            EntIdCollection = Result.Value.GetObjectIds
        Else
            Return False
        End If
        Dim Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
        ' The document is locked explicitly with ExclusiveWrite because erasing runs from a
        ' Session command. The transaction and the lock are both disposed in Finally on every
        ' path.
        Dim acLckDoc As DocumentLock = Doc.LockDocument(DocumentLockMode.ExclusiveWrite, vbNullString,
                                                            vbNullString, False)
        Dim EditedEntObj As ObjectId
        Dim countvalue As Integer = 0
        Dim dr As Boolean = False
        Try
            Dim EditedEntity As Entity
            For Each EditedEntObj In EntIdCollection
                EditedEntity = Tr.GetObject(EditedEntObj, OpenMode.ForRead)
                If TypeOf EditedEntity Is DBText Then
                    Dim acObjectText As DBText = EditedEntity
                    Dim XdataList As ResultBuffer = acObjectText.XData
                    If XdataList IsNot Nothing Then
                        For Each item As TypedValue In XdataList
                            ' A text matches when any of its xdata values, upper-cased, contains
                            ' SOLENOID or FUNCTION. Exit For stops at the first matching value, so
                            ' each text is handled once.
                            If item.Value.ToString.ToUpperInvariant.Contains("SOLENOID") = True Or item.Value.ToString.ToUpperInvariant.Contains("FUNCTION") Then
                                ' countvalue makes the warning appear once per call, and dr then
                                ' carries an OK answer to every later match. Example: three
                                ' matching texts with OK give one prompt, three erasures and
                                ' False; with Cancel they give one prompt, no erasure and True.
                                If countvalue = 0 Then
                                    collResult = MessageBox.Show(resManager.GetString("SolenoidCanOnlyBeAddedToAComponent") & vbCrLf _
                                            & resManager.GetString("ClickOKToContinueTheCommandSolenoidIDWillNotBeAdded") & vbCrLf _
                                        & resManager.GetString("ClickCancelToCancelTheCommand"),
                                        resManager.GetString("ManageSubsystems"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                                    countvalue = 1
                                End If
                                If collResult = DialogResult.OK Or dr = True Then
                                    dr = True
                                    acObjectText.UpgradeOpen()
                                    acObjectText.Erase()
                                Else
                                    isSolenoidPresent = True
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            Tr.Commit()
        Catch ex As System.Exception
            ' Any failure aborts the transaction, undoing the erasures made in this pass, and
            ' reports the texts as present.
            Tr.Abort()
            isSolenoidPresent = True
        Finally
            Tr.Dispose()
            acLckDoc.Dispose()
        End Try
        Return isSolenoidPresent
    End Function

    ''' <summary>
    ''' Each instance builds its own ResManager, which the messages and the type-setting helpers
    ''' use.
    ''' </summary>
    Public Sub New()
        resManager = New RenneRo.ResManager
    End Sub

End Class
