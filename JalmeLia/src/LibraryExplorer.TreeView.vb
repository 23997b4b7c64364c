' Loads symbol-library menu data into tree views and a symbol search list, and tracks selection
' changes in whichever AutoCAD drawing is active. Document-manager events attach the Editor's
' selection handlers to the active document and detach them when it deactivates or closes; the
' IsSelectionAddedHandler flag records whether they are currently attached. The library combo is
' filled from CLibraryList, and the chosen library's menu rows are loaded into CNodeData.
' Tree-building routines create the root nodes, and PopulateChildNode recursively adds the
' descendants of each root. Menu data objects are cached in libMenuData and libSubsystemMenuData
' and are built only while those fields are Nothing. The mouse-down handler enables folder
' commands according to the node under the cursor, ChildLibrary and edit mode.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.IO
Imports System.Data
Imports Autodesk.AutoCAD.Runtime
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD2021_Utility

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Ignores documents that are not active. The flag stops SelectionAdded and SelectionRemoved
    ''' from being attached twice to the same document; the flag is cleared only when that document
    ''' deactivates or is destroyed. Runtime exceptions are swallowed, so a failed attach leaves the
    ''' flag unchanged.
    ''' </summary>
    Private Sub oDocsManager_BecameCurrent(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        Try
            If e.Document IsNot Nothing Then
                If Not e.Document.IsActive Then
                    Return
                Else
                    oActiveDocument = e.Document
                    If (IsSelectionAddedHandler = False) Then
                        AddHandler oActiveDocument.Editor.SelectionAdded, AddressOf SelectionAddedHandler
                        AddHandler oActiveDocument.Editor.SelectionRemoved, AddressOf SelectionRemovedHandler
                        IsSelectionAddedHandler = True
                        ' Removing before adding keeps at most one subscription, because
                        ' RemoveHandler does nothing when the delegate is not attached.
                        RemoveHandler oActiveDocument.ImpliedSelectionChanged, AddressOf oDocsManager_ImpliedSelectionChanged
						AddHandler oActiveDocument.ImpliedSelectionChanged, AddressOf oDocsManager_ImpliedSelectionChanged
				    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Detaches only when the handlers are attached and the departing document is the one they
    ''' belong to. Clearing the flag lets the next BecameCurrent attach them to the newly active
    ''' document. Every exception is swallowed here.
    ''' </summary>
    Private Sub oDocsManager_DocumentToBeDeactivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        Try
            If oActiveDocument IsNot Nothing Then
                If IsSelectionAddedHandler = True Then
                    If e.Document = oActiveDocument Then
                        RemoveHandler oActiveDocument.Editor.SelectionAdded, AddressOf SelectionAddedHandler
                        RemoveHandler oActiveDocument.Editor.SelectionRemoved, AddressOf SelectionRemovedHandler
                        RemoveHandler oActiveDocument.ImpliedSelectionChanged, AddressOf oDocsManager_ImpliedSelectionChanged
                        IsSelectionAddedHandler = False
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same detach as on deactivation, for a document that is closing, so no handlers remain on its
    ''' Editor.
    ''' </summary>
    Private Sub oDocsManager_DocumentToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        Try
            If oActiveDocument IsNot Nothing Then
                If IsSelectionAddedHandler Then
                    If e.Document = oActiveDocument Then
                        RemoveHandler oActiveDocument.Editor.SelectionAdded, AddressOf SelectionAddedHandler
                        RemoveHandler oActiveDocument.Editor.SelectionRemoved, AddressOf SelectionRemovedHandler
                        RemoveHandler oActiveDocument.ImpliedSelectionChanged, AddressOf oDocsManager_ImpliedSelectionChanged
                        IsSelectionAddedHandler = False
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A null id does nothing. Otherwise the symbol becomes the whole pickfirst selection, the
    ''' screen is redrawn, and its properties are shown.
    ''' </summary>
    Private Sub SelectSymbol(SymbolID As ObjectId, acTrans As Transaction)
        If SymbolID.IsNull = False Then
            ' SetImpliedSelection takes an array, so the single id is wrapped in a one-element
            ' array.
            Dim txs(0) As ObjectId
            txs(0) = SymbolID
            oActiveDocument.Editor.SetImpliedSelection(txs)
            oActiveDocument.Editor.UpdateScreen()
            HyDrawCAD_PropertyManager.HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the library combo. Subsystem libraries are kept out of the list, but the default
    ''' check runs for every index, so a subsystem can still be the default. If several libraries
    ''' are flagged as default, the last one wins.
    ''' </summary>
    Private Sub ShowInsertExplorer()
		Try
			Dim DefaultDBfield As String
			DefaultDBfield = String.Empty
			oLibList = New CLibraryList
			ComLibrary.Items.Clear()
			' CLibraryList is indexed from 1 to getCount.
			For i As Short = 1 To oLibList.getCount
				If Not oLibList.IsSubSystem(i) Then
					ComLibrary.Items.Add(oLibList.GetLibraryName(i))
				End If
				If oLibList.GetIsDefaultData(i) Then DefaultDBfield = oLibList.GetLibraryName(i)
			Next
            Dim tSetting As String
            ' Returns "NULL" when no value is saved, which normally matches no item, so the
            ' default library is used instead. A saved library that is no longer in the list also
            ' falls back to the default.
            tSetting = GetSetting("AppCAD2019", "Type", "Lib", "NULL")
			If Not ComLibrary.Items.Contains(tSetting) Then
				ComLibrary.Text = DefaultDBfield
			Else
				ComLibrary.Text = tSetting
			End If
			If ComLibrary.Text Is String.Empty Then
				ComLibrary.Text = DefaultDBfield
			End If
			' The tree is built before ChildLibrary is computed; MouseDown later reads
			' ChildLibrary to disable the add and delete folder commands.
			PopulateTreeView(ComLibrary.Text)
			ChildLibrary = isChildLibrary(ComLibrary.Text)
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			' Only AutoCAD runtime exceptions are reported; other exception types propagate to the
			' caller.
			MsgBox(ex.Message, , MsgCaption)
		End Try
	End Sub
    ''' <summary>
    ''' Leaves no node selected after a collapse, so the left-click path in MouseDown must run again
    ''' before folder commands act on a node.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewComponent.AfterCollapse
        e.Node.TreeView.SelectedNode = Nothing
    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewComponent.AfterExpand
        e.Node.TreeView.SelectedNode = Nothing
    End Sub

	''' <summary>
	''' oLibName is checked only for blankness. The rows come from GetMenuData, which returns the
	''' cached libMenuData when it is set, and otherwise opens the database for ComLibrary.Text.
	''' Each row's NodeID, ParentID and NodeName go into a fresh CNodeData, and nodes whose parent
	''' is 0 become roots.
	''' </summary>
	Private Sub PopulateTreeView(ByVal oLibName As String)
        If oLibName.Trim = String.Empty Then
            Exit Sub
        End If
        libMenuData = GetMenuData()
        Dim DS As DataTable
        DS = libMenuData.GetMenuData

        Dim strNodeID As String
        Dim strParentID As String
        Dim TRID As TreeNode
        oCNodeData = New CNodeData
        strParentID = String.Empty
        If Not DS Is Nothing Then
            For i As Integer = 0 To DS.Rows.Count - 1
                strNodeID = DS.Rows(i).Item("NodeID")
                ' A ParentID that cannot convert to String, such as DBNull, throws during the
                ' assignment and is stored as empty, so that row never becomes a root.
                Try
                    strParentID = DS.Rows(i).Item("ParentID")
                Catch
                    strParentID = String.Empty
                End Try
                oCNodeData.AddNode(strNodeID, strParentID, DS.Rows(i).Item("NodeName"), DS.Rows(i).Item("NodeID"))
            Next
        Else
        End If
        ' The tree is cleared even when DS is Nothing, which leaves the tree empty.
        TreeViewComponent.Nodes.Clear()
        Try
            For e As Integer = 1 To oCNodeData.getCount
                ' Empty parent ids are skipped before the numeric comparison with 0, which could
                ' not convert them. Example: rows (1, 0, "Valves") and (2, 1, "Gate") produce root
                ' "Valves" with tag "1", and PopulateChildNode then adds "Gate" beneath it.
                If Not oCNodeData.getNodeParentID(e) Is String.Empty Then
                    If oCNodeData.getNodeParentID(e) = 0 Then
                        TRID = New TreeNode(oCNodeData.getNodeName(e))
                        TRID.Tag = oCNodeData.getNodeID(e).ToString
                        PopulateChildNode(TRID, oCNodeData.getNodeID(e).ToString)
                        TreeViewComponent.Nodes.Add(TRID)
                    End If
                End If
            Next
        Catch eax As Autodesk.AutoCAD.Runtime.Exception
        Finally
            TRID = Nothing
            oCNodeData = Nothing
        End Try
        DS = Nothing
    End Sub
    ''' <summary>
    ''' Builds a tree from a table supplied by the caller, such as search results, instead of the
    ''' cached menu data. IsSubsys chooses whether TreeViewSubSystem or TreeViewComponent is cleared
    ''' and filled.
    ''' </summary>
    Private Sub PopulateSearchTreeView(ByVal pagaDataTable As DataTable, ByVal IsSubsys As Boolean)
        oCNodeData = New CNodeData()
        Dim strParentID As String = String.Empty
        Dim strNodeID As String
        If Not pagaDataTable Is Nothing Then
            For i As Integer = 0 To pagaDataTable.Rows.Count - 1
                strNodeID = pagaDataTable.Rows(i).Item("NodeID")
                Try
                    strParentID = pagaDataTable.Rows(i).Item("ParentID")
                Catch
                    strParentID = String.Empty
                End Try
                oCNodeData.AddNode(strNodeID, strParentID, pagaDataTable.Rows(i).Item("NodeName"), pagaDataTable.Rows(i).Item("NodeID"))
            Next
        Else
        End If
        If IsSubsys = True Then
            TreeViewSubSystem.Nodes.Clear()
        Else
            TreeViewComponent.Nodes.Clear()
        End If
        Dim oTreeNode As TreeNode
        Try
            For e As Integer = 1 To oCNodeData.getCount
                If Not oCNodeData.getNodeParentID(e) Is String.Empty Then
                    If oCNodeData.getNodeParentID(e) = 0 Then
                        oTreeNode = New TreeNode(oCNodeData.getNodeName(e))
                        oTreeNode.Tag = oCNodeData.getNodeID(e).ToString
                        PopulateChildNode(oTreeNode, oCNodeData.getNodeID(e).ToString)
                        If IsSubsys = True Then
                            TreeViewSubSystem.Nodes.Add(oTreeNode)
                        Else
                            TreeViewComponent.Nodes.Add(oTreeNode)
                        End If
                    End If
                End If
            Next
        Catch eax As Autodesk.AutoCAD.Runtime.Exception
        Finally
            oTreeNode = Nothing
            oCNodeData = Nothing
        End Try
        pagaDataTable = Nothing
    End Sub

    ''' <summary>
    ''' Same tree build as PopulateTreeView, but it reads the cached subsystem menu data into
    ''' TreeViewSubSystem; oLibName is checked only for blankness.
    ''' </summary>
    Private Sub PopulateSubSystemTreeView(ByVal oLibName As String)
        If oLibName.Trim = String.Empty Then
            Exit Sub
        End If
        Dim subsystemMenuData As SymbolLibraryData
        subsystemMenuData = GetSubsystemMenuData()
        Dim DS As DataTable
        DS = subsystemMenuData.GetMenuData

        Dim strNodeID As String
        Dim strParentID As String
        Dim TRID As TreeNode
        oCNodeData = New CNodeData
        strParentID = String.Empty
        If Not DS Is Nothing Then
            For i As Integer = 0 To DS.Rows.Count - 1
                strNodeID = DS.Rows(i).Item("NodeID")
                Try
                    strParentID = DS.Rows(i).Item("ParentID")
                Catch
                    strParentID = String.Empty
                End Try
                oCNodeData.AddNode(strNodeID, strParentID, DS.Rows(i).Item("NodeName"), DS.Rows(i).Item("NodeID"))
            Next
        End If
        TreeViewSubSystem.Nodes.Clear()
        Try
            For e As Integer = 1 To oCNodeData.getCount
                If Not oCNodeData.getNodeParentID(e) Is String.Empty Then
                    If oCNodeData.getNodeParentID(e) = 0 Then
                        TRID = New TreeNode(oCNodeData.getNodeName(e))
                        TRID.Tag = oCNodeData.getNodeID(e).ToString
                        PopulateChildNode(TRID, oCNodeData.getNodeID(e).ToString)
                        TreeViewSubSystem.Nodes.Add(TRID)
                    End If
                End If
            Next
        Catch eax As Autodesk.AutoCAD.Runtime.Exception
        Finally
            TRID = Nothing
            oCNodeData = Nothing
        End Try
        DS = Nothing
    End Sub
    ''' <summary>
    ''' Adds every node whose parent id string equals ParendID, then recurses into each one. Every
    ''' call scans all nodes in oCNodeData. Parent links must form a tree, because a node that is
    ''' its own ancestor would recurse without end.
    ''' </summary>
    Private Sub PopulateChildNode(ByRef oTreeNode As TreeNode, ByVal ParendID As String)
        For i As Integer = 1 To oCNodeData.getCount
            If oCNodeData.getNodeParentID(i) = ParendID Then
                oTreeNode.Nodes.Add(oCNodeData.getNodeName(i))
                ' LastNode is the node just added by Nodes.Add(String), so the tag and the
                ' recursion apply to it.
                oTreeNode.LastNode.Tag = oCNodeData.getNodeID(i).ToString
                PopulateChildNode(oTreeNode.LastNode, oCNodeData.getNodeID(i).ToString)
            End If
        Next
    End Sub
    Private Sub TreeView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewComponent.MouseDown
        ' Selecting the node under the pointer before any other step makes both right and left
        ' clicks act on it; clicking empty space selects Nothing.
        Dim h As TreeNode = TreeViewComponent.GetNodeAt(e.X, e.Y)
        TreeViewComponent.SelectedNode = h
        If e.Button = MouseButtons.Right Then
            If h Is Nothing Then
                RenameToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
                ExpandToolStripMenuItem.Enabled = False
                CollapseToolStripMenuItem.Enabled = False
                Btn_RenameFolder_Component.Enabled = False
                Btn_DeleteFolder_Component.Enabled = False
                tsbFolderSeperator.Enabled = False
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
            Else
                Btn_RenameFolder_Component.Enabled = True
                ' Deleting folders is blocked for child libraries, while renaming and moving stay
                ' available.
                Btn_DeleteFolder_Component.Enabled = Not ChildLibrary
                tsbFolderSeperator.Enabled = True
                tsbMoveUp.Enabled = True
                tsbMoveDown.Enabled = True
                RenameToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = Not ChildLibrary
                tsbRenameFolder.Enabled = True
                tsbDeleteFolderBut.Enabled = Not ChildLibrary
                ' Expand is enabled only for a collapsed node that has children, and Collapse only
                ' for an expanded node that has children.
                If Not h.IsExpanded Then
                    If h.Nodes.Count = 0 Then
                        ExpandToolStripMenuItem.Enabled = False
                    Else
                        ExpandToolStripMenuItem.Enabled = True
                    End If
                Else
                    ExpandToolStripMenuItem.Enabled = False
                End If
                If h.IsExpanded Then
                    If h.Nodes.Count = 0 Then
                        CollapseToolStripMenuItem.Enabled = False
                    Else
                        CollapseToolStripMenuItem.Enabled = True
                    End If
                Else
                    CollapseToolStripMenuItem.Enabled = False
                End If
            End If
            ' The folder menu appears only in edit mode (BtnEditMode.Tag True) and when IsOpenINBE
            ' returns False. In every other case an empty strip is assigned, so a right click
            ' shows nothing.
            If Me.BtnEditMode.Tag = True Then
                If IsOpenINBE() = False Then
                    TreeViewComponent.ContextMenuStrip = ContextMenuStripFolder
                Else
                    TreeViewComponent.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
                End If
            Else
                TreeViewComponent.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip
            End If
        ElseIf e.Button = MouseButtons.Left Then
            If TreeViewComponent.SelectedNode Is Nothing Then
                tsbRenameFolder.Enabled = False
                tsbDeleteFolderBut.Enabled = False
                Btn_RenameFolder_Component.Enabled = False
                Btn_DeleteFolder_Component.Enabled = False
                tsbFolderSeperator.Enabled = False
                tsbMoveUp.Enabled = False
                tsbMoveDown.Enabled = False
            Else
                If ChildLibrary Then
                    tsbAddNewFolder.Enabled = False
                    tsbDeleteFolderBut.Enabled = False
                    Btn_DeleteFolder_Component.Enabled = False
                    Btn_AddNewFolder_Component.Enabled = False
                Else
                    tsbAddNewFolder.Enabled = True
                    tsbDeleteFolderBut.Enabled = True
                    Btn_DeleteFolder_Component.Enabled = True
                    Btn_AddNewFolder_Component.Enabled = True
                End If
                Btn_RenameFolder_Component.Enabled = True
                tsbRenameFolder.Enabled = True
                tsbFolderSeperator.Enabled = True
                tsbMoveUp.Enabled = True
                tsbMoveDown.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Built once and then cached. The path is SubSystemDataPath followed by "\MenuData\" and the
    ''' name returned for "Subsystems", so a returned name N gives SubSystemDataPath &amp;
    ''' "\MenuData\N".
    ''' </summary>
    Private Function GetSubsystemMenuData() As SymbolLibraryData
        Dim strParentID As String
        Dim strDBName As String
        If libSubsystemMenuData Is Nothing Then
            Dim oUtility As New CUtility
            Dim objDataDB As CDrawingData
            objDataDB = New CDrawingData
            Dim MenuData As String
            Dim strPath As String
            Dim MenDBName As String
            strDBName = "Subsystems"
            strParentID = String.Empty
            MenDBName = String.Empty
            strPath = GetDatabaseNamebyLibraryNameSubSystem(strDBName, strParentID, MenDBName)
            MenDBName = "\MenuData\" & strPath
            MenuData = oUtility.SubSystemDataPath + MenDBName
            libSubsystemMenuData = New SymbolLibraryData(MenuData)
        End If
        Return libSubsystemMenuData
    End Function
    ''' <summary>
    ''' Built once from ComLibrary.Text at the first call; later calls return the same object until
    ''' libMenuData is cleared. The database path is SymbolLibraryPath followed by whatever
    ''' strDBName holds after the lookup, and the combo's Tag keeps SymbolLibraryPath.
    ''' </summary>
    Private Function GetMenuData() As SymbolLibraryData
        Dim strParentID As String
        Dim strDBName As String
        If libMenuData Is Nothing Then
            Dim strLibraryName As String
            strParentID = String.Empty
            strLibraryName = ComLibrary.Text
            strDBName = String.Empty
            GetDatabaseNamebyLibraryName(strLibraryName, strParentID, strDBName)
            Dim oUtility As New CUtility
            Dim strMenuDatabasePath As String
            strMenuDatabasePath = oUtility.SymbolLibraryPath & strDBName
            ComLibrary.Tag = oUtility.SymbolLibraryPath
            libMenuData = New SymbolLibraryData(strMenuDatabasePath)
        End If
        Return libMenuData
    End Function

    ''' <summary>
    ''' Copies at most 200 result rows into CDrawingData, turns each one into a
    ''' "path@name@\library\Symbols" string, and shows them in LsSearchedSymbol.
    ''' </summary>
    Private Sub PopulateSymbolSearch(ByVal menuDataTable As DataTable)
        Dim oUtility As New CUtility
        Dim strSelectedLibContent As String = String.Empty
        Dim objDataDB As CDrawingData
        objDataDB = New CDrawingData
        Dim DisplayOrder As Integer
        Dim SelectedLibName As String = ComLibrary.Text
        Dim oLibContent As String = String.Empty
        Dim LibDatabasename As String = String.Empty
        Dim objDataSymDB As SymbolLibraryData
        GetDatabaseNamebyLibraryName(SelectedLibName, oLibContent, LibDatabasename)
        Dim strSettingDatabasePath As String = oUtility.SymbolLibraryPath + LibDatabasename
        objDataSymDB = New SymbolLibraryData(strSettingDatabasePath)

        Dim UpperBound As Integer = menuDataTable.Rows.Count
        ' Caps the display, so a 350-row result shows only its first 200 rows.
        If UpperBound > 200 Then UpperBound = 200

        If Not menuDataTable Is Nothing Then
            For e As Integer = 0 To UpperBound - 1
                Try
                    ' If the column is missing, DisplayOrder keeps its previous value, which
                    ' starts at 0. A DBNull value raises InvalidCastException and is treated as 0.
                    If menuDataTable.Columns.Contains("DisplayOrder") Then
                        DisplayOrder = menuDataTable.Rows(e).Item("DisplayOrder")
                    End If
                Catch ex As InvalidCastException
                    DisplayOrder = 0
                End Try
                If DisplayOrder = 0 Then
                    objDataDB.AddDrawingData(menuDataTable.Rows(e).Item("DrawingName"), menuDataTable.Rows(e).Item("Path"), 0)
                Else
                    objDataDB.AddDrawingData(menuDataTable.Rows(e).Item("DrawingName"), menuDataTable.Rows(e).Item("Path"), menuDataTable.Rows(e).Item("DisplayOrder"))
                End If
            Next
        Else
        End If
        menuDataTable = Nothing

        Dim oComLibraryContent As String
        oComLibraryContent = oUtility.SymbolLibraryPath + symbolLibPath
        Dim arlSymbols As String()
        arlSymbols = Nothing
        Dim SymbolName As String
        Dim updategen As HyDrawGenData
        updategen = New HyDrawGenData
        Try
            If Not objDataDB.getCount = 0 Then
                Dim Counter2 As Integer = 0
                For e As Integer = 1 To objDataDB.getCount
                    SymbolName = objDataDB.getDrawingName(e)
                    ' The array is always sized one slot beyond the current entry, so three
                    ' drawings leave indices 0 to 3 with the last slot Nothing.
                    ReDim Preserve arlSymbols(Counter2 + 1)
                    arlSymbols(Counter2) = objDataDB.getDrawingPath(e) & "@" & SymbolName & "@" & symbolLibPath
                    ' This assignment overwrites the previous one, so for path "P", name "Pump"
                    ' and library "Main" the entry becomes "P@Pump@\Main\Symbols".
                    arlSymbols(Counter2) = objDataDB.getDrawingPath(e) & "@" & SymbolName & "@\" & SelectedLibName & "\Symbols"
                    Counter2 = Counter2 + 1
                Next
                Me.LsSearchedSymbol.SearchedFrom = "BaseModel"
                Me.LsSearchedSymbol.DisplaySymbols(oUtility.SymbolLibraryPath, arlSymbols, False, "")
            Else
                ' An empty result clears the list rather than leaving earlier search results on
                ' display.
                Me.LsSearchedSymbol.SearchedFrom = "BaseModel"
                Me.LsSearchedSymbol.ClearDisplayedItems()
            End If
        Catch eax As Autodesk.AutoCAD.Runtime.Exception
        Finally
            ' Disposing in Finally releases updategen even when a runtime exception is swallowed
            ' above.
            If Not updategen Is Nothing Then
                updategen.Dispose()
                updategen = Nothing
            End If
        End Try
        objDataDB = Nothing
    End Sub

End Class
