' Keeps HyDraw symbols, envelopes, connectors and their balloons, item IDs and design notes
' consistent while AutoCAD commands edit a drawing. The database event handlers (modified, erased,
' appended) only collect object ids into the class-level collections while a listed command runs.
' OnCommandEnded then replays those collections in one locked transaction to relocate or redraw
' balloons, renumber copied envelopes and regenerate envelopes, and afterwards resets every
' collection for the next command. Document events rebind the shared oDocument, SymbolProperty and
' CCommand objects to the active drawing, attach the per-document handlers and create the ISO
' layers.
Imports HyDrawSystem
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_InsertSymbol
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class HyDrawEventHandler

    ''' <summary>
    ''' Checked with String.Contains on the command name, so any name that is a substring of this
    ''' text is exempt from the license check.
    ''' </summary>
    Const CommandExceptions As String = "QUIT, CLOSE"
    ''' <summary>
    ''' Registered application name whose extended data holds a connection identity; GetConnectionID
    ''' reads the first ASCII string stored under it.
    ''' </summary>
    Const strConnIdentity As String = "ConnIdentity"

#Region "Flags & Variables"

    ''' <summary>
    ''' Only these commands have their object changes tracked and processed at command end. Matching
    ''' is by substring, so a name such as "MIRROR" matches, and so does any shorter name found
    ''' inside the text.
    ''' </summary>
    Const CommandstoHandle As String = "ERASE, COPY, PASTECLIP, EATTEDIT, MOVE, GRIP_STRETCH, OFFSET, MIRROR,ALIGNSYMPORTS"
    ''' <summary>
    ''' Subset of commands that make new entities; only during these does OnObjectAppended record
    ''' new symbols and copied display text.
    ''' </summary>
    Const EntityCreationCommands As String = "PASTECLIP, COPY, OFFSET, MIRROR, GRIP_STRETCH, OFFSET"
    ''' <summary>
    ''' Ids of block references, attribute owners and envelopes touched by the running command.
    ''' OnCommandEnded relocates or redraws their balloons, then replaces the collection with a new
    ''' one.
    ''' </summary>
    Dim ModifiedSymbols As New ObjectIdCollection
    ''' <summary>
    ''' Polylines modified during a handled command; at command end, connectors among them have
    ''' their design note icons moved.
    ''' </summary>
    Dim ModifiedConnection As New ObjectIdCollection
    ''' <summary>
    ''' Block references and polylines appended during a creation command. OnObjectModified skips
    ''' ids already listed here so a copy is not also treated as a moved original.
    ''' </summary>
    Dim NewSymbols As New ObjectIdCollection
    ''' <summary>
    ''' DBText objects appended during a creation command that belong to an envelope's display text;
    ''' they are erased at command end before fresh item ID text is drawn for the copied envelope.
    ''' </summary>
    Dim oNewSymbolsAttr As New ObjectIdCollection
    ''' <summary>
    ''' Filled during creation commands and reset with the other collections at command end.
    ''' </summary>
    Dim ConnectionDotsAdded As New ObjectIdCollection
    ''' <summary>
    ''' Handle values of erased valid symbols. Only its count is read, to decide whether unused
    ''' balloons and terminators are purged at command end.
    ''' </summary>
    Dim ErasedSymbols As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Envelope needs to be regenerated
    ''' </summary>
    Dim RegenEnvelope As New Dictionary(Of Handle, ObjectId)

    ''' <summary>
    ''' Declared WithEvents, so reassigning it moves the ImpliedSelectionChanged subscription to the
    ''' new document. The database and command handlers are attached separately with AddHandler.
    ''' </summary>
    Private WithEvents oDocument As Document
    Dim symbProp As HyDrawCAD_InsertSymbol.SymbolProperty
    Dim HyDrawCoFunction As CCommand
    ''' <summary>
    ''' Single context menu helper shared across documents; selection changes attach and detach its
    ''' block and connector menus.
    ''' </summary>
    Dim oContx As New HyDrawContextMenu
#End Region

    ''' <summary>
    ''' Hooks the document manager once, then attaches the per-document handlers to the drawing
    ''' active at load time. Later documents get theirs in OnDocumentCreated.
    ''' </summary>
    Public Sub New()
        Dim DocumentManager As DocumentCollection = Core.Application.DocumentManager
        AddHandler DocumentManager.DocumentBecameCurrent, AddressOf OnDocumentBecameCurrent
        AddHandler DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentToBeDestroyed
        AddHandler DocumentManager.DocumentCreated, AddressOf OnDocumentCreated
        oDocument = Core.Application.DocumentManager.MdiActiveDocument

        AddHandler oDocument.Database.ObjectModified, AddressOf OnObjectModified
        AddHandler oDocument.Database.ObjectErased, AddressOf OnObjectErased
        AddHandler oDocument.Database.ObjectAppended, AddressOf OnObjectAppended
        AddHandler oDocument.Database.ObjectReappended, AddressOf OnObjectAppended
        AddHandler oDocument.CommandEnded, AddressOf OnCommandEnded
        AddHandler oDocument.CommandWillStart, AddressOf OnCommandWillStart

        ' Both helpers are bound to one document and are rebuilt whenever another document becomes
        ' current or is created.
        symbProp = New SymbolProperty(oDocument)
        HyDrawCoFunction = New CCommand(oDocument)
    End Sub

#Region "Command Based Events - Start, End"

    ''' <summary>
    ''' Runs the license check before every command not in CommandExceptions. A failed check or any
    ''' exception cancels the command.
    ''' </summary>
    Private Sub OnCommandWillStart(ByVal sender As Object, ByVal e As CommandEventArgs)
        If CommandExceptions.Contains(e.GlobalCommandName.ToUpper()) = False Then
            Try
                Dim oLicenseCheck As New HyDrawCAD900_LicenseCheck.CLicenseCheck
                Dim strMsg As String = String.Empty
                If oLicenseCheck.CheckLicenseOnCommandRun(strMsg) = False Then
                    ' Sends two Ctrl+C characters to the command line, which cancels the command
                    ' that is about to run.
                    oDocument.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                    If strMsg.Trim <> String.Empty Then
                        oDocument.Editor.WriteMessage(strMsg)
                    End If
                End If
                oLicenseCheck = Nothing
            Catch
                oDocument.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
            End Try
        End If
        ' Set for every command, exempt or not; OnCommandEnded clears it.
        VariablesNFunctions.mvarIsCommandActive = True
    End Sub

    ''' <summary>
    ''' Processes the ids the object handlers collected during the command, then always resets every
    ''' collection. The order is: connector icons, modified symbols and envelopes, new symbols and
    ''' envelopes, purge of unused balloons and terminators, and envelope regeneration.
    ''' </summary>
    Private Sub OnCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        VariablesNFunctions.mvarIsCommandActive = False

        'When explorer palette open and ribbon menu added on startup
        If e.GlobalCommandName.ToUpper = "LIBRARYEXPLORER" Then
            Dim oRibbonMenu As New clsRibbonMenu
            oRibbonMenu.RefreshRibbonMenu()
            oRibbonMenu = Nothing
        End If

        ' UNDO and MREDO (and any name inside that text, such as REDO) leave here without touching
        ' the drawing. Returning here also skips the reset below, so ids already gathered carry
        ' over to the next command end.
        If "UNDO|MREDO".Contains(e.GlobalCommandName.ToUpper) Then Exit Sub
        If e.GlobalCommandName <> String.Empty Then
            If CommandstoHandle.Contains(e.GlobalCommandName.ToUpper) Then
                ' All fix-ups share one write lock and one transaction. An exception anywhere
                ' outside the per-entity Try blocks aborts the whole batch, including the purge
                ' and the regeneration.
                Using oDcLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, e.GlobalCommandName, e.GlobalCommandName, False)
                    Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
                        Try
                            ' For connectors only, and only after MOVE or GRIP_STRETCH, the design
                            ' note icon is shifted by the balloon displacement. Other commands
                            ' leave connectors untouched here.
                            If ModifiedConnection.Count > 0 Then
                                For Each eocModifiedConn As ObjectId In ModifiedConnection
                                    If eocModifiedConn.IsErased = False Then
                                        Dim acPolyLine As Polyline
                                        Dim acEntity As Entity
                                        acEntity = oTrans.GetObject(eocModifiedConn, OpenMode.ForRead)
                                        Try
                                            If symbProp.IsHyDrawConnector(acEntity) Then
                                                acPolyLine = acEntity
                                                ' BlockId is the owning space's block table record;
                                                ' entities whose owner has been erased are skipped.
                                                If acPolyLine.BlockId.IsErased = False Then
                                                    If e.GlobalCommandName.ToUpper = "MOVE" Or e.GlobalCommandName.ToUpper = "GRIP_STRETCH" Then
                                                        ' The displacement is taken before anything is
                                                        ' relocated, so it reflects where the command left
                                                        ' the entity relative to its balloon.
                                                        Dim matOriginDisp As Matrix3d = symbProp.GetItemIDBalloonDisplacement(oTrans, acPolyLine)
                                                        Call HyDrawCAD_DesignNote.HelperClass.RelocateDesignNoteIcon(oTrans, acPolyLine, matOriginDisp)
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    End If
                                Next
                            End If

                            ' Envelopes and symbols that were moved get their balloons relocated
                            ' and their design note icons shifted. For any other handled command,
                            ' the balloons are redrawn in place.
                            If ModifiedSymbols.Count > 0 Then
                                For Each eocMod As ObjectId In ModifiedSymbols
                                    If eocMod.IsErased = False Then
                                        Dim acPolyLine As Polyline
                                        Dim acBlkRef As BlockReference
                                        Dim acEntity As Entity
                                        acEntity = oTrans.GetObject(eocMod, OpenMode.ForRead)
                                        Try
                                            If symbProp.IsEnvelope(acEntity) Then
                                                acPolyLine = acEntity
                                                If acPolyLine.BlockId.IsErased = False Then
                                                    If e.GlobalCommandName.ToUpper = "MOVE" Or e.GlobalCommandName.ToUpper = "GRIP_STRETCH" Then
                                                        Dim matOriginDisp As Matrix3d = symbProp.GetItemIDBalloonDisplacement(oTrans, acPolyLine)
                                                        Call symbProp.ReLocateEnvelopeBalloons(oTrans, acPolyLine)
                                                        Call HyDrawCAD_DesignNote.HelperClass.RelocateDesignNoteIcon(oTrans, acPolyLine, matOriginDisp)
                                                    Else
                                                        Call symbProp.ReDrawEnvelopeBalloons(oTrans, acPolyLine, True)
                                                    End If
                                                End If
                                            Else
                                                ' Anything that is not an envelope is treated as a
                                                ' block reference. An entity that fails this
                                                ' conversion throws, and the Catch below skips it so
                                                ' the loop continues.
                                                acBlkRef = acEntity
                                                If acBlkRef.BlockId.IsErased = False Then
                                                    ' ALIGNSYMPORTS counts as a move for symbols but not
                                                    ' for envelopes, which only relocate on MOVE and
                                                    ' GRIP_STRETCH.
                                                    If e.GlobalCommandName.ToUpper = "MOVE" Or e.GlobalCommandName.ToUpper = "GRIP_STRETCH" Or e.GlobalCommandName.ToUpper = "ALIGNSYMPORTS" Then
                                                        Dim matOriginDisp As Matrix3d = symbProp.GetItemIDBalloonDisplacement(oTrans, acBlkRef)
                                                        Call symbProp.ReLocateSymbolsBalloons(oTrans, acBlkRef)
                                                        Call HyDrawCAD_DesignNote.HelperClass.RelocateDesignNoteIcon(oTrans, acBlkRef, matOriginDisp)
                                                        ' Moving a port symbol changes its envelope's
                                                        ' outline, so the envelope owning the port is
                                                        ' regenerated immediately.
                                                        If symbProp.IsPortSymbol(acBlkRef) Then
                                                            Dim oEnvelope As ObjectId = symbProp.GetEnvelopeFromPort(acBlkRef)
                                                            CCommand.RegenerateEnvelope(oEnvelope)
                                                        End If
                                                    Else
                                                        Call symbProp.ReDrawSymbolsBalloons(oTrans, acBlkRef, True)
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    End If
                                Next
                            End If

                            ' New entities from copy, paste, offset or mirror get their own
                            ' balloons and item IDs. Reading and saving the design note rewrites
                            ' it against the new object id.
                            If NewSymbols.Count > 0 Then
                                For Each eocNewSymbols As ObjectId In NewSymbols
                                    If eocNewSymbols.IsErased = False Then
                                        Dim acBlkRef As BlockReference
                                        Dim acEntity As Entity
                                        acEntity = oTrans.GetObject(eocNewSymbols, OpenMode.ForRead)
                                        Try
                                            If TypeOf acEntity Is BlockReference Then
                                                acBlkRef = acEntity
                                                Dim strBlockName As String = acBlkRef.BlockName
                                                ' Terminators and blocks that are not valid HyDraw
                                                ' symbols get no balloon; the design note is still
                                                ' re-saved for every block reference.
                                                If symbProp.IsHyDrawTerminator(acBlkRef) = False And symbProp.IsValidSymbol(acBlkRef) Then
                                                    Call symbProp.ReDrawSymbolsBalloons(oTrans, acBlkRef, False)
                                                End If
                                                Dim DesignNote As String = symbProp.ReadDesignNote(acEntity)
                                                Call symbProp.SaveDesignNote(acEntity.ObjectId, DesignNote)
                                            ElseIf TypeOf acEntity Is Polyline Then
                                                If symbProp.IsHyDrawConnector(acEntity) Then
                                                    Dim DesignNote As String = symbProp.ReadDesignNote(acEntity)
                                                    Call symbProp.SaveDesignNote(acEntity.ObjectId, DesignNote)
                                                ElseIf symbProp.IsEnvelope(acEntity) Then
                                                    ' A copied envelope must not keep the source's item
                                                    ' ID. Its copied display text is erased, a new item
                                                    ' ID is issued and drawn with a balloon, and each
                                                    ' accessory gets a fresh ID text and balloon.
                                                    Dim strEnvelopeName As String = acEntity.BlockName
                                                    If oNewSymbolsAttr IsNot Nothing Then
                                                        If oNewSymbolsAttr.Count > 0 Then
                                                            ' Every recorded copied text is erased here, even
                                                            ' when several envelopes were copied. The texts are
                                                            ' opened with erased objects allowed, so the next
                                                            ' envelope's pass finds them already erased and
                                                            ' skips them.
                                                            For iIndex As Integer = 0 To oNewSymbolsAttr.Count - 1
                                                                Dim oAttdText As DBText = oTrans.GetObject(oNewSymbolsAttr(iIndex), OpenMode.ForWrite, True)
                                                                If oAttdText.IsErased = False Then
                                                                    oAttdText.Erase()
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                    'get the parent settings
                                                    Dim hyDrawSettings As HyDrawCAD900_Utility.Settings = HyDrawCAD900_Utility.CUtility.ReadData(oDocument)
                                                    Dim application As String = hyDrawSettings.Application
                                                    Dim fTextHeight As Double
                                                    ' Text height follows the drawing unit: inch
                                                    ' drawings use the inch size, and every other unit
                                                    ' uses the millimetre size.
                                                    If hyDrawSettings.DrawingUnit = HyDrawCAD900_Utility.Settings.EnumUnitType.IN Then 'Inch
                                                        fTextHeight = hyDrawSettings.DisplayTextSizeIN
                                                    Else 'MM
                                                        fTextHeight = hyDrawSettings.DisplayTextSizeMM
                                                    End If
                                                    'Add ItemID Display Text
                                                    Dim oItmID As New PropertySpec("ItemID", "Item ID")
                                                    ' A new item ID is taken from the document and saved
                                                    ' back as the last one used after drawing, so the
                                                    ' next copied envelope gets the next ID.
                                                    oItmID.Value = HyDrawCAD900_Utility.CUtility.GetNewItemID(oDocument)
                                                    oItmID.Visible = True
                                                    Dim ItemIDDispHandle As String = symbProp.AddEnvelopeOtherDisplayText(oTrans, acEntity, oItmID, fTextHeight)
                                                    symbProp.AddEnvelopeDisplayTextHandle(acEntity, oItmID.InternalName, ItemIDDispHandle)
                                                    symbProp.DrawEnvelopeBalloon(oTrans, acEntity, hyDrawSettings.BalloonType)
                                                    Call HyDrawCAD900_Utility.CUtility.SaveLastItemIDUsed(oItmID.Value, oDocument)
                                                    ' Add Accessory ItemID
                                                    Dim oAccsrs As HyDrawSystem.Accessories = symbProp.ReadAccessory(acEntity)
                                                    ' Each accessory's old balloon is deleted before its
                                                    ' new ID text and balloon are added, keyed by the
                                                    ' accessory's NameID.
                                                    For iAccIndex As Integer = 0 To oAccsrs.Count - 1
                                                        Dim oAccsry As HyDrawSystem.Accessory = oAccsrs(iAccIndex)
                                                        Call symbProp.DeleteAccssryBalloon(acEntity.ObjectId, oAccsry.NameID)
                                                        ItemIDDispHandle = symbProp.AddEnvelopeAccessoryItemIDText(oTrans, acEntity, iAccIndex, oAccsry.ItemID.Value, fTextHeight, True)
                                                        symbProp.AddEnvelopeDisplayTextHandle(acEntity, oAccsry.NameID, ItemIDDispHandle)
                                                        symbProp.DrawEnvelopeAccssryBalloon(oTrans, acEntity, oAccsry.NameID, hyDrawSettings.BalloonType)
                                                    Next

                                                    Dim DesignNote As String = symbProp.ReadDesignNote(acEntity)
                                                    Call symbProp.SaveDesignNote(acEntity.ObjectId, DesignNote)
                                                End If
                                            End If

                                        Catch
                                        End Try
                                    End If
                                Next
                            End If

                            ' An erase or a creation can leave balloons or terminators without an
                            ' owner, so both are purged in the same transaction.
                            If ErasedSymbols.Count > 0 Or NewSymbols.Count > 0 Then
                                Call symbProp.DeleteAllUnUsedBalloons(oTrans)
                                CCommand.DeleteAllUnUsedTerminators(oDocument, oTrans)
                            End If

                            'Regenerate Envelope
                            If RegenEnvelope IsNot Nothing Then
                                If RegenEnvelope.Count > 0 Then
                                    ' Envelopes queued by erased port symbols are regenerated
                                    ' after all balloon work in this transaction.
                                    For Each oEnvelopeID As ObjectId In RegenEnvelope.Values
                                        CCommand.RegenerateEnvelope(oEnvelopeID)
                                    Next
                                End If
                            End If

                            oTrans.Commit()
                        Catch ex As Exception
                            oTrans.Abort()
                        End Try
                    End Using
                End Using
            End If
        End If

        ' Reached after every command except the UNDO/MREDO early exit. Fresh collections replace
        ' the old ones so nothing leaks into the next command.
        ModifiedSymbols = Nothing
        ModifiedConnection = Nothing
        NewSymbols = Nothing

        If oNewSymbolsAttr IsNot Nothing Then
            oNewSymbolsAttr = Nothing
        End If
        ModifiedConnection = New ObjectIdCollection
        ModifiedSymbols = New ObjectIdCollection
        NewSymbols = New ObjectIdCollection
        oNewSymbolsAttr = New ObjectIdCollection

        ErasedSymbols = Nothing
        ErasedSymbols = New Microsoft.VisualBasic.Collection

        ConnectionDotsAdded = Nothing
        ConnectionDotsAdded = New ObjectIdCollection

        RegenEnvelope = Nothing
        RegenEnvelope = New Dictionary(Of Handle, ObjectId)
    End Sub

#End Region

#Region "Object Based Events - ObjectModified, ObjectErased, Appended"

    ''' <summary>
    ''' Runs for every modified object in the drawing but records ids only while a handled command
    ''' is in progress. Any exception is swallowed, so a failure never interrupts the command.
    ''' </summary>
    Private Sub OnObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
        If oDocument Is Nothing Then
            Exit Sub
        End If
        Try
            If oDocument.CommandInProgress.ToUpper <> String.Empty Then
                If CommandstoHandle.Contains(oDocument.CommandInProgress.ToUpper) Then
                    If TypeOf (e.DBObject) Is BlockReference Then
                        ' Block references appended during this command are already in NewSymbols
                        ' and are not also treated as modified.
                        If e.DBObject.IsErased = False And ModifiedSymbols.Contains(e.DBObject.ObjectId) = False And NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                            ModifiedSymbols.Add(e.DBObject.ObjectId)
                        End If
                    ElseIf TypeOf (e.DBObject) Is Polyline Then '' For connector dots and envelops (Polyline layer locking)
                        If e.DBObject.IsErased = False And ModifiedConnection.Contains(e.DBObject.ObjectId) = False And NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                            ModifiedConnection.Add(e.DBObject.ObjectId)
                        End If
                    ElseIf TypeOf (e.DBObject) Is AttributeReference Then
                        ' Editing a symbol's attribute queues the owning block reference, so its
                        ' balloons are redrawn at command end.
                        If e.DBObject.IsErased = False And ModifiedSymbols.Contains(e.DBObject.OwnerId) = False Then '' For Io Tagging (Attributes)
                            ModifiedSymbols.Add(e.DBObject.OwnerId)
                        End If
                    ElseIf TypeOf (e.DBObject) Is DBText Then
                        If e.DBObject.IsErased = False And ModifiedSymbols.Contains(e.DBObject.OwnerId) = False Then
                            ' For envelope display text, the envelope is looked up through the
                            ' handle the text carries. An empty or unreadable handle gives a null
                            ' id, which is not queued.
                            Dim envHandle As String = symbProp.GetEnvHandleOfDisplayText(e.DBObject) '' Envelope display text modified, need to move/copy the related items (Envelope, Symb & Connections)
                            Dim ObjID As ObjectId = GetObjectIDFromHandle(envHandle)
                            If ObjID.IsNull = False Then ModifiedSymbols.Add(ObjID)
                        End If
                    ElseIf EntityCreationCommands.Contains(oDocument.CommandInProgress.ToUpper) Then
                        If TypeOf (e.DBObject) Is Line Or TypeOf (e.DBObject) Is Arc Or TypeOf (e.DBObject) Is Polyline Then
                            If symbProp.IsEnvelope(e.DBObject) Then
                                If e.DBObject.IsErased = False And ModifiedSymbols.Contains(e.DBObject.OwnerId) = False Then
                                    ModifiedSymbols.Add(e.DBObject.ObjectId)
                                End If
                            End If
                            Dim ConID As String = GetConnectionID(e.DBObject)
                            If ConID.Trim <> String.Empty Then
                                If TypeOf (e.DBObject) Is Polyline Then
                                    If ConnectionDotsAdded.Contains(e.DBObject.ObjectId) = False Then
                                        ConnectionDotsAdded.Add(e.DBObject.ObjectId)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records erasures and un-erasures of valid symbols during handled commands. Erased port
    ''' symbols also queue their envelope for regeneration.
    ''' </summary>
    Private Sub OnObjectErased(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        If oDocument Is Nothing Then
            Exit Sub
        End If
        If oDocument.CommandInProgress.ToUpper <> String.Empty Then
            If CommandstoHandle.Contains(oDocument.CommandInProgress.ToUpper) Then
                Try
                    If TypeOf e.DBObject Is BlockReference Then
                        ' Erased is False when the object is being un-erased; a restored valid
                        ' symbol is queued as modified so its balloons are redrawn.
                        If e.Erased = True Then
                            If symbProp.IsValidSymbol(e.DBObject) Then
                                ErasedSymbols.Add(e.DBObject.Handle.Value)
                                If symbProp.IsPortSymbol(e.DBObject) Then
                                    Dim acMyEnvelope As ObjectId = symbProp.GetEnvelopeFromPort(e.DBObject)
                                    If RegenEnvelope.ContainsKey(acMyEnvelope.Handle) = False Then
                                        RegenEnvelope.Add(acMyEnvelope.Handle, acMyEnvelope)
                                    End If
                                End If
                            End If
                        Else
                            If ModifiedSymbols.Contains(e.DBObject.ObjectId) = False Then
                                If symbProp.IsValidSymbol(e.DBObject) Then
                                    ModifiedSymbols.Add(e.DBObject.ObjectId)
                                End If
                            End If
                        End If
                    Else
                        If symbProp.IsEnvelope(e.DBObject) Then
                            If e.Erased Then
                                ' An erased envelope is removed from the property manager's system
                                ' tab by its handle value.
                                HyDrawCAD_PropertyManager.HyDrawPropertyManager.DeleteFromHyDrawSystemTab("Envelope", e.DBObject.Handle.Value)
                            End If
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also handles ObjectReappended, so objects restored to the database during a creation command
    ''' are treated like new ones.
    ''' </summary>
    Private Sub OnObjectAppended(ByVal sender As Object, ByVal e As ObjectEventArgs)
        If oDocument Is Nothing Then
            Exit Sub
        End If
        Try
            Dim strEnvHandle As String = String.Empty
            If oDocument.CommandInProgress.ToUpper <> String.Empty Then
                If EntityCreationCommands.Contains(oDocument.CommandInProgress.ToUpper) Then
                    If TypeOf (e.DBObject) Is BlockReference Then
                        If e.DBObject.IsErased = False And NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                            If NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    ElseIf TypeOf (e.DBObject) Is Polyline Then '' For connector dots and envelops (Polyline layer locking)
                        If e.DBObject.IsErased = False And NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                            If NewSymbols.Contains(e.DBObject.ObjectId) = False Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    ElseIf TypeOf (e.DBObject) Is DBText Then
                        If e.DBObject.IsErased = False And oNewSymbolsAttr.Contains(e.DBObject.ObjectId) = False Then
                            If oNewSymbolsAttr.Contains(e.DBObject.ObjectId) = False Then
                                ' Only text that resolves to an envelope handle is recorded; other
                                ' copied text is ignored and survives the command-end cleanup.
                                strEnvHandle = symbProp.GetEnvHandleOfDisplayText(e.DBObject) '' Envelope display text modified, need to move/copy the related items (Envelope, Symb & Connections)
                                If strEnvHandle <> String.Empty Then
                                    oNewSymbolsAttr.Add(e.DBObject.ObjectId)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Document Based Events - BecameCurrent, ToBeDestroyed, Created"

    ''' <summary>
    ''' Rebinds the shared document and helpers to the newly current drawing, makes sure the ISO
    ''' layers exist and refreshes the ribbon. Database handlers are not attached here; they come
    ''' from New or OnDocumentCreated.
    ''' </summary>
    Private Sub OnDocumentBecameCurrent(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Log("CAD OnDocumentBecameCurrent1")
        If e.Document IsNot Nothing Then
            oDocument = e.Document
            ' PushDbmod and PopDbmod save and restore the DBMOD system variable, so creating
            ' layers here does not mark the drawing as changed.
            oDocument.PushDbmod()

            symbProp = New SymbolProperty(oDocument)
            HyDrawCoFunction = New CCommand(oDocument)

            LoadISOLayers()

            Dim oRibbonMenu As New clsRibbonMenu
            oRibbonMenu.RefreshRibbonMenu()
            oRibbonMenu = Nothing
            oDocument.PopDbmod()
        End If
        Log("CAD OnDocumentBecameCurrent2")
    End Sub
    ''' <summary>
    ''' Empty body; calls to it have no effect.
    ''' </summary>
    Public Sub Log(ByVal str As String)
    End Sub
    ''' <summary>
    ''' Detaches every handler added for this document, so a closed drawing no longer raises events
    ''' into this class.
    ''' </summary>
    Private Sub OnDocumentToBeDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Log("CAD OnDocumentToBeDestroyed1")
        If e.Document Is Nothing Then
            Exit Sub
        End If
        RemoveHandler e.Document.CommandEnded, AddressOf OnCommandEnded
        RemoveHandler e.Document.Database.ObjectModified, AddressOf OnObjectModified
        RemoveHandler e.Document.Database.ObjectAppended, AddressOf OnObjectAppended
        RemoveHandler e.Document.Database.ObjectReappended, AddressOf OnObjectAppended
        RemoveHandler e.Document.Database.ObjectErased, AddressOf OnObjectErased
        RemoveHandler e.Document.CommandWillStart, AddressOf OnCommandWillStart
        ' symbProp stays Nothing until another document becomes current or is created and rebuilds
        ' it.
        symbProp = Nothing
        Log("CAD OnDocumentToBeDestroyed2")
    End Sub

    ''' <summary>
    ''' Sets up a newly created or opened drawing. The property manager and library explorer load
    ''' according to the drawing's settings, then the per-document handlers are attached, the ISO
    ''' layers created and the item ID text rescaled.
    ''' </summary>
    Private Sub OnDocumentCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        If e.Document Is Nothing Then
            Exit Sub
        End If
        oDocument = e.Document
        ' Paired with PopDbmod at the end, so this setup work does not mark the new drawing as
        ' modified.
        oDocument.PushDbmod()

        'Create symbol Property Object with current document 
        'so that it will raise symbol list event handle every time new drawing created. 
        symbProp = New SymbolProperty(oDocument)
        HyDrawCoFunction = New CCommand(oDocument)
        Dim prgSetting As HyDrawCAD900_Utility.Settings = HyDrawCAD900_Utility.CUtility.ReadData(oDocument)
        If prgSetting.PropertyManagerLoadAtStartup Then
            HyDrawCAD_PropertyManager.HyDrawPropertyManager.LoadPropertyManager()
        End If
        If prgSetting.ExplorerLoadAtStartup Then
            JalmeLia.VESTCommands.LoadLibraryExplorer()
        End If
        prgSetting = Nothing

        AddHandler oDocument.Database.ObjectModified, AddressOf OnObjectModified
        AddHandler oDocument.Database.ObjectAppended, AddressOf OnObjectAppended
        AddHandler oDocument.Database.ObjectReappended, AddressOf OnObjectAppended
        AddHandler oDocument.Database.ObjectErased, AddressOf OnObjectErased
        AddHandler oDocument.CommandEnded, AddressOf OnCommandEnded
        AddHandler oDocument.CommandWillStart, AddressOf OnCommandWillStart

        ' Any failure while setting the view cube variable is ignored so the remaining setup still
        ' runs.
        Try
            'set NAVVCUBEDISPLAY to 1
            Core.Application.SetSystemVariable("NAVVCUBEDISPLAY", 1)
        Catch
        End Try

        LoadISOLayers()

        'Update the ItemID display text to current viewport scale
        Call symbProp.UpdateDrawing()
        oDocument.PopDbmod()
    End Sub
#End Region

#Region "Generic Functions"
    ''' <summary>
    ''' Turns a handle string into an ObjectId in the active document's database. CLng parses the
    ''' text as a decimal number, so other text throws and returns a null id, as does a blank
    ''' string.
    ''' </summary>
    Friend Function GetObjectIDFromHandle(ByVal ObjectHandle As String) As ObjectId
        Dim Result As ObjectId
        If ObjectHandle.Trim = String.Empty Then
            Return Result
        End If
        Try
            Dim acCurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim acHandle As New Handle(CLng(ObjectHandle))
            Dim acObjID As ObjectId = acCurDb.GetObjectId(False, acHandle, 0)
            Result = acObjID
            Return Result
        Catch ex As Exception
            Return Result
        End Try
    End Function

    ''' <summary>
    ''' Creates the five ISO_LIN layers in one transaction, with colour index and 0.20 mm line
    ''' weight. The two dashed layers use the DASHED linetype, loaded if missing.
    ''' </summary>
    Private Sub LoadISOLayers()
        oDocument = Core.Application.DocumentManager.MdiActiveDocument
        Dim oDclock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction
        Try
            Dim oLayerTable As LayerTable
            Dim oLinetypeTable As LinetypeTable
            Dim oLayertabRecord As LayerTableRecord
            Dim LayerExists As Boolean = False

            oLayerTable = oTrans.GetObject(oDocument.Database.LayerTableId, OpenMode.ForRead)
            ' ISO_LIN_PRE serves as the marker for the whole set. If it exists, no layer is added,
            ' and the Finally block still disposes the transaction and lock.
            If oLayerTable.Has("ISO_LIN_PRE") Then
                oTrans.Commit()
                Exit Sub
            End If

            oLayerTable.UpgradeOpen()
            Dim oColor As Autodesk.AutoCAD.Colors.Color

            'ISO_LIN_PRE
            oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 30)
            oLayertabRecord = New LayerTableRecord()
            oLayertabRecord.Name = "ISO_LIN_PRE"
            oLayertabRecord.Color = oColor
            oLayertabRecord.LineWeight = LineWeight.LineWeight020
            oLayerTable.Add(oLayertabRecord)
            oTrans.AddNewlyCreatedDBObject(oLayertabRecord, True)

            'ISO_LIN_RES
            oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 140)
            oLayertabRecord = New LayerTableRecord()
            oLayertabRecord.Name = "ISO_LIN_RES"
            oLayertabRecord.Color = oColor
            oLayertabRecord.LineWeight = LineWeight.LineWeight020
            oLayerTable.Add(oLayertabRecord)
            oTrans.AddNewlyCreatedDBObject(oLayertabRecord, True)

            'ISO_LIN_CON
            oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 30)
            oLayertabRecord = New LayerTableRecord()
            oLayertabRecord.Name = "ISO_LIN_CON"
            oLayertabRecord.Color = oColor
            oLayertabRecord.LineWeight = LineWeight.LineWeight020
            oLinetypeTable = oTrans.GetObject(oDocument.Database.LinetypeTableId, OpenMode.ForRead)
            Try
                If oLinetypeTable.Has("DASHED") Then
                    oLayertabRecord.LinetypeObjectId = oLinetypeTable.Item("DASHED")
                Else
                    ' LoadLineType runs a nested transaction. If loading fails, the Item lookup
                    ' throws and is caught, and the layer is still added with its default
                    ' linetype.
                    Call LoadLineType("DASHED")
                    oLayertabRecord.LinetypeObjectId = oLinetypeTable.Item("DASHED")
                End If
            Catch

            End Try
            oLayerTable.Add(oLayertabRecord)
            oTrans.AddNewlyCreatedDBObject(oLayertabRecord, True)

            'ISO_LIN_DRA
            oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 140)
            oLayertabRecord = New LayerTableRecord()
            oLayertabRecord.Name = "ISO_LIN_DRA"
            oLayertabRecord.Color = oColor
            oLayertabRecord.LineWeight = LineWeight.LineWeight020
            Try
                If oLinetypeTable.Has("DASHED") Then
                    oLayertabRecord.LinetypeObjectId = oLinetypeTable.Item("DASHED")
                Else
                    Call LoadLineType("DASHED")
                    oLayertabRecord.LinetypeObjectId = oLinetypeTable.Item("DASHED")
                End If
            Catch

            End Try
            oLayerTable.Add(oLayertabRecord)
            oTrans.AddNewlyCreatedDBObject(oLayertabRecord, True)
            oLinetypeTable.Dispose()

            'ISO_LIN_WOR
            oColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 70)
            oLayertabRecord = New LayerTableRecord()
            oLayertabRecord.Name = "ISO_LIN_WOR"
            oLayertabRecord.Color = oColor
            oLayertabRecord.LineWeight = LineWeight.LineWeight020
            oLayerTable.Add(oLayertabRecord)
            oTrans.AddNewlyCreatedDBObject(oLayertabRecord, True)
            oTrans.Commit()
        Catch ex As Exception
            ' Any failure rolls back every layer made in this call, so a later call tries again
            ' from the start.
            oTrans.Abort()
        Finally
            oTrans.Dispose()
            oDclock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the named linetype in upper case, trying HyDrawiso.lin first and HyDraw.lin if that
    ''' throws. A linetype already in the table is left as it is.
    ''' </summary>
    Private Sub LoadLineType(ByVal LineTypeName As String)
        Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Try
                Dim oLinetypeTable As LinetypeTable
                oLinetypeTable = oTrans.GetObject(oDocument.Database.LinetypeTableId, OpenMode.ForRead)
                If oLinetypeTable.Has(LineTypeName.ToUpper) = False Then
                    Try
                        oDocument.Database.LoadLineTypeFile(LineTypeName.ToUpper(), "HyDrawiso.lin")
                    Catch
                        oDocument.Database.LoadLineTypeFile(LineTypeName.ToUpper(), "HyDraw.lin")
                    End Try
                End If
                oTrans.Commit()
            Catch ex As Exception
                oTrans.Abort()
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Returns the first ASCII string in the entity's ConnIdentity extended data. It returns an
    ''' empty string when there is no such data, no string value, or an error.
    ''' </summary>
    Private Function GetConnectionID(ByVal acEntity As Entity)
        Try
            Dim ConnectionID As String = String.Empty
            Dim oResultBuffer As ResultBuffer = acEntity.GetXDataForApplication(strConnIdentity)
            If oResultBuffer Is Nothing = False Then
                'Loop variables
                Dim oTypedValue As TypedValue
                For Each oTypedValue In oResultBuffer
                    If oTypedValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        Return oTypedValue.Value
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return String.Empty
    End Function

#End Region

    ''' <summary>
    ''' Reacts to changes in the pickfirst selection. The selected ids are stored for other
    ''' commands, and the first selected object decides which context menu to attach.
    ''' </summary>
    Private Sub oDocument_ImpliedSelectionChanged(sender As Object, e As EventArgs) Handles oDocument.ImpliedSelectionChanged
        If oDocument Is Nothing Then
            Exit Sub
        End If
        Using oTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Try
                Dim oSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(oDocument)
                Dim oPrSSelectionResult As PromptSelectionResult = sender.Editor.SelectImplied()
                If oPrSSelectionResult.Status = PromptStatus.OK Then
                    VariablesNFunctions.ImpliedSelectedObjIDs = oPrSSelectionResult.Value.GetObjectIds
                    ' Only the first id of the selection is examined, so a mixed selection is
                    ' judged by whichever object comes first.
                    Dim oEntity As Entity = oTrans.GetObject(oPrSSelectionResult.Value.GetObjectIds(0), OpenMode.ForRead)
                    If TypeOf oEntity Is BlockReference Then
                        If oSymbolProperty.IsValidSymbol(oEntity.ObjectId) Then
                            oContx.AttachBlkContextMenu()
                        End If
                    ElseIf TypeOf oEntity Is Polyline Then
                        ' Envelopes get no context menu; the connector test is reached only for
                        ' polylines that are not envelopes.
                        If oSymbolProperty.IsEnvelope(oEntity) Then
                        ElseIf oSymbolProperty.IsHyDrawConnector(oEntity) Then
                            oContx.AttachConnContextMenu()
                        End If
                    End If
                Else
                    ' A failed or empty implied selection detaches both menus. A selection of
                    ' other entity types leaves the current menus as they are.
                    oContx.DeAttachBlkContextMenu()
                    oContx.DeAttachConnContextMenu()
                End If
                oTrans.Commit()
            Catch ex As Exception
                oTrans.Abort()
            End Try
        End Using
    End Sub
End Class
