' Drives the library explorer's search-results grid and the edit-mode layout of its component and
' subsystem tabs. Selecting a grid row looks up the linked symbols, either through ComponentData
' for local data or through ViewSymbolsOfOnlineModels, and fills LsSearchedSymbol with them.
' SetButtonState then sets the result toolbar from that row. BtnEditMode.Tag holds the Boolean
' edit-mode flag shared by every layout method. The ExpandedEditMode methods write the flag and
' arrange the split containers, and the ShowHideEditButtons methods derive button states from the
' flag and from which panels are collapsed. The subsystem search button reads drawing settings,
' builds a component-type filter, searches, and then either opens the result panels or returns to
' the library view.
Imports System.ComponentModel
Imports System.Resources
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD2021_Utility
Imports JalmeLia.Library_Explorer
Imports System.Runtime.InteropServices

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Private Events"

    ''' <summary>
    ''' Puts the search criteria back to their defaults: the first entry of the group and type
    ''' combos, the first manufacturer entry checked, and the manufacturer text taken from the "All"
    ''' resource. Both combos must hold at least one item, or Items(0) throws.
    ''' PopulatedPropertiesCount is zeroed before ResetComponentControls runs.
    ''' </summary>
    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        CombCompGroup.Text = CombCompGroup.Items(0)
        CombCompType.Text = CombCompType.Items(0)
        PopulatedPropertiesCount = 0
        CheckedComboBoxManufacturer.SetItemCheckState(0, CheckState.Checked)
        CheckedComboBoxManufacturer.Text = resManager.GetString("All")
        TextModelCode.Text = String.Empty
        ResetComponentControls()
    End Sub

    ''' <summary>
    ''' Copies the checkbox into LsSearchedSymbol.ReplaceSymbol, so the symbol list reads the
    ''' replace-by-model choice from its own property.
    ''' </summary>
    Private Sub chkReplaceByModel_CheckedChanged(sender As Object, e As EventArgs) Handles chkReplaceByModel.CheckedChanged
        LsSearchedSymbol.ReplaceSymbol = chkReplaceByModel.Checked
    End Sub

    ''' <summary>
    ''' After the grid rebinds, linked symbols are reloaded only while an auto-filter is active,
    ''' which means GetFilterStatus returned non-empty text. False is passed, so the "no symbol
    ''' linked" message can still appear.
    ''' </summary>
    Private Sub DGVBaseModels_DataBindingComplete(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DGVBaseModels.DataBindingComplete
        Dim filterStatus As String = VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(DGVBaseModels)
        If String.IsNullOrEmpty(filterStatus) Then Return
        DGVBaseModels_MouseClick1(False)
    End Sub

    ''' <summary>
    ''' Alt+Down or Alt+Up opens the current column's filter drop-down when its header is an
    ''' auto-filter cell. The key is then marked handled so the grid does not also move its
    ''' selection.
    ''' </summary>
    Private Sub DGVBaseModels_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGVBaseModels.KeyDown
        If e.Alt = True AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) Then
            Dim headerCell As VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell = TryCast(DGVBaseModels.CurrentCell.OwningColumn.HeaderCell, VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell)
            If headerCell IsNot Nothing Then
                headerCell.ShowDropDownList()
                e.Handled = True
            End If
            ' Symbols are reloaded for either key, whether or not a drop-down opened. True
            ' suppresses the empty-result message box.
            DGVBaseModels_MouseClick1(True)
        End If
    End Sub

    ''' <summary>
    ''' Sets the result toolbar from the grid mode, which is read from the first column's Tag. That
    ''' Tag must not be Nothing, because ToString is called on it. The method returns early when the
    ''' grid has rows but none is selected.
    ''' </summary>
    Private Sub SetButtonState()
        If DGVBaseModels IsNot Nothing AndAlso DGVBaseModels.SelectedRows.Count = 0 Then Return
        ' Base-model rows: Back returns to "Model", model-code search and the data sheet are on,
        ' and model properties are hidden.
        If DGVBaseModels IsNot Nothing AndAlso DGVBaseModels.Columns(0).Tag.ToString().Contains("Base") Then
            BtnBack.Visible = True
            BtnBack.Tag = "Model"
            BtnSearchModelCode.Visible = True
            BtnSearchModelCode.Enabled = True
            BtnViewModelProp.Visible = False
            BtnViewModelProp.Enabled = False
            BtnViewDatatSheet.Visible = True
            BtnViewDatatSheet.Enabled = True
        Else
            BtnBack.Visible = True
            ' Back returns to "Symbol" only while both panels of SplitContainerLinkedSymbol are
            ' showing; otherwise it returns to "Model".
            If (Not SplitContainerLinkedSymbol.Panel1Collapsed) And (Not SplitContainerLinkedSymbol.Panel2Collapsed) Then
                BtnBack.Tag = "Symbol"
            Else
                BtnBack.Tag = "Model"
            End If
            BtnSearchModelCode.Visible = False
            BtnSearchModelCode.Enabled = False
            BtnViewModelProp.Visible = True
            BtnViewModelProp.Enabled = True
            BtnViewDatatSheet.Visible = True
            ' The data sheet button's enabled state for non-base rows is decided by
            ' SetButtonStateForCatalog.
            SetButtonStateForCatalog()
        End If

        ' The symbol actions start out disabled after every grid selection and are enabled later
        ' from the symbol list selection. SetComponentEditButStateAfterTabChange relies on
        ' BtnShowLinkedModel staying disabled until then.
        BtnShowLinkedModel.Visible = True
        BtnEditSymbolFromSearch.Visible = True
        BtnShowLinkedModel.Enabled = False
        BtnEditSymbolFromSearch.Enabled = False
        BtnDeleteSymbolFromSearch.Enabled = False
    End Sub

    ''' <summary>
    ''' With local component data, the data sheet is enabled only when IsCatalogPresent accepts the
    ''' selected row's ModelCode. With no selection it is disabled. For the other data source it is
    ''' always enabled.
    ''' </summary>
    Private Sub SetButtonStateForCatalog()
        If rbLocalComponentData.Checked = True Then
            If DGVBaseModels Is Nothing OrElse DGVBaseModels.SelectedRows.Count < 1 Then
                BtnViewDatatSheet.Enabled = False
                Exit Sub
            End If

            Dim selectedRow As Integer = DGVBaseModels.SelectedRows(0).Index
            ' Local mode needs a "ModelCode" column; Columns("ModelCode") gives Nothing without
            ' one, and reading Index then throws.
            Dim colModelCode As Integer = DGVBaseModels.Columns("ModelCode").Index

            If Not IsCatalogPresent(CStr(DGVBaseModels.Rows(selectedRow).Cells(colModelCode).Value)) Then
                BtnViewDatatSheet.Enabled = False

            Else
                BtnViewDatatSheet.Enabled = True
            End If
        Else
            BtnViewDatatSheet.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the symbols linked to the selected grid row into LsSearchedSymbol. It does nothing
    ''' until Isdatagridpopulate is True or while the grid is empty. DefaultSelection True hides the
    ''' "no linked symbol" message; the keyboard path uses this.
    ''' </summary>
    Private Sub DGVBaseModels_MouseClick1(Optional ByVal DefaultSelection As Boolean = False)
        If Isdatagridpopulate = False Then Exit Sub
        If DGVBaseModels.SelectedRows.Count = 0 Then
            If DGVBaseModels.Rows.Count < 1 Then
                Exit Sub
            Else
                ' With rows present but none selected, the first row is selected, so a freshly
                ' filled grid still shows that row's symbols.
                DGVBaseModels.Rows(0).Selected = True
            End If
        End If

        If DGVBaseModels.SelectedRows(0).Index = -1 Then
            Exit Sub
        End If

        Dim SymbolName(0) As String
        Dim dt As DataTable

        PictureBoxClrSymbolSearch.Enabled = True
        ' For local data, the query depends on the first column's Tag. "Base" queries by
        ' manufacturer, component type id and the first cell. "Part" queries by ModelCode when
        ' that column exists, or else by the first cell as a part number. Any other Tag queries by
        ' ModelCode only when that column exists; otherwise dt stays Nothing and is treated as no
        ' result.
        If rbLocalComponentData.Checked = True Then
            Dim objLinkedModelToSymbol As New ComponentData()
            If DGVBaseModels.Columns(0).Tag.ToString().Contains("Base") Then
                ' The lookup takes an array of type ids, so the single row's id is wrapped in a
                ' one-element array. For example, componenttypeid 7 becomes {7}.
                Dim CompIDArray() As Integer = New Integer(0) {}
                CompIDArray(0) = CInt(DGVBaseModels.SelectedRows(0).Cells("componenttypeid").Value)
                Dim componentTypeID() As Integer = CompIDArray
                dt = objLinkedModelToSymbol.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(CStr(DGVBaseModels.SelectedRows(0).Cells("Manufacturer").Value), componentTypeID, DGVBaseModels.SelectedRows(0).Cells(0).Value.ToString)

            ElseIf DGVBaseModels.Columns(0).Tag.ToString().Contains("Part") Then
                Dim blnModelCodeExists As Boolean = Me.DGVBaseModels.Columns.Contains("ModelCode")
                If blnModelCodeExists Then
                    dt = objLinkedModelToSymbol.GetSymbolNamesFromModelCode(DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value.ToString())
                Else
                    dt = objLinkedModelToSymbol.GetSymbolNamesFromPartNumber(DGVBaseModels.SelectedRows(0).Cells(0).Value.ToString)
                End If
            Else
                Dim blnModelCodeExists As Boolean = Me.DGVBaseModels.Columns.Contains("ModelCode")
                If blnModelCodeExists Then
                    dt = objLinkedModelToSymbol.GetSymbolNamesFromModelCode(DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value.ToString())
                End If
            End If
            ' The ComponentData instance is disposed as soon as the query returns, before the list
            ' is touched, and it is not reused.
            If Not objLinkedModelToSymbol Is Nothing Then
                objLinkedModelToSymbol.Dispose()
                objLinkedModelToSymbol = Nothing
            End If
            ' The list is cleared before the empty check, so a row with no links leaves an empty
            ' list instead of the previous row's symbols.
            LsSearchedSymbol.ClearDisplayedItems()
            ' An empty or missing table still refreshes the toolbar through SetButtonState before
            ' leaving, but it skips the status text update below.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                If DefaultSelection = False Then
                    MsgBox(resManager.GetString("ThereIsNoSymbolLinkedToTheModel"), MsgBoxStyle.OkOnly, MsgCaption)
                End If
                SetButtonState()
                Exit Sub
            End If

            PopulateSymbols(dt, False, False)
            dt = Nothing
        Else
            ' For the other data source, the whole lookup is delegated to
            ' ViewSymbolsOfOnlineModels, which receives the same DefaultSelection flag.
            ViewSymbolsOfOnlineModels(DefaultSelection)

        End If

        ' LblHelp switches to InsertStatusMsg only after symbols were listed or the online path
        ' ran. The empty local case exits earlier and leaves it unchanged.
        SetButtonState()
        LblHelp.Text = InsertStatusMsg
    End Sub

    Private Sub DGVBaseModels_MouseClick(sender As Object, e As MouseEventArgs) Handles DGVBaseModels.MouseClick

    End Sub

    Private Sub DGVBaseModels_MouseDown(sender As Object, e As MouseEventArgs) Handles DGVBaseModels.MouseDown

    End Sub

    ''' <summary>
    ''' Removes every auto-filter on the grid. There is no Handles clause, so this runs only if it
    ''' is attached with AddHandler.
    ''' </summary>
    Private Sub showAllLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DGVBaseModels)
    End Sub

    ''' <summary>
    ''' Runs a subsystem search. The filter is built first, then a model-code search runs, and then
    ''' the blank-code branch runs on its own, even after the "no result" message has been shown.
    ''' </summary>
    Private Sub BtnSearchSubSystem_Click(sender As Object, e As EventArgs) Handles BtnSearchSubSystem.Click
        ' CompTypeIDList and SubSysSearchDataTable are cleared first, so Nothing after the calls
        ' below means nothing was found this time, not a leftover from an earlier search.
        CompTypeIDList = Nothing
        Dim strModelCode As String = TxtSubSystemModelCode.Text
        Try

            SubSysSearchDataTable = Nothing
            DrawingSettings = CUtility.ReadData(oActiveDocument)

            Dim objHyDrawGenData As New HyDrawGenData

            ' AutoCAD runtime exceptions from GetApplicationID are swallowed, and Applicationid
            ' keeps its earlier value. HyDrawGenData is disposed either way.
            Try
                Applicationid = objHyDrawGenData.GetApplicationID(DrawingSettings.Application)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            objHyDrawGenData.Dispose()
            objHyDrawGenData = Nothing

            GetComponentTypeFilterDataSubSystem()

            ' No component types means no search: the library view is restored and the user is
            ' told there is nothing to display.
            If CompTypeIDList Is Nothing Then
                CloseSearchResultSubSys()
                MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay"), MsgBoxStyle.OkOnly, MsgCaption)
            Else
                ' Even a blank model code goes through SearchWithModelCodeSubSys. The result
                ' panels open only if that leaves a table with at least one row.
                SearchWithModelCodeSubSys(strModelCode)
                If Not SubSysSearchDataTable Is Nothing Then
                    If SubSysSearchDataTable.Rows.Count > 0 Then
                        SplitContainerSubSystemMain.Panel2Collapsed = False
                        SplitContainerSubSystemMain.Panel1Collapsed = True
                        SplitContainerSubsysSearch.Visible = True
                        SplitContainerSubsysSearch.Dock = DockStyle.Fill
                        SplitContainerSubsysMainBottom.Panel2Collapsed = False
                        SplitContainerSubsysMainBottom.Panel1Collapsed = True
                        SplitContainerSubsysSearch.Panel1Collapsed = False
                        SplitContainerSubsysSearch.Panel2Collapsed = False
                        LblSubSysSearchResultColapse.ImageIndex = 1
                        ExpandedLabelSearchSubSysResult()
                    End If

                End If


            End If
            ' With a blank or whitespace-only code, SearchSubSystems decides whether the result
            ' layout opens. Inside it, the top result panel stays collapsed when the table is
            ' missing or empty. With a non-blank code, a missing or empty table sends the view
            ' back to the library.
            If strModelCode.Trim = "" Then
                If SearchSubSystems() = True Then
                    SplitContainerSubSystemMain.Panel2Collapsed = False
                    SplitContainerSubSystemMain.Panel1Collapsed = True
                    SplitContainerSubsysSearch.Visible = True
                    SplitContainerSubsysMainBottom.Panel1Collapsed = True
                    SplitContainerSubsysMainBottom.Panel2Collapsed = False
                    If SubSysSearchDataTable Is Nothing Then
                        SplitContainerSubsysSearch.Panel1Collapsed = True
                    Else
                        If SubSysSearchDataTable.Rows.Count = 0 Then
                            SplitContainerSubsysSearch.Panel1Collapsed = True
                        Else
                            SplitContainerSubsysSearch.Panel1Collapsed = False
                        End If

                    End If
                    SplitContainerSubsysSearch.Panel2Collapsed = False
                    LblSubSysSearchResultColapse.ImageIndex = 1
                    ExpandedLabelSearchSubSysResult()
                End If
            Else
                If SubSysSearchDataTable Is Nothing Then
                    CloseSearchResultSubSys()
                Else
                    If SubSysSearchDataTable.Rows.Count = 0 Then
                        CloseSearchResultSubSys()
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the library panels again, collapses both result panels, and re-evaluates the search
    ''' button through ButtonSearchSubSysEnable.
    ''' </summary>
    Private Sub CloseSearchResultSubSys()
        SplitContainerSubSysLibrary.Panel1Collapsed = False
        SplitContainerSubSysLibrary.Panel2Collapsed = True
        SplitContainerSubsysMainBottom.Panel1Collapsed = False
        SplitContainerSubsysMainBottom.Panel2Collapsed = True

        ButtonSearchSubSysEnable()
    End Sub
    ''' <summary>
    ''' The search button's enabled state is re-checked on every change to the model-code text.
    ''' </summary>
    Private Sub TxtSubSystemModelCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSubSystemModelCode.TextChanged
        ButtonSearchSubSysEnable()
    End Sub


    Private Sub ExpandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandToolStripMenuItem.Click
        If TreeViewComponent.SelectedNode Is Nothing Then Exit Sub
        TreeViewComponent.SelectedNode.ExpandAll()
    End Sub
    Private Sub CollapseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollapseToolStripMenuItem.Click
        If TreeViewComponent.SelectedNode Is Nothing Then Exit Sub
        TreeViewComponent.SelectedNode.Collapse()
    End Sub
    ''' <summary>
    ''' Asks on the AutoCAD command line for one of two localized keywords and stores the chosen
    ''' string in PortType. Cancel or any non-OK status leaves PortType unchanged. A selected node
    ''' and an active document are required, but the node is not otherwise used.
    ''' </summary>
    Private Sub UpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateToolStripMenuItem.Click
        If TreeViewComponent.SelectedNode Is Nothing Then Exit Sub
        If oActiveDocument Is Nothing Then Exit Sub
        Dim PortTypeOpts As New PromptKeywordOptions(resManager.GetString("PortType"))
        PortTypeOpts.Keywords.Add(resManager.GetString("External"))
        PortTypeOpts.Keywords.Add(resManager.GetString("Internal"))
        Dim PortTypeResult As PromptResult = oActiveDocument.Editor.GetKeywords(PortTypeOpts)
        If PortTypeResult.Status = PromptStatus.OK Then
            PortType = PortTypeResult.StringResult
        Else
            Return
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Opens the advanced-search layout: the top panel of SplitContainerMain is shown, the bottom
    ''' one is collapsed, and the quick search box is hidden. The help text set at the end also acts
    ''' as a marker; both tab-change methods compare LblHelp against it and skip their work while it
    ''' is showing.
    ''' </summary>
    Public Sub ExpandedLabelSearch()
        SplitContainerMain.Panel1Collapsed = False
        PanelAdvSearch.Visible = True
        ' Edit controls are hidden when BtnEditMode is visible or IsOpenINBE returns True.
        ' Otherwise they are shown with every folder and symbol button disabled, since no result
        ' exists yet.
        If BtnEditMode.Visible = True Or IsOpenINBE() Then
            PanelEditControls.Visible = False
        Else
            PanelEditControls.Visible = True
            Btn_AddNewFolder_Component.Enabled = False
            Btn_RenameFolder_Component.Enabled = False
            Btn_DeleteFolder_Component.Enabled = False
            tsbFolderSeperator.Enabled = False
            tsbMoveDown.Enabled = False
            tsbMoveUp.Enabled = False

            Btn_AddSymbol.Enabled = False
            Btn_EditSymbol_Component.Enabled = False
            Btn_DeleteSymbol_Component.Enabled = False

        End If
        SplitContainerMain.Panel2Collapsed = True
        MetroTextBoxCompSearch.Visible = False
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
    End Sub

    ''' <summary>
    ''' Turns edit mode on or off for the component tab and stores the flag in BtnEditMode.Tag.
    ''' There are three cases: library view (SplitContainerInsertComponent Panel2 collapsed),
    ''' results view, and AfterClose. AfterClose ignores IsEnabled and rebuilds the layout from the
    ''' stored Tag. The splitter uses 60 in edit mode and 25 outside it, both passed through
    ''' ChangeDimValueAccordingToDPI.
    ''' </summary>
    Public Sub ExpandedEditModeComponent(IsEnabled As Boolean, Optional AfterClose As Boolean = False)

        If AfterClose = False Then
            If SplitContainerInsertComponent.Panel2Collapsed = True Then
                If IsEnabled Then
                    BtnEditMode.Tag = True
                    BtnEditMode.Checked = True
                    BtnEditMode.ToolTipText = resManager.GetString("CloseLibraryEditor")
                    SplitContainerMain.Panel1Collapsed = False
                    ' When IsOpenINBE returns True, the editing toolbar is kept hidden even while
                    ' edit mode is on.
                    If IsOpenINBE() Then
                        PanelEditControls.Visible = False
                    Else
                        PanelEditControls.Visible = True
                    End If
                    If SplitContainerMain.Panel1Collapsed = True Then
                        PanelAdvSearch.Visible = False
                    End If
                    SplitContainerMain.FixedPanel = FixedPanel.Panel1
                    SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
                    BtnEditSymbolFromSearch.Visible = True
                Else
                    BtnEditMode.Tag = False
                    BtnEditMode.Checked = False
                    BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")
                    PanelEditControls.Visible = False
                    PanelAdvSearch.Visible = True
                    ' When leaving edit mode, the top panel is collapsed and the splitter is reset
                    ' only while the bottom panel is showing.
                    If SplitContainerMain.Panel2Collapsed = False Then
                        SplitContainerMain.Panel1Collapsed = True
                        SplitContainerMain.FixedPanel = FixedPanel.Panel1
                        SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(25, Me))
                    End If
                    BtnEditSymbolFromSearch.Visible = False
                End If
            Else
                ' Results view: only the flag, the tooltip and both edit panels change. The split
                ' layout is left as it is.
                If IsEnabled Then
                    BtnEditMode.Tag = True
                    BtnEditMode.Checked = True
                    BtnEditMode.ToolTipText = resManager.GetString("CloseLibraryEditor")
                    BtnEditSymbolFromSearch.Visible = True
                    If IsOpenINBE() Then
                        PanelEditControlsInSearch.Visible = False
                        PanelEditControls.Visible = False
                    Else
                        PanelEditControlsInSearch.Visible = True
                        PanelEditControls.Visible = True
                    End If
                Else
                    PanelEditControls.Visible = False
                    PanelEditControlsInSearch.Visible = False
                    BtnEditMode.Tag = False
                    BtnEditMode.Checked = False
                    BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")

                    PanelEditControlsInSearch.Visible = False
                End If
                ' Leaves before ShowHideEditButtonsComponent, so in results view the individual
                ' button states are not recomputed here.
                Exit Sub
            End If
        Else
            ' AfterClose path: the layout is restored from the stored flag, so closing a child
            ' window returns the tab to its earlier mode.
            If BtnEditMode.Tag = True Then
                SplitContainerMain.FixedPanel = FixedPanel.Panel1
                SplitContainerMain.Panel2Collapsed = False
                If IsOpenINBE() Then
                    SplitContainerMain.Panel1Collapsed = True
                    PanelEditControls.Visible = False
                Else
                    SplitContainerMain.Panel1Collapsed = False
                    SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
                    PanelEditControls.Visible = True
                End If
                PanelAdvSearch.Visible = False
            Else
                SplitContainerMain.Panel1Collapsed = True
                PanelEditControls.Visible = False
                PanelAdvSearch.Visible = True
                SplitContainerMain.FixedPanel = FixedPanel.Panel1
                SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(25, Me))

            End If
        End If

        ShowHideEditButtonsComponent()

    End Sub

    ''' <summary>
    ''' After a tab switch, re-applies the component layout from BtnEditMode.Tag. Nothing happens
    ''' while the advanced-search prompt is still in LblHelp.
    ''' </summary>
    Public Sub SetComponentEditButStateAfterTabChange()
        If LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch") Then
            Exit Sub
        End If
        ' In library view, the split layout follows the flag, and then
        ' ShowHideEditButtonsComponent sets the individual buttons.
        If SplitContainerInsertComponent.Panel2Collapsed = True Then

            If BtnEditMode.Tag = False Then
                SplitContainerMain.Panel1Collapsed = True
                PanelEditControls.Visible = False
                PanelAdvSearch.Visible = True
                SplitContainerMain.FixedPanel = FixedPanel.Panel1
                SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(25, Me))
            Else
                SplitContainerMain.Panel1Collapsed = False
                PanelEditControls.Visible = True
                PanelAdvSearch.Visible = False
                SplitContainerMain.FixedPanel = FixedPanel.Panel1
                SplitContainerMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
            End If
        Else
            If BtnEditMode.Tag = False Then
                PanelEditControlsInSearch.Visible = False
            Else
                PanelEditControlsInSearch.Visible = True

                ' Edit and delete from search follow BtnShowLinkedModel, which SetButtonState
                ' disables on every grid selection. This branch returns before
                ' ShowHideEditButtonsComponent.
                If (BtnShowLinkedModel.Enabled = True) Then
                    BtnEditSymbolFromSearch.Enabled = True
                    BtnDeleteSymbolFromSearch.Enabled = True
                End If
            End If
            Exit Sub
        End If

        ShowHideEditButtonsComponent()
    End Sub

    ''' <summary>
    ''' Sets the visibility and enabled state of the folder and symbol toolbar buttons. Nothing
    ''' changes unless edit mode is on. In library view, a collapsed SplitContainerLibrary Panel1
    ''' means symbol mode and an open one means folder mode. A collapsed SplitContainerMain Panel2
    ''' disables everything. In results view, only the search edit and delete buttons respond to the
    ''' selection.
    ''' </summary>
    Private Sub ShowHideEditButtonsComponent()
        If BtnEditMode.Tag = True Then

            If SplitContainerInsertComponent.Panel2Collapsed = True Then
                If SplitContainerLibrary.Panel1Collapsed = True Then
                    If SplitContainerMain.Panel2Collapsed = False Then
                        Btn_AddNewFolder_Component.Visible = False
                        Btn_RenameFolder_Component.Visible = False
                        Btn_DeleteFolder_Component.Visible = False
                        tsbFolderSeperator.Visible = False
                        tsbMoveDown.Visible = False
                        tsbMoveUp.Visible = False

                        Btn_AddSymbol.Visible = True
                        Btn_AddSymbol.Enabled = True
                        Btn_EditSymbol_Component.Visible = True
                        Btn_DeleteSymbol_Component.Visible = True
                        tsbSymbolSeperator.Visible = True

                        ' In a child library, add and delete stay off, and edit follows the
                        ' selection. For example, one selected symbol gives add off, delete off
                        ' and edit on.
                        If ChildLibrary = True Then
                            Btn_AddSymbol.Enabled = False
                            Btn_DeleteSymbol_Component.Enabled = False
                            If LSviewMenuSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
                                Btn_EditSymbol_Component.Enabled = True
                            Else
                                Btn_EditSymbol_Component.Enabled = False
                            End If
                        Else
                            ' Outside a child library, edit, delete and their separator follow the
                            ' selection. Add stays enabled from above.
                            If LSviewMenuSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
                                Btn_EditSymbol_Component.Enabled = True
                                Btn_DeleteSymbol_Component.Enabled = True
                                tsbSymbolSeperator.Enabled = True
                            Else
                                Btn_EditSymbol_Component.Enabled = False
                                Btn_DeleteSymbol_Component.Enabled = False
                                tsbSymbolSeperator.Enabled = False
                            End If
                        End If

                    Else
                        Btn_AddNewFolder_Component.Enabled = False
                        Btn_RenameFolder_Component.Enabled = False
                        Btn_DeleteFolder_Component.Enabled = False
                        tsbFolderSeperator.Enabled = False
                        tsbMoveDown.Enabled = False
                        tsbMoveUp.Enabled = False
                        Btn_BuildNewSymbol_Component.Enabled = False
                        Btn_EditSymbol_Component.Enabled = False
                        Btn_DeleteSymbol_Component.Enabled = False
                        tsbSymbolSeperator.Enabled = False
                        Btn_AddSymbol.Enabled = False
                    End If
                Else
                    If SplitContainerMain.Panel2Collapsed = False Then
                        Btn_AddNewFolder_Component.Visible = True
                        Btn_AddNewFolder_Component.Enabled = True
                        Btn_RenameFolder_Component.Visible = True
                        Btn_DeleteFolder_Component.Visible = True
                        tsbFolderSeperator.Visible = True
                        tsbMoveDown.Visible = True
                        tsbMoveUp.Visible = True
                        ' In a child library, folders cannot be added or deleted. Rename needs a
                        ' selected node, and the move buttons are left to
                        ' SetMoveUpMoveDownButtonState.
                        If ChildLibrary = True Then
                            Btn_AddNewFolder_Component.Enabled = False
                            Btn_DeleteFolder_Component.Enabled = False
                            If TreeViewComponent.SelectedNode Is Nothing Then
                                Btn_RenameFolder_Component.Enabled = False
                                tsbFolderSeperator.Enabled = False
                                tsbMoveDown.Enabled = False
                                tsbMoveUp.Enabled = False

                            Else
                                Btn_RenameFolder_Component.Enabled = True
                                SetMoveUpMoveDownButtonState(Nothing)
                            End If
                        Else
                            If TreeViewComponent.SelectedNode Is Nothing Then
                                Btn_RenameFolder_Component.Enabled = False
                                Btn_DeleteFolder_Component.Enabled = False
                                tsbFolderSeperator.Enabled = False
                                tsbMoveDown.Enabled = False
                                tsbMoveUp.Enabled = False
                            Else
                                Btn_RenameFolder_Component.Enabled = True
                                Btn_DeleteFolder_Component.Enabled = True
                                tsbFolderSeperator.Enabled = True
                                SetMoveUpMoveDownButtonState(Nothing)
                            End If
                        End If

                        ' The symbol buttons are hidden while the folder tree is active, so the
                        ' two button groups never show together in library view.
                        Btn_BuildNewSymbol_Component.Visible = False
                        Btn_EditSymbol_Component.Visible = False
                        Btn_DeleteSymbol_Component.Visible = False
                        tsbSymbolSeperator.Visible = False
                        Btn_AddSymbol.Visible = False
                    Else
                        Btn_AddNewFolder_Component.Enabled = False
                        Btn_RenameFolder_Component.Enabled = False
                        Btn_DeleteFolder_Component.Enabled = False
                        tsbFolderSeperator.Enabled = False
                        tsbMoveDown.Enabled = False
                        tsbMoveUp.Enabled = False

                        Btn_AddSymbol.Enabled = False
                        Btn_EditSymbol_Component.Enabled = False
                        Btn_DeleteSymbol_Component.Enabled = False
                    End If
                End If
            Else
                Btn_AddNewFolder_Component.Enabled = False
                Btn_RenameFolder_Component.Enabled = False
                Btn_DeleteFolder_Component.Enabled = False
                tsbFolderSeperator.Enabled = False
                tsbMoveDown.Enabled = False
                tsbMoveUp.Enabled = False
                Btn_AddSymbol.Enabled = False
                Btn_EditSymbol_Component.Enabled = False
                Btn_DeleteSymbol_Component.Enabled = False
                ' Results view: the library buttons are disabled, and edit or delete from search
                ' is enabled only while LsSearchedSymbol has a selected item.
                If LsSearchedSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
                    BtnEditSymbolFromSearch.Enabled = True
                    BtnDeleteSymbolFromSearch.Enabled = True
                Else
                    BtnEditSymbolFromSearch.Enabled = False
                    BtnDeleteSymbolFromSearch.Enabled = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Subsystem counterpart of ExpandedEditModeComponent, keyed on SplitContainerSubsysMainBottom
    ''' Panel2 being collapsed for library view. It shares the same BtnEditMode.Tag flag. Turning
    ''' edit mode off here leaves the splitter distance as it is. There is no early exit, so
    ''' ShowHideEditButtonsSubsystem runs in every case, results view included.
    ''' </summary>
    Public Sub ExpandedEditModeSubsystem(IsEnabled As Boolean, Optional AfterClose As Boolean = False)
        If AfterClose = False Then
            If SplitContainerSubsysMainBottom.Panel2Collapsed = True Then
                If IsEnabled Then
                    BtnEditMode.Tag = True
                    BtnEditMode.Checked = True
                    BtnEditMode.ToolTipText = resManager.GetString("CloseLibraryEditor")

                    SplitContainerSubSystemMain.Panel1Collapsed = False
                    If IsOpenINBE() Then
                        PanelEditControlSubsystem.Visible = False
                    Else
                        PanelEditControlSubsystem.Visible = True
                    End If
                    SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                    SplitContainerSubSystemMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
                Else
                    BtnEditMode.Tag = False
                    BtnEditMode.Checked = False
                    BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")
                    PanelEditControlSubsystem.Visible = False
                    PanelAdvSearchSubsystem.Visible = True
                    If SplitContainerSubSystemMain.Panel2Collapsed = False Then
                        SplitContainerSubSystemMain.Panel1Collapsed = True
                        SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                    End If
                End If
            Else
                ' Results view: only PanelEditSubsysSearch, the flag and the tooltip change.
                ' IsOpenINBE True keeps the panel hidden even in edit mode.
                If IsEnabled Then
                    BtnEditMode.Tag = True
                    If IsOpenINBE() Then
                        PanelEditSubsysSearch.Visible = False
                    Else
                        PanelEditSubsysSearch.Visible = True
                    End If
                    BtnEditMode.Checked = True
                    BtnEditMode.ToolTipText = resManager.GetString("CloseLibraryEditor")
                Else
                    PanelEditSubsysSearch.Visible = False
                    BtnEditMode.Checked = False

                    BtnEditMode.Tag = False
                    BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")
                End If
            End If

        Else

            ' AfterClose restores the subsystem layout from the stored flag and ignores IsEnabled.
            If BtnEditMode.Tag = True Then

                PanelAdvSearchSubsystem.Visible = False
                SplitContainerSubSystemMain.Panel2Collapsed = False
                SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                If IsOpenINBE() Then
                    SplitContainerSubSystemMain.Panel1Collapsed = True
                    PanelEditControlSubsystem.Visible = False
                Else
                    SplitContainerSubSystemMain.Panel1Collapsed = False
                    SplitContainerSubSystemMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
                    PanelEditControlSubsystem.Visible = True
                End If

            Else
                PanelEditControlSubsystem.Visible = False
                PanelAdvSearchSubsystem.Visible = True
                SplitContainerSubSystemMain.Panel1Collapsed = True
                SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
            End If
        End If

        ShowHideEditButtonsSubsystem()
    End Sub

    ''' <summary>
    ''' Subsystem tab counterpart of SetComponentEditButStateAfterTabChange, skipped while the
    ''' search prompt is showing. The layout is re-applied only in library view, but
    ''' ShowHideEditButtonsSubsystem is called in both views.
    ''' </summary>
    Public Sub SetSubsystemEditButStateAfterTab()
        If LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch") Then
            Exit Sub
        End If
        If SplitContainerSubsysMainBottom.Panel2Collapsed = True Then

            ' Outside edit mode, both panels are set explicitly, so the bottom panel is open when
            ' the top one collapses.
            If BtnEditMode.Tag = False Then
                SplitContainerSubSystemMain.Panel1Collapsed = True
                SplitContainerSubSystemMain.Panel2Collapsed = False
                PanelEditControlSubsystem.Visible = False
                PanelAdvSearchSubsystem.Visible = True
                SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
            Else
                SplitContainerSubSystemMain.Panel1Collapsed = False
                PanelEditControlSubsystem.Visible = True
                SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                SplitContainerSubSystemMain.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(60, Me))
            End If
        End If

        ShowHideEditButtonsSubsystem()
    End Sub

End Class
