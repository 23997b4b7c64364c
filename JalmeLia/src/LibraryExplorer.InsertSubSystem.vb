' Inserts a library subsystem into the active AutoCAD drawing and drives the subsystem search and
' linked-symbol panels of the LibraryExplorer control. InsertSubSys reads the selected symbol
' file, SelectedSubSystemModelCode, TextSubSystemReplace and the insertion-point fields. It looks
' up the symbol's details in the subsystem database and passes them to CInsertSymbol inside one
' transaction, which it commits after selecting the new entity. Post-insert work (child assembly
' IDs, rotated balloons, regeneration) runs in separate steps and only for a plain insert. The
' remaining handlers collapse and expand split panels and toggle edit controls, and several of
' them read BtnEditMode.Visible and IsOpenINBE to decide this.
Imports System.Collections.Generic
Imports System.Text

Imports System.Linq
Imports System.Windows.Forms

Imports System.Data.SqlClient

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Data
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_ObjectsManager
Imports HyDrawControls
Imports System.IO.Compression
Imports HyDrawCAD_SymbolEditor
Imports HyDrawCAD_DataInterface

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Internal
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction
Imports VestLocalization.ResManager
Imports JalmeLia.VESTCheckComboBox


Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl



    <CommandMethod("InsertSubSys")>
    Public Sub InsertSubSys()

        Dim IID As ObjectId = Nothing
        Dim bAngle As Boolean = False
        Dim bReplceSubsystm As Boolean = False

        Dim SplitName() As String

        Try
            ' With nothing selected in the library there is no file to resolve, so the command
            ' does nothing.
            If (SelectedSymbolName = String.Empty) Then
                Exit Sub
            End If

            Dim LicenseCheck = New HyDrawCAD2021_LicenseCheck.CLicenseCheck

            If LicenseCheck.CheckLicenseOnCommandRun("") = False Then
                LicenseCheck = Nothing
                Exit Sub
            End If

            LicenseCheck = Nothing

            oUtility = New CUtility

            IID = New ObjectId

            Dim SymbolFileName As String = oUtility.GetFileName(SelectedSymbolName)
            Dim DrawingName As String = String.Empty

            Dim SymbolName As String = String.Empty

            Dim ComponantType As String = String.Empty
            Dim DataLibrary As String = String.Empty
            Dim SymbolType As String = String.Empty
            Dim SubSystemsLibraryFolderPath As String = String.Empty

            ' The returned database name is joined under "\MenuData\" and then under
            ' SubSystemDataPath, so whatever this call leaves in SubSystemsLibraryFolderPath is
            ' overwritten by the next two statements.
            Dim AccessDBName As String = GetDatabaseNamebyLibraryNameSubSystem("Subsystems", DataLibrary, SubSystemsLibraryFolderPath)
            SubSystemsLibraryFolderPath = String.Concat("\MenuData\", AccessDBName)

            Dim SymbolFile As String = oUtility.GetFileName(SelectedSymbolName)
            ' Only the part before the first dot is used as the drawing key, e.g. "Pump.A.dwg"
            ' splits to "Pump", "A", "dwg" and the lookup uses "Pump".
            SplitName = SymbolFile.Split(".")
            SubSystemsLibraryFolderPath = String.Concat(oUtility.SubSystemDataPath, SubSystemsLibraryFolderPath)

            Dim SymbolPath As String
            SymbolPath = String.Concat(oUtility.SubSystemDataPath, "\Symbols")

            Dim oNodeData As New CNodeData
            ' Fills SymbolName, SymbolType, ComponantType and DrawingName from the subsystem
            ' database; if the drawing is not found, the command stops before any transaction is
            ' started.
            If (oNodeData.GetSymbolDetailsByDrawingName(SubSystemsLibraryFolderPath, SplitName(0), SymbolName, SymbolType, ComponantType, DrawingName) = False) Then
                Exit Sub
            End If

            oNodeData = Nothing

            Dim oCInsertSymbol As New CInsertSymbol
            Dim MainTransactionManager As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction

            Try
                Dim DrawingFolderPath As String = String.Concat(SymbolPath, "\", SymbolName, "\", SymbolName, "dwg")

                oCInsertSymbol.DrawingFolderPath = DrawingFolderPath

                oCInsertSymbol.DrawingName = SymbolFile


                ' A non-empty replace ID both tags the insert with that item and switches to the
                ' exploded insert path below.
                If (TextSubSystemReplace <> String.Empty) Then
                    oCInsertSymbol.ItemID = TextSubSystemReplace
                    bReplceSubsystm = True
                End If

                oCInsertSymbol.DataLibrary = DataLibrary
                oCInsertSymbol.ComponentType = ComponantType
                oCInsertSymbol.SymbolType = SymbolType
                oCInsertSymbol.IsSubSystem = True
                oCInsertSymbol.AskInsertionPoint = AskForSymbolInsertionPoint

                If (SelectedSubSystemModelCode IsNot Nothing) Then
                    If (SelectedSubSystemModelCode.Trim() <> "") Then
                        Dim oComponentData As New ComponentData
                        Dim SymbolDateTable As System.Data.DataTable = oComponentData.GetSymbolNamesFromModelCode(SelectedSubSystemModelCode.Trim())
                        ' Each non-matching row clears ModelCode and a match sets it and stops, so
                        ' the last row decides when nothing matches. For code "HP01" returning
                        ' rows "HP02" and "HP01" with SymbolFile "HP01.dwg", ModelCode ends as the
                        ' selected code. An empty table leaves ModelCode untouched.
                        For Each SymbolRow As DataRow In SymbolDateTable.Rows
                            If SymbolRow(0) & ".dwg" = SymbolFile Then
                                oCInsertSymbol.ModelCode = SelectedSubSystemModelCode
                                Exit For
                            Else
                                oCInsertSymbol.ModelCode = String.Empty
                            End If
                        Next
                        oComponentData.Dispose()
                        oComponentData = Nothing
                    End If
                End If


                oCInsertSymbol.InsertPointX = SymbolInsertionPoint.X
                oCInsertSymbol.InsertPointY = SymbolInsertionPoint.Y
                oCInsertSymbol.InsertPointZ = SymbolInsertionPoint.Z

                Dim LibraryMode As String
                LibraryMode = GetLibraryModeInEdit()

                ' In COMPONENT or PORT edit mode the subsystem is always inserted exploded, even
                ' without a replace ID, and this also skips the post-insert block at the end of
                ' the method.
                If (LibraryMode.ToUpper().Equals("COMPONENT") Or LibraryMode.ToUpper().Equals("PORT")) Then
                    bReplceSubsystm = True

                End If

                ' Return values of both insert calls are ignored; later steps run on whatever IID
                ' holds.
                If (bReplceSubsystm = True) Then
                    If (oCInsertSymbol.InsertExplodedSymbol(IID, DrawingName, False) = False) Then
                    End If

                Else
                    If (oCInsertSymbol.InsertSymbol(IID, DrawingName, False) = False) Then
                    End If
                End If

                ' A non-zero rotation is remembered so the balloons can be realigned after the
                ' transaction is committed.
                If (oCInsertSymbol.angleR <> 0) Then
                    bAngle = True
                End If

                SetSymbolColorPerSetting(IID)

                oCInsertSymbol = Nothing
                ' Selection runs inside the still-open main transaction, before Commit.
                SelectSymbol(IID, MainTransactionManager)
                MainTransactionManager.Commit()
                oActiveDocument.Editor.UpdateScreen()

            Finally
                ' Disposing an AutoCAD transaction that was never committed aborts it, so an
                ' exception before Commit rolls back the insert.
                If MainTransactionManager IsNot Nothing Then
                    DirectCast(MainTransactionManager, IDisposable).Dispose()
                End If
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        End Try

        ' Runs only after a successful insert. A caught AutoCAD exception or an early Exit Sub
        ' leaves before this point. Other exception types propagate.
        oSymbolProperty = New SymbolProperty(oActiveDocument)
        ' Runs for plain inserts only; bReplceSubsystm is also true in COMPONENT/PORT mode, so
        ' those inserts are never regenerated or rotated here.
        If (bReplceSubsystm = False) Then
            oSymbolProperty.UpadateSubSystemChildAssemblyID(IID)
            If (bAngle = True) Then
                ' Uses its own transaction, since the main one is already committed and disposed.
                DrawRotatedBalloon(IID)
            End If

            Dim oCCommand As New CCommand(oActiveDocument)

            'create polygon around entity IID 
            Dim ids As ObjectIdCollection = oCCommand.SelectPolygonCrossing(IID)


            ' The symbol itself is added to the entities its boundary crosses so all of them are
            ' regenerated together.
            ids.Add(IID)

            'update entities in drawing
            RegenEntity(ids)


            oCCommand = Nothing
        End If

    End Sub

#Region "Draw baloon for symbols, which need to create balloon on plain symbols instead of blocks"

    ''' <summary>
    ''' Opens the inserted block reference, lets CCommand rotate its balloons, then realigns every
    ''' nested block reference found in the block definition. An AutoCAD exception aborts the
    ''' transaction. A non-BlockReference ID fails the cast, which this handler does not catch.
    ''' </summary>
    Private Sub DrawRotatedBalloon(SymbolObjId As ObjectId)
        Dim oTransaction As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()

        Using oTransaction
            Try
                Dim bTblrecord As BlockTableRecord
                Dim objIDcol As ObjectIdCollection
                Dim objId As ObjectId


                Dim oCCommand As New CCommand

                Dim oBlockReference As BlockReference = oTransaction.GetObject(SymbolObjId, OpenMode.ForRead)

                oCCommand.RotateBalloonsForSubSystem(oActiveDocument, oBlockReference)

                bTblrecord = DirectCast(oTransaction.GetObject(oBlockReference.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                objIDcol = New ObjectIdCollection

                For Each objId In bTblrecord
                    ' DXF name INSERT identifies block references; reading it from ObjectClass
                    ' filters the definition's entities without opening each one.
                    If objId.ObjectClass.DxfName.ToUpperInvariant().Equals("INSERT") Then
                        objIDcol.Add(objId)
                    End If
                Next

                oCCommand.AlignChildBalloonsAfterRotation(objIDcol, oTransaction)

                ' The Exit Sub inside Using still disposes the committed transaction on the way
                ' out.
                oTransaction.Commit()
                Exit Sub
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTransaction.Abort()
            End Try
        End Using
    End Sub
#End Region


    ''' <summary>
    ''' Opens the reference for write and commits without changing it; an AutoCAD exception such as
    ''' an invalid ID is swallowed.
    ''' </summary>
    Public Sub TempBalloon(ByVal SymbID As ObjectId)
        Try
            Using oTransaction As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
                Dim oBlockReference As BlockReference = oTransaction.GetObject(SymbID, OpenMode.ForWrite)
                oTransaction.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Public Sub ExpandedSubSysSearch()
    End Sub


    Public Sub ExpandedLabelSearchSubSys()

        ' Shows only the criteria panel; Panel2 (results) is collapsed until a search fills it.
        SplitContainerSubSystemMain.Panel1Collapsed = False
        SplitContainerSubSystemMain.Panel2Collapsed = True
        PanelAdvSearchSubsystem.Visible = True

        ' A visible edit-mode button or a session opened in BE hides the edit toolbar. Otherwise
        ' the toolbar is shown with every folder and symbol action disabled, because no tree node
        ' is active during a search.
        If BtnEditMode.Visible = True Or IsOpenINBE() = True Then
            PanelEditControlSubsystem.Visible = False
        Else
            PanelEditControlSubsystem.Visible = True
            Btn_AddNewFolder_SubSystem.Enabled = False
            Btn_RenameFolder_SubSystem.Enabled = False
            Btn_DeleteFolder_SubSystem.Enabled = False
            tsbFolderSeperatorSubSystem.Enabled = False
            tsbMoveDownFolderSubsystem.Enabled = False
            tsbMoveUpFolderSubsystem.Enabled = False
            Btn_AddSubSymbol_SubSystem.Enabled = False
            Btn_EditSymbol_SubSymbol.Enabled = False
            Btn_DeleteSymbol_SubSystem.Enabled = False
        End If

        ' Fixing Panel2 keeps its height when the control resizes. The splitter leaves a strip of
        ' the scaled height at the bottom, e.g. 555 for a 600-pixel container and a scaled value
        ' of 45.
        SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel2
        SplitContainerSubSystemMain.SplitterDistance = SplitContainerSubSystemMain.Height - ChangeDimValueAccordingToDPI(30, Me)
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")

    End Sub

    Public Sub ExpandedLabelSearchSubSysResult()
        ' ImageIndex doubles as the toggle state: 1 means results are collapsed, so this branch
        ' expands both panels and sets the splitter to 233 scaled pixels.
        If LblSubSysSearchResultColapse.ImageIndex = 1 Then
            LblSubSysSearchResultColapse.ImageIndex = 0
            SplitContainerSubsysSearch.Panel1Collapsed = False
            SplitContainerSubsysSearch.Panel2Collapsed = False
            SplitContainerSubsysSearch.SplitterDistance = ChangeDimValueAccordingToDPI(233, Me)
        Else

            LblSubSysSearchResultColapse.ImageIndex = 1
            SplitContainerSubsysSearch.Panel1Collapsed = True
            SplitContainerSubsysSearch.Panel2Collapsed = False
        End If

        ' BE sessions never show search edit controls, and edit controls appear only when the
        ' edit-mode button is hidden.
        If IsOpenINBE() = True Then
            PanelEditSubsysSearch.Visible = False
        ElseIf BtnEditMode.Visible = False Then
            PanelEditSubsysSearch.Visible = True
            ShowHideEditButtonsSubsystem()
        Else
            PanelEditSubsysSearch.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Search stays disabled until at least one criterion differs from its default: a non-blank
    ''' model code, a manufacturer other than the localized "All", or a category other than the
    ''' localized "AllSubSystemType".
    ''' </summary>
    Private Sub ButtonSearchSubSysEnable()
        BtnSearchSubSystem.Enabled = False

        If Not TxtSubSystemModelCode.Text.Trim = "" Then
            BtnSearchSubSystem.Enabled = True
        End If
        If Not CombStackManufacturer.Text = resManager.GetString("All") Then
            BtnSearchSubSystem.Enabled = True
        End If
        If Not (CombStackCategory.Text = resManager.GetString("AllSubSystemType")) Then
            BtnSearchSubSystem.Enabled = True
        End If
    End Sub

    Private Sub SearchSubSysCriteriaDisable()
        ResetSubsystemControls()
    End Sub

    Private Sub ShowHidePanelSubSystem()
        ' Docking to Fill makes the no-data label cover the whole panel.
        LblSubsysNodata.Visible = True
        LblSubsysNodata.Dock = DockStyle.Fill
    End Sub

    Private Sub PictBoxSearchSymbol_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PictBoxSearchSymbol_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PictureBoxReset_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PictureBoxReset_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PictureBoxClrSymbolSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxClrSymbolSearch.Click
        ' Disables itself so it can only be clicked again after new results; SetButtonState then
        ' recalculates the other buttons with no list item or base model selected.
        PictureBoxClrSymbolSearch.Enabled = False
        LsSearchedSymbol.ClearDisplayedItems()
        DGVBaseModels.ClearSelection()
        SetButtonState()

    End Sub

    Public Sub LinkedSymbolMenuItem_Click()
        ' Swaps the search view for the linked-symbol grid by collapsing the search panel and
        ' expanding the grid panel.
        SplitContainerSearch.Panel1Collapsed = True
        PanelEditControlsInSearch.Visible = False

        SplitContainerLinkedSymbol.Panel2Collapsed = False

    End Sub


    Private Sub LsSearchedSymbol_SymbolLinkedClick(ByVal DwgName As String, ByVal TemDt As System.Data.DataTable, ByVal FromList As Boolean) Handles LsSearchedSymbol.SymbolLinkedClick

        Try

            ' A click coming from the list is ignored while the linked-symbol grid is hidden;
            ' other sources open the grid.
            If SplitContainerLinkedSymbol.Panel2Collapsed Then
                If FromList Then
                    Exit Sub
                End If
            End If

            LinkedSymbolTableClick = True

            LinkedSymbolMenuItem_Click()

            ' Stored so a later double-click on the grid can insert this drawing.
            SelectedSymbolName = DwgName

            Dim oSettings As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oActiveDocument)
            ' The drawing unit decides the property display names used for the column headers
            ' below.
            Dim DrawingUnit As HyDrawSystem.Utilities.EnumUnitType = oSettings.DrawingUnit
            oSettings = Nothing

            DGVLinkedSymbol.DataSource = Nothing
            DGVLinkedSymbol.Columns.Clear()


            Dim bsLink As New System.Windows.Forms.BindingSource(TemDt, Nothing)
            DGVLinkedSymbol.DataSource = bsLink

            Dim oComponentData As New ComponentData

            If DGVLinkedSymbol.Columns.Contains("ModelCodeId") Then
                DGVLinkedSymbol.Columns("ModelCodeId").Visible = False
            End If

            For Each dc As DataGridViewColumn In DGVLinkedSymbol.Columns
                ' Each header is wrapped in an auto-filter header cell before its text is set.
                dc.HeaderCell = New VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)

                dc.HeaderText = oComponentData.GetPropertyDisplayname(dc.Name, DrawingUnit)

                ' Gives each header about 6 pixels per character, e.g. "Manufacturer" (12
                ' characters) gets at least 72; MinimumWidth 80 is applied afterwards.
                If dc.Width < dc.HeaderText.Length * 6 Then
                    dc.Width = dc.HeaderText.Length * 6
                End If

                If (dc.Frozen = False) Then
                    dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End If

                dc.MinimumWidth = 80
            Next

            oComponentData.Dispose()
            oComponentData = Nothing
            DrawingUnit = Nothing

            IsLinkedSymbolPopulate = True
            'AutoSelect the first component.
            DGVLinkedSymbol.Rows(0).Selected = True
            DGVLinkedSymbol.Columns("ModelCode").DisplayIndex = 0
            DGVLinkedSymbol.AutoResizeColumns()
            DGVLinkedSymbol.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            DGVLinkedSymbol.AllowUserToResizeColumns = True
            ' Columns(0) is the first bound column by collection index, not by the display order
            ' set above.
            DGVLinkedSymbol.Columns(0).Frozen = True

            BtnBack.Visible = True
            ' The tag tells the Back button which view to return to.
            BtnBack.Tag = "Symbol"

            BtnShowLinkedModel.Visible = True

            If BtnEditMode.Visible = True Or IsOpenINBE() = True Then
                PanelEditControlsInSearch.Visible = False
            Else
                PanelEditControlsInSearch.Visible = True
            End If

            LblAvLinkedSymbolColapse.ImageIndex = 0
            PanelAvlSymbols.Visible = False
            BtnSearchModelCode.Visible = False
            BtnViewDatatSheet.Visible = False
            BtnViewModelProp.Visible = False
            ' Moves the replace-symbol panel from Panel1 into Panel2, with the linked grid.
            SplitContainerLinkedSymbol.Panel1.Controls.Remove(PanelReplaceSymbolBottm)
            SplitContainerLinkedSymbol.Panel2.Controls.Add(PanelReplaceSymbolBottm)


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    Private Sub LblAvLinkedSymbolColapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblAvLinkedSymbolColapse.Click
        ' ImageIndex 0 means the available-symbols panel is expanded; each click flips both the
        ' icon and Panel1Collapsed.
        If LblAvLinkedSymbolColapse.ImageIndex = 0 Then
            LblAvLinkedSymbolColapse.ImageIndex = 1
            SplitContainerLinkedSymbol.Panel1Collapsed = True
        Else
            LblAvLinkedSymbolColapse.ImageIndex = 0
            SplitContainerLinkedSymbol.Panel1Collapsed = False
        End If
    End Sub


    Private Sub DGVLinkedSymbol_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DGVLinkedSymbol.MouseDoubleClick
        ' Reuses the list's double-click insert for the drawing stored by the linked-symbol click,
        ' with the flag marking the grid as the source.
        LinkedSymbolTableClick = True
        LsSearchedSymbol_SymbolDoubleClick(SelectedSymbolName)

    End Sub

    Private Sub PictureBoxClrSymbolSearch_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If PictureBoxClrSymbolSearch.Enabled Then
            PictureBoxClrSymbolSearch.SizeMode = PictureBoxSizeMode.Zoom
        End If
    End Sub

    Private Sub PictureBoxClrSymbolSearch_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PictureBoxClrSymbolSearch.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub BtnClearSubsystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub LblSubSysSearchResultColapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblSubSysSearchResultColapse.Click
        ExpandedLabelSearchSubSysResult()
    End Sub

    Private Sub BtnClearSubsystem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BtnClearSubsystem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmbApplication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbApplication.SelectedIndexChanged
        Dim GenData = New HyDrawGenData
        ' The application ID must be set before PopulateComponentGroup, which rebuilds the groups
        ' for the new application.
        Applicationid = GenData.GetApplicationID(cmbApplication.Text)

        PopulateComponentGroup(True)
        GenData.Dispose()
        GenData = Nothing
        ' Online data is offered only for applications whose name contains HYDRAULIC, compared in
        ' upper case under resManager's English culture. Any other application is forced to local
        ' data and the online option is disabled.
        If cmbApplication.SelectedItem.ToString().ToUpper(resManager.GetEnCurrentCulture()).Contains("HYDRAULIC") = False Then
            rbLocalComponentData.Checked = True
            rbVESTOnlineData.Enabled = False
        Else
            rbVESTOnlineData.Enabled = True
        End If
    End Sub


    Private Sub DGVBaseModels_KeyUp(sender As Object, e As KeyEventArgs) Handles DGVBaseModels.KeyUp
        ' Keyboard navigation reuses the mouse-click handler with False, so selection changes made
        ' with the keys update the view the same way as clicks.
        DGVBaseModels_MouseClick1(False)
    End Sub


End Class
