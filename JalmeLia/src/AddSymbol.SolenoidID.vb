' Collects the solenoid ID and function labels of a symbol block and records each label's text,
' position and quadrant in three shared dictionaries. The quadrant is found by comparing the
' label's centre with the centre of the block's bounding box. Other routines create standalone
' label texts tagged with XData, straighten mirrored text in block definitions, erase attribute
' definitions, and detect repeated solenoid IDs in a selection. The two public entry points either
' prompt for a selection or collect all entities in build mode. They then count valid symbols or
' subsystems in the shared SelectedEntities array and pass the single valid one on, or show this
' form modelessly.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports HyDrawCAD_InsertSymbol
Imports RenneRo
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

#Region "Solenoid Code "
    ''' <summary>
    ''' It reads the Solenoid ID tag, from Symbol Block Reference
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="blkRef"></param>
    ''' <param name="IsImperial"></param>
    ''' <remarks></remarks>
    Private Sub ReadSolenoidIDForComponent(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal isSubsystem As Boolean, Optional ByVal DispToOrigin As Matrix3d = Nothing, Optional ByVal IsImperial As Boolean = False)
        Dim SolID As String = String.Empty
        Dim AttrColln As AttributeCollection
        Dim SolenoidIDCount As Integer = 0
        Dim SolenoidFunCount As Integer = 0
        Dim vertic As String
        Dim horz As String
        Dim k As String
        AttrColln = blkRef.AttributeCollection
        ' Each attribute is sorted by its tag. A tag containing "SOLENOID" but not "FUNCTION" is
        ' an ID label, and any tag containing "FUNCTION" is a function label; all other attributes
        ' are skipped. SolDictionary and SolAlignmentDictionary are keyed by a generated name,
        ' while SolPositionDictionary is keyed by the label text itself, so a reader goes from a
        ' generated key to its text and then to its position.
        For Each oID As ObjectId In AttrColln
            Dim refAttr As AttributeReference
            horz = "LEFT"
            vertic = "BOTTOM"
            refAttr = CType(acTrans.GetObject(oID, OpenMode.ForRead), AttributeReference)
            If refAttr.Tag.ToUpperInvariant.Contains("SOLENOID") And Not refAttr.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                ' For components (not subsystems), the attribute is moved inside the open
                ' transaction by DispToOrigin, and scaled for imperial drawings, before its
                ' position is recorded. Write access is taken only for this step and released
                ' straight after.
                If Not isSubsystem Then
                    refAttr.UpgradeOpen()
                    refAttr.TransformBy(DispToOrigin)
                    If IsImperial Then
                        ' Multiplying a Point3d by a scalar scales every coordinate about the
                        ' origin, which converts inches to millimetres: (2, 1, 0) becomes (50.8,
                        ' 25.4, 0).
                        refAttr.Position = refAttr.Position * 25.4
                    End If
                    refAttr.DowngradeOpen()
                End If
                SolID = refAttr.TextString
                SolenoidIDCount = SolenoidIDCount + 1
                ' ID keys count from one: the first ID attribute is stored as "Solenoid1ID" and
                ' the second as "Solenoid2ID".
                SolDictionary.Add("Solenoid" & SolenoidIDCount & "ID", refAttr.TextString)
                SolPositionDictionary.Add(refAttr.TextString, refAttr.Position)
                ' vertic and horz are passed ByRef and always overwritten, so the string stored
                ' next is the quadrant of this attribute, such as "RIGHT|TOP".
                GetTextAlignmentPosition(acTrans, blkRef, refAttr, vertic, horz, SolID)
                SolAlignmentDictionary.Add("Solenoid" & SolenoidIDCount & "ID", horz & "|" & vertic)
            ElseIf refAttr.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                ' The key is built before the counter is incremented, so function keys start at
                ' zero. The first function attribute is stored as "Solenoid0Function", while its
                ' placeholder text below reads "<Solenoid1Function>".
                k = "Solenoid" & SolenoidFunCount & "Function"
                If Not isSubsystem Then
                    refAttr.UpgradeOpen()
                    refAttr.TransformBy(DispToOrigin)
                    If IsImperial Then
                        refAttr.Position = refAttr.Position * 25.4
                    End If
                    refAttr.DowngradeOpen()
                End If
                ' An empty function attribute is given a placeholder. The placeholder is stored as
                ' its text, used as its position key, and temporarily measured by
                ' GetTextAlignmentPosition.
                If refAttr.TextString Is Nothing Or refAttr.TextString = String.Empty Then
                    SolID = "<" & "Solenoid" & CStr(SolenoidFunCount + 1) & "Function" & ">"
                Else
                    SolID = refAttr.TextString
                End If
                SolenoidFunCount = SolenoidFunCount + 1
                SolDictionary.Add(k, SolID)
                SolPositionDictionary.Add(SolID, refAttr.Position)
                GetTextAlignmentPosition(acTrans, blkRef, refAttr, vertic, horz, SolID)
                SolAlignmentDictionary.Add(k, horz & "|" & vertic)
            End If
        Next
    End Sub

    ''' <summary>
    ''' It provides the alignment of Solenoid according to bounding box
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="ParentShape"></param>
    ''' <param name="SolShape"></param>
    ''' <param name="Vertical"></param>
    ''' <param name="Horizontal"></param>
    ''' <param name="IDText"></param>
    ''' <remarks></remarks>
    Private Sub GetTextAlignmentPosition(ByVal acTrans As Transaction, ByVal ParentShape As BlockReference, ByVal SolShape As DBText, ByRef Vertical As String, ByRef Horizontal As String, ByVal IDText As String)
        ' The centre of the parent block's bounding box is the reference point the label's own
        ' centre is compared against.
        Dim iX As Double = (ParentShape.GeometricExtents.MaxPoint.X + ParentShape.GeometricExtents.MinPoint.X) / 2
        Dim iY As Double = (ParentShape.GeometricExtents.MaxPoint.Y + ParentShape.GeometricExtents.MinPoint.Y) / 2
        Dim CurSolPosX As Double
        Dim CurSolPosY As Double

        ' Empty text has no label extents to measure, so IDText is written in temporarily, the
        ' centre is taken, and the empty string is restored before write access is dropped. The
        ' text stored in the drawing therefore ends up unchanged.
        If SolShape.TextString Is Nothing Or SolShape.TextString = String.Empty Then
            SolShape.UpgradeOpen()
            SolShape.TextString = IDText
            CurSolPosX = (SolShape.GeometricExtents.MaxPoint.X + SolShape.GeometricExtents.MinPoint.X) / 2
            CurSolPosY = (SolShape.GeometricExtents.MaxPoint.Y + SolShape.GeometricExtents.MinPoint.Y) / 2
            SolShape.TextString = String.Empty
            SolShape.DowngradeOpen()
        Else
            CurSolPosX = (SolShape.GeometricExtents.MaxPoint.X + SolShape.GeometricExtents.MinPoint.X) / 2
            CurSolPosY = (SolShape.GeometricExtents.MaxPoint.Y + SolShape.GeometricExtents.MinPoint.Y) / 2
        End If

        ' Ties count as LEFT and BOTTOM. Example: block extents (0,0)-(10,20) give a centre of
        ' (5,10), and a label centred at (7,4) yields RIGHT and BOTTOM.
        If CurSolPosX <= iX Then
            Horizontal = "LEFT"
        Else
            Horizontal = "RIGHT"
        End If
        If CurSolPosY <= iY Then
            Vertical = "BOTTOM"
        Else
            Vertical = "TOP"
        End If
    End Sub
    Private Function AddOrUpdateSolenoidID(ByVal acTempDoc As Document, ByVal oTag As String, ByVal Propvalue As String, ByVal show As Boolean,
                                           ByVal alignment As String, ByVal oExistingPosition As Point3d)
        ' Returns the new DBText on success, or Nothing if any step throws, because both Catch
        ' blocks swallow the exception.
        Dim SolEntity As Entity = Nothing
        Dim textheight As Double = 2.5

        Try
            Dim bChanged As Boolean = False
            ' Writing to a document from a modeless form, as this one is shown, requires a
            ' document lock. The lock is released by Using even when the inner code fails.
            Using acEditLock As DocumentLock = acTempDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Dim acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim bModified As Boolean = False
                    Dim Sol_text As DBText = Nothing
                    Dim blocktb As BlockTable = TryCast(acTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim blockTableRecord As BlockTableRecord = TryCast(acTrans.GetObject(blocktb(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim iterator As BlockTableRecordEnumerator = blockTableRecord.GetEnumerator()
                    Dim RBX As ResultBuffer
                    ' Builds the label as a new model-space text with height 2.5, no rotation and
                    ' colour index 2, placed at the given position.
                    Sol_text = New DBText()
                    Sol_text.SetDatabaseDefaults()
                    Sol_text.Height = textheight
                    Sol_text.Rotation = 0
                    Sol_text.TextString = Propvalue
                    Sol_text.ColorIndex = 2
                    Sol_text.Position = oExistingPosition
                    ' The XData holds the 1001 registered application name (oTag), two 1000
                    ' strings, and a 1071 integer that is 1 when show is True and 0 otherwise.
                    RBX = New ResultBuffer()
                    RBX.Add(New TypedValue(1001, oTag))
                    RBX.Add(New TypedValue(1000, "a"))
                    RBX.Add(New TypedValue(1000, "b"))
                    RBX.Add(New TypedValue(1071, If(show, 1, 0)))
                    ' XData can only be attached under a registered application name, so oTag is
                    ' added to the RegAppTable when missing, before the XData is assigned.
                    Dim TDT2 As RegAppTable = DirectCast(acTempDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite), RegAppTable)
                    Dim flag3 As Boolean = Not TDT2.Has(oTag)
                    If flag3 Then
                        Dim rtr As New RegAppTableRecord()
                        rtr.Name = oTag
                        TDT2.Add(rtr)
                        acTrans.AddNewlyCreatedDBObject(rtr, True)
                    End If
                    TDT2.DowngradeOpen()
                    TDT2.Dispose()
                    Sol_text.XData = RBX
                    blockTableRecord.AppendEntity(Sol_text)
                    acTrans.AddNewlyCreatedDBObject(Sol_text, True)
                    blockTableRecord.DowngradeOpen()
                    blockTableRecord.Dispose()
                    ' The commit comes after both the text and any new regapp record join the
                    ' transaction; if any step throws, the Catch aborts and both are discarded.
                    acTrans.Commit()
                    SolEntity = Sol_text
                Catch ex As System.Exception
                    acTrans.Abort()
                Finally
                    ' Refreshes the screen and disposes the transaction whether the commit
                    ' succeeded or not.
                    acTempDoc.Editor.UpdateScreen()
                    acTrans.Dispose()
                End Try
            End Using
        Catch ex As System.Exception
        End Try
        Return SolEntity
    End Function

    ''' <summary>
    ''' Scans one block definition. Mirrored PORT references (negative X scale) have each attribute
    ''' set to rotation zero, flagged IsMirroredInX when it had a rotation; afterwards the
    ''' definition's texts may be straightened. Exceptions are swallowed and nothing is returned.
    ''' </summary>
    Private Function ChangeMirroredText(ByVal btr As BlockTableRecord, ByVal acTrans As Transaction, Rotation As Double)
        Dim iterator As BlockTableRecordEnumerator
        Dim ent As Entity
        Dim entId As ObjectId
        Dim IsMirrorInX As Boolean
        Dim oIdCollection As ObjectIdCollection
        Dim DBText As DBText
        Dim ScaleX As Double

        Try
            iterator = btr.GetEnumerator()
            IsMirrorInX = False
            oIdCollection = New ObjectIdCollection

            While iterator.MoveNext()
                ent = TryCast(acTrans.GetObject(iterator.Current, OpenMode.ForRead), Entity)

                If TypeOf ent Is BlockReference Then
                    Dim blkRef As BlockReference = ent
                    If blkRef.Name.ToUpperInvariant = "PORT" Then
                        ScaleX = blkRef.ScaleFactors.X

                        ' Rotation is ByVal, so replacing a zero value with the port's rotation
                        ' affects only this call. Once it is non-zero, it keeps the first such
                        ' port's rotation.
                        If Rotation = 0 Then Rotation = blkRef.Rotation
                        If ScaleX < 0 Then
                            IsMirrorInX = True
                            If blkRef.AttributeCollection.Count > 0 Then
                                For Each attributeId As ObjectId In blkRef.AttributeCollection
                                    Dim attributeReference As AttributeReference
                                    attributeReference = TryCast(acTrans.GetObject(attributeId, OpenMode.ForWrite), AttributeReference)
                                    If Not attributeReference.Rotation = 0 Then
                                        attributeReference.IsMirroredInX = True
                                    End If
                                    attributeReference.Rotation = 0
                                    attributeReference.DowngradeOpen()
                                Next
                            End If
                        End If

                    End If
                ElseIf TypeOf ent Is DBText Then
                    ' Texts are only collected during the scan, because the decision below depends
                    ' on whether any PORT in the whole definition was mirrored.
                    oIdCollection.Add(ent.ObjectId)
                End If

            End While
            For Each entId In oIdCollection
                DBText = TryCast(acTrans.GetObject(entId, OpenMode.ForRead), DBText)
                ' Texts are reset when no non-zero rotation was found or any mirrored port was
                ' seen. With Rotation = 90 and no negatively scaled port, the texts are left as
                ' they are.
                If Rotation = 0 Or IsMirrorInX Then
                    DBText.UpgradeOpen()
                    DBText.IsMirroredInX = False
                    DBText.IsMirroredInY = False
                    DBText.Rotation = 0
                    DBText.DowngradeOpen()
                End If
            Next
        Catch ex As System.Exception
        End Try

    End Function
    ''' <summary>
    ''' Opens the block definition behind BlkRef, which every reference to that block shares, and
    ''' erases each attribute definition in it. Other entities are opened for write but left
    ''' unchanged.
    ''' </summary>
    Private Sub DeleteDisplayText(ByVal acTrans As Transaction, ByRef BlkRef As BlockReference)
        Dim bTableRecord As BlockTableRecord
        bTableRecord = TryCast(acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
        Dim iterator As BlockTableRecordEnumerator = bTableRecord.GetEnumerator
        While iterator.MoveNext
            Dim oEntity As DBObject = TryCast(acTrans.GetObject(iterator.Current, OpenMode.ForWrite), DBObject)
            If TypeOf (oEntity) Is AttributeDefinition Then
                oEntity.Erase()
            End If
        End While
        bTableRecord.DowngradeOpen()
        bTableRecord.Dispose()
    End Sub

    ''' <summary>
    ''' Uses a local dictionary that shadows the class-level SolDictionary, which stays untouched.
    ''' Dictionary.Add throws on a repeated key, and any exception inside either check is counted as
    ''' a duplicate.
    ''' </summary>
    Private Function CheckDuplicateSolenoidID(ByVal ValidSymbolCount As Integer, ByVal SelectedEntities() As ObjectId) As Boolean
        Dim IsDuplicate As Boolean
        Dim acTrans As Transaction
        acTrans = oActiveDocument.Database.TransactionManager.StartTransaction()
        Dim SolDictionary As New Dictionary(Of String, String)
        IsDuplicate = False
        Try
            Dim ent As Entity
            For ndx = 0 To SelectedEntities.Length - 1
                ent = TryCast(acTrans.GetObject(SelectedEntities(ndx), OpenMode.ForRead), Entity)
                ' First pass: each text whose XData holds any value containing "SOLENOID" adds its
                ' string. Labels made by AddOrUpdateSolenoidID qualify when oTag contains that
                ' word, so two such texts with the same string mark a duplicate.
                If TypeOf ent Is DBText Then
                    Dim IdText As DBText = ent
                    Try
                        Dim solRBX As ResultBuffer
                        solRBX = IdText.XData
                        If Not solRBX Is Nothing Then
                            For Each tv As TypedValue In solRBX
                                If tv.Value.ToString.ToUpperInvariant.Contains("SOLENOID") Then
                                    SolDictionary.Add(IdText.TextString, IdText.TextString)
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As System.Exception
                        IsDuplicate = True
                        Exit For
                    End Try
                End If
            Next
            ' The second pass runs only when exactly one valid symbol was counted. The first block
            ' reference adds its ID attribute strings, so a clash with a text from pass one, or
            ' between two of its own attributes, is a duplicate. The Exit For below stops after
            ' that first block.
            If ValidSymbolCount = 1 And Not IsDuplicate Then
                For ndx = 0 To SelectedEntities.Length - 1
                    Dim DwgEnt As Entity
                    DwgEnt = CType(acTrans.GetObject(SelectedEntities(ndx), OpenMode.ForRead), Entity)
                    If TypeOf DwgEnt Is BlockReference Then
                        Dim blkRef As BlockReference
                        Dim attCol As AttributeCollection
                        blkRef = DwgEnt
                        attCol = blkRef.AttributeCollection
                        For Each attid As ObjectId In attCol
                            Dim attRef As AttributeReference
                            attRef = acTrans.GetObject(attid, OpenMode.ForRead)
                            Try
                                If attRef.Tag.ToUpperInvariant.Contains("SOLENOID") And Not attRef.Tag.ToUpperInvariant.Contains("FUNCTION") Then
                                    SolDictionary.Add(attRef.TextString, attRef.Tag)
                                End If
                            Catch ex As System.Exception
                                IsDuplicate = True
                                Exit For
                            End Try
                        Next
                        Exit For
                    End If
                Next
            End If
            ' The transaction only reads, so committing just closes it cleanly.
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return IsDuplicate
    End Function

#End Region
#Region "Solenoid End"

    ''' <summary>
    ''' Entry point for adding one symbol. It fills SelectedEntities interactively or for build
    ''' mode, requires no more than one valid symbol, then hands over to the four-argument
    ''' AddValidSymbol or shows this form.
    ''' </summary>
    Public Sub AddValidSymbol(ByVal IsBuildMode As Boolean)
        oActiveDocument = AcadApp.DocumentManager.MdiActiveDocument
        Dim oSymbolId As ObjectId
        Dim hasValidSymbol As Boolean = False
        Dim appType As String
        Dim ProjectID As String = ""

        If Not IsBuildMode Then
            ' Marks the document through its UserData entry "PrevDoc", adding the key only once.
            If Not oActiveDocument.UserData.ContainsKey("PrevDoc") Then oActiveDocument.UserData.Add("PrevDoc", True)
            Utils.SetFocusToDwgView()
            Dim opSelOptions As New PromptSelectionOptions()
            opSelOptions.MessageForAdding = resManager.GetString("SelectSymbolToAdd")
            opSelOptions.AllowDuplicates = False
            opSelOptions.SingleOnly = False
            Dim psr As PromptSelectionResult
            psr = oActiveDocument.Editor.GetSelection(opSelOptions)
            If psr.Status = PromptStatus.OK Then
                SelectedEntities = psr.Value.GetObjectIds()
                ' The implied selection keeps the chosen objects selected in the drawing after the
                ' prompt, and the regen redraws them.
                oActiveDocument.Editor.SetImpliedSelection(SelectedEntities)
                oActiveDocument.Editor.UpdateScreen()
                oActiveDocument.Editor.Regen()
            Else
                Return
            End If
        Else
            If Not SelectAllEntitesForBuild(ProjectID) Then Return
        End If

        Dim oValidSymbolId As ObjectId = Nothing
        If Not SelectedEntities Is Nothing Then
            ' ValidSymbolCount is a class field that is incremented here and not reset in this
            ' method. The test below therefore sees its earlier value plus this selection's valid
            ' symbols.
            For Each eachId As ObjectId In SelectedEntities
                If oSymbolProperty.IsValidSymbol(eachId) Then
                    oValidSymbolId = eachId
                    hasValidSymbol = True
                    ValidSymbolCount = ValidSymbolCount + 1
                End If
            Next
        End If
        ' More than one valid symbol shows a warning and stops without opening the form.
        If (ValidSymbolCount > 1) Then
            MsgBox(resManager.GetString("OnlyASingleValidSymbolCanBeAddedToTheLibraryAtATime"), MsgBoxStyle.Exclamation, MsgHeading)
            Return
        End If
        If IsBuildMode Then
            ' Build mode passes ProjectID in the argument position where the interactive path
            ' passes the application type.
            AddValidSymbol(True, False, ProjectID, oSymbolId)
        Else
            If (hasValidSymbol) Then
                appType = oSymbolProperty.GetApplicationType(oActiveDocument, oValidSymbolId)
                ComponentType = oSymbolProperty.GetComponentType(oValidSymbolId)
                AddValidSymbol(False, True, appType, oValidSymbolId)
            Else
                ' A selection with no valid symbol opens this form modelessly instead.
                AcadApp.ShowModelessDialog(Me)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors AddValidSymbol for subsystems, but with different handling when several valid
    ''' subsystems are found.
    ''' </summary>
    Public Sub AddValidSubsystem(ByVal IsBuildMode As Boolean)
        Dim hasValidSubModel As Boolean = False
        Dim projectID As String = ""
        oActiveDocument = AcadApp.DocumentManager.MdiActiveDocument

        If Not IsBuildMode Then
            If Not oActiveDocument.UserData.ContainsKey("PrevDoc") Then oActiveDocument.UserData.Add("PrevDoc", True)
            Utils.SetFocusToDwgView()
            Dim opSelOptions As New PromptSelectionOptions()
            opSelOptions.MessageForAdding = resManager.GetString("SelectSymbolToAdd")
            opSelOptions.AllowDuplicates = False
            opSelOptions.SingleOnly = False
            Dim psr As PromptSelectionResult
            psr = oActiveDocument.Editor.GetSelection(opSelOptions)
            If psr.Status = PromptStatus.OK Then
                SelectedEntities = psr.Value.GetObjectIds()
                oActiveDocument.Editor.SetImpliedSelection(SelectedEntities)
                oActiveDocument.Editor.UpdateScreen()
                oActiveDocument.Editor.Regen()
            Else
                Return
            End If
        Else
            If Not SelectAllEntitesForBuild(projectID) Then Return
        End If

        Dim oValidSubModel As ObjectId = Nothing
        If Not SelectedEntities Is Nothing Then
            For Each eachId As ObjectId In SelectedEntities
                If oSymbolProperty.IsValidSubSystem(eachId) Then
                    oValidSubModel = eachId
                    hasValidSubModel = True
                    ValidSymbolCount = ValidSymbolCount + 1
                End If
            Next
        End If
        ' More than one valid subsystem is treated as none, with no message. The interactive path
        ' then shows the form instead of adding anything.
        If ValidSymbolCount > 1 Then
            hasValidSubModel = False
        End If
        If Not IsBuildMode Then
            If hasValidSubModel Then
                Dim appType As String
                appType = oSymbolProperty.GetApplicationType(oActiveDocument, oValidSubModel)
                ComponentType = oSymbolProperty.GetComponentType(oValidSubModel)
                AddSubSystem(False, True, appType, oValidSubModel)
            Else
                AcadApp.ShowModelessDialog(Me)
            End If
        Else
            ' Build mode calls AddSubSystem whatever the count, with projectID and no object id.
            AddSubSystem(True, False, projectID, Nothing)
        End If
    End Sub

#End Region
End Class
