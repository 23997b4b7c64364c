' Runs the subsystem tab of the library explorer. It keeps the toolbar and button states in step
' with the subsystem list view and folder tree, and turns a double-click or drop of a symbol into
' shared state fields plus an "InsertSubSys" command sent to AutoCAD. Choosing a category rebuilds
' a panel of search-criteria label/input pairs from that category's properties, stacked in 35-unit
' rows and copied from two template controls that every reset keeps. Clicking a search-grid row
' looks up the symbols linked to its model code, base model or part number, and
' PopulateSubSystemSearch turns result rows into the path strings the search list view displays.
' Folder create, rename and delete go through dialogs and data-interface classes, and the result
' is then mirrored in the tree view.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawSystem
Imports System.Drawing.Imaging
Imports VestLocalization
Imports MetroFramework
Imports HyDrawCAD2021_Utility.CUtility
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_DataInterface


Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "SUB SYSTEM_Handlers"
    ''' <summary>
    ''' With a selection, delete and edit turn on, and exactly one of the edit-DWG and add-DWG
    ''' toolbar buttons is enabled, depending on whether the symbol already has a drawing. Build-new
    ''' and add stay enabled in both branches, so creating a subsystem never needs a selection.
    ''' tsbDeleteSubSys_Click also calls this with a Nothing sender to refresh the state after a
    ''' delete.
    ''' </summary>
    Private Sub ListViewSusSystem_ControlListViewClick(sender As Object, ByVal SymbolSelected As Boolean, DWGSymbolExist As Boolean) Handles ListViewSusSystem.ControlListViewClick
        If SymbolSelected = True Then
            Btn_BuildnewSymbol_SubSystem.Enabled = True
            Btn_AddSubSymbol_SubSystem.Enabled = True
            Btn_DeleteSymbol_SubSystem.Enabled = True
            Btn_EditSymbol_SubSymbol.Enabled = True
            tsbDeleteSubSys.Enabled = True
            If DWGSymbolExist = True Then
                tsbEditSubSys.Enabled = True
                tsbAddDWGSubSys.Enabled = False
            Else
                tsbAddDWGSubSys.Enabled = True
                tsbEditSubSys.Enabled = False
            End If
        Else
            tsbDeleteSubSys.Enabled = False
            tsbEditSubSys.Enabled = False
            tsbAddDWGSubSys.Enabled = False
            Btn_BuildnewSymbol_SubSystem.Enabled = True
            Btn_AddSubSymbol_SubSystem.Enabled = True

            Btn_DeleteSymbol_SubSystem.Enabled = False
            Btn_EditSymbol_SubSymbol.Enabled = False
        End If
    End Sub

    Private Sub ListViewSusSystem_GotFocus(sender As Object, e As System.EventArgs) Handles ListViewSusSystem.GotFocus
        LblHelp.Text = InsertStatusMsg
    End Sub

    ''' <summary>
    ''' The drop handler below does not set TextSubSystemReplace, so a dropped symbol uses the
    ''' explode checkbox state captured here when the drag starts: "Explode" when ticked, otherwise
    ''' empty.
    ''' </summary>
    Private Sub ListViewSusSystem_StartDrag() Handles ListViewSusSystem.StartDrag
        If ChkBxSubSysExplode.Checked = False Then
            TextSubSystemReplace = String.Empty
        Else
            TextSubSystemReplace = "Explode"
        End If
    End Sub

    ''' <summary>
    ''' On double-click the model code is cleared because the symbol comes from the browse list, not
    ''' the search grid. AskForSymbolInsertionPoint is True with an empty point, so the insert
    ''' command must get the location itself. Focus is handed to the AutoCAD main window before the
    ''' command is sent, so the drawing window rather than this control is active when InsertSubSys
    ''' runs.
    ''' </summary>
    Private Sub ListViewSusSystem_SymbolDoubleClick(ByVal SymbolFileName As String) Handles ListViewSusSystem.SymbolDoubleClick
        SelectedSubSystemModelCode = String.Empty
        SelectedSymbolName = SymbolFileName

        AskForSymbolInsertionPoint = True
        SymbolInsertionPoint = New Point3d()
        If ChkBxSubSysExplode.Checked = False Then
            TextSubSystemReplace = String.Empty
        Else
            TextSubSystemReplace = "Explode"
        End If
        SetFocus(AcadApp.MainWindow.Handle)
        SendCommand("InsertSubSys")
    End Sub

    ''' <summary>
    ''' A drop already carries a point, so AskForSymbolInsertionPoint is False and the drop point is
    ''' passed through unchanged; the explode text keeps the value set by StartDrag.
    ''' </summary>
    Private Sub ListViewSusSystem_SymbolDroped(ByVal SymbolFileName As String, ByVal InsPoint As Point3d) Handles ListViewSusSystem.SymbolDroped
        SelectedSubSystemModelCode = String.Empty
        SelectedSymbolName = SymbolFileName
        AskForSymbolInsertionPoint = False
        SymbolInsertionPoint = InsPoint

        SetFocus(AcadApp.MainWindow.Handle)
        SendCommand("InsertSubSys")

    End Sub

    ''' <summary>
    ''' Returns the search to its starting state: category item 0, which
    ''' CombStackCategory_SelectedIndexChanged treats as "no category", manufacturer item 0 checked
    ''' with the localized "All" text, and all generated criteria rows removed.
    ''' </summary>
    Private Sub BtnResetSubSystem_Click(sender As Object, e As EventArgs) Handles BtnResetSubSystem.Click
        TxtSubSystemModelCode.Text = ""
        CombStackCategory.Text = CombStackCategory.Items(0)
        CombStackManufacturer.SetItemCheckState(0, CheckState.Checked)
        CombStackManufacturer.Text = resManager.GetString("All")
        PopulatedPropertiesCountSubSystem = 0
        ResetSubsystemControls()
    End Sub

    Private Sub ResetComponentControls()
        ' Removing from the last index down keeps the remaining indexes valid; a forward loop
        ' would skip the control that slides into a removed slot. The two named controls are
        ' design-time templates and stay in the panel.
        For i As Integer = PanelInsideAdvanceSearch.Controls.Count - 1 To 0 Step -1
            With PanelInsideAdvanceSearch.Controls(i)
                If .Name <> "TextParameterTest" And .Name <> "LblParameterTest" Then
                    PanelInsideAdvanceSearch.Controls.Remove(PanelInsideAdvanceSearch.Controls(i))
                End If
            End With
        Next
        PopulatedPropertiesCount = 0
    End Sub

    Private Sub ResetSubsystemControls()
        ' Same backward removal for the subsystem panel. ComboBox1 and LblStackParameterTest must
        ' survive because SetDesignSearchSubSysParameter copies their location, size, anchor and
        ' font for every generated row.
        For i As Integer = PanelSubsystemSearchCriteria.Controls.Count - 1 To 0 Step -1
            With PanelSubsystemSearchCriteria.Controls(i)
                If .Name <> "ComboBox1" And .Name <> "LblStackParameterTest" Then
                    PanelSubsystemSearchCriteria.Controls.Remove(PanelSubsystemSearchCriteria.Controls(i))
                End If
            End With
        Next
        PopulatedPropertiesCountSubSystem = 0
    End Sub


    ''' <summary>
    ''' Old criteria rows are always cleared first, so rows from a previous category never remain.
    ''' Index 0 disables the criteria; any other category reloads the settings and then builds new
    ''' rows, and the search button state is refreshed last in both cases.
    ''' </summary>
    Private Sub CombStackCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CombStackCategory.SelectedIndexChanged
        ResetSubsystemControls()

        If CombStackCategory.SelectedIndex = 0 Then
            SearchSubSysCriteriaDisable()
        Else
            ReadSearchCriteria()
            UpdateDesignSearchCriteriaSubSystem()

        End If
        ButtonSearchSubSysEnable()
    End Sub

    Private Sub UpdateDesignSearchCriteriaSubSystem()

        Dim dataComponent As New ComponentData


        Dim componentProp As HyDrawSystem.Properties

        ' The unit flag passed for the selected category is 1 for English drawings and 0 for any
        ' other unit, so the property list matches the drawing's units.
        If (DrawingSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.UnitEnglish) Then
            componentProp = dataComponent.GetPropertiesInsertSymbol(CombStackCategory.SelectedItem, Applicationid, 1, "")
        Else
            componentProp = dataComponent.GetPropertiesInsertSymbol(CombStackCategory.SelectedItem, Applicationid, 0, "")
        End If


        If componentProp.Count > 0 Then
            ' Index is the 1-based row number handed to SetDesignSearchSubSysParameter and
            ' advances only when a row was really added, so a rejected property leaves no gap.
            ' Example: properties A, B, C where B's combo fails gives A row 1, C row 2 and a count
            ' of 2.
            Dim Index As Integer = 1

            Dim StartPosParamLabel As New Point(150, 15)


            For ID As Integer = 0 To componentProp.Count - 1
                Dim PropSpec As PropertySpec = componentProp.Item(ID)

                ' Only these four exact names are skipped. A name such as "Model" or "Part" is
                ' kept.
                If (Array.IndexOf(New String() {"ModelCode", "BaseModel", "Manufacturer", "PartNumber"}, PropSpec.InternalName) < 0) Then

                    ' A property gets a row only when the settings object exists, has a
                    ' DisplayProperty list and IsContains accepts the internal name; otherwise it
                    ' is skipped without notice.
                    If Not SearchCriteriaSettings Is Nothing Then
                        If Not SearchCriteriaSettings.DisplayProperty Is Nothing Then
                            If SearchCriteriaSettings.IsContains(PropSpec.InternalName) Then
                                If SetDesignSearchSubSysParameter(Index, PropSpec, dataComponent, SearchCriteriaSettings) Then

                                    Index = Index + 1

                                End If

                            End If
                        End If
                    End If
                End If


            Next ' ID as integer
            ' The loop leaves Index one past the last row added, so Index - 1 is the row count.
            ' With no properties the counter keeps the 0 set by ResetSubsystemControls.
            PopulatedPropertiesCountSubSystem = Index - 1
        End If


        ' Disposed only after every row is built, because SetDesignSearchSubSysParameter and
        ' ComboControls work with this same instance.
        dataComponent.Dispose()
        dataComponent = Nothing


    End Sub

    ''' <summary>
    ''' Returns True when a label and input were added for the property, and False for a Nothing
    ''' spec or when the combo cannot be filled. On that failure the label is removed again, so the
    ''' caller's row numbering stays continuous.
    ''' </summary>
    Private Function SetDesignSearchSubSysParameter(ByVal Index As Integer, PropSpec As PropertySpec, dataComponent As ComponentData, Optional ByVal SearchCriteriaSettings As HyDrawCAD_Settings.SearchCriteria = Nothing) As Boolean
        If PropSpec Is Nothing Then
            Return False
        End If

        Dim PropertyName As String = PropSpec.InternalName
        Dim DisplayName As String = PropSpec.Name
        Dim UnitCategory As Integer = PropSpec.UnitCategory
        Dim Datatype As Integer = PropSpec.Datatype

        Dim oProperty As HyDrawCAD_Settings.oPropertyy = SearchCriteriaSettings.GetPropertyy(PropertyName)

        Dim idref As Integer = dataComponent.GetDesignPropLinkedModelPropertyID(PropertyName)

        Dim ExcactMatch As Boolean = False


        Dim TextParamName As String = ""
        Dim comBox As System.Windows.Forms.ComboBox
        Dim Location As Point = ComboBox1.Location
        Dim Locationtext As Point = LblStackParameterTest.Location

        ' Each row sits (Index - 1) * 35 units below the templates, scaled by
        ' ChangeDimValueAccordingToDPI, so row 1 lies exactly on the templates and row 3 lies 70
        ' unscaled units lower.
        If Index > 0 Then
            Location = New Point(Location.X, Location.Y + ChangeDimValueAccordingToDPI((Index - 1) * 35, Me))
            Locationtext = New Point(Locationtext.X, Locationtext.Y + ChangeDimValueAccordingToDPI((Index - 1) * 35, Me))
        End If

        Dim ctrlSize As Size = ComboBox1.Size
        ' The input stretches from the template's X to 8 DPI-scaled units short of the panel's
        ' right edge, keeping the template combo's height.
        ctrlSize = New Size(PanelSubsystemSearchCriteria.Width - Location.X - ChangeDimValueAccordingToDPI(8, Me), ctrlSize.Height)

        Dim Paramlabel As New Label()
        ' Names append the row index to a fixed prefix, so they never equal the template names
        ' that the reset routine keeps. The label shows the display name while its Tag holds the
        ' internal property name.
        Paramlabel.Name = "LblStackParameter" + Index.ToString
        Paramlabel.AccessibleName = "LblStackParameter" + Index.ToString

        Paramlabel.Location = Locationtext
        Paramlabel.AutoSize = False
        Paramlabel.Visible = True
        Paramlabel.Size = New Size(ChangeDimValueAccordingToDPI(175, Me), ChangeDimValueAccordingToDPI(18, Me))


        Paramlabel.Anchor = LblStackParameterTest.Anchor
        Paramlabel.Font = LblStackParameterTest.Font
        Paramlabel.BackColor = Color.White
        Paramlabel.Text = DisplayName
        Paramlabel.Tag = PropertyName
        PanelSubsystemSearchCriteria.Controls.Add(Paramlabel)

        ' A combo is used for Datatype 4 or when the property's settings set UseMaster, and a text
        ' box for Datatype 1, 2 or 3. Any other Datatype gets only the label and still returns
        ' True, so it counts as a row.
        If ((Datatype = 4) Or (oProperty.UseMaster = True)) Then
            comBox = New System.Windows.Forms.ComboBox()
            comBox.Name = "TextStackParameter" + Index.ToString + "Comb"
            comBox.AccessibleName = "TextStackParameter" + Index.ToString + "Comb"

            comBox.Location = Location
            comBox.AutoSize = False
            comBox.Size = ctrlSize
            comBox.Anchor = ComboBox1.Anchor
            comBox.Visible = True
            comBox.DropDownStyle = ComboBoxStyle.DropDownList
            comBox.BackColor = Color.White

            ' ComboControls fills the combo; when it reports failure, the label added above is
            ' taken back out and False stops the caller from advancing Index.
            If Not ComboControls(Index, comBox, Datatype, oProperty, PropSpec, dataComponent, CombStackCategory.SelectedItem, True) Then
                PanelSubsystemSearchCriteria.Controls.Remove(Paramlabel)
                Return False
            End If
            PanelSubsystemSearchCriteria.Controls.Add(comBox)
            ' The combo is added only after it is filled, and if filling made it wider than the
            ' computed width, it is clamped back so it stays inside the panel.
            If comBox.Size.Width > ctrlSize.Width Then
                comBox.Size = ctrlSize
            End If

        ElseIf Datatype = 2 Or Datatype = 1 Or Datatype = 3 Then
            Dim Textcomb As New TextBox()
            ' The Tag keeps the search condition and range joined by "@"; for example, condition
            ' "=" with range "10" becomes "=@10".
            Textcomb.Tag = oProperty.Condition + "@" + oProperty.Range
            Textcomb.Name = "TextStackParameter" + Index.ToString
            Textcomb.AccessibleName = "TextStackParameter" + Index.ToString

            Textcomb.Location = Location
            Textcomb.AutoSize = False
            Textcomb.Size = ctrlSize
            Textcomb.Visible = True
            Textcomb.Anchor = ComboBox1.Anchor
            Textcomb.BackColor = Color.White

            ' An "=" condition with a non-empty range adds a tolerance, e.g. "Flow" with range "5"
            ' becomes "Flow = (+/- 5%)". Otherwise any Datatype other than 1 appends the condition
            ' after two spaces, e.g. "Flow  >="; Datatype 1 gets no suffix.
            If ((oProperty.Condition = "=") And (oProperty.Range <> "")) Then
                Paramlabel.Text = Paramlabel.Text + " = (+/- " + oProperty.Range + "%)"
            ElseIf (Datatype <> 1) Then

                Paramlabel.Text = Paramlabel.Text + "  " + oProperty.Condition
            End If
            PanelSubsystemSearchCriteria.Controls.Add(Textcomb)
            If Textcomb.Size.Width > ctrlSize.Width Then
                Textcomb.Size = ctrlSize

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Depth-first: every child folder is handled before its parent, and each node's Tag is passed
    ''' as the ID to DeleteSubSystemNEW with the subsystem symbols folder. The tree itself is not
    ''' changed here; the caller removes the node afterwards.
    ''' </summary>
    Private Sub DeleteFolderAndContentsSubSys(ByVal Node As TreeNode)
        If Node.Nodes.Count > 0 Then
            For i As Integer = 0 To Node.Nodes.Count - 1
                DeleteFolderAndContentsSubSys(Node.Nodes(i))
            Next
        End If

        Dim symbolPath As String = oUtility.SubSystemDataPath + "\Symbols"

        Dim oSubSystem As Subsystems = New HyDrawCAD_DataInterface.Subsystems()
        oSubSystem.DeleteSubSystemNEW(Node.Tag, symbolPath, "Subsystems")
        If Not oSubSystem Is Nothing Then
            oSubSystem.Dispose()
            oSubSystem = Nothing
        End If


    End Sub

    ''' <summary>
    ''' The menu item, side button and toolbar button share this handler. The selected node's Tag
    ''' becomes the parent ID; with no selection the dialog's own ParentNodeID stays. On OK, a
    ''' parent ID above 0 adds the folder under the selection, otherwise at the root.
    ''' </summary>
    Private Sub AddNewFolderToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) Handles AddNewFolderToolStripMenuItemSubSys.Click, Btn_AddNewFolder_SubSystem.Click, tsbAddNewFolderSubSys.Click
        FNewUserMenuItem.SetResourceManager(resManager)

        Dim dlgNewFolder As New FNewUserMenuItem()
        If Not TreeViewSubSystem.SelectedNode Is Nothing Then
            dlgNewFolder.ParentNodeID = TreeViewSubSystem.SelectedNode.Tag
        End If

        dlgNewFolder.LibraryName = "Subsystems"

        If dlgNewFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim TVNodeNewFolder As TreeNode
            If dlgNewFolder.ParentNodeID > 0 Then
                TVNodeNewFolder = TreeViewSubSystem.SelectedNode.Nodes.Add(dlgNewFolder.TextBoxNodeName.Text)
                TreeViewSubSystem.SelectedNode.Expand()
                TreeViewSubSystem.SelectedNode = TVNodeNewFolder
            Else
                TVNodeNewFolder = TreeViewSubSystem.Nodes.Add(dlgNewFolder.TextBoxNodeName.Text)
                TreeViewSubSystem.SelectedNode = TVNodeNewFolder
            End If

            ' The new node's Tag gets the ID from the dialog, because rename, delete and the
            ' recursive data delete all identify folders by Tag.
            TVNodeNewFolder.Tag = dlgNewFolder.NodeID
            tsbRenameFolderSubSys.Enabled = True
            tsbDeleteFolderButSubSys.Enabled = True
            Btn_RenameFolder_SubSystem.Enabled = True
            Btn_DeleteFolder_SubSystem.Enabled = True
            SetMoveUpMoveDownButtonStateSubsys(Nothing)
        End If
        dlgNewFolder.Dispose()

    End Sub

    Private Sub RenameToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItemSubSys.Click, Btn_RenameFolder_SubSystem.Click, tsbRenameFolderSubSys.Click
        If Not TreeViewSubSystem.SelectedNode Is Nothing Then
            FEditUserMenuItem.SetResourceManager(resManager)
            Dim dlgEditFolder As New FEditUserMenuItem(TreeViewSubSystem.SelectedNode.Text)
            ' The dialog gets the current name, the node's Tag as ID and the parent's Tag when one
            ' exists; the tree text changes only when IsButtonOKClicked reports OK.
            If Not TreeViewSubSystem.SelectedNode Is Nothing Then dlgEditFolder.NodeID = TreeViewSubSystem.SelectedNode.Tag
            If Not TreeViewSubSystem.SelectedNode.Parent Is Nothing Then dlgEditFolder.ParentNodeID = TreeViewSubSystem.SelectedNode.Parent.Tag
            dlgEditFolder.LibraryName = "Subsystems"
            dlgEditFolder.ShowDialog()

            If dlgEditFolder.IsButtonOKClicked Then
                TreeViewSubSystem.SelectedNode.Text = dlgEditFolder.TextBoxName.Text
            End If
            dlgEditFolder.Dispose()
        End If

    End Sub

    Private Sub DeleteToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItemSubSys.Click, Btn_DeleteFolder_SubSystem.Click, tsbDeleteFolderButSubSys.Click
        If Not TreeViewSubSystem.SelectedNode Is Nothing Then
            ' The question is built from localized pieces around the folder name. On Yes, the data
            ' of the whole subtree is deleted before the node leaves the tree, because the delete
            ' walk reads the IDs from the node's children.
            If (MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheFolder") + " " + TreeViewSubSystem.SelectedNode.Text + " " + resManager.GetString("AndItsContents"), MsgBoxStyle.YesNo, resManager.GetString("LibraryExplorer")) = MsgBoxResult.Yes) Then
                DeleteFolderAndContentsSubSys(TreeViewSubSystem.SelectedNode)
                TreeViewSubSystem.Nodes.Remove(TreeViewSubSystem.SelectedNode)
            End If
        End If

    End Sub

    Private Sub ExpandToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) Handles ExpandToolStripMenuItemSubSys.Click
        If Not TreeViewSubSystem.SelectedNode Is Nothing Then
            TreeViewSubSystem.SelectedNode.ExpandAll()
        End If

    End Sub

    Private Sub CollapseToolStripMenuItemSubSys_Click(sender As Object, e As EventArgs) Handles CollapseToolStripMenuItemSubSys.Click
        If Not TreeViewSubSystem.SelectedNode Is Nothing Then
            TreeViewSubSystem.SelectedNode.Collapse()
        End If
    End Sub

    ''' <summary>
    ''' Toolbar and side buttons forward to the list view's own context-menu items through
    ''' PerformClick, so the add, build, edit and delete logic stays in the list view; the add
    ''' button reacts to MouseDown rather than Click.
    ''' </summary>
    Private Sub tsbAddNewSubSys_Click(sender As Object, e As EventArgs) Handles tsbAddNewSubSys.Click, Btn_AddSubSymbol_SubSystem.MouseDown
        ListViewSusSystem.AddSubSysToolStripMenuItem.PerformClick()
    End Sub

    Private Sub tsbBuildNewSubSys_Click(sender As Object, e As EventArgs) Handles tsbBuildNewSubSys.Click, Btn_BuildnewSymbol_SubSystem.Click
        ListViewSusSystem.BuildNewSubSysToolStripMenuItem.PerformClick()
    End Sub

    Private Sub tsbEditSubSys_Click(sender As Object, e As EventArgs) Handles tsbEditSubSys.Click, Btn_EditSymbol_SubSymbol.Click
        ' ToolStripItem.PerformClick does nothing on a disabled item, so the edit item is enabled
        ' first to make the forwarded click take effect.
        If Not ListViewSusSystem.EditSubSysToolStripMenuItem.Enabled Then
            ListViewSusSystem.EditSubSysToolStripMenuItem.Enabled = True
        End If
        ListViewSusSystem.EditSubSysToolStripMenuItem.PerformClick()
    End Sub
    Private Sub tsbDeleteSubSys_Click(sender As Object, e As EventArgs) Handles tsbDeleteSubSys.Click, Btn_DeleteSymbol_SubSystem.Click
        ListViewSusSystem.DeleteSubSysToolStripMenuItem.PerformClick()
        ' After the delete the button states are recomputed with DWGSymbolExist False, so with a
        ' remaining selection the add-DWG toolbar button is on and edit-DWG is off.
        If ListViewSusSystem.ListViewExplorer.SelectedItems.Count > 0 Then
            ListViewSusSystem_ControlListViewClick(Nothing, True, False)
        Else
            ListViewSusSystem_ControlListViewClick(Nothing, False, False)
        End If
    End Sub

    Private Sub DGVSubSystem_BindingContextChanged(sender As Object, e As EventArgs) Handles DGVSubSystem.BindingContextChanged
        If DGVSubSystem.DataSource Is Nothing Then
            Return
        End If
        ' Columns are auto-sized only once the grid has a data source, since an unbound grid has
        ' nothing to size.
        DGVSubSystem.AutoResizeColumns()
    End Sub

    Private Sub DGVSubSystem_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGVSubSystem.DataBindingComplete
        Dim Status = VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(DGVSubSystem)
        If String.IsNullOrEmpty(Status) Then
            Return
        End If

    End Sub
    Private Sub DGVSubSystem_KeyDown(sender As Object, e As KeyEventArgs) Handles DGVSubSystem.KeyDown
        ' Alt+Down or Alt+Up on a cell whose column header is an auto-filter header opens that
        ' column's filter list; e.Handled keeps the grid from also moving the current cell.
        If ((e.Alt = True) AndAlso ((e.KeyCode = Keys.Down) OrElse (e.KeyCode = Keys.Up))) AndAlso DGVSubSystem.CurrentCell IsNot Nothing Then
            Dim filteringHeaderCell As VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell = TryCast(DGVSubSystem.CurrentCell.OwningColumn.HeaderCell, VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell)
            If (Not (filteringHeaderCell) Is Nothing) Then
                filteringHeaderCell.ShowDropDownList()
                e.Handled = True
            End If

        End If

    End Sub

    Private Sub DGVSubSystem_MouseClick(sender As Object, e As MouseEventArgs) Handles DGVSubSystem.MouseClick
        ' Clicks are ignored until the grid is marked populated and has a selected row.
        If Not IsdatagridpopulateSubSys Then
            Return
        End If
        If DGVSubSystem.SelectedRows.Count = 0 Then
            Return
        End If
        Dim TextParam(0) As String
        Dim oData As HyDrawCAD_DataInterface.ComponentData = New HyDrawCAD_DataInterface.ComponentData()
        Dim menuDataTable As DataTable
        ' The first column's Tag picks the lookup: containing "Sub" searches by base model from
        ' cell 1, "Part" by part number from cell 1, and anything else by model code from cell 0.
        ' "Sub" is tested first, so a Tag containing both words uses the base model.
        If DGVSubSystem.Columns(0).Tag.ToString.Contains("Sub") Then
            menuDataTable = oData.GetSymbolNamesFromBaseModel(DGVSubSystem.SelectedRows(0).Cells(1).Value.ToString())
        ElseIf DGVSubSystem.Columns(0).Tag.ToString.Contains("Part") Then
            menuDataTable = oData.GetSymbolNamesFromPartNumber(DGVSubSystem.SelectedRows(0).Cells(1).Value.ToString())
        Else
            menuDataTable = oData.GetSymbolNamesFromModelCode(DGVSubSystem.SelectedRows(0).Cells(0).Value.ToString())
        End If

        If Not oData Is Nothing Then
            oData.Dispose()
            oData = Nothing
        End If

        ' The search view is cleared before the empty check, so a model with no linked symbols
        ' leaves no stale items behind the message.
        HyDrawSubSysListViewSearch.ClearDisplayedItems()
        If menuDataTable.Rows.Count = 0 Then
            MsgBox(resManager.GetString("ThereIsNoSymbolLinkedToTheModel"), MsgBoxStyle.OkOnly, MsgCaption)
            LblHelp.Text = InsertStatusMsg
            Return
        End If

        PopulateSubSystems(menuDataTable, False)
        menuDataTable = Nothing
        LblHelp.Text = InsertStatusMsg

    End Sub


    Private Sub DGVSubSystem_MouseDown(sender As Object, e As MouseEventArgs) Handles DGVSubSystem.MouseDown

        If DGVSubSystem.SelectedRows.Count = 0 Then
            DGVSubSystem.ContextMenuStrip = Nothing
            Return
        End If
        ' The model-properties menu is attached only for a right-click with a selected row, and
        ' detached when nothing is selected, so ViewModelPropSubSys_Click can read the first
        ' selected row.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            DGVSubSystem.ContextMenuStrip = ContextMenuStripSubSysModelProp
            ContextMenuStripSubSysModelProp.Items(0).Enabled = True

        End If
    End Sub

    Private Sub HyDrawSubSysListViewSearch_ControlListViewClick(sender As Object, ByVal SymbolSelected As Boolean, DWGSymbolExist As Boolean) Handles HyDrawSubSysListViewSearch.ControlListViewClick
        If SymbolSelected = True Then
            BtnEditSubsysFromSearch.Enabled = True
            BtnDeleteSubsysFromSearch.Enabled = True

        Else
            BtnEditSubsysFromSearch.Enabled = False
            BtnDeleteSubsysFromSearch.Enabled = False

        End If
    End Sub

    Private Sub HyDrawSubSysListViewSearch_StartDrag() Handles HyDrawSubSysListViewSearch.StartDrag
        If ChkSubSystemSearchExploded.Checked = False Then
            TextSubSystemReplace = String.Empty
        Else
            TextSubSystemReplace = "Explode"
        End If
    End Sub
    Private Sub HyDrawSubSysListViewSearch_SymbolDoubleClick(ByVal SymbolFileName As String) Handles HyDrawSubSysListViewSearch.SymbolDoubleClick
        ' The model code comes from the first cell of the selected grid row; with no selected row,
        ' SelectedSubSystemModelCode keeps its previous value. This handler reads
        ' ChkSubSystemSearchExploded, not the browse tab's checkbox.
        If DGVSubSystem.SelectedRows.Count > 0 Then
            SelectedSubSystemModelCode = DGVSubSystem.SelectedRows(0).Cells(0).Value
        End If
        SelectedSymbolName = SymbolFileName
        AskForSymbolInsertionPoint = True
        SymbolInsertionPoint = New Point3d()
        If ChkSubSystemSearchExploded.Checked = False Then
            TextSubSystemReplace = String.Empty
        Else
            TextSubSystemReplace = "Explode"
        End If


        SetFocus(AcadApp.MainWindow.Handle)
        SendCommand("InsertSubSys")
    End Sub
    Private Sub HyDrawSubSysListViewSearch_SymbolDroped(ByVal SymbolFileName As String, ByVal InsPoint As Point3d) Handles HyDrawSubSysListViewSearch.SymbolDroped
        ' Same as the double-click path, but the drop point is used directly, so no point is
        ' requested.
        If DGVSubSystem.SelectedRows.Count > 0 Then
            SelectedSubSystemModelCode = DGVSubSystem.SelectedRows(0).Cells(0).Value
        End If
        SelectedSymbolName = SymbolFileName
        AskForSymbolInsertionPoint = False
        SymbolInsertionPoint = InsPoint
        SetFocus(AcadApp.MainWindow.Handle)
        SendCommand("InsertSubSys")
    End Sub
    Private Sub ViewModelPropSubSys_Click(sender As Object, e As EventArgs) Handles ViewModelPropSubSys.Click
        LblHelp.Text = resManager.GetString("PopulatingModelProperties")
        ' Drawing settings are reloaded from the active document first, so the properties are
        ' fetched in the current drawing unit and the dialog is built with that same unit.
        DrawingSettings = ReadData(oActiveDocument)

        Dim modelcode As String = DGVSubSystem.SelectedRows(0).Cells(0).Value
        Dim oData As HyDrawCAD_DataInterface.ComponentData = New HyDrawCAD_DataInterface.ComponentData()
        Dim modelProperties As HyDrawSystem.Properties = oData.GetModelProperties(modelcode, DrawingSettings.DrawingUnit)
        If Not oData Is Nothing Then
            oData.Dispose()
            oData = Nothing
        End If

        If Not modelProperties Is Nothing Then
            DShowData.SetResourceManager(resManager)
            Dim DialogShowData As DShowData = New DShowData(DrawingSettings.DrawingUnit, True)

            DialogShowData.PopulateData(modelProperties)
            ' The dialog is modal over this control and disposed right after it closes; the status
            ' text is then put back.
            DialogShowData.ShowDialog(Me)
            DialogShowData.Dispose()
        End If
        LblHelp.Text = InsertStatusMsg
    End Sub

    Private Sub LblSubSysSearchColapse_Click(sender As Object, e As EventArgs) Handles LblSubSysSearchColapse.Click
        ExpandedLabelSearchSubSys()
    End Sub
#End Region

    ''' <summary>
    ''' Turns result rows with DrawingName, Path and DisplayOrder columns into "path@name@\Symbols"
    ''' strings for the search list view and shows them, or clears the view when no row was
    ''' collected.
    ''' </summary>
    Private Sub PopulateSubSystemSearch(ByVal menuDataTable As DataTable)

        Dim GModelData As CDrawingData = New CDrawingData()
        Dim dataPath As String

        Dim [lib] As String = "Subsystems"
        Dim oldCustomFilePath As String = String.Empty
        Dim CustomFilePath As String = String.Empty

        Dim Database As String = GetDatabaseNamebyLibraryNameSubSystem([lib], oldCustomFilePath, CustomFilePath)

        CustomFilePath = "\MenuData\" + Database
        dataPath = oUtility.SubSystemDataPath + CustomFilePath

        Dim Limit As Integer = menuDataTable.Rows.Count

        ' At most 200 rows are shown; for example, 350 result rows display only the first 200.
        If Limit > 200 Then
            Limit = 200
        End If

        If Not menuDataTable Is Nothing Then
            For Index As Integer = 0 To Limit - 1
                Dim intmB As Integer
                ' Only an InvalidCastException is caught, for example a DBNull DisplayOrder, and
                ' such a row gets display order 0 like an explicit 0.
                Try
                    intmB = CType(menuDataTable.Rows(Index)("DisplayOrder"), Integer)
                Catch ex As InvalidCastException
                    intmB = 0
                End Try

                If intmB = 0 Then
                    GModelData.AddDrawingData(CType(menuDataTable.Rows(Index)("DrawingName"), String), CType(menuDataTable.Rows(Index)("Path"), String), 0)
                Else
                    GModelData.AddDrawingData(CType(menuDataTable.Rows(Index)("DrawingName"), String), CType(menuDataTable.Rows(Index)("Path"), String), CType(menuDataTable.Rows(Index)("DisplayOrder"), Integer))
                End If

            Next
        End If

        menuDataTable = Nothing


        Dim dataLibrary As HyDrawCAD_DataInterface.HyDrawGenData = New HyDrawCAD_DataInterface.HyDrawGenData()
        Try
            If Not GModelData.getCount() = 0 Then
                Dim i As Integer = 0
                Dim imageFilename As String
                Dim ImagePath As String = oUtility.SubSystemDataPath + "\Symbols"


                Dim IcsbFiles() As String = Nothing


                ' GModelData's getters are indexed from 1 to getCount, while the path array is
                ' filled from 0 through i.
                For j As Integer = 1 To GModelData.getCount()

                    imageFilename = GModelData.getDrawingName(j)

                    ReDim Preserve IcsbFiles(i + 1)

                    IcsbFiles(i) = GModelData.getDrawingPath(j) + "@" + imageFilename + "@" + "\Symbols"


                    IcsbFiles(i) = GModelData.getDrawingPath(j) + "@" + imageFilename + "@" + "\Symbols"

                    i = i + 1
                Next j

                ' Both branches tag the view as a subsystem search with the library ID, so the
                ' view knows its source even when it is just cleared.
                HyDrawSubSysListViewSearch.SearchedFrom = "SEARCHSUBSYSTEM"
                HyDrawSubSysListViewSearch.LibraryID = dataLibrary.GetLibraryID("Subsystems")
                HyDrawSubSysListViewSearch.DisplaySymbols(oUtility.SubSystemDataPath, IcsbFiles, False, "")
            Else
                HyDrawSubSysListViewSearch.SearchedFrom = "SEARCHSUBSYSTEM"
                HyDrawSubSysListViewSearch.LibraryID = dataLibrary.GetLibraryID("Subsystems")
                HyDrawSubSysListViewSearch.ClearDisplayedItems()
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
        Finally
            If Not dataLibrary Is Nothing Then
                dataLibrary.Dispose()
                dataLibrary = Nothing
            End If

        End Try


        GModelData = Nothing

    End Sub
End Class
