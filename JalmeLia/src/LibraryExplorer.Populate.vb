' Builds and refreshes the library explorer panel inside the AutoCAD drawing editor.
' PopulateLibraryExplorer reads the active document's drawing settings, resolves the application
' ID, loads the search criteria and fills the port grid, the libraries and the trees before
' showing the control. A change of component type rebuilds the advanced search panel.
' UpdateDesignSearchCriteria walks the type's properties, SetDesignSearchParameter adds a label
' plus an input for each one, and ComboControls fills drop-down choices from master tables.
' DrawingSettings and Applicationid must already be set when that rebuild runs, and
' SearchCriteriaSettings, oLibraryID and LblHelp are shared by all these methods.
Imports HyDrawCAD_InsertSymbol
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility
Imports System.IO
Imports VestLocalization
Imports System.Resources
Imports HyDrawSystem
Imports HyDrawCAD_Commands
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Internal
Imports HyDrawCAD_DataInterface

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    Public Sub PopulateLibraryExplorer()
        Try
            ' Control.CheckForIllegalCrossThreadCalls is static, so turning it off affects every
            ' control in the process, not only this one.
            Form.CheckForIllegalCrossThreadCalls = False
            Me.ResizeRedraw = True
            MetroTextBoxCompSearch.PromptText = resManager.GetString("ComponentType")
            MetroTextBoxSubsysSearch.PromptText = resManager.GetString("SubSystemType")

            ' DrawingSettings is kept on the class because the unit choice below and
            ' UpdateDesignSearchCriteria both read DrawingUnit, and its Application name is turned
            ' into the numeric Applicationid used for property lookups.
            DrawingSettings = HyDrawCAD2021_Utility.CUtility.ReadData(oActiveDocument)
            Dim HydrawData As New HyDrawCAD_DataInterface.HyDrawGenData
            oApplication = DrawingSettings.Application
            Applicationid = HydrawData.GetApplicationID(oApplication)

            ' The worker starts before the rest of the setup, so its work runs alongside
            ' everything that follows in this method.
            BackgroundWorker1.RunWorkerAsync()

            ' The criteria are read only when none are cached, so later calls reuse the settings
            ' already loaded.
            If SearchCriteriaSettings Is Nothing Then
                ReadSearchCriteria()
            End If

            If SearchCriteriaSettings Is Nothing = False Then
                If SearchCriteriaSettings Is Nothing = False Then
                    ' MODELCODE always selects model-code search. PARTNUMBER selects part-number
                    ' search only when rbVESTOnlineData is unchecked, and falls back to model code
                    ' otherwise. Any other value leaves both the label and IsModelCodeSearch
                    ' unchanged.
                    If SearchCriteriaSettings.SearchUsing = "MODELCODE" Then
                        LblModelCode.Text = resManager.GetString("ModelCode")
                        IsModelCodeSearch = True
                    ElseIf SearchCriteriaSettings.SearchUsing = "PARTNUMBER" Then
                        If Not rbVESTOnlineData.Checked Then
                            LblModelCode.Text = resManager.GetString("PartNumber")
                            IsModelCodeSearch = False
                        Else
                            LblModelCode.Text = resManager.GetString("ModelCode")
                            IsModelCodeSearch = True
                        End If
                    End If
                End If
            End If

            If My.Settings.IsExplodeSubSys Then
                ChkBxSubSysExplode.Checked = True
            End If

            oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oActiveDocument)

            Dim oUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oActiveDocument, False)
            Dim strPressureUnit As String, strFlowUnit As String
            ' Pressure and flow use the primary unit of the drawing's unit system, and their
            ' display names become part of the grid captions below.
            If DrawingSettings.DrawingUnit = Settings.EnumUnitType.ImperialUnit Then
                strPressureUnit = oUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
                strFlowUnit = oUnit.Categories.UnitByInternalName("Flow").PrimaryUnitImperial
            Else
                strPressureUnit = oUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
                strFlowUnit = oUnit.Categories.UnitByInternalName("Flow").PrimaryUnitMetric
            End If

            oUnit = Nothing
            Dim DataComponent As New HyDrawCAD_DataInterface.ComponentData
            Dim DataSubsystems As New HyDrawCAD_DataInterface.Subsystems
            gph = Me.CreateGraphics()
            Try
                ' A DpiX of 144 is 150% scaling. Only that exact value enlarges the tree rows;
                ' every other DPI keeps the designer height.
                If gph.DpiX = 144 Then
                    TreeViewComponent.ItemHeight = 24
                    TreeViewSubSystem.ItemHeight = 24
                End If
                ' The port grid has a fixed layout of two columns and five rows: column 0 holds
                ' captions and column 1 holds values, with rows 0 and 1 being pressure and flow
                ' and the unit name shown in braces.
                DataGridPort.ColumnCount = 2
                DataGridPort.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                DataGridPort.Columns(0).Width = ChangeDimValueAccordingToDPI(150, Me)
                DataGridPort.RowCount = 5

                Dim strPressureName As String = HydrawData.GetUnitDisplayName(strPressureUnit)
                Dim strFlowName As String = HydrawData.GetUnitDisplayName(strFlowUnit)

                DataGridPort.Rows(0).Cells(0).Value = resManager.GetString("Pressure") & " {" & strPressureName & "}"
                DataGridPort.Rows(1).Cells(0).Value = resManager.GetString("Flow") & " {" & strFlowName & "}"
                DataGridPort.Rows(2).Cells(0).Value = resManager.GetString("PortType")
                DataGridPort.Rows(3).Cells(0).Value = resManager.GetString("PortSize")
                DataGridPort.Rows(4).Cells(0).Value = resManager.GetString("Description")

                DataGridPort.Height = ChangeDimValueAccordingToDPI(100, Me)

                ' All caption cells are locked. Among the value cells, only pressure and flow
                ' (rows 0 and 1) stay editable.
                DataGridPort.Rows(0).Cells(0).ReadOnly = True
                DataGridPort.Rows(1).Cells(0).ReadOnly = True
                DataGridPort.Rows(2).Cells(0).ReadOnly = True
                DataGridPort.Rows(3).Cells(0).ReadOnly = True
                DataGridPort.Rows(4).Cells(0).ReadOnly = True
                DataGridPort.Rows(2).Cells(1).ReadOnly = True
                DataGridPort.Rows(3).Cells(1).ReadOnly = True
                DataGridPort.Rows(4).Cells(1).ReadOnly = True

                ' The expand and collapse click handlers are replayed with Nothing for sender and
                ' e, so they must not rely on either argument.
                If My.Settings.ConfigPortvisible Then
                    PictureBoxExpand_Click(Nothing, Nothing)
                Else
                    PictureBoxCollapse_Click(Nothing, Nothing)
                End If
                ' PopulateSerachLib receives HydrawData while it is still alive, because the
                ' Finally block below disposes it.
                PopulateSerachLib(HydrawData)
                PopulatePortImages(False, "")
                PopulatePortTypeList()
                ShowInsertExplorer()

                PopulateManufacturerCombo()
                PopulateSubSystemTreeView("Subsystems")
                PopulateComponentType(True, True)
            Catch ex1 As NullReferenceException

            Catch ex As Exception

            Finally
                ' The Finally block disposes the data objects whether or not population threw.
                ' Each object is set to Nothing after disposal, so it cannot be disposed twice.
                If Not DataComponent Is Nothing Then
                    DataComponent.Dispose()
                    DataComponent = Nothing
                End If
                If Not DataSubsystems Is Nothing Then
                    DataSubsystems.Dispose()
                    DataSubsystems = Nothing
                End If
                If Not HydrawData Is Nothing Then
                    HydrawData.Dispose()
                    HydrawData = Nothing
                End If
            End Try

            '======================Tooltips===============
            TabControl1.TabPages(0).ToolTipText = resManager.GetString("ComponentLibrary")
            TabControl1.TabPages(1).ToolTipText = resManager.GetString("ExternalPortLibrary")
            TabControl1.TabPages(2).ToolTipText = resManager.GetString("SubSystemLibrary")
            '=============================Show hide Tool bar================
            SplitContainerInsertComponent.Panel2Collapsed = True
            SplitContainerLibrary.Panel2Collapsed = True
            SplitContainerSubSysLibrary.Panel2Collapsed = True
            SplitContainerMain.Panel1Collapsed = True
            SplitContainerMain.Panel2Collapsed = False
            If Not SplitContainerLibrary.Panel1Collapsed Then
                LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
            Else
                LblHelp.Text = InsertStatusMsg
            End If
            ' An AutoCAD runtime exception raised while showing the control is ignored, so the
            ' remaining selection and load steps still run.
            Try
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            DataGridPort.ClearSelection()
            ListViewPort.Select()
            ' isLoad is set only after all population steps have completed.
            isLoad = True
            Me.Visible = True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions reach this message box; exceptions of other types
            ' escape to the caller.
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' False hides tbSymols and the folder menu items. True shows the menu items again but leaves
    ''' the current visibility of tbSymols untouched.
    ''' </summary>
    Private Sub DisableModification(ByVal Check As Boolean)
        If Check = False Then
            tbSymols.Visible = False
            AddNewFolderToolStripMenuItem.Visible = False
            RenameToolStripMenuItem.Visible = False
            DeleteToolStripMenuItem.Visible = False
            ToolStripSeparatorCompFolder.Visible = False
        ElseIf Check = True Then
            AddNewFolderToolStripMenuItem.Visible = True
            RenameToolStripMenuItem.Visible = True
            DeleteToolStripMenuItem.Visible = True
            ToolStripSeparatorCompFolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Fills cmbApplication from the first column of the applications table and selects the entry
    ''' that matches DrawingSettings.Application, compared in upper case under the culture given by
    ''' resManager.GetEnCurrentCulture.
    ''' </summary>
    Private Sub PopulateSerachLib(ByVal HydrawData As HyDrawCAD_DataInterface.HyDrawGenData)
        Try
            SearchUsingLibrary()
            cmbApplication.Items.Clear()
            Dim oSelectedApplication As String = String.Empty
            oSelectedApplication = DrawingSettings.Application
            Dim dtableApp As DataTable = HydrawData.GetApplications
            Dim PrevSelectedAppIndex As Integer
            For i As Integer = 0 To dtableApp.Rows.Count - 1
                cmbApplication.Items.Add(dtableApp.Rows(i).Item(0))
                ' When several rows match, the last one wins. When none match,
                ' PrevSelectedAppIndex stays at its default of 0 and the first application is
                ' selected.
                If oSelectedApplication.ToUpper(resManager.GetEnCurrentCulture) = dtableApp.Rows(i).Item(0).ToString.ToUpper(resManager.GetEnCurrentCulture) Then
                    PrevSelectedAppIndex = i
                End If
            Next
            ' With an empty applications table, index 0 does not exist, and the resulting
            ' ArgumentOutOfRangeException is not caught by the AutoCAD-only Catch.
            cmbApplication.SelectedIndex = PrevSelectedAppIndex
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tab 0 is the component library, tab 1 the external ports and tab 2 the subsystems. Tabs 0
    ''' and 2 also switch the library ID before choosing the help text from the state of their split
    ''' panels.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If TabControl1.SelectedIndex = 0 Then
            SetLibraryID(False)
            If Not SplitContainerLibrary.Panel1Collapsed Then
                If Not SplitContainerMain.Panel2Collapsed Then
                    LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
                Else
                    LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
                End If
            Else
                LblHelp.Text = InsertStatusMsg
            End If
        ElseIf TabControl1.SelectedIndex = 1 Then
            LblHelp.Text = InsertStatusMsg
        ElseIf TabControl1.SelectedIndex = 2 Then
            SetLibraryID(True)
            If Not SplitContainerSubSysLibrary.Panel1Collapsed Then
                If Not SplitContainerSubSystemMain.Panel2Collapsed Then
                    LblHelp.Text = resManager.GetString("NavigateThroughSubSystemLibrary")
                Else
                    LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
                End If
            Else
                LblHelp.Text = InsertStatusMsg
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves the library ID either for the fixed "Subsystems" library or for the name currently
    ''' in ComLibrary. It then pushes that ID to all three symbol list views, so they always query
    ''' the same library.
    ''' </summary>
    Private Sub SetLibraryID(ByVal IsSubsystem As Boolean)
        Dim oTmpHydrawGenData As New HyDrawCAD_DataInterface.HyDrawGenData
        If IsSubsystem Then
            oLibraryID = oTmpHydrawGenData.GetLibraryID("Subsystems")
        Else
            oLibraryID = oTmpHydrawGenData.GetLibraryID(ComLibrary.Text)
        End If
        LsSearchedSymbol.LibraryID = oLibraryID
        LSviewMenuSymbol.LibraryID = oLibraryID
        ListViewSusSystem.LibraryID = oLibraryID
        oTmpHydrawGenData.Dispose()
        oTmpHydrawGenData = Nothing
    End Sub

    ''' <summary>
    ''' The "AllCategories" entry is added at index 0 only when categories exist, so SelectedIndex 0
    ''' picks it. With no categories the combo is empty and index 0 is out of range.
    ''' </summary>
    Private Sub PopulateStackCategory(ByVal DataSubsystems As HyDrawCAD_DataInterface.Subsystems)
        CombStackCategory.Items.Clear()
        Dim ds As New DataSet

        Dim oConnStr As String = String.Empty

        Dim dtCategory As DataTable
        dtCategory = DataSubsystems.GetCategory
        If dtCategory.Rows.Count > 0 Then
            CombStackCategory.Items.Add(resManager.GetString("AllCategories"))
        End If
        For i As Integer = 0 To dtCategory.Rows.Count - 1
            CombStackCategory.Items.Add(dtCategory.Rows(i).Item(0))
        Next
        CombStackCategory.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Manufacturer names come from column 1 of the property table. Item 0, which is "All" whenever
    ''' rows exist, is checked by default.
    ''' </summary>
    Private Sub PopulateStackManufacturer(ByVal propertyTable As DataTable)
        CombStackManufacturer.Items.Clear()
        If propertyTable.Rows.Count > 0 Then
            CombStackManufacturer.Items.Add(resManager.GetString("All"))
        End If

        For i As Integer = 0 To propertyTable.Rows.Count - 1
            CombStackManufacturer.Items.Add(propertyTable.Rows(i).Item(1))
        Next
        If CombStackManufacturer.Items.Count > 0 Then CombStackManufacturer.SetItemChecked(0, True)

        ' A non-empty table always yields at least two items ("All" plus one row), so the text
        ' becomes "All". An empty table leaves both the list and the text untouched.
        If CombStackManufacturer.Items.Count > 1 Then
            CombStackManufacturer.Text = resManager.GetString("All")
        ElseIf CombStackManufacturer.Items.Count > 0 Then
            CombStackManufacturer.Text = CombStackManufacturer.Items(0)
        End If
    End Sub
    Private Sub PopulateStackData()

    End Sub

    Private Sub SearchCriteriaDisable()


    End Sub


    ''' <summary>
    ''' AutoScroll is switched off while the old parameter rows are cleared and new ones are added,
    ''' and it is restored afterwards. Index 0 takes the SearchCriteriaDisable path; any other type
    ''' rereads the criteria and rebuilds the rows.
    ''' </summary>
    Private Sub CombCompType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                              Handles CombCompType.SelectedIndexChanged

        LblParameterTest.Visible = False

        ' The Tag has to be set first, because SetDesignSearchParameter passes CombCompType.Tag to
        ' ComboControls as the component type.
        GetENCompNameFromIT()

        PanelInsideAdvanceSearch.AutoScroll = False
        ResetComponentControls()
        If CombCompType.SelectedIndex = 0 Then
            SearchCriteriaDisable()
        Else
            ReadSearchCriteria()
            UpdateDesignSearchCriteria()
        End If

        PanelInsideAdvanceSearch.AutoScroll = True

        ButtonSearchEnable()

    End Sub

    ''' <summary>
    ''' Under it-IT with online data, the Italian display name is mapped back to the English
    ''' ComponentType through FPTComponentType. In every other case the Tag is simply the selected
    ''' item.
    ''' </summary>
    Private Sub GetENCompNameFromIT()
        If resManager.GetCurrentCulture.ToString.Equals("it-IT") Then
            If rbVESTOnlineData.Checked = True Then
                If FPTComponentType IsNot Nothing Then
                    If FPTComponentType.Rows.Count >= 1 Then
                        ' Single quotes are doubled for the DataTable.Select filter syntax, so
                        ' "O'Ring" becomes "O''Ring". If the table is Nothing, empty or has no
                        ' match, the Tag keeps its previous value.
                        Dim rowarr As DataRow() =
                            FPTComponentType.Select("ComponentType_IT='" & CombCompType.SelectedItem.ToString.Replace("'", "''") & "'")
                        If rowarr.Length > 0 Then CombCompType.Tag = rowarr(0)("ComponentType")
                    End If
                End If
            Else
                CombCompType.Tag = CombCompType.SelectedItem
            End If
        Else
            CombCompType.Tag = CombCompType.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' Fetches the selected type's properties in the drawing's unit system and adds one search row
    ''' for each property listed in SearchCriteriaSettings, apart from the four skipped names.
    ''' </summary>
    Private Sub UpdateDesignSearchCriteria()
        Dim DataComponent As New HyDrawCAD_DataInterface.ComponentData
        Dim oProperty As HyDrawSystem.Properties
        If DrawingSettings.DrawingUnit = Settings.EnumUnitType.ImperialUnit Then
            oProperty = DataComponent.GetPropertiesInsertSymbol _
                (CombCompType.SelectedItem.ToString.Trim, Applicationid, HyDrawSystem.Utilities.EnumUnitType.ImperialUnit, "")
        Else
            oProperty = DataComponent.GetPropertiesInsertSymbol _
                (CombCompType.SelectedItem.ToString.Trim, Applicationid, HyDrawSystem.Utilities.EnumUnitType.MetricUnit, "")
        End If

        PopulatedPropertiesCount = 0
        If oProperty.Count > 0 Then
            ' Index starts at 1 and advances only when SetDesignSearchParameter actually adds a
            ' row, so the rows stay stacked without gaps. For example, 5 properties of which 3 are
            ' listed, with one of those having an empty master table, give 2 rows and
            ' PopulatedPropertiesCount = 2.
            Dim Index As Integer = 1
            Dim oPoint As Point = TextParameterTest.Location
            Dim oPointLableTest As Point = LblParameterTest.Location
            If SearchCriteriaSettings IsNot Nothing AndAlso SearchCriteriaSettings.DisplayProperty IsNot Nothing Then
                For Ikey As Integer = 0 To oProperty.Count - 1
                    Dim oPropSpec As HyDrawSystem.PropertySpec = oProperty(Ikey)
                    ' These properties are left out of the generated rows. Only these four exact
                    ' names are skipped; a name such as "Model" or "Part" is kept.
                    If Array.IndexOf(New String() {"ModelCode", "BaseModel", "Manufacturer", "PartNumber"}, oPropSpec.InternalName) < 0 Then
                        If SearchCriteriaSettings IsNot Nothing Then
                            If (SearchCriteriaSettings.IsContains(oPropSpec.InternalName)) Then
                                If SetDesignSearchParameter(Index, oPropSpec, DataComponent, SearchCriteriaSettings) Then
                                    Index += 1
                                End If
                            End If
                        End If
                    End If
                Next
                ' When DisplayProperty is Nothing the loop is skipped and the count stays 0.
                PopulatedPropertiesCount = Index - 1
            End If
        End If
        DataComponent.Dispose()
        DataComponent = Nothing
    End Sub

    ''' <summary>
    ''' Adds one labelled input row at slot Index and returns False only when a drop-down has no
    ''' values. In that case the label it added is removed again, so the caller does not advance
    ''' Index.
    ''' </summary>
    Private Function SetDesignSearchParameter(ByVal Index As Integer, ByVal PropSpec As HyDrawSystem.PropertySpec,
                                              ByVal DataComponent As HyDrawCAD_DataInterface.ComponentData, _
                                              Optional SearchCriteriaSettings As HyDrawCAD_Settings.SearchCriteria = Nothing) As Boolean

        If PropSpec Is Nothing Then Return False
        Dim PropName As String = PropSpec.InternalName
        Dim ModelPropName As String = PropSpec.Name

        Dim UnitCategory As Integer = PropSpec.UnitCategory
        Dim PropertyDataType As Integer = PropSpec.Datatype

        ' SearchCriteriaSettings is dereferenced here without a Nothing check, so callers must
        ' pass it.
        Dim oPropertyy As HyDrawCAD_Settings.oPropertyy = SearchCriteriaSettings.GetPropertyy(PropName)

        Dim LinkedModelPropId As Integer = DataComponent.GetDesignPropLinkedModelPropertyID(PropName)
        Dim IsMasterTable As Boolean = False
        Dim TableName As String = ""


        Dim oPoint As Point = TextParameterTest.Location
        Dim oPointLableTest As Point = LblParameterTest.Location
        ' Each slot sits (Index - 1) * 35 pixels below the template control, scaled for DPI. Index
        ' 1 lands on the template itself and Index 3 sits 70 unscaled pixels lower.
        If Index > 0 Then
            oPoint = New Point(oPoint.X, oPoint.Y + ChangeDimValueAccordingToDPI((Index - 1) * 35, Me))
            oPointLableTest = New Point(oPointLableTest.X, oPointLableTest.Y + ChangeDimValueAccordingToDPI((Index - 1) * 35, Me))
        End If

        Dim oSizeTextBox As Size = TextParameterTest.Size


        Dim LblParameterTestControl As New Label
        LblParameterTestControl.Name = "LblParameter" & Index
        LblParameterTestControl.AccessibleName = "LblParameter" & Index
        LblParameterTestControl.Location = oPointLableTest
        LblParameterTestControl.AutoSize = False
        LblParameterTestControl.AutoEllipsis = True
        LblParameterTestControl.Size = New Size(ChangeDimValueAccordingToDPI(175, Me), ChangeDimValueAccordingToDPI(18, Me))
        LblParameterTestControl.Visible = True
        LblParameterTestControl.Font = LblParameterTest.Font
        LblParameterTestControl.Anchor = LblParameterTest.Anchor
        LblParameterTestControl.BackColor = Color.White
        ' The label's Tag carries the property's internal name, and its name follows the pattern
        ' "LblParameter" & Index.
        LblParameterTestControl.Tag = PropName
        PanelInsideAdvanceSearch.Controls.Add(LblParameterTestControl)

        ' Data type 4, or a property whose criteria use a master table, gets a drop-down list. Or
        ' evaluates both operands, so oPropertyy is read even when the type is 4.
        If PropertyDataType = 4 Or oPropertyy.UseMaster Then
            Dim COmbboxControl As New ComboBox
            COmbboxControl.Name = "TextParameter" & Index & "Comb"
            COmbboxControl.AccessibleName = "TextParameter" & Index & "Comb"
            COmbboxControl.Location = oPoint
            ' The input is widened to the panel's right edge, less an 8-pixel margin scaled for
            ' DPI.
            COmbboxControl.Size = New Size(PanelInsideAdvanceSearch.Width - oPoint.X - ChangeDimValueAccordingToDPI(8, Me), oSizeTextBox.Height)
            COmbboxControl.Visible = True
            COmbboxControl.Anchor = TextParameterTest.Anchor
            COmbboxControl.DropDownStyle = ComboBoxStyle.DropDownList
            COmbboxControl.BackColor = Color.White
            LblParameterTestControl.Text = ModelPropName


            AddHandler COmbboxControl.KeyUp, AddressOf CriteriaKeyUp
            If Not ComboControls(Index, COmbboxControl, PropertyDataType, oPropertyy, PropSpec, DataComponent, CombCompType.Tag, False) Then
                PanelInsideAdvanceSearch.Controls.Remove(LblParameterTestControl)
                Return False
            End If
            PanelInsideAdvanceSearch.Controls.Add(COmbboxControl)
        Else
            ' Data types 1, 2 and 3 get a free-text box. Any other type gets only the label, yet
            ' the function still returns True and the slot is used.
            If PropertyDataType = 2 Or PropertyDataType = 1 Or PropertyDataType = 3 Then
                Dim TextBoxControl As New TextBox
                ' The Tag packs the condition and the range as "Condition@Range": for example "="
                ' with range "10" gives "=@10", and ">" with an empty range gives ">@".
                TextBoxControl.Tag = oPropertyy.Condition & "@" & oPropertyy.Range
                TextBoxControl.Name = "TextParameter" & Index
                TextBoxControl.AccessibleName = "TextParameter" & Index
                TextBoxControl.Location = oPoint
                TextBoxControl.Size = New Size(PanelInsideAdvanceSearch.Width - oPoint.X - ChangeDimValueAccordingToDPI(8, Me), oSizeTextBox.Height)

                TextBoxControl.Visible = True
                TextBoxControl.Anchor = TextParameterTest.Anchor
                TextBoxControl.BackColor = Color.White
                LblParameterTestControl.Text = ModelPropName
                ' "=" with range "10" labels the row "Name = (+/- 10%)". For types 2 and 3 with
                ' any other combination, the condition is appended after two spaces. Type 1 gets
                ' no suffix in that case.
                If oPropertyy.Condition = "=" And oPropertyy.Range <> "" Then
                    LblParameterTestControl.Text &= " = (+/- " & oPropertyy.Range & "%)"
                ElseIf PropertyDataType <> 1 Then
                    LblParameterTestControl.Text &= "  " & oPropertyy.Condition
                End If


                AddHandler TextBoxControl.KeyUp, AddressOf CriteriaKeyUp
                PanelInsideAdvanceSearch.Controls.Add(TextBoxControl)
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Fills a drop-down whose first entry is always "Any". Type 4 adds "Yes" and "No";
    ''' master-table properties add the first column of their table. The function returns False only
    ''' when that table is Nothing or has no rows.
    ''' </summary>
    Private Function ComboControls(ByVal index As Integer, ByRef ComboControl As ComboBox,
                                   ByVal oPropDataType As Integer, ByVal propobj As HyDrawCAD_Settings.oPropertyy,
                                   ByVal PropSpec As HyDrawSystem.PropertySpec,
                                   ByVal dataComponent As HyDrawCAD_DataInterface.ComponentData,
                                   ByVal ComponentType As String, ByVal IsSubSys As Boolean) As Boolean

        Dim IsMasterTable As Boolean = False
        If oPropDataType = 4 Then IsMasterTable = True Else If propobj.UseMaster Then IsMasterTable = True
        If IsMasterTable Then

            ComboControl.Items.Add(resManager.GetString("Any"))
            If oPropDataType = 4 Then
                ComboControl.Items.Add(resManager.GetString("Yes"))
                ComboControl.Items.Add(resManager.GetString("No"))
            Else

                Dim dttable As DataTable
                ' Master values come from the online data service only when rbVESTOnlineData is
                ' checked and the row is not for a subsystem; otherwise they come from the local
                ' ComponentData.
                If rbVESTOnlineData.Checked And Not IsSubSys Then

                    Dim dataAppComp As New HyDrawCAD_DataInterface.HyDrawComponentDataService
                    dttable = dataAppComp.GetMasterTableByComponentType(ComponentType, propobj.TableName)
                    dataAppComp = Nothing
                Else
                    dttable = dataComponent.GetMasterTableByComponentType(ComponentType, propobj.TableName)
                End If

                If dttable IsNot Nothing Then
                    If dttable.Rows.Count > 0 Then
                        Dim Value As String
                        For j As Integer = 0 To dttable.Rows.Count - 1
                            Value = dttable.Rows(j).Item(0).ToString
                            ComboControl.Items.Add(Value)
                        Next
                        ' The combo's Tag records the master table name the values came from.
                        ComboControl.Tag = propobj.TableName
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
            ' The default text is item 0, the "Any" entry.
            ComboControl.Text = ComboControl.Items.Item(0)
        End If
        Return True

    End Function


    ''' <summary>
    ''' Deserializes the search-criteria XML file into the ByRef argument, and sets the argument to
    ''' Nothing when the file does not exist.
    ''' </summary>
    Private Sub ReadSearchCriteriaXmlFile(ByRef SearchCriteriaSettings As HyDrawCAD_Settings.SearchCriteria)
        Dim Util As New CUtility
        Try
            Dim Serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_Settings.SearchCriteria))
            Dim settingsFilePath As String = Util.SearchCriteriaSettingsFile
            If File.Exists(settingsFilePath) Then
                Dim settingfile As StreamReader = Nothing
                settingfile = New StreamReader(settingsFilePath)
                ' The reader is closed even when deserialization fails. A malformed file makes
                ' XmlSerializer raise InvalidOperationException, which this AutoCAD-only Catch
                ' does not handle.
                Try
                    SearchCriteriaSettings = CType(Serializer.Deserialize(settingfile), HyDrawCAD_Settings.SearchCriteria)
                Finally
                    settingfile.Close()
                End Try
            Else
                SearchCriteriaSettings = Nothing
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' These focus handlers reuse the shared LblHelp status line to prompt for the field being
    ''' edited.
    ''' </summary>
    Private Sub CombStackCategory_GotFocus(sender As Object, e As EventArgs) Handles CombStackCategory.GotFocus
        LblHelp.Text = resManager.GetString("SelectCategory")
    End Sub


    Private Sub TxtSubSystemModelCode_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TxtSubSystemModelCode.GotFocus
        LblHelp.Text = resManager.GetString("EnterModelCode")
    End Sub

End Class
