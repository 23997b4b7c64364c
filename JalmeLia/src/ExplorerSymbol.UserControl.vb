' Manages the folder tree, symbol and port buttons, tree drawing and the search button of a symbol
' library explorer. Each folder node's Tag holds a numeric folder ID, which the create, rename and
' delete dialogs and the library data layer all use. Button and menu states are recomputed from
' the current selection, the edit mode, and whether the library is a child library. Several
' toolbar buttons forward to menu items on list view controls through PerformClick, forcing the
' item enabled first because a disabled item ignores PerformClick. The search button clears
' earlier search state and then sends control to an online fetch, a model code search or a plain
' symbol search.
Imports System.Runtime.Versioning
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_LicenseCheck
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunctions
Imports HyDrawCAD_Connections
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Exception
Imports HyDrawCAD_SymbolEditor
Imports MetroFramework
Imports VestLocalization

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Button List View Popup Menu"

    Private Sub CreateNewFolder(sender As Object, e As EventArgs) Handles AddNewFolderToolStripMenuItem.Click, tsbAddNewFolder.Click, Btn_AddNewFolder_Component.Click
        ' The resource manager is set on the dialog type before an instance is built, so the new
        ' dialog is created with it in place.
        FNewUserMenuItem.SetResourceManager(resManager)

        Dim NewFolder As New FNewUserMenuItem
        Dim NewNode As TreeNode

        ' Passes the selected folder's ID as the parent; with no selection, the dialog keeps its
        ' own default parent ID.
        If TreeViewComponent.SelectedNode IsNot Nothing Then NewFolder.ParentNodeID = TreeViewComponent.SelectedNode.Tag
        NewFolder.LibraryName = ComLibrary.Text.Trim
        If NewFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A positive parent ID means the folder was created under the selected node, so the
            ' new node is added there and the parent is expanded to show it; otherwise it becomes
            ' a root node.
            If NewFolder.ParentNodeID > 0 Then
                NewNode = TreeViewComponent.SelectedNode.Nodes.Add(NewFolder.TextBoxNodeName.Text)
                TreeViewComponent.SelectedNode.Expand()

                TreeViewComponent.SelectedNode = NewNode
            Else
                NewNode = TreeViewComponent.Nodes.Add(NewFolder.TextBoxNodeName.Text)
                TreeViewComponent.SelectedNode = NewNode
            End If

            ' Later rename, delete and move calls read the folder ID from this Tag;
            ' DeleteFolderAndContents converts it with CInt, so it must stay numeric.
            NewNode.Tag = NewFolder.NodeID

            ' A folder is now selected, so rename and delete become usable whatever state they
            ' were in before.
            tsbRenameFolder.Enabled = True
            tsbDeleteFolderBut.Enabled = True
            Btn_RenameFolder_Component.Enabled = True
            Btn_DeleteFolder_Component.Enabled = True

            ' The new node is the last child of its parent, so it must not be allowed to move
            ' down; recomputing the state handles this.
            SetMoveUpMoveDownButtonState()

        End If
    End Sub

    ''' <summary>
    ''' The current label, the folder ID and, for non-root nodes, the parent ID go to the edit
    ''' dialog; root nodes leave the parent ID unset.
    ''' </summary>
    Private Sub RenameFolder(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click, tsbRenameFolder.Click, Btn_RenameFolder_Component.Click
        Dim EditFolder As FEditUserMenuItem
        If TreeViewComponent.SelectedNode IsNot Nothing Then
            FEditUserMenuItem.SetResourceManager(resManager)
            EditFolder = New FEditUserMenuItem(TreeViewComponent.SelectedNode.Text)
            If TreeViewComponent.SelectedNode IsNot Nothing Then EditFolder.NodeID = TreeViewComponent.SelectedNode.Tag
            If TreeViewComponent.SelectedNode.Parent IsNot Nothing Then
                EditFolder.ParentNodeID = TreeViewComponent.SelectedNode.Parent.Tag
            End If
            EditFolder.LibraryName = ComLibrary.Text.Trim

            EditFolder.ShowDialog()
            ' The tree label changes only when the dialog reports that OK was clicked, so a cancel
            ' leaves the node text as it was.
            If EditFolder.IsButtonOKClicked Then TreeViewComponent.SelectedNode.Text = EditFolder.TextBoxName.Text
        End If
    End Sub

    ''' <summary>
    ''' The confirmation text is the localized prefix, the folder name and the localized suffix
    ''' joined with spaces.
    ''' </summary>
    Private Sub tsbDeleteFolder(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click, tsbDeleteFolderBut.Click, Btn_DeleteFolder_Component.Click
        If TreeViewComponent.SelectedNode IsNot Nothing Then
            If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheFolder") & " " & TreeViewComponent.SelectedNode.Text _
                      & " " & resManager.GetString("AndItsContents"), MsgBoxStyle.YesNo, resManager.GetString("LibraryExplorer")) = MsgBoxResult.Yes Then
                ' Data is deleted before the node leaves the tree, because the recursive delete
                ' walks this node's children to reach their folder IDs.
                DeleteFolderAndContents(TreeViewComponent.SelectedNode)
                TreeViewComponent.Nodes.Remove(TreeViewComponent.SelectedNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes depth first, children before their parent. For example, a folder A with children B
    ''' and C is deleted in the order B, C, A.
    ''' </summary>
    Private Sub DeleteFolderAndContents(Node As TreeNode)
        If Node.Nodes.Count > 0 Then
            For i = 0 To Node.Nodes.Count - 1
                DeleteFolderAndContents(Node.Nodes(i))
            Next
        End If
        ' Both paths are formed by appending the library's relative path straight onto the base
        ' library path, with no separator added in between.
        Dim strDatabasePath As String = GetDataBasePathByLibraryName(ComLibrary.Text.Trim)
        strDatabasePath = oUtility.SymbolLibraryPath & strDatabasePath
        Dim strSymbolPath As String = GetSymbolLibraryPathByLibraryName(ComLibrary.Text.Trim)
        strSymbolPath = oUtility.SymbolLibraryPath & strSymbolPath
        ' Each call opens its own library data object and disposes it after deleting one folder. A
        ' tree of n folders therefore opens and closes the database n times.
        Dim oSymTable As New SymbolLibraryData(strDatabasePath)
        ' CInt on the Tag throws if a node's Tag is not numeric, which stops the recursion partway
        ' through.
        oSymTable.DeleteFolderAndSymbol(CInt(Node.Tag), strSymbolPath, ComLibrary.Text.Trim)
        If Not oSymTable Is Nothing Then
            oSymTable.Dispose()
            oSymTable = Nothing
        End If

    End Sub

    Private Sub TreeView1_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeViewComponent.MouseUp
        Dim node As TreeNode
        ' Selects whatever lies under the pointer, including Nothing. Clicking empty space
        ' therefore clears the selection, and the later branches then see no node.
        node = TreeViewComponent.GetNodeAt(e.X, e.Y)
        TreeViewComponent.SelectedNode = node

        ' A right click prepares the context menu items; a left click updates the toolbar buttons
        ' instead.
        If e.Button = MouseButtons.Right Then
            If node Is Nothing Then
                RenameToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
                ExpandToolStripMenuItem.Enabled = False
                CollapseToolStripMenuItem.Enabled = False
                UpdateToolStripMenuItem.Enabled = False
                Btn_RenameFolder_Component.Enabled = False
                Btn_DeleteFolder_Component.Enabled = False
                ' In a child library, folders can be renamed but never added or deleted.
                If ChildLibrary Then
                    AddNewFolderToolStripMenuItem.Enabled = False
                Else
                    AddNewFolderToolStripMenuItem.Enabled = True
                End If

            Else

                RenameToolStripMenuItem.Enabled = True
                Btn_RenameFolder_Component.Enabled = True
                If ChildLibrary Then
                    AddNewFolderToolStripMenuItem.Enabled = False
                    DeleteToolStripMenuItem.Enabled = False
                    Btn_AddNewFolder_Component.Enabled = False
                    Btn_DeleteFolder_Component.Enabled = False
                Else
                    AddNewFolderToolStripMenuItem.Enabled = True
                    DeleteToolStripMenuItem.Enabled = True
                    Btn_AddNewFolder_Component.Enabled = True
                    Btn_DeleteFolder_Component.Enabled = True
                End If

                ' Expand is offered only for a collapsed node that has children, and Collapse only
                ' for an expanded node that has children. A leaf node gets neither.
                If Not (node.IsExpanded) Then
                    If node.Nodes.Count = 0 Then
                        ExpandToolStripMenuItem.Enabled = False
                    Else
                        ExpandToolStripMenuItem.Enabled = True
                    End If
                Else
                    ExpandToolStripMenuItem.Enabled = False
                End If

                If node.IsExpanded Then
                    If node.Nodes.Count = 0 Then
                        CollapseToolStripMenuItem.Enabled = False
                    Else
                        CollapseToolStripMenuItem.Enabled = True
                    End If
                Else
                    CollapseToolStripMenuItem.Enabled = False
                End If

                UpdateToolStripMenuItem.Enabled = True

            End If

            ' The folder context menu appears only when the edit mode button's Tag is True and
            ' IsOpenINBE is false. In every other case an empty menu is assigned, so a right click
            ' shows nothing.
            If BtnEditMode.Tag = True Then
                If Not IsOpenINBE() Then
                    TreeViewComponent.ContextMenuStrip = ContextMenuStripFolder
                    SetMoveUpMoveDownButtonState()
                Else
                    TreeViewComponent.ContextMenuStrip = New ContextMenuStrip
                End If
            Else
                TreeViewComponent.ContextMenuStrip = New ContextMenuStrip
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            ' The left click path sets the move buttons directly only when nothing is selected;
            ' with a selection, it leaves them as they were last computed.
            If TreeViewComponent.SelectedNode Is Nothing Then
                tsbRenameFolder.Enabled = False
                tsbDeleteFolderBut.Enabled = False
                tsbFolderSeperator.Enabled = False
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
            Else
                tsbRenameFolder.Enabled = True
                Btn_RenameFolder_Component.Enabled = True
                If ChildLibrary Then
                    Btn_DeleteFolder_Component.Enabled = False
                    Btn_AddNewFolder_Component.Enabled = False
                    tsbDeleteFolderBut.Enabled = False
                    tsbAddNewFolder.Enabled = False
                Else
                    Btn_DeleteFolder_Component.Enabled = True
                    Btn_AddNewFolder_Component.Enabled = True
                    tsbDeleteFolderBut.Enabled = True
                    tsbAddNewFolder.Enabled = True
                End If
                tsbFolderSeperator.Enabled = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the given node, or the current selection when none is passed. With neither, all four
    ''' move controls are disabled. For three siblings, the middle one enables both moves, the first
    ''' enables only down, and the last enables only up.
    ''' </summary>
    Private Sub SetMoveUpMoveDownButtonState(Optional oTreeNode As TreeNode = Nothing)
        If oTreeNode Is Nothing Then
            oTreeNode = TreeViewComponent.SelectedNode
            If oTreeNode Is Nothing Then
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
                MoveUpToolStripMenuItem.Enabled = False
                MoveDownToolStripMenuItem.Enabled = False
                Exit Sub
            End If
        End If

        ' Child nodes are placed through their parent's FirstNode and LastNode, and an only child
        ' disables both moves. Root nodes are placed through PrevNode and NextNode, so a single
        ' root also ends with both moves disabled.
        If oTreeNode.Parent IsNot Nothing Then
            If oTreeNode.Parent.Nodes.Count = 1 Then
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
                MoveUpToolStripMenuItem.Enabled = False
                MoveDownToolStripMenuItem.Enabled = False
            Else
                If oTreeNode.Parent.FirstNode.Equals(oTreeNode) Then
                    tsbMoveUp.Enabled = False
                    MoveUpToolStripMenuItem.Enabled = False
                Else
                    tsbMoveUp.Enabled = True
                    MoveUpToolStripMenuItem.Enabled = True
                End If
                If oTreeNode.Parent.LastNode.Equals(oTreeNode) Then
                    tsbMoveDown.Enabled = False
                    MoveDownToolStripMenuItem.Enabled = False
                Else
                    tsbMoveDown.Enabled = True
                    MoveDownToolStripMenuItem.Enabled = True
                End If
            End If

        Else
            If oTreeNode.NextNode Is Nothing Then
                tsbMoveDown.Enabled = False
                MoveDownToolStripMenuItem.Enabled = False
            Else
                tsbMoveDown.Enabled = True
                MoveDownToolStripMenuItem.Enabled = True
            End If

            If oTreeNode.PrevNode Is Nothing Then
                tsbMoveUp.Enabled = False
                MoveUpToolStripMenuItem.Enabled = False
            Else
                tsbMoveUp.Enabled = True
                MoveUpToolStripMenuItem.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the same placement rules to the subsystem tree and its own buttons and menu items; a
    ''' change to one version should be matched in the other.
    ''' </summary>
    Private Sub SetMoveUpMoveDownButtonStateSubsys(Optional oTreeNode As TreeNode = Nothing)
        If oTreeNode Is Nothing Then
            oTreeNode = TreeViewSubSystem.SelectedNode
            If oTreeNode Is Nothing Then
                tsbMoveUpFolderSubsystem.Enabled = False
                tsbMoveDownFolderSubsystem.Enabled = False
                MoveUpToolStripMenuItemSubSys.Enabled = False
                MoveDownToolStripMenuItemSubSys.Enabled = False
                Exit Sub
            End If
        End If

        If oTreeNode.Parent IsNot Nothing Then
            If oTreeNode.Parent.Nodes.Count = 1 Then
                tsbMoveUpFolderSubsystem.Enabled = False
                tsbMoveDownFolderSubsystem.Enabled = False
                MoveUpToolStripMenuItemSubSys.Enabled = False
                MoveDownToolStripMenuItemSubSys.Enabled = False
            Else
                If oTreeNode.Parent.FirstNode.Equals(oTreeNode) Then
                    tsbMoveUpFolderSubsystem.Enabled = False
                    MoveUpToolStripMenuItemSubSys.Enabled = False
                Else
                    tsbMoveUpFolderSubsystem.Enabled = True
                    MoveUpToolStripMenuItemSubSys.Enabled = True
                End If
                If oTreeNode.Parent.LastNode.Equals(oTreeNode) Then
                    tsbMoveDownFolderSubsystem.Enabled = False
                    MoveDownToolStripMenuItemSubSys.Enabled = False
                Else
                    tsbMoveDownFolderSubsystem.Enabled = True
                    MoveDownToolStripMenuItemSubSys.Enabled = True
                End If
            End If
        Else
            If oTreeNode.NextNode Is Nothing Then
                tsbMoveDownFolderSubsystem.Enabled = False
                MoveDownToolStripMenuItemSubSys.Enabled = False
            Else
                tsbMoveDownFolderSubsystem.Enabled = True
                MoveDownToolStripMenuItemSubSys.Enabled = True
            End If

            If oTreeNode.PrevNode Is Nothing Then
                tsbMoveUpFolderSubsystem.Enabled = False
                MoveUpToolStripMenuItemSubSys.Enabled = False
            Else
                tsbMoveUpFolderSubsystem.Enabled = True
                MoveUpToolStripMenuItemSubSys.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region "Search"

    Private Sub butPortDataclear_Click_1(sender As Object, e As EventArgs) Handles butPortDataclear.Click
        ' Clears the port selection and drops the cached port size list, so the next search starts
        ' with no port filter.
        ClearPortSelection()
        oPortSizeList = Nothing
    End Sub

    ''' <summary>
    ''' Rereads the drawing settings from the active document on every call, updating the shared
    ''' DrawingSettings field. Only the symbol with the given ObjectId is changed, and only when the
    ''' color change setting is on.
    ''' </summary>
    Private Sub SetSymbolColorPerSetting(ByVal SymbolID As ObjectId)
        Dim oLayerSettings As New LayerSettings
        DrawingSettings = CUtility.ReadData(oActiveDocument)

        If DrawingSettings.ChangeSymbolColor Then
            oLayerSettings.ChangeSymbolToNonColorForInsert(oActiveDocument, SymbolID)
        End If

    End Sub

    ''' <summary>
    ''' Same setting check as the overload above, but the change is applied to the whole active
    ''' document rather than to one inserted symbol.
    ''' </summary>
    Private Sub SetSymbolColorPerSetting()
        Dim oLayerSettings As New LayerSettings
        DrawingSettings = CUtility.ReadData(oActiveDocument)

        If DrawingSettings.ChangeSymbolColor Then
            oLayerSettings.ChangeSymbolToNonColor(oActiveDocument)
        End If

    End Sub

    Private Sub tsbAddNewSymbol_Click(sender As Object, e As EventArgs) Handles Btn_BuildNewSymbol_Component.Click
        ' Unlike the edit and delete buttons, this does not force the menu item enabled, so the
        ' click has no effect while that item is disabled.
        LSviewMenuSymbol.BuildNewSymbolToolStripMenuItem.PerformClick()
    End Sub

    Private Sub tsbEditSymbol_Click(sender As Object, e As EventArgs) Handles Btn_EditSymbol_Component.Click
        ' The menu item may be disabled by the list view's own selection logic, and PerformClick
        ' on a disabled item does nothing.
        If Not LSviewMenuSymbol.EditSymbolToolStripMenuItem.Enabled Then
            LSviewMenuSymbol.EditSymbolToolStripMenuItem.Enabled = True
        End If
        LSviewMenuSymbol.EditSymbolToolStripMenuItem.PerformClick()
    End Sub

    Private Sub BtnEditSymbolFromEdit_Click(sender As Object, e As EventArgs) Handles BtnEditSymbolFromSearch.Click
        ' The searched-symbol flag is set before the click, so it is already in place when the
        ' menu item's handler runs. The button then stays disabled until something enables it
        ' again.
        LsSearchedSymbol.IsSeachedSymbol = True
        LsSearchedSymbol.EditSymbolToolStripMenuItem.PerformClick()
        BtnEditSymbolFromSearch.Enabled = False
    End Sub

    Private Sub tsbDeleteSymbol_Click(sender As Object, e As EventArgs) Handles Btn_DeleteSymbol_Component.Click
        If Not LSviewMenuSymbol.DeleteSymbolToolStripMenuItem.Enabled Then
            LSviewMenuSymbol.DeleteSymbolToolStripMenuItem.Enabled = True
        End If
        LSviewMenuSymbol.DeleteSymbolToolStripMenuItem.PerformClick()
        ' After the delete, the button states are refreshed, passing whether any list item is
        ' still selected.
        If LSviewMenuSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
            LSviewMenuSymbol_ControlListViewClick(Nothing, True, False)
        Else
            LSviewMenuSymbol_ControlListViewClick(Nothing, False, False)
        End If
    End Sub

    Private Sub BtnDeleteSymbolFromSearch_Click(sender As Object, e As EventArgs) Handles BtnDeleteSymbolFromSearch.Click
        If Not LsSearchedSymbol.DeleteSymbolToolStripMenuItem.Enabled Then
            LsSearchedSymbol.DeleteSymbolToolStripMenuItem.Enabled = True
        End If
        LsSearchedSymbol.DeleteSymbolToolStripMenuItem.PerformClick()
        ' Same refresh as for the main symbol list, applied to the search result list.
        If LsSearchedSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
            LSviewSearchedSymbol_ControlListViewClick(Nothing, True, False)
        Else
            LSviewSearchedSymbol_ControlListViewClick(Nothing, False, False)
        End If
    End Sub

#End Region

#Region "Draw"

    Private Sub TreeViewComponent_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles TreeViewComponent.DrawNode
        ' Bound is a copy of the node rectangle, so the changes below only affect where things are
        ' drawn and never the node's layout.
        Dim bound As Rectangle = e.Node.Bounds
        If e.Node.IsSelected Then
            ' The highlight is widened by 10 and shifted 35 right, in units scaled for DPI, so it
            ' sits behind the text and not the icons. X is then restored so the icons use the
            ' original position.
            bound.Width += ChangeDimValueAccordingToDPI(10, Me)
            bound.X += ChangeDimValueAccordingToDPI(35, Me)
            Dim x As Integer = bound.Left
            Dim myBrush As New SolidBrush(Color.LightSkyBlue)
            e.Graphics.FillRectangle(myBrush, bound)
            bound.X -= ChangeDimValueAccordingToDPI(35, Me)
        End If
        ' This stays 0, so the text rectangle keeps the node's own height.
        Dim increaseHeight As Double = 0
        If e.Node.Nodes.Count > 0 Then

            ' For a node with children, the expand or collapse icon goes 1 unit left and 2 down of
            ' the node origin, and the folder icon goes 17 right.
            Dim myPoint As New Point(bound.Location.X - ChangeDimValueAccordingToDPI(1, Me), bound.Location.Y + ChangeDimValueAccordingToDPI(2, Me))
            Dim myImage As Image = Nothing

            ' Nodes with empty bounds (not laid out) get no icons and no text at all; a root
            ' node may start at X 0 (Mono, no root lines).
            If Not e.Node.Bounds.IsEmpty Then
                If e.Node.IsExpanded OrElse e.Node.Nodes.Count < 1 Then
                    myImage = My.Resources.collapse_16
                Else
                    myImage = My.Resources.expand_16
                End If

                Dim g As Graphics = Graphics.FromImage(myImage)
                Dim hFrankenGrafic As IntPtr = g.GetHdc()
                g.ReleaseHdc()
                e.Graphics.DrawImage(myImage, myPoint)

                Dim myPoint1 As New Point(bound.Location.X + ChangeDimValueAccordingToDPI(17, Me), bound.Location.Y + ChangeDimValueAccordingToDPI(2, Me))
                Dim myImage1 As Image
                ' The open folder icon marks the selected node, not the expanded one.
                If e.Node.IsSelected Then
                    myImage1 = My.Resources.Open_standing_folder_16
                Else
                    myImage1 = My.Resources.Closed_standing_folder_16
                End If

                g = Graphics.FromImage(myImage1)
                hFrankenGrafic = g.GetHdc()
                g.ReleaseHdc()
                e.Graphics.DrawImage(myImage1, myPoint1)

                Dim gg As Font = e.Node.NodeFont

                ' A node with no font of its own is drawn with the tree's font.
                If gg Is Nothing Then gg = TreeViewComponent.Font

                Dim gr As Brush = SystemBrushes.WindowText

                Dim newRect As Rectangle = bound
                newRect.Width += ChangeDimValueAccordingToDPI(100, Me)
                newRect.Height += increaseHeight
                ' The rectangle is widened by 100 and then inflated by -35 on each side. In
                ' unscaled units, the text starts 35 right of the node origin, past both icons,
                ' and is 30 wider than the node bounds.
                e.Graphics.DrawString(e.Node.Text, gg, gr, Rectangle.Inflate(newRect, ChangeDimValueAccordingToDPI(-35, Me), 0))

            End If
        Else

            ' A leaf node gets only the folder icon, at the same 17 unit offset, and no expand or
            ' collapse glyph.
            If Not e.Node.Bounds.IsEmpty Then
                Dim myPoint As New Point(bound.Location.X + ChangeDimValueAccordingToDPI(17, Me), bound.Location.Y + ChangeDimValueAccordingToDPI(2, Me))

                Dim myImage1 As Image
                If e.Node.IsSelected Then
                    myImage1 = My.Resources.Open_standing_folder_16
                Else
                    myImage1 = My.Resources.Closed_standing_folder_16
                End If

                e.Graphics.DrawImage(myImage1, myPoint)

                Dim gg As Font = e.Node.NodeFont


                If gg Is Nothing Then gg = TreeViewComponent.Font

                Dim gr As Brush = SystemBrushes.WindowText

                Dim newRect As Rectangle = bound
                newRect.Width += ChangeDimValueAccordingToDPI(100, Me)
                newRect.Height += increaseHeight

                e.Graphics.DrawString(e.Node.Text, gg, gr, Rectangle.Inflate(newRect, ChangeDimValueAccordingToDPI(-35, Me), 0))
            End If
        End If
    End Sub

#End Region

    Public Sub SearchUsingLibrary()
        ' Replaces the shared utility object, and then labels the local data radio button as the
        ' local or the corporate database, depending on its IsLocalData flag.
        oUtility = New CUtility
        If oUtility.IsLocalData Then
            Me.rbLocalComponentData.Text = resManager.GetString("MyLocalDatabase")
        Else
            Me.rbLocalComponentData.Text = resManager.GetString("MyCorporateDatabase")
        End If
    End Sub

#Region "Port"

    Private Sub ToolStripPortEdit_Click(sender As Object, e As EventArgs) Handles Btn_EditPort.Click
        If Not ListViewPort.EditSymbolToolStripMenuItem.Enabled Then
            ListViewPort.EditSymbolToolStripMenuItem.Enabled = True
        End If
        ' Every port button sets SearchedFrom to "PORT" before performing the click, so the list
        ' view's handler sees a port context.
        ListViewPort.SearchedFrom = "PORT"
        ListViewPort.EditSymbolToolStripMenuItem.PerformClick()

    End Sub

    Private Sub ToolStripPortDelete_Click(sender As Object, e As EventArgs) Handles Btn_DeletePort.Click
        If Not ListViewPort.DeleteSymbolToolStripMenuItem.Enabled Then
            ListViewPort.DeleteSymbolToolStripMenuItem.Enabled = True
        End If
        ListViewPort.SearchedFrom = "PORT"
        ListViewPort.DeleteSymbolToolStripMenuItem.PerformClick()
        ' After a delete, edit and delete stay enabled only if a port item is still selected.
        If ListViewPort.ListViewExplorer.SelectedItems.Count > 0 Then
            Btn_EditPort.Enabled = True
            Btn_DeletePort.Enabled = True
        Else
            Btn_EditPort.Enabled = False
            Btn_DeletePort.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' This is wired to MouseDown, so it runs on a press of any mouse button and not on a completed
    ''' click.
    ''' </summary>
    Private Sub Btn_AddPort_Click(sender As Object, e As EventArgs) Handles Btn_AddPort.MouseDown
        If Not ListViewPort.AddSymbolToolStripMenuItem.Enabled Then
            ListViewPort.AddSymbolToolStripMenuItem.Enabled = True
        End If
        ListViewPort.SearchedFrom = "PORT"
        ListViewPort.AddSymbolToolStripMenuItem.PerformClick()

    End Sub
    Private Sub Btn_BuildNewPort_Click(sender As Object, e As EventArgs) Handles Btn_BuildNewPort.Click
        If Not ListViewPort.BuildNewSymbolToolStripMenuItem.Enabled Then
            ListViewPort.BuildNewSymbolToolStripMenuItem.Enabled = True
        End If
        ListViewPort.SearchedFrom = "PORT"
        ListViewPort.BuildNewSymbolToolStripMenuItem.PerformClick()
    End Sub
    Private Sub CombCompGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CombCompGroup.SelectedIndexChanged
        ' Changing the group refills the component type list from the source chosen by the local
        ' data radio button, and then rechecks whether search may be enabled.
        PopulateComponentType(rbLocalComponentData.Checked, False)
        ButtonSearchEnable()
    End Sub

    Private Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click
        ' Resets linked-symbol state, the model code and the component type ID list, so nothing
        ' from an earlier search carries over.
        LinkedSymbolTableClick = False
        CompTypeIDList = Nothing
        SelectedModelCode = String.Empty
        IsLinkedSymbolPopulate = False
        HyDrawSymbolListView.ShowLinkedContextMenu = True

        PictureBoxClrSymbolSearch.Enabled = False
        Dim sTempString As String
        sTempString = TextModelCode.Text.Trim

        Dim GetSearchCriteria As Boolean = False
        Try
            Cursor.Current = Cursors.WaitCursor

            BaseSearchDataTable = Nothing

            DrawingSettings = CUtility.ReadData(oActiveDocument)

            ' When the filter data call returns True, the online fetch alone serves the search and
            ' the method returns.
            GetSearchCriteria = GetComponentTypeFilterData()
            If GetSearchCriteria Then
                GetOnlineComponents(False)
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' CompTypeIDList was cleared above, so it is non-Nothing here only if a call after
            ' that point filled it. When it is still empty, the online fetch runs with
            ' FPTComponentsFetched False and the flag is set True afterwards.
            If CompTypeIDList Is Nothing Then
                FPTComponentsFetched = False
                GetOnlineComponents(False)
                FPTComponentsFetched = True
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            SearchWithModelCode(sTempString)

            ' With an empty model code and the manufacturer shown as "None", a plain symbol search
            ' runs. Otherwise, the model code search result stands, and the result view is closed
            ' when that table is missing or has no rows.
            If sTempString.Trim = "" And CheckedComboBoxManufacturer.Text = "None" Then
                SearchSymbols()
            Else
                If BaseSearchDataTable Is Nothing Then
                    CloseSearchResult()
                Else
                    If BaseSearchDataTable.Rows.Count = 0 Then CloseSearchResult()

                End If
            End If

            Cursor.Current = Cursors.Default

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            CloseSearchResult()

            Cursor.Current = Cursors.Default
        End Try

        ' The cursor is reset on every path that reaches the end, even after the reset inside the
        ' try block.
        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Class
