' Handles user-interface events for the library explorer control, which browses a component symbol
' library and a subsystem library. Enter keys and search boxes run the component, subsystem and
' component-type searches, and the type trees reload once a tree search is cleared. Move up and
' move down first write the new folder order to the library data through ChangeNodeOrder, then
' move the TreeNode in the view. Drag and drop moves symbols and folders in the library database.
' Leaf-node clicks load a folder's symbols, and list reorders write display orders back. Shared
' fields carry state between handlers: IsCompTypeTreeSearch, DragSelectedNode,
' RowSelectedProgramatically, ModelFamilyTable, mvrComponentFolderID and the menu-data objects.
Imports System.Data.OleDb
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDraw.CommonFunction
Imports HyDraw.LicenseCheck
Imports HyDrawCAD.Common
Imports HyDrawCAD.Common.UI
Imports HyDrawCAD.Connections
Imports HyDrawCAD.InsertSymbol
Imports HyDrawCAD.PropertyManager
Imports HyDrawCAD.SymbolEditor
Imports HyDrawCAD.UnitConverter
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawCADExceptionClasses
Imports HyDrawCADSettings
Imports HyDrawLibraryManagerUtility
Imports HyDrawSystem
Imports VESTDataGridViewAutoFilter
Imports HyDraw.Symbols


Partial Public Class LibraryExplorer
    Inherits UserControl

    ''' <summary>
    ''' Writes the sender's current text back into the box's Text property; sender is read
    ''' late-bound, so it must expose a Text member at run time.
    ''' </summary>
    Private Sub CheckedComboBoxManufacturer_KeyPress(sender As Object, e As EventArgs) Handles CheckedComboBoxManufacturer.KeyPress
        CheckedComboBoxManufacturer.Text = sender.Text
    End Sub

    ''' <summary>
    ''' Key code 13 is Enter (the same value as Keys.Enter), so Enter in the subsystem manufacturer
    ''' box runs the subsystem search as if its button had been clicked.
    ''' </summary>
    Private Sub CombStackManufacturer_KeyUp(sender As Object, e As KeyEventArgs) Handles CombStackManufacturer.KeyUp

        If e.KeyCode = 13 Then
            BtnSearchSubSystem.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the component manufacturer box runs the component search through its button.
    ''' </summary>
    Private Sub CheckedComboBoxManufacturer_KeyUp(sender As Object, e As KeyEventArgs) Handles CheckedComboBoxManufacturer.KeyUp

        If e.KeyCode = 13 Then
            BtnSearch.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for controls attached to it at run time. It routes by
    ''' control name: a sender named, say, "TxtStackParameter2" contains "StackParameter" and runs
    ''' the subsystem search, and any other name runs the component search.
    ''' </summary>
    Private Sub CriteriaKeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then

            If sender.name.ToString.Contains("StackParameter") Then
                BtnSearchSubSystem.PerformClick()
            Else
                BtnSearch.PerformClick()
            End If
        End If
    End Sub

    Private Sub CombStackManufacturer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CombStackManufacturer.KeyPress
        CombStackManufacturer.Text = sender.Text
    End Sub

    ''' <summary>
    ''' Every text change re-evaluates whether the subsystem search button can be used.
    ''' </summary>
    Private Sub CombStackManufacturer_TextChanged(sender As Object, e As EventArgs) Handles CombStackManufacturer.TextChanged
        ButtonSearchSubSysEnable()
    End Sub

    Private Sub CheckedComboBoxManufacturer_TextChanged(sender As Object, e As EventArgs) Handles CheckedComboBoxManufacturer.TextChanged
        ' While ManufacturersLoading is True, text changes leave the search button state alone; it
        ' is re-checked only for changes made outside loading.
        If ManufacturersLoading <> True Then
            ButtonSearchEnable()
        End If
    End Sub


    Private Sub MetroTextBoxCompSearch_ButtonClick(sender As Object, e As EventArgs) Handles MetroTextBoxCompSearch.ButtonClick
        SearchComponentType()
    End Sub
    ''' <summary>
    ''' Searches the component-type tree on every keystroke. Once the box is blank after a tree
    ''' search, the full tree for the selected library is rebuilt and the flag is cleared, so the
    ''' rebuild happens only once per search.
    ''' </summary>
    Private Sub MetroTextBoxCompSearch_TextChanged(sender As Object, e As EventArgs) Handles MetroTextBoxCompSearch.TextChanged
        SearchComponentType()
        If MetroTextBoxCompSearch.Text.Trim = "" Then
            If IsCompTypeTreeSearch = True Then
                PopulateTreeView(ComLibrary.Text)
                IsCompTypeTreeSearch = False
            End If
        End If
    End Sub

    Private Sub MetroTextBoxCompSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles MetroTextBoxCompSearch.KeyUp
        If e.KeyCode = Keys.Return Then
            SearchComponentType()
        End If
    End Sub
    ''' <summary>
    ''' The clear button only restores the full tree, and only if a tree search is still in effect;
    ''' it does not search again.
    ''' </summary>
    Private Sub MetroTextBoxCompSearch_ClearClicked() Handles MetroTextBoxCompSearch.ClearClicked
        If IsCompTypeTreeSearch = True Then
            PopulateTreeView(ComLibrary.Text)
            IsCompTypeTreeSearch = False
        End If
    End Sub
    Private Sub CheckedComboBoxManufacturer_KeyPress(sender As Object, e As KeyPressEventArgs)

    End Sub
    ''' <summary>
    ''' Any column resize hides both port combo boxes, so neither is left showing over columns whose
    ''' widths have changed.
    ''' </summary>
    Private Sub DataGridPort_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles DataGridPort.ColumnWidthChanged
        ComboPortType.Visible = False
        ComboPortSize.Visible = False
    End Sub

    ''' <summary>
    ''' A left click on a cell starts editing at once, with the cell's text selected
    ''' (BeginEdit(True)). A click on a header or an empty area commits the current edit instead.
    ''' </summary>
    Private Sub DataGridPort_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridPort.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim hti As DataGridView.HitTestInfo = DataGridPort.HitTest(e.X, e.Y)
            If hti.Type = DataGridViewHitTestType.Cell Then
                DataGridPort.BeginEdit(True)
            Else
                DataGridPort.EndEdit()
            End If

        End If
    End Sub

    ''' <summary>
    ''' BtnBack.Tag holds the view to go back from. "Symbol" means the linked-symbol view is open,
    ''' and Back returns to the model grid. Any other value means the search results are open, and
    ''' Back returns to the saved base-model results or to the search criteria.
    ''' </summary>
    Private Sub BtnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBack.Click
        HyDrawSymbolListView.ShowLinkedContextMenu = True
        If CType(BtnBack.Tag, String) = "Symbol" Then
            SplitContainerSearch.Panel1Collapsed = False
            SplitContainerLinkedSymbol.Panel2Collapsed = True
            BtnBack.Tag = "Model"
            PanelAvlSymbols.Visible = True
            ' Moves the replace-symbol bottom panel back into Panel1 of the linked-symbol split
            ' container.
            SplitContainerLinkedSymbol.Panel1.Controls.Add(PanelReplaceSymbolBottm)
            SplitContainerLinkedSymbol.Panel2.Controls.Remove(PanelReplaceSymbolBottm)
            ' Re-runs the base-model row handling with True, the same flag that SelectionChanged
            ' passes while RowSelectedProgramatically is set.
            DGVBaseModels_MouseClick1(True)
            LinkedSymbolTableClick = False
            LblAvlSymbolColapse.ImageIndex = 0
            ' Edit controls are shown only outside IsOpenINBE and while BtnEditMode is hidden,
            ' which BtnEditMode_CheckedChanged does when edit mode is checked on.
            If IsOpenINBE() = True Then
                PanelEditControlsInSearch.Visible = False
            ElseIf BtnEditMode.Visible = False Then
                PanelEditControlsInSearch.Visible = True
                ShowHideEditButtonsComponent()
            Else
                PanelEditControlsInSearch.Visible = False
            End If
        Else
            ' With no saved model-family table, or one with zero rows, there are no base-model
            ' results to return to, so both grids are unbound and the search criteria are shown
            ' again.
            If IsNothing(ModelFamilyTable) OrElse ModelFamilyTable.Rows.Count = 0 Then
                CloseSearchResult()
                DGVBaseModels.DataSource = Nothing
                DGVLinkedSymbol.DataSource = Nothing
                LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
                If IsOpenINBE() = True Then
                    PanelEditControls.Visible = False
                ElseIf BtnEditMode.Visible = False Then
                    PanelEditControls.Visible = True
                    ShowHideEditButtonsComponent()
                Else
                    PanelEditControls.Visible = False
                End If
            Else
                ' BaseSearchDataTable receives an independent copy of rows and schema, while the
                ' grid binds to ModelFamilyTable itself through a new BindingSource.
                BaseSearchDataTable = ModelFamilyTable.Copy()
                Dim bindingSource1 As New BindingSource(ModelFamilyTable, Nothing)
                DGVBaseModels.DataSource = bindingSource1

                ' The document's drawing unit is read so that column headers show property display
                ' names for that unit.
                Dim oSet As HyDrawCAD2021_Utility.Settings
                oSet = HyDrawCAD2021_Utility.CUtility.ReadData(oActiveDocument)
                Dim drawingUnit As HyDrawSystem.Utilities.EnumUnitType = oSet.DrawingUnit
                Dim comdata = New ComponentData()
                For Each col As DataGridViewColumn In DGVBaseModels.Columns
                    ' Each header is wrapped in an auto-filter header cell built from the existing
                    ' one. Every column gets at least 80 pixels.
                    col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                    col.HeaderText = comdata.GetPropertyDisplayname(col.Name, drawingUnit)

                    col.MinimumWidth = 80
                Next
                ' The fill column is the last data column: with columns [..., Pressure,
                ' ComponentTypeId], Pressure fills the remaining width; if ComponentTypeId is not
                ' last, the final column fills.
                If DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).Name = "ComponentTypeId" Then
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 2).AutoSizeMode =
                        DataGridViewAutoSizeColumnMode.Fill
                Else
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).AutoSizeMode =
                        DataGridViewAutoSizeColumnMode.Fill
                End If
                DGVBaseModels.Columns(0).Tag = "Base Model"
                ' PanelSearchResult.Tag holds the row index to reselect, so a tag of 3 selects the
                ' fourth row and makes its first cell current.
                DGVBaseModels.Rows(PanelSearchResult.Tag).Selected = True
                DGVBaseModels.CurrentCell = DGVBaseModels.SelectedRows(0).Cells(0)
                ' The variable now points to a new, empty table while the grid keeps the old one.
                ' A second Back therefore sees zero rows and takes the search-criteria branch.
                ModelFamilyTable = New DataTable()
                SetButtonState()
            End If
            SplitContainerInsertComponent.BorderStyle = BorderStyle.FixedSingle
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause. PerformClick raises the button's Click, which
    ''' BtnShowLinkedModel_Click1 handles.
    ''' </summary>
    Private Sub BtnShowLinkedModel_Click(sender As Object, e As EventArgs)
        BtnShowLinkedModel.PerformClick()
    End Sub

    ''' <summary>
    ''' The help text depends on PictBoxUp: when it is visible, a folder's symbols are shown and the
    ''' insert message applies; otherwise the user is in the library tree.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        CType(MetroTextBoxCompSearch, Control).Visible = True
        If PictBoxUp.Visible = True Then
            LblHelp.Text = InsertStatusMsg
        Else
            LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
        End If
        ExpandedEditModeComponent(False, True)
        SplitContainerInsertComponent.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Selection is cancelled whenever TabControl1.SelectedIndex (zero-based) reads 3 or 4 when
    ''' this event is raised.
    ''' </summary>
    Private Sub TabControl1_Selecting(ByVal sender As Object, ByVal e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        If TabControl1.SelectedIndex = 3 Then
            e.Cancel = True
        ElseIf TabControl1.SelectedIndex = 4 Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Visibility mirrors the check state: the button hides while checked, and other handlers read
    ''' BtnEditMode.Visible = False as meaning edit mode is on.
    ''' </summary>
    Private Sub BtnEditMode_CheckedChanged(sender As Object, e As EventArgs) Handles BtnEditMode.CheckedChanged
        If BtnEditMode.Checked Then
            BtnEditMode.Visible = False
        Else
            BtnEditMode.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Write permission is asked for only when BtnEditMode.Checked reads False at this point.
    ''' Otherwise IsPermitted stays False, and the component, port and subsystem areas and the
    ''' symbol list are all set to non-edit.
    ''' </summary>
    Private Sub BtnEditMode_Click(sender As Object, e As EventArgs) Handles BtnEditMode.Click

        Dim CUtil As HyDrawCAD2021_Utility.CUtility
        Dim IsPermitted As Boolean = False
        If BtnEditMode.Checked = False Then
            CUtil = New HyDrawCAD2021_Utility.CUtility
            If CUtil.CheckDataWritePermission(False) = True Then
                IsPermitted = True
            End If
        End If
        ExpandedEditModeComponent(IsPermitted, False)
        ExpandedEditPort(IsPermitted)
        ExpandedEditModeSubsystem(IsPermitted, False)
        HyDrawSymbolListView.IsEditEnabled = IsPermitted
        HyDrawSymbolListView.ShowLinkedContextMenu = True
        ' When the insert-component Panel1 is collapsed and the linked-symbol Panel2 is showing,
        ' the linked context menu stays hidden even after the line above enabled it.
        If SplitContainerInsertComponent.Panel1Collapsed = True Then
            If SplitContainerLinkedSymbol.Panel2Collapsed = False Then
                HyDrawSymbolListView.ShowLinkedContextMenu = False
            End If
        End If

    End Sub

    Private Sub LblSerachColapse_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles LblSerachColapse.Click
        ExpandedLabelSearch()
    End Sub

    ''' <summary>
    ''' Listeners of ShowLinkedSymbolClicked run first; the linked-symbol context menu is hidden
    ''' afterwards.
    ''' </summary>
    Private Sub BtnShowLinkedModel_Click1(sender As Object, e As EventArgs) Handles BtnShowLinkedModel.Click
        RaiseEvent ShowLinkedSymbolClicked()
        HyDrawSymbolListView.ShowLinkedContextMenu = False
    End Sub

    ''' <summary>
    ''' Moves the selected component folder one place down. The order is swapped in the library data
    ''' first, then the node is moved in the tree; nothing happens with no selection or no next
    ''' sibling.
    ''' </summary>
    Private Sub tsmMoveDown_Click(sender As Object, e As EventArgs) Handles tsbMoveDown.Click, _
        MoveDownToolStripMenuItem.Click
        Dim strLibpath As String
        If TreeViewComponent.SelectedNode Is Nothing Then
        Else
            strLibpath = GetDataBasePathByLibraryName(SelectedLibraryName)
            Dim nxtnode = TreeViewComponent.SelectedNode.NextNode
            If nxtnode Is Nothing Then
            Else
                ' Node tags must convert to Integer folder ids; CInt throws for a tag that does
                ' not convert.
                Dim selctedNodeTag = CInt(TreeViewComponent.SelectedNode.Tag)
                Dim nextNodeTag = CInt(nxtnode.Tag)
                libMenuData = GetMenuData()
                libMenuData.ChangeNodeOrder(selctedNodeTag, nextNodeTag)
                Dim tmpNode = TreeViewComponent.SelectedNode
                ' Removing the selected node shifts the next node's index down by one. With
                ' siblings A(0), B(1), C(2), moving A down leaves B(0), C(1), and inserting at 0 +
                ' 1 gives B, A, C.
                TreeViewComponent.SelectedNode.Remove()
                ' Top-level nodes live in the TreeView's own Nodes collection; all others live in
                ' their parent's collection.
                If nxtnode.Parent Is Nothing Then
                    TreeViewComponent.Nodes.Insert(nxtnode.Index + 1, tmpNode)
                Else
                    nxtnode.Parent.Nodes.Insert(nxtnode.Index + 1, tmpNode)
                End If
                ' The moved node is reselected, and the button state is refreshed with Nothing
                ' instead of a clicked node.
                TreeViewComponent.SelectedNode = tmpNode
                SetMoveUpMoveDownButtonState(Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected component folder one place up, in the same order as move-down: data
    ''' first, then the tree.
    ''' </summary>
    Private Sub tsmMoveUp_Click(sender As Object, e As EventArgs) Handles tsbMoveUp.Click, _
        MoveUpToolStripMenuItem.Click
        Dim strLibpath As String
        If TreeViewComponent.SelectedNode Is Nothing Then
        Else
            strLibpath = GetDataBasePathByLibraryName(SelectedLibraryName)
            Dim nxtnode = TreeViewComponent.SelectedNode.PrevNode
            If nxtnode Is Nothing Then
            Else
                Dim selectedNodeTag = CInt(TreeViewComponent.SelectedNode.Tag)
                Dim nextNodeTag = CInt(nxtnode.Tag)
                libMenuData = GetMenuData()
                libMenuData.ChangeNodeOrder(selectedNodeTag, nextNodeTag)
                Dim tmpNode = TreeViewComponent.SelectedNode

                ' Removing a later node leaves the previous node's index unchanged. With A, B, C,
                ' moving C up leaves A(0), B(1), and inserting at 1 gives A, C, B.
                TreeViewComponent.SelectedNode.Remove()
                If nxtnode.Parent Is Nothing Then
                    TreeViewComponent.Nodes.Insert(nxtnode.Index, tmpNode)
                Else
                    nxtnode.Parent.Nodes.Insert(nxtnode.Index, tmpNode)
                End If
                TreeViewComponent.SelectedNode = tmpNode
                SetMoveUpMoveDownButtonState(Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bound to MouseDown rather than Click, it forwards to the subsystem list view's Add Symbol
    ''' menu item.
    ''' </summary>
    Private Sub Btn_AddSymbol_Click(sender As Object, e As EventArgs) Handles Btn_AddSymbol.MouseDown
        ListViewSusSystem.AddSymbolToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Leaving subsystem edit fixes Panel1's size. The help text follows whichever library panel is
    ''' showing.
    ''' </summary>
    Private Sub PictureBoxCloseSubsystem_Click(sender As Object, e As EventArgs) Handles PictureBoxCloseSubsystem.Click
        SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
        If SplitContainerSubSysLibrary.Panel1Collapsed = False Then
            LblHelp.Text = resManager.GetString("NavigateThroughSubSystemLibrary")
        Else
            LblHelp.Text = InsertStatusMsg
        End If
        ExpandedEditModeSubsystem(False, True)
    End Sub

    ''' <summary>
    ''' Resets the subsystem area to the search-criteria layout. Only Panel1 of each split stays
    ''' open, and the main splitter sits a DPI-scaled 30 pixels above the bottom.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SplitContainerSubsysMainBottom.Panel1Collapsed = False
        SplitContainerSubsysMainBottom.Panel2Collapsed = True
        SplitContainerSubSystemMain.Panel2Collapsed = True
        SplitContainerSubSystemMain.Panel1Collapsed = False
        SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel2
        SplitContainerSubSystemMain.SplitterDistance = SplitContainerSubSystemMain.Height -
                                                       ChangeDimValueAccordingToDPI(30, Me) '30 here is the height of
        ' PanelEditControlSubsystem that set by diagnosticd by which we collapse the panel2 of SplitContainerSubSystemMain 
        SplitContainerSubSysLibrary.Panel1Collapsed = False
        SplitContainerSubSysLibrary.Panel2Collapsed = True
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
        ' The subsystem edit panel shows only while edit mode is on (button hidden) and outside
        ' IsOpenINBE.
        If BtnEditMode.Visible = True Or IsOpenINBE() = True Then
            PanelEditControlSubsystem.Visible = False
        Else
            PanelEditControlSubsystem.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Closing the subsystem results both resets the layout to the criteria view and leaves
    ''' subsystem edit mode, in that order.
    ''' </summary>
    Private Sub PicCloseSubSysResult_Click(sender As Object, e As EventArgs) Handles PicCloseSubSysResult.Click
        Button1_Click(sender, e)
        PictureBoxCloseSubsystem_Click(sender, e)
    End Sub

#Region "Treeview DragDrop"

    ''' <summary>
    ''' A drop carries either a ListViewItem (a symbol from the list) or a TreeNode (a folder
    ''' dragged in this tree); only the format that is present yields a value.
    ''' </summary>
    Private Sub TreeViewComponent_DragDrop(sender As Object, e As DragEventArgs) _
        Handles TreeViewComponent.DragDrop

        Dim objItem As ListViewItem
        Dim objNode, ParentNode As TreeNode
        Dim libName As String = String.Empty
        Dim libDBPath As String = String.Empty
        Try


            objItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
            objNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)


            ' Drop coordinates are in screen space and must be converted to tree client
            ' coordinates before the node under the cursor is looked up; a drop outside any node
            ' does nothing.
            Dim ptScreen As Point = New Point(e.X, e.Y)
            ParentNode = TreeViewComponent.GetNodeAt(TreeViewComponent.PointToClient(ptScreen))
            If ParentNode Is Nothing Then
                Exit Sub
            End If
            Dim ParentFolderId As String = CType(ParentNode.Tag, String)
            Dim SymboldrawingName As String = String.Empty

            ' The library database path is resolved from the selected library name, then opened
            ' below the symbol library root.
            GetDatabaseNamebyLibraryName(SelectedLibraryName, libName, libDBPath)
            Dim db = New SymbolLibraryData(oUtility.SymbolLibraryPath & libDBPath)
            If Not objItem Is Nothing Then
                ' Dropping a symbol on the folder already shown does nothing. Otherwise the symbol
                ' is moved by its drawing name, the second "@" field of the item Tag (without
                ' extension), and removed from the current list.
                If (Not TreeViewComponent.SelectedNode.Tag = ParentNode.Tag) Then
                    SymboldrawingName = oUtility.GetFileName(CStr(objItem.Tag).Split("@"c)(1))
                    SymboldrawingName = oUtility.GetFileNameWithOutExt(SymboldrawingName)
                    db.UpdateSymbolFolder(SymboldrawingName, ParentFolderId)
                    LSviewMenuSymbol.ListViewExplorer.Items.Remove(objItem)
                End If
            ElseIf Not objNode Is Nothing Then
                ' Dropping a folder onto its own node is ignored; any other target asks the user
                ' for confirmation first.
                If (Not ParentFolderId = objNode.Tag) Then
                    If MsgBox(
                        resManager.GetString("AreYouSureYouWantToMoveThe") & " " & objNode.Text & " " &
                        resManager.GetString("Folder"), MsgBoxStyle.YesNo, MsgCaption) = MsgBoxResult.Yes Then
                        ' A target at the root has no parent to compare, so the move goes ahead.
                        ' Otherwise the move is refused when the target lies anywhere inside the
                        ' dragged folder's subtree.
                        If ParentNode.Parent Is Nothing Then
                            objNode.Remove()
                            ParentNode.Nodes.Add(objNode)
                            '' Update Folder Table
                            db.ChangeParentFolder(ParentFolderId, CType(objNode.Tag, String))
                        ElseIf (Not IsDescendantNode(ParentNode, objNode)) Then
                            objNode.Remove()
                            ParentNode.Nodes.Add(objNode)
                            '' Update Folder Table
                            db.ChangeParentFolder(ParentFolderId, CType(objNode.Tag, String))
                        Else
                            MsgBox(resManager.GetString("ParentFolderCanNotMoveToItsOwnChildFolder"),
                                   MsgBoxStyle.Information, MsgCaption)
                            ' A refused move still releases the database and clears the
                            ' drop-target highlight before leaving.
                            db.Dispose()
                            db = Nothing
                            DragSelectedNode.ImageIndex = 0
                            Exit Sub
                        End If
                    End If

                End If
            End If
            ' Releases the database and restores the highlight image that DragOver set. Only
            ' AutoCAD runtime exceptions are caught here; others propagate to the caller.
            db.Dispose()
            db = Nothing

            DragSelectedNode.ImageIndex = 0
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Walks up from node's parent and returns True when ancestor is met. For Root &gt; A &gt; B,
    ''' IsDescendantNode(B, A) is True after one step, while a node is not counted as its own
    ''' descendant.
    ''' </summary>
    Private Function IsDescendantNode(node As TreeNode, ancestor As TreeNode) As Boolean
        Dim current As TreeNode = node.Parent
        While current IsNot Nothing
            If current Is ancestor Then
                Return True
            End If
            current = current.Parent
        End While
        Return False
    End Function

    Private Sub TreeViewComponent_DragEnter(sender As Object, e As DragEventArgs) _
        Handles TreeViewComponent.DragEnter
        ' Every drag entering the tree is offered the Move effect, whatever data it carries.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub TreeViewComponent_DragLeave(sender As Object, e As EventArgs) _
        Handles TreeViewComponent.DragLeave
        If Not DragSelectedNode Is Nothing Then
            DragSelectedNode.ImageIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Only one node is highlighted at a time. The previous target gets image 0 back, and the node
    ''' now under the cursor gets image 2; DragDrop and DragLeave reset the same node.
    ''' </summary>
    Private Sub TreeViewComponent_DragOver(sender As Object, e As DragEventArgs) _
        Handles TreeViewComponent.DragOver
        If Not DragSelectedNode Is Nothing Then
            DragSelectedNode.ImageIndex = 0
        End If
        Dim ptScreen As Point = New Point(e.X, e.Y)
        DragSelectedNode = TreeViewComponent.GetNodeAt(TreeViewComponent.PointToClient(ptScreen))
        If Not DragSelectedNode Is Nothing Then
            DragSelectedNode.ImageIndex = 2
        End If
    End Sub

    Private Sub TreeViewComponent_ItemDrag(sender As Object, e As ItemDragEventArgs) _
        Handles TreeViewComponent.ItemDrag
        ' Starts the drag with the TreeNode itself, which DragDrop then reads as TreeNode data.
        TreeViewComponent.DoDragDrop(e.Item, DragDropEffects.Move)

    End Sub

#End Region

#Region "Treeview Node Selected"

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) _
        Handles TreeViewComponent.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Clicks within 13 pixels, scaled for DPI, to the right of the node bounds' left edge
            ' count as the expand box. For example, with Bounds.X = 40 at 100% DPI, X from 41 to
            ' 52 qualifies.
            If e.Location.X > e.Node.Bounds.X And e.Location.X < e.Node.Bounds.X + ChangeDimValueAccordingToDPI(13, Me) Then
                If e.Node.Nodes.Count > 0 And e.Clicks = 1 Then
                    ' The +- box is clicked
                    e.Node.TreeView.SelectedNode = e.Node
                    If e.Node.IsExpanded Then
                        e.Node.Collapse()
                    Else
                        e.Node.Expand()
                    End If
                    ' Expand and collapse end handling here, so the folder's contents are not
                    ' loaded and the move buttons are not refreshed.
                    ShowHideEditButtonsComponent()
                    Return
                End If
            End If

            ' Only nodes without children load symbols; parent folders just stay selectable.
            If e.Node.Nodes.Count = 0 Then

                Try
                    SelectedLibraryName = ComLibrary.Text
                    libMenuData = Nothing
                    libMenuData = GetMenuData()

                    Dim LibDbypath As String = String.Empty
                    Dim returnData As DataTable = libMenuData.GetPageData(CInt(e.Node.Tag))

                    If returnData.Rows.Count <= 0 And e.Clicks = 2 And e.Node.Nodes.Count > 0 Then
                        Return
                    Else
                        If e.Node.Tag Is Nothing Then
                            Return
                        End If

                        ' The folder id is kept in mvrComponentFolderID so
                        ' UpdateDispalyOrderComponent can reload this folder after a reorder.
                        ' PictBoxUp keeps the node for going back up.
                        mvrComponentFolderID = CType(e.Node.Tag, Integer)
                        PictBoxUp.Tag = e.Node

                        Me.TxtTreePath.Text = e.Node.FullPath
                        ToolTip1.SetToolTip(TxtTreePath, TxtTreePath.Text)
                        ' The tag is narrowed to Short here, so folder ids must lie from -32768 to
                        ' 32767 or CType throws an overflow.
                        PopulateImagesWithDisplayOrder(CType(e.Node.Tag, Short), returnData, False, "")

                        ' Switches from the tree panel to the symbol list panel.
                        SplitContainerLibrary.Panel1Collapsed = True
                        SplitContainerLibrary.Panel2Collapsed = False
                        PictBoxUp.Visible = True
                        PictBoxUp.Enabled = True
                        LSviewMenuSymbol.Visible = True
                        LblHelp.Text = InsertStatusMsg
                        SetComponentType(CType(e.Node.Tag, Integer), False)
                        ShowHideEditButtonsComponent()
                    End If


                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End If
            ' Runs for every left click that reaches here, leaf or parent, so the move buttons
            ' follow the clicked node.
            SetMoveUpMoveDownButtonState(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Stores the component type of a tree node in ComponentTypeSubSystem or ComponentTypeSymbol.
    ''' Only the first cell of the first row is used; a Nothing or empty table yields the localized
    ''' "AllComponentTypes" text.
    ''' </summary>
    Private Sub SetComponentType(ByVal NodeID As Int32, Optional IsSubsys As Boolean = False)
        Dim compoData As New HyDrawCAD_DataInterface.ComponentData
        Dim SelectedSubsysTypeId As DataTable = New DataTable
        If IsSubsys Then
            SelectedSubsysTypeId = libSubsystemMenuData.GetComponentTypeIDFromNode(NodeID)
            If Not SelectedSubsysTypeId Is Nothing Then
                If SelectedSubsysTypeId.Rows.Count = 0 Then
                    ComponentTypeSubSystem = resManager.GetString("AllComponentTypes")
                Else
                    Dim compoID As Int32 = SelectedSubsysTypeId.Rows(0).Item(0)
                    ComponentTypeSubSystem = compoData.GetCompTypeFromCompTypeID(compoID)
                End If
            Else
                ComponentTypeSubSystem = resManager.GetString("AllComponentTypes")
            End If
        Else
            SelectedSubsysTypeId = libMenuData.GetComponentTypeIDFromNode(NodeID)

            If Not SelectedSubsysTypeId Is Nothing Then
                If SelectedSubsysTypeId.Rows.Count = 0 Then
                    ComponentTypeSymbol = resManager.GetString("AllComponentTypes")
                Else
                    Dim compoID As Int32 = SelectedSubsysTypeId.Rows(0).Item(0)
                    ComponentTypeSymbol = compoData.GetCompTypeFromCompTypeID(compoID)
                End If
            Else
                ComponentTypeSymbol = resManager.GetString("AllComponentTypes")
            End If
        End If

    End Sub

#End Region

#Region "LibraryExplorer, ListView Order Change"

    ''' <summary>
    ''' Each drawing's display order is its index in the array received, so ["P1", "V2"] stores P1 =
    ''' 0 and V2 = 1. The current folder is then reloaded and redrawn, and the menu data is
    ''' disposed.
    ''' </summary>
    Private Sub UpdateDispalyOrderComponent(DrawingNames() As String)
        libMenuData = Nothing
        libMenuData = GetMenuData()

        For i As Integer = 0 To DrawingNames.Length - 1
            libMenuData.UpdateDisplayOrder(i, DrawingNames(i))
        Next i
        Dim DTUpdatedTable As DataTable = libMenuData.GetPageData(mvrComponentFolderID)
        PopulateImagesWithDisplayOrder(CType(mvrComponentFolderID, Short), DTUpdatedTable, False, "")
        libMenuData.Dispose()
        libMenuData = Nothing
    End Sub

    ''' <summary>
    ''' Writes the subsystem display orders the same way but does not reload the list.
    ''' </summary>
    Private Sub UpdateDispalyOrderSubsystem(DrawingNames() As String)

        libSubsystemMenuData = GetSubsystemMenuData()
        For i As Integer = 0 To DrawingNames.Length - 1
            libSubsystemMenuData.UpdateDisplayOrder(i, DrawingNames(i))
        Next i
        libSubsystemMenuData.Dispose()
        libSubsystemMenuData = Nothing
    End Sub

    ''' <summary>
    ''' The OrderChanged event's flag decides which library table receives the new order.
    ''' </summary>
    Private Sub AfterListViewOrderChange(ByVal DrawingNames() As String, ByVal isSubsystem As Boolean) _
        Handles LSviewMenuSymbol.OrderChanged
        If isSubsystem Then
            UpdateDispalyOrderSubsystem(DrawingNames)
        Else
            UpdateDispalyOrderComponent(DrawingNames)
        End If
    End Sub

    Private Sub ToolStripPort_ItemClicked(ByVal sender As Object, _
                                          ByVal e As ToolStripItemClickedEventArgs) Handles ToolStripPort.ItemClicked
    End Sub

    Private Sub DGVBaseModels_CellClick(ByVal sender As Object, _
                                        ByVal e As DataGridViewCellEventArgs) Handles DGVBaseModels.CellClick
        ' Marks the current selection as user-made, for the SelectionChanged handler.
        RowSelectedProgramatically = False
    End Sub

    Private Sub MetroTextBoxSubsysSearch_ButtonClick(sender As Object, e As EventArgs) _
        Handles MetroTextBoxSubsysSearch.ButtonClick
        ' The subsystem search box mirrors the component one, and rebuilds the "Subsystems" tree
        ' when a tree search is cleared.
        SearchSubSysComponentType()
    End Sub

    Private Sub MetroTextBoxSubsysSearch_KeyUp(sender As Object, e As KeyEventArgs) _
        Handles MetroTextBoxSubsysSearch.KeyUp
        If e.KeyCode = Keys.Return Then
            SearchSubSysComponentType()
        End If
    End Sub

    Private Sub MetroTextBoxSubsysSearch_TextChanged(sender As Object, e As EventArgs) _
        Handles MetroTextBoxSubsysSearch.TextChanged
        SearchSubSysComponentType()
        If MetroTextBoxSubsysSearch.Text.Trim = "" Then
            If IsCompTypeTreeSearch = True Then
                PopulateSubSystemTreeView("Subsystems")
                IsCompTypeTreeSearch = False
            End If
        End If
    End Sub

    Private Sub MetroTextBoxSubsysSearch_ClearClicked() Handles MetroTextBoxSubsysSearch.ClearClicked
        If IsCompTypeTreeSearch = True Then
            PopulateSubSystemTreeView("Subsystems")
            IsCompTypeTreeSearch = False
        End If
    End Sub

    Private Sub Btn_AddPort_Click(sender As Object, e As MouseEventArgs) Handles Btn_AddPort.MouseDown

    End Sub

#End Region

    ''' <summary>
    ''' Moves the selected subsystem folder up, with the same data-then-tree steps and index rule as
    ''' the component move-up.
    ''' </summary>
    Private Sub MoveUpToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) _
        Handles MoveUpToolStripMenuItemSubSys.Click, tsbMoveUpFolderSubsystem.Click
        Dim strLibpath As String
        If TreeViewSubSystem.SelectedNode Is Nothing Then
        Else
            strLibpath = GetDataBasePathByLibraryName(LibraryName)
            Dim nxtnode = TreeViewSubSystem.SelectedNode.PrevNode
            If nxtnode Is Nothing Then
            Else
                Dim selectedNodeTag = CInt(TreeViewSubSystem.SelectedNode.Tag)
                Dim nextNodeTag = CInt(nxtnode.Tag)
                libSubsystemMenuData = GetSubsystemMenuData()
                libSubsystemMenuData.ChangeNodeOrder(selectedNodeTag, nextNodeTag)

                Dim tmpNode = TreeViewSubSystem.SelectedNode
                TreeViewSubSystem.SelectedNode.Remove()
                If nxtnode.Parent Is Nothing Then
                    TreeViewSubSystem.Nodes.Insert(nxtnode.Index, tmpNode)
                Else
                    nxtnode.Parent.Nodes.Insert(nxtnode.Index, tmpNode)
                End If
                TreeViewSubSystem.SelectedNode = tmpNode
                SetMoveUpMoveDownButtonStateSubsys(Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected subsystem folder down; the next node's index falls by one after removal,
    ''' hence the insert at Index + 1.
    ''' </summary>
    Private Sub MoveDownToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) _
        Handles MoveDownToolStripMenuItemSubSys.Click, tsbMoveDownFolderSubsystem.Click
        Dim strLibpath As String
        If TreeViewSubSystem.SelectedNode Is Nothing Then
        Else
            strLibpath = GetDataBasePathByLibraryName(LibraryName)
            Dim nxtnode = TreeViewSubSystem.SelectedNode.NextNode
            If nxtnode Is Nothing Then
            Else
                Dim selctedNodeTag = CInt(TreeViewSubSystem.SelectedNode.Tag)
                Dim nextNodeTag = CInt(nxtnode.Tag)
                libSubsystemMenuData = GetSubsystemMenuData()
                libSubsystemMenuData.ChangeNodeOrder(selctedNodeTag, nextNodeTag)

                Dim tmpNode = TreeViewSubSystem.SelectedNode
                TreeViewSubSystem.SelectedNode.Remove()
                If nxtnode.Parent Is Nothing Then
                    TreeViewSubSystem.Nodes.Insert(nxtnode.Index + 1, tmpNode)
                Else
                    nxtnode.Parent.Nodes.Insert(nxtnode.Index + 1, tmpNode)
                End If
                TreeViewSubSystem.SelectedNode = tmpNode
                SetMoveUpMoveDownButtonStateSubsys(Nothing)
            End If
        End If
    End Sub

    Private Sub Btn_AddSymbol_Click(sender As Object, e As MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Gives ToolStrip1 focus as soon as the mouse rests over it.
    ''' </summary>
    Private Sub ToolStrip1_MouseHover(sender As Object, e As EventArgs) Handles ToolStrip1.MouseHover
        ToolStrip1.Focus()
    End Sub

    ''' <summary>
    ''' Acts only while the grid has focus. The current flag is passed on and then reset to True, so
    ''' later selection changes count as programmatic until CellClick clears the flag again.
    ''' </summary>
    Private Sub DGVBaseModels_SelectionChanged(sender As Object, e As EventArgs) Handles DGVBaseModels.SelectionChanged
        If DGVBaseModels.Focused Then

            If (DGVBaseModels.SelectedRows.Count > 0) Then
                DGVBaseModels_MouseClick1(RowSelectedProgramatically)
            End If
            RowSelectedProgramatically = True
        End If
    End Sub

End Class
