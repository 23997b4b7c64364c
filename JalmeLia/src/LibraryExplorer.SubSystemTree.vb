' Runs the subsystem side of the library explorer control. It switches edit mode on and off and
' shows or hides the folder and symbol edit buttons to match whichever split-container panel is
' visible. It also searches component types, draws the subsystem tree itself, and handles mouse
' clicks on that tree. BtnEditMode.Tag holds the shared edit-mode flag: ExpandedEditPort writes
' it, and the button-state methods and mouse handlers read it before offering any edit action. A
' left click on a leaf folder loads its page data into the list view and hides the tree panel, and
' ButtonUpSubsystem_Click reverses this using the node that the click stored in
' ButtonUpSubsystem.Tag.
Imports VestLocalization.DictionaryHelper
Imports VestLocalization
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_SymbolinsertLibrary
Imports HyDrawCAD_Symboleditlibrary
Imports MetroFramework.Controls
Imports MetroFramework.Components
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Methods"

    ''' <summary>
    ''' Expend the port edit buttons when Editing the library symbol
    ''' </summary>
    Public Sub ExpandedEditPort(ByVal IsEnabled As Boolean)
        ' Tag and Checked are set together because the other methods read the edit-mode flag from
        ' Tag, not from Checked.
        If IsEnabled Then
            BtnEditMode.Tag = True
            BtnEditMode.Checked = True
            BtnEditMode.ToolTipText = resManager.GetString("CloseLibraryEditor")
            PanelPortEdit.Visible = True
            ' AndAlso matters here: IsHyDrawPort reads SelectedItems(0), so it must only run once
            ' a selection is known to exist. Ports whose tag names a basic shape can't be edited
            ' or deleted.
            If ListViewPort.ListViewExplorer.SelectedItems.Count > 0 AndAlso Not IsHyDrawPort() Then
                Btn_EditPort.Enabled = True
                Btn_DeletePort.Enabled = True
            Else
                Btn_EditPort.Enabled = False
                Btn_DeletePort.Enabled = False
            End If
        Else
            ' Edit Port and Delete Port keep whatever Enabled state they had; they are simply
            ' hidden with the panel.
            BtnEditMode.Tag = False
            BtnEditMode.Checked = False
            BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")
            PanelPortEdit.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Repeats the enabled branch of ExpandedEditPort from the flag already stored in
    ''' BtnEditMode.Tag, so the port panel matches edit mode after a tab change without toggling
    ''' that mode.
    ''' </summary>
    Public Sub SetPortEditButStateAfterTab()
        If BtnEditMode.Tag = False Then
            PanelPortEdit.Visible = False
        Else
            PanelPortEdit.Visible = True
            If ListViewPort.ListViewExplorer.SelectedItems.Count > 0 AndAlso Not IsHyDrawPort() Then
                Btn_EditPort.Enabled = True
                Btn_DeletePort.Enabled = True
            Else
                Btn_EditPort.Enabled = False
                Btn_DeletePort.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits the selected port item's Tag on '@' and checks the second piece, in upper case, for a
    ''' shape word. For example, "P1@Circle2" gives "CIRCLE2", which contains "CIRCLE", so the
    ''' result is True. An item with no Tag gives False. Callers must make sure an item is selected.
    ''' </summary>
    Private Function IsHyDrawPort() As Boolean
        Dim portTagarray() As String
        If Not ListViewPort.ListViewExplorer.SelectedItems(0).Tag Is Nothing Then
            Dim strTag As String = ListViewPort.ListViewExplorer.SelectedItems(0).Tag.ToString
            portTagarray = strTag.Split("@"c)
            If portTagarray(1).ToUpper.Contains("CIRCLE") Or _
                portTagarray(1).ToUpper.Contains("LINE") Or _
                portTagarray(1).ToUpper.Contains("RECTANGLE") Or _
                portTagarray(1).ToUpper.Contains("SQUARE") Or _
                portTagarray(1).ToUpper.Contains("ELIPSE") Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Does nothing outside edit mode. When SplitContainerSubsysMainBottom.Panel1 is showing, it
    ''' picks between folder-level tools (tree visible) and symbol-level tools (folder contents
    ''' visible). Otherwise it sets the search-result edit and delete buttons from the search list's
    ''' selection. A final check can then override every folder and symbol Enabled value.
    ''' </summary>
    Private Sub ShowHideEditButtonsSubsystem()
        If BtnEditMode.Tag = True Then
            If Not SplitContainerSubsysMainBottom.Panel1Collapsed Then
                ' With the tree panel collapsed, the list view of a folder's contents is on
                ' screen, so only the add, edit and delete symbol buttons apply; edit and delete
                ' also need a selected item.
                If SplitContainerSubSysLibrary.Panel1Collapsed Then
                    Btn_AddNewFolder_SubSystem.Visible = False
                    Btn_RenameFolder_SubSystem.Visible = False
                    Btn_DeleteFolder_SubSystem.Visible = False
                    tsbFolderSeperatorSubSystem.Visible = False
                    tsbMoveDownFolderSubsystem.Visible = False
                    tsbMoveUpFolderSubsystem.Visible = False
                    Btn_AddSubSymbol_SubSystem.Visible = True
                    Btn_AddSubSymbol_SubSystem.Enabled = True
                    Btn_EditSymbol_SubSymbol.Visible = True
                    Btn_DeleteSymbol_SubSystem.Visible = True
                    If ListViewSusSystem.ListViewExplorer.SelectedItems.Count > 0 Then

                        Btn_EditSymbol_SubSymbol.Enabled = True
                        Btn_DeleteSymbol_SubSystem.Enabled = True
                    Else
                        Btn_EditSymbol_SubSymbol.Enabled = False
                        Btn_DeleteSymbol_SubSystem.Enabled = False
                    End If
                    tsbsubsystemseperator.Visible = True
                Else
                    ' The tree is on screen, so the folder tools are shown and the symbol tools
                    ' are hidden at the end of this branch.
                    Btn_AddNewFolder_SubSystem.Visible = True
                    Btn_AddNewFolder_SubSystem.Enabled = True
                    Btn_RenameFolder_SubSystem.Visible = True
                    Btn_DeleteFolder_SubSystem.Visible = True
                    tsbFolderSeperatorSubSystem.Visible = True
                    tsbMoveDownFolderSubsystem.Visible = True
                    tsbMoveUpFolderSubsystem.Visible = True
                    tsbsubsystemseperator.Visible = False
                    ' With no folder selected, every folder action is disabled. With a folder
                    ' selected, move up and move down are left to
                    ' SetMoveUpMoveDownButtonStateSubsys, called with Nothing.
                    If TreeViewSubSystem.SelectedNode Is Nothing Then
                        Btn_RenameFolder_SubSystem.Enabled = False
                        Btn_DeleteFolder_SubSystem.Enabled = False
                        tsbFolderSeperatorSubSystem.Enabled = False
                        tsbMoveDownFolderSubsystem.Enabled = False
                        tsbMoveUpFolderSubsystem.Enabled = False
                    Else
                        Btn_RenameFolder_SubSystem.Enabled = True
                        Btn_DeleteFolder_SubSystem.Enabled = True
                        tsbFolderSeperatorSubSystem.Enabled = True
                        SetMoveUpMoveDownButtonStateSubsys(Nothing)
                    End If
                    Btn_AddSubSymbol_SubSystem.Visible = False
                    Btn_EditSymbol_SubSymbol.Visible = False
                    Btn_DeleteSymbol_SubSystem.Visible = False
                End If
            Else
                ' Search-results layout: edit and delete act on the selected search hit, so they
                ' are enabled only while one is selected.
                If HyDrawSubSysListViewSearch.ListViewExplorer.SelectedItems.Count > 0 Then
                    BtnEditSubsysFromSearch.Enabled = True
                    BtnDeleteSubsysFromSearch.Enabled = True
                Else
                    BtnEditSubsysFromSearch.Enabled = False
                    BtnDeleteSubsysFromSearch.Enabled = False
                End If
            End If
            ' Runs after the branches above so that, when SplitContainerSubSystemMain.Panel2 is
            ' collapsed, it turns off every folder and symbol button they may have enabled.
            If SplitContainerSubSystemMain.Panel2Collapsed Then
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
        End If
    End Sub

    ''' <summary>
    ''' Bound to LblAvlSymbolColapse.Click. Its ImageIndex doubles as the panel state: 0 means
    ''' expanded, so a click collapses SplitContainerSearch.Panel1 and shows image 1, and the next
    ''' click reverses that.
    ''' </summary>
    Private Sub LblSearchModel_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles LblAvlSymbolColapse.Click
        If LblAvlSymbolColapse.ImageIndex = 0 Then
            LblAvlSymbolColapse.ImageIndex = 1
            SplitContainerSearch.Panel1Collapsed = True
        Else
            LblAvlSymbolColapse.ImageIndex = 0
            SplitContainerSearch.Panel1Collapsed = False
        End If
    End Sub

    ''' <summary>
    ''' When BtnBack.Tag is "Symbol", toggles the linked-symbol panel, with
    ''' LblSearchModel.ImageIndex 1 meaning collapsed. In any other state it only expands the search
    ''' panel and never collapses it.
    ''' </summary>
    Public Sub ExpandedModelCodeSearch()
        If BtnBack.Tag = "Symbol" Then
            If LblSearchModel.ImageIndex = 1 Then
                LblSearchModel.ImageIndex = 0
                SplitContainerLinkedSymbol.Panel1Collapsed = False
            Else
                LblSearchModel.ImageIndex = 1
                SplitContainerLinkedSymbol.Panel1Collapsed = True
            End If
        Else
            SplitContainerSearch.Panel1Collapsed = False
        End If
    End Sub

    Private Sub LblLibraryColapse_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles LblLibraryColapse.Click

    End Sub

    ''' <summary>
    ''' Both label-click routines hand off to ExpandedLabelSearch, so the label and its collapse
    ''' icon behave alike.
    ''' </summary>
    Private Sub LblSerachColapse_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        ExpandedLabelSearch()
    End Sub

    Private Sub LabelSearch_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        ExpandedLabelSearch()
    End Sub

    ''' <summary>
    ''' Re-evaluates the search button each time the manufacturer choice changes.
    ''' </summary>
    Private Sub CombManufacturer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        ButtonSearchEnable()
    End Sub

    Private Sub PictureBoxReset_Click(ByVal sender As Object, ByVal e As EventArgs)


    End Sub

    ''' <summary>
    ''' Does nothing when the search box is empty. The toolbar rename and delete folder buttons are
    ''' disabled for the duration of the search. Results are built into TreeViewComponent by
    ''' SearchTreeWithCoponentType, which reports through its ByRef flag whether the search stopped
    ''' with nothing to show.
    ''' </summary>
    Private Sub SearchComponentType()
        Dim strOldHelpLabelText As String

        If MetroTextBoxCompSearch.Text <> String.Empty Then
            strOldHelpLabelText = LblHelp.Text
            LblHelp.Text = resManager.GetString("Searching..")
            Me.tsbRenameFolder.Enabled = False
            Me.tsbDeleteFolderBut.Enabled = False
            Dim CompSearchExit As Boolean
            SearchTreeWithCoponentType(CompSearchExit)
            ' On an empty result the tree has already been cleared and the search box refocused.
            ' The method returns with LblHelp still showing the searching text, and the library
            ' panels are left as they were.
            If CompSearchExit Then
                IsCompTypeTreeSearch = True
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            ' Panel1 holds the tree, so showing it and collapsing Panel2 brings the search results
            ' into view. The up button is hidden because no folder is open.
            Me.SplitContainerLibrary.Panel1Collapsed = False
            Me.SplitContainerLibrary.Panel2Collapsed = True
            LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
            Me.PictBoxUp.Visible = False

            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Subsystem counterpart of SearchComponentType: same flow, but with the subsystem search box,
    ''' tree, panels and up button.
    ''' </summary>
    Private Sub SearchSubSysComponentType()
        Dim strOldHelpLabelText As String

        If MetroTextBoxSubsysSearch.Text <> String.Empty Then
            strOldHelpLabelText = LblHelp.Text
            LblHelp.Text = resManager.GetString("Searching..")
            Me.tsbRenameFolderSubSys.Enabled = False
            Me.tsbDeleteFolderButSubSys.Enabled = False
            Dim CompSearchExit As Boolean
            SearchTreeWithCoponentTypeSubsystem(CompSearchExit)
            If CompSearchExit Then
                IsCompTypeTreeSearch = True
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            Me.SplitContainerSubSysLibrary.Panel1Collapsed = False
            Me.SplitContainerSubSysLibrary.Panel2Collapsed = True
            LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
            Me.ButtonUpSubsystem.Visible = False

            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub PictBoxSearchSymbol_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        SearchComponentType()
    End Sub

    ''' <summary>
    ''' Turns the box text into a pattern: "*" becomes "%", so "val*" becomes "val%"; text with no
    ''' star is wrapped, so "valve" becomes "%valve%". It collects the IDs of matching component
    ''' types, loads the library rows for those types sorted by SortOrder, and sends them to
    ''' PopulateSearchTreeView. ExitYN is only ever set to True here, so the caller must pass it in
    ''' as False.
    ''' </summary>
    Private Sub SearchTreeWithCoponentType(ByRef ExitYN As Boolean)
        Dim arlCompTypeID() As Integer
        Dim Path, DBFileName As String
        Dim compSearchDataView As System.Data.DataView
        Dim CompData As ComponentData
        Dim PartJoinData As SymbolLibraryData
        Dim PartJoinPath As String
        Dim CompManuJoinDataTable As DataTable
        Dim LibNametostr As String
        Dim CompCodeJoinDataView As DataTable
        Dim dtCompType As DataTable

        Dim SearchStr As String = MetroTextBoxCompSearch.Text
        If SearchStr.Contains("*") Then
            SearchStr = SearchStr.Replace("*", "%")
        Else
            SearchStr = "%" & SearchStr & "%"
        End If
        CompData = New HyDrawCAD_DataInterface.ComponentData
        ' IsSubSystem is passed through, so the type lookup follows the control's current
        ' subsystem setting.
        dtCompType = CompData.GetComponentTypeWithPartialName(IsSubSystem, SearchStr)
        CompData.Dispose()
        CompData = Nothing
        ' A Nothing result and a zero-row result are handled the same way: the tree is cleared,
        ' the box is refocused, and the caller is told to stop.
        If dtCompType Is Nothing Then
            Call Me.MetroTextBoxCompSearch.Focus()
            Call TreeViewComponent.Nodes.Clear()
            ExitYN = True
            Exit Sub
        Else
            If dtCompType.Rows.Count = 0 Then
                Call Me.MetroTextBoxCompSearch.Focus()
                Call TreeViewComponent.Nodes.Clear()
                ExitYN = True
                Exit Sub
            Else
                ' Copies column 0 of each row into the array, growing it by one each time. Rows
                ' holding 5 and then 8 give {5}, then {5, 8}.
                For cn As Integer = 0 To dtCompType.Rows.Count - 1
                    If arlCompTypeID Is Nothing Then
                        ReDim arlCompTypeID(0)
                        arlCompTypeID(0) = dtCompType.Rows(cn)(0)
                    Else
                        ReDim Preserve arlCompTypeID(arlCompTypeID.Length)
                        arlCompTypeID(arlCompTypeID.Length - 1) = dtCompType.Rows(cn)(0)
                    End If
                Next

                ' The library database is found from the library name selected in ComLibrary and
                ' appended to oUtility.SymbolLibraryPath.
                LibNametostr = ComLibrary.Text
                GetDatabaseNamebyLibraryName(LibNametostr, Path, DBFileName)
                PartJoinPath = oUtility.SymbolLibraryPath & DBFileName
                PartJoinData = New HyDrawCAD_DataInterface.SymbolLibraryData(PartJoinPath)
                CompManuJoinDataTable = PartJoinData.GetManuDataWithComponentType(arlCompTypeID)
                PartJoinData.Dispose()
                PartJoinData = Nothing
                ' Sorting goes through a DataView, and ToTable produces a new table in SortOrder
                ' order for the tree builder. The row check below reads the unsorted table, which
                ' has the same number of rows.
                compSearchDataView = New DataView(CompManuJoinDataTable)
                compSearchDataView.Sort = " SortOrder ASC"
                CompCodeJoinDataView = compSearchDataView.ToTable()
                If CompManuJoinDataTable.Rows.Count > 0 Then
                    PopulateSearchTreeView(CompCodeJoinDataView, False)
                ElseIf CompManuJoinDataTable.Rows.Count = 0 Then
                    Call Me.MetroTextBoxCompSearch.Focus()
                    Call TreeViewComponent.Nodes.Clear()

                    ExitYN = True
                    Exit Sub
                End If
                IsCompTypeTreeSearch = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as SearchTreeWithCoponentType, except the subsystem flag is always True. The
    ''' database is the one registered for the library named "Subsystems", and the results go into
    ''' TreeViewSubSystem with PopulateSearchTreeView's second argument set to True.
    ''' </summary>
    Private Sub SearchTreeWithCoponentTypeSubsystem(ByRef ExitYN As Boolean)
        Dim arlCompTypeID() As Integer
        Dim SubSystemDatabasePath As String
        Dim compSearchDataView As System.Data.DataView
        Dim SusSysMenu As HyDrawGenData
        Dim dtSusSysLibraryDetail As DataTable
        Dim CompData As ComponentData
        Dim PartJoinData As SymbolLibraryData
        Dim CompManuJoinDataTable As DataTable
        Dim CompCodeJoinDataView As DataTable
        Dim dtCompType As DataTable

        Dim SearchStr As String = MetroTextBoxSubsysSearch.Text

        If SearchStr.Contains("*") Then
            SearchStr = SearchStr.Replace("*", "%")
        Else
            SearchStr = "%" & SearchStr & "%"
        End If
        CompData = New HyDrawCAD_DataInterface.ComponentData
        dtCompType = CompData.GetComponentTypeWithPartialName(True, SearchStr)
        CompData.Dispose()
        CompData = Nothing
        If dtCompType Is Nothing Then
            Call Me.MetroTextBoxSubsysSearch.Focus()
            Call TreeViewSubSystem.Nodes.Clear()
            ExitYN = True
            Exit Sub
        Else
            If dtCompType.Rows.Count = 0 Then
                Call Me.MetroTextBoxSubsysSearch.Focus()
                Call TreeViewSubSystem.Nodes.Clear()
                ExitYN = True
                Exit Sub
            Else
                For cn As Integer = 0 To dtCompType.Rows.Count - 1
                    If arlCompTypeID Is Nothing Then
                        ReDim arlCompTypeID(0)
                        arlCompTypeID(0) = dtCompType.Rows(cn)(0)
                    Else
                        ReDim Preserve arlCompTypeID(arlCompTypeID.Length)
                        arlCompTypeID(arlCompTypeID.Length - 1) = dtCompType.Rows(cn)(0)
                    End If
                Next

                SusSysMenu = New HyDrawCAD_DataInterface.HyDrawGenData
                ' Writes the class-level oLibraryID, so after a search other members of the class
                ' see the Subsystems library ID there.
                oLibraryID = SusSysMenu.GetLibraryID("Subsystems")
                dtSusSysLibraryDetail = SusSysMenu.GetLibraryDetail(oLibraryID)
                ' The file name comes from the first row of the library detail, in the
                ' DataBaseName column, under SubSystemDataPath\MenuData.
                SubSystemDatabasePath = oUtility.SubSystemDataPath & "\MenuData\" & dtSusSysLibraryDetail.Rows(0)("DataBaseName")
                SusSysMenu.Dispose()
                SusSysMenu = Nothing
                PartJoinData = New SymbolLibraryData(SubSystemDatabasePath)
                CompManuJoinDataTable = PartJoinData.GetManuDataWithComponentType(arlCompTypeID)
                PartJoinData.Dispose()
                PartJoinData = Nothing
                compSearchDataView = New DataView(CompManuJoinDataTable)
                compSearchDataView.Sort = " SortOrder ASC"
                CompCodeJoinDataView = compSearchDataView.ToTable()
                If CompManuJoinDataTable.Rows.Count > 0 Then
                    PopulateSearchTreeView(CompCodeJoinDataView, True)
                ElseIf CompManuJoinDataTable.Rows.Count = 0 Then
                    Call Me.MetroTextBoxSubsysSearch.Focus()
                    Call TreeViewSubSystem.Nodes.Clear()

                    ExitYN = True
                    Exit Sub
                End If
                IsCompTypeTreeSearch = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns from a folder's contents to the tree: the tree panel is shown and the list panel
    ''' hidden. The buttons are recomputed before the folder node saved in this button's Tag by
    ''' NodeMouseClick is selected again, so they reflect whichever node is selected at that moment.
    ''' </summary>
    Private Sub ButtonUpSubsystem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonUpSubsystem.Click
        Me.SplitContainerSubSysLibrary.Panel1Collapsed = False
        Me.SplitContainerSubSysLibrary.Panel2Collapsed = True
        LblHelp.Text = resManager.GetString("NavigateThroughSubSystemLibrary")
        Me.ButtonUpSubsystem.Visible = False
        ShowHideEditButtonsSubsystem()
        TreeViewSubSystem.SelectedNode = ButtonUpSubsystem.Tag
    End Sub

    ''' <summary>
    ''' Draws each subsystem tree node by hand. A selected node gets a light blue band, 10 wider
    ''' than the node and shifted 35 right. Nodes with children also get an expand or collapse glyph
    ''' at X-1; every drawn node gets a folder icon at X+17 and its text. Nodes whose bounds start
    ''' at X 0 are skipped in both branches. Every offset first passes through
    ''' ChangeDimValueAccordingToDPI.
    ''' </summary>
    Private Sub TreeViewSubSystem_DrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs) Handles TreeViewSubSystem.DrawNode
        Dim rect As Rectangle = e.Node.Bounds
        Dim ImgLeftPos As Integer
        Dim bgSolidBrush As SolidBrush
        If e.Node.IsSelected = True Then
            rect.Width += ChangeDimValueAccordingToDPI(10, Me)
            rect.X += ChangeDimValueAccordingToDPI(35, Me)
            ImgLeftPos = rect.Left
            bgSolidBrush = New SolidBrush(Color.LightSkyBlue)
            e.Graphics.FillRectangle(bgSolidBrush, rect)
            bgSolidBrush.Dispose()
            ' X is moved back so the glyph, icon and text below are placed from the node's own
            ' left edge, not from the highlight band.
            rect.X -= ChangeDimValueAccordingToDPI(35, Me)
        End If
        Dim img As Image
        Dim imgLocation As Point
        Dim img2 As Image
        Dim imgLocation2 As Point, imgLocation3 As Point
        If e.Node.Nodes.Count > 0 Then
            imgLocation = New Point(rect.Location.X - ChangeDimValueAccordingToDPI(1, Me), rect.Location.Y + ChangeDimValueAccordingToDPI(2, Me))
            img = Nothing
            If e.Node.Bounds.X <> "0" Then
                ' The glyph shows expand for a collapsed folder and collapse for an open one. The
                ' folder icon further down shows open whenever the node is selected.
                Dim doExpand As Boolean = Not e.Node.IsExpanded AndAlso e.Node.Nodes.Count >= 1
                If doExpand Then
                    img = My.Resources.expand_16
                Else
                    img = My.Resources.collapse_16
                End If
                Dim g1a As Graphics = Graphics.FromImage(img)
                Dim hBitmapa As IntPtr = g1a.GetHdc()
                g1a.ReleaseHdc()
                g1a.Dispose()

                e.Graphics.DrawImage(img, imgLocation)
                imgLocation2 = New Point(rect.Location.X + ChangeDimValueAccordingToDPI(17, Me), rect.Location.Y + ChangeDimValueAccordingToDPI(2, Me))

                If e.Node.IsSelected Then
                    img2 = My.Resources.Open_standing_folder_16
                Else
                    img2 = My.Resources.Closed_standing_folder_16
                End If
                Dim g1 As Graphics = Graphics.FromImage(img2)
                Dim hBitmap As IntPtr = g1.GetHdc()
                g1.ReleaseHdc()
                g1.Dispose()

                e.Graphics.DrawImage(img2, imgLocation2)
                Dim nodeFont As Font = e.Node.NodeFont
                If nodeFont Is Nothing Then
                    ' Nodes without their own font use TreeViewComponent's font, not this tree's.
                    nodeFont = Me.TreeViewComponent.Font
                End If
                Dim brush As Brush = SystemBrushes.WindowText
                Dim r As Rectangle = rect
                r.Width += ChangeDimValueAccordingToDPI(100, Me)
                ' Width grows by 100 and Inflate with -35 takes 35 off each side. If the scaling
                ' returns its input unchanged, bounds at X 40, width 60 give a text box at X 75,
                ' width 90, which clears the glyph and the icon.
                e.Graphics.DrawString(e.Node.Text, nodeFont, brush, Rectangle.Inflate(r, ChangeDimValueAccordingToDPI(-35, Me), 0))
            End If
        Else
            ' A leaf has no expand glyph, but its icon and text sit at the same offsets as a
            ' parent's, so the names line up.
            If e.Node.Bounds.X <> 0 Then

                imgLocation3 = New Point(rect.Location.X + ChangeDimValueAccordingToDPI(17, Me), rect.Location.Y + ChangeDimValueAccordingToDPI(2, Me))

                If e.Node.IsSelected Then
                    img2 = My.Resources.Open_standing_folder_16
                Else
                    img2 = My.Resources.Closed_standing_folder_16
                End If
                e.Graphics.DrawImage(img2, imgLocation3)
                Dim nodeFont As Font = e.Node.NodeFont
                If nodeFont Is Nothing Then
                    nodeFont = Me.TreeViewComponent.Font
                End If
                Dim brush As Brush = SystemBrushes.WindowText
                Dim r As Rectangle = rect
                r.Width += ChangeDimValueAccordingToDPI(100, Me)
                e.Graphics.DrawString(e.Node.Text, nodeFont, brush, Rectangle.Inflate(r, ChangeDimValueAccordingToDPI(-35, Me), 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires after every collapse, including the one NodeMouseClick triggers right after selecting
    ''' the node, so a folder with children ends up unselected.
    ''' </summary>
    Private Sub TreeViewSubSystem_AfterCollapse(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewSubSystem.AfterCollapse
        e.Node.TreeView.SelectedNode = Nothing 'Not Selecting Node Having Child Nodes 
    End Sub

    Private Sub TreeViewSubSystem_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewSubSystem.AfterExpand
        e.Node.TreeView.SelectedNode = Nothing 'Not Selecting Node Having Child Nodes 
    End Sub

    ''' <summary>
    ''' Selects whatever node is under the pointer, or clears the selection on empty space. A right
    ''' press enables Expand only for a collapsed node with children and Collapse only for an
    ''' expanded node with children. The real context menu is attached only in edit mode when
    ''' IsOpenINBE is False; otherwise the shared empty menu stops a menu from appearing.
    ''' </summary>
    Private Sub TreeViewSubSystem_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeViewSubSystem.MouseDown
        Dim ClickedNode = TreeViewSubSystem.GetNodeAt(e.X, e.Y)
        TreeViewSubSystem.SelectedNode = ClickedNode
        If e.Button = MouseButtons.Right Then
            If ClickedNode Is Nothing Then
                RenameToolStripMenuItemSubSys.Enabled = False
                DeleteToolStripMenuItemSubSys.Enabled = False
                ExpandToolStripMenuItemSubSys.Enabled = False
                CollapseToolStripMenuItemSubSys.Enabled = False
            Else
                RenameToolStripMenuItemSubSys.Enabled = True
                DeleteToolStripMenuItemSubSys.Enabled = True
                If Not ClickedNode.IsExpanded Then
                    If ClickedNode.Nodes.Count = 0 Then
                        ExpandToolStripMenuItemSubSys.Enabled = False
                    Else
                        ExpandToolStripMenuItemSubSys.Enabled = True
                    End If

                Else
                    ExpandToolStripMenuItemSubSys.Enabled = False
                End If
                If ClickedNode.IsExpanded Then
                    'Starts-Here  
                    If ClickedNode.Nodes.Count = 0 Then
                        CollapseToolStripMenuItemSubSys.Enabled = False
                    Else
                        CollapseToolStripMenuItemSubSys.Enabled = True
                    End If
                    'End-Here
                Else
                    CollapseToolStripMenuItemSubSys.Enabled = False
                End If
            End If
            If BtnEditMode.Tag = True Then
                If Not IsOpenINBE() Then
                    TreeViewSubSystem.ContextMenuStrip = ContextMenuStripSubSys
                Else
                    TreeViewSubSystem.ContextMenuStrip = GetEmptyContextMenuSubSys()
                End If

            Else
                TreeViewSubSystem.ContextMenuStrip = GetEmptyContextMenuSubSys()
            End If
        ElseIf e.Button = MouseButtons.Left Then
            If TreeViewSubSystem.SelectedNode Is Nothing Then
                Me.tsbRenameFolderSubSys.Enabled = False
                Me.tsbDeleteFolderButSubSys.Enabled = False
                Btn_RenameFolder_SubSystem.Enabled = False
                Btn_DeleteFolder_SubSystem.Enabled = False
                tsbFolderSeperatorSubSystem.Enabled = False
                tsbMoveUpFolderSubsystem.Enabled = False
                tsbMoveDownFolderSubsystem.Enabled = False
            Else
                Me.tsbRenameFolderSubSys.Enabled = True
                Me.tsbDeleteFolderButSubSys.Enabled = True
                Btn_RenameFolder_SubSystem.Enabled = True
                Btn_DeleteFolder_SubSystem.Enabled = True
                tsbFolderSeperatorSubSystem.Enabled = True
                tsbMoveUpFolderSubsystem.Enabled = True
                tsbMoveDownFolderSubsystem.Enabled = True
            End If

        End If
    End Sub
    ''' <summary>
    ''' Ignored while LblHelp shows InsertStatusMsg, the text NodeMouseClick sets once a folder's
    ''' contents are open. Otherwise it redoes MouseDown's selection and menu logic, and its results
    ''' win because it runs after MouseDown.
    ''' </summary>
    Private Sub TreeViewSubSystem_MouseUp(sender As Object, e As MouseEventArgs) Handles TreeViewSubSystem.MouseUp
        If LblHelp.Text = InsertStatusMsg Then
            Exit Sub
        End If
        Dim ClickedNode = TreeViewSubSystem.GetNodeAt(e.X, e.Y)
        TreeViewSubSystem.SelectedNode = ClickedNode
        If e.Button = MouseButtons.Right Then

            ' Unlike MouseDown, a right release on empty space disables only the rename and delete
            ' folder buttons and leaves the menu items unchanged.
            If ClickedNode Is Nothing Then
                Btn_RenameFolder_SubSystem.Enabled = False
                Btn_DeleteFolder_SubSystem.Enabled = False
            Else
                If Not ClickedNode.IsExpanded Then
                    If ClickedNode.Nodes.Count = 0 Then
                        ExpandToolStripMenuItemSubSys.Enabled = False
                    Else
                        ExpandToolStripMenuItemSubSys.Enabled = True
                    End If
                Else
                    ExpandToolStripMenuItemSubSys.Enabled = False
                End If
                If ClickedNode.IsExpanded Then
                    'Starts-Here  
                    If ClickedNode.Nodes.Count = 0 Then
                        CollapseToolStripMenuItemSubSys.Enabled = False
                    Else
                        CollapseToolStripMenuItemSubSys.Enabled = True
                    End If
                    'End-Here
                Else
                    CollapseToolStripMenuItemSubSys.Enabled = False
                End If

                Btn_RenameFolder_SubSystem.Enabled = True
                Btn_DeleteFolder_SubSystem.Enabled = True
            End If
            If BtnEditMode.Tag = True Then
                If Not IsOpenINBE() Then
                    TreeViewSubSystem.ContextMenuStrip = ContextMenuStripSubSys
                    ' Move up and move down are refreshed from the selected node only when the
                    ' real context menu is in use.
                    SetMoveUpMoveDownButtonStateSubsys(Nothing)
                Else
                    TreeViewSubSystem.ContextMenuStrip = GetEmptyContextMenuSubSys()
                End If

            Else
                TreeViewSubSystem.ContextMenuStrip = GetEmptyContextMenuSubSys()
            End If

        ElseIf e.Button = MouseButtons.Left Then
            If TreeViewSubSystem.SelectedNode Is Nothing Then
                Me.tsbRenameFolderSubSys.Enabled = False
                Me.tsbDeleteFolderButSubSys.Enabled = False
                Btn_RenameFolder_SubSystem.Enabled = False
                Btn_DeleteFolder_SubSystem.Enabled = False
                tsbFolderSeperatorSubSystem.Enabled = False
                tsbMoveUpFolderSubsystem.Enabled = False
                tsbMoveDownFolderSubsystem.Enabled = False
            Else
                Me.tsbRenameFolderSubSys.Enabled = True
                Me.tsbDeleteFolderButSubSys.Enabled = True
                Btn_RenameFolder_SubSystem.Enabled = True
                Btn_DeleteFolder_SubSystem.Enabled = True
                tsbFolderSeperatorSubSystem.Enabled = True
                tsbMoveUpFolderSubsystem.Enabled = True
                tsbMoveDownFolderSubsystem.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Created on first request by GetEmptyContextMenuSubSys and reused afterwards, so every right
    ''' click that should show no menu gets the same empty strip.
    ''' </summary>
    Private mEmptyContextMenuSubSys As ContextMenuStrip

    Private Function GetEmptyContextMenuSubSys() As ContextMenuStrip
        If mEmptyContextMenuSubSys Is Nothing Then
            mEmptyContextMenuSubSys = New ContextMenuStrip ' an empty menu disables the long menu strip items
        End If
        Return mEmptyContextMenuSubSys
    End Function

    ''' <summary>
    ''' Handles left clicks only. A single click on a folder with children selects it, toggles its
    ''' expansion, refreshes the buttons and returns. A click on a leaf loads that folder's page
    ''' data into the list view and swaps the panels. Any exception is caught and dropped, so a
    ''' failure partway through leaves the UI as far as it had got.
    ''' </summary>
    Private Sub TreeViewSubSystem_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewSubSystem.NodeMouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then 'Open Selected Folder Contents in ListView	
                Dim SubsystemMenuData As DataTable
                If e.Node.Nodes.Count > 0 And e.Clicks = 1 Then
                    e.Node.TreeView.SelectedNode = e.Node 'Selecting Node Having Child Nodes 
                    If e.Node.IsExpanded = True Then
                        e.Node.Collapse()
                    Else
                        e.Node.Expand() 'Expanding Node Having Child Nodes 
                    End If
                    ShowHideEditButtonsSubsystem()
                    Exit Sub
                ElseIf e.Node.Nodes.Count = 0 Then
                    libSubsystemMenuData = GetSubsystemMenuData()
                    ' The page data is fetched with the node's Tag, the same value that is later
                    ' converted with CShort and stored as the current folder ID.
                    SubsystemMenuData = libSubsystemMenuData.GetPageData(e.Node.Tag)
                    If SubsystemMenuData.Rows.Count <= 0 And e.Clicks = 2 And e.Node.Nodes.Count > 0 Then
                        Exit Sub
                    End If

                    If e.Node.Tag Is Nothing Then
                        Exit Sub
                    End If
                    mvrSubsystemFolderID = e.Node.Tag
                    ' Saving the node lets ButtonUpSubsystem_Click select it again when the user
                    ' goes back up.
                    ButtonUpSubsystem.Tag = e.Node
                    PopulateImagesWithDisplayOrderInSubSys(CShort(e.Node.Tag), SubsystemMenuData, False, "")
                    Me.SplitContainerSubSysLibrary.Panel1Collapsed = True
                    Me.SplitContainerSubSysLibrary.Panel2Collapsed = False
                    ButtonUpSubsystem.Visible = True
                    ButtonUpSubsystem.Enabled = True
                    ListViewSusSystem.Visible = True
                    ' Setting this help text also makes TreeViewSubSystem_MouseUp ignore the tree
                    ' until the text changes.
                    LblHelp.Text = InsertStatusMsg
                    SetComponentType(e.Node.Tag, True)
                    ShowHideEditButtonsSubsystem() 'Greyout edit button when no subsystem data available
                End If
                ' Reached after a leaf is opened, and also for a double click on a folder with
                ' children, which matches neither branch above.
                SetMoveUpMoveDownButtonStateSubsys(e.Node)
            End If
        Catch
        End Try
    End Sub

#End Region ' "Methods"

End Class
