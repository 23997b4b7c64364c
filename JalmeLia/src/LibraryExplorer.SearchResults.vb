' Fills the library explorer's search-result grids and symbol list, and turns a symbol
' double-click into an AutoCAD insert command. PopulateListWithBaseSearchResults and
' PopulateListWithSubSystemSearchResults bind a search DataTable to their grid. They wrap each
' header in an auto-filter cell, label it with a unit-aware display name and order the key columns
' by the search kind. They then hand off to row selection or linked-symbol search. PopulateSymbols
' turns linked drawing rows into "path@drawing@library" entries for LsSearchedSymbol. A
' double-click there runs InsertSearchedSymbol, which records SelectedModelCode and
' SelectedSymbolName before the command is sent. The Isdatagridpopulate flags, StartingRows and
' the SearchedFrom values are shared form state that these methods set for other handlers.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports HyDrawCAD_Connections
Imports HyDrawCAD_Exception
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports VestLocalization

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    'Variables to hold information for selected symbol from search



    Private Function ChangePropValueToCurrentUnit(oProp As Properties, ByVal UnitType As Utilities.EnumUnitType) As Properties
        ' Each numeric property with a known unit category is changed in place: its name gains the
        ' drawing unit in braces and its value is converted from the object-system unit to that
        ' unit. The same collection is returned, and any other property is left as it was.
        Dim xUnitCount As Integer = 0
        Dim xUnitCat As New HyDrawUnits(oActiveDocument, False)
        Dim ostrUnit As String
        Dim vUnitValue As Double
        Dim xGenData As New HyDrawGenData
        Dim oUnits As HyDrawUnits.Units = xUnitCat.Categories
        Dim oComdata As New ComponentData
        ' Fills oFPTUnitCol, which is looked up below by unit category internal name to find the
        ' unit the stored value is in.
        GetFPTUnitCollection(oFPTUnitCol)

        For Each Proper As PropertySpec In oProp
            If oComdata.IsNumericProperty(Proper.InternalName) Then
                Dim nUnitCatID As Integer = oComdata.GetPropertyUnitCategoryID(Proper.InternalName)
                ' Properties with no unit category (ID 0 or less) keep their name and value.
                If nUnitCatID > 0 Then
                    If xGenData.IsUnitCategoryExist(nUnitCatID) Then
                        If oUnits.UnitCategoryExistByID(nUnitCatID) Then
                            ' The drawing's unit type picks the category's primary imperial or
                            ' metric unit. That unit is both the label and the conversion target.
                            If UnitType = Utilities.EnumUnitType.Imperial Then
                                ostrUnit = oUnits.UnitCategory(nUnitCatID).PrimaryUnitImperial
                            Else
                                ostrUnit = oUnits.UnitCategory(nUnitCatID).PrimaryUnitMetric
                            End If
                            Dim UnitDisplayname As String = xGenData.GetUnitDisplayName(ostrUnit)
                            If Not UnitDisplayname.Trim = String.Empty Then
                                ' For example, a property named "Length" whose unit display name
                                ' is "mm" becomes "Length {mm}". A blank display name leaves the
                                ' name unchanged.
                                Proper.Name = Proper.Name & " {" & UnitDisplayname & "}"
                            End If

                            'Object System units
                            Dim nUnitCatIDSys As Integer = oUnits.UnitCategory(nUnitCatID).ID
                            Dim sCatInternalName As String = xUnitCat.Categories.UnitCategory(nUnitCatIDSys).InternalName


                            ' nSUnitId stays 0 when oFPTUnitCol has no entry for this category.
                            ' That routes to the branch that marks the value Decimal without
                            ' converting it.
                            Dim nSUnitId As Integer = 0
                            If oFPTUnitCol.Contains(sCatInternalName) Then
                                nSUnitId = xGenData.GetUnitIDByInternalName(oFPTUnitCol.Item(sCatInternalName).ToString())
                            End If
                            Dim nTUnitId As Integer = xGenData.GetUnitIDByInternalName(ostrUnit)

                            ' Only values that parse as Double are converted and marked Decimal
                            ' with their unit category. Text values keep their original data type.
                            If Double.TryParse(Proper.Value, vUnitValue) Then
                                If nSUnitId > 0 Then
                                    ' GetConvertedValue converts from the source unit nSUnitId to
                                    ' the target unit nTUnitId chosen above.
                                    Proper.Value = xGenData.GetConvertedValue(Proper.Value, nSUnitId, nTUnitId)
                                    Proper.Datatype = PropertySpec.EnumDataType.Decimal
                                    Proper.UnitCategory = nUnitCatID
                                Else
                                    Proper.Value = Proper.Value
                                    Proper.Datatype = PropertySpec.EnumDataType.Decimal
                                    Proper.UnitCategory = nUnitCatID
                                End If
                            Else
                                Proper.Value = Proper.Value
                            End If
                        Else
                            Proper.Value = Proper.Value
                            ' A category that the general data knows but this document's unit
                            ' categories lack is counted here rather than reported at once. This
                            ' gives one message after the loop however many properties hit it.
                            xUnitCount += 1
                        End If
                    Else
                        Proper.Value = Proper.Value
                    End If
                Else
                    Proper.Value = Proper.Value
                End If
            Else
                Proper.Value = Proper.Value
            End If
        Next
        ' The helpers are disposed before the message box, so they are released even while the
        ' modal message waits.
        oComdata.Dispose()
        oComdata = Nothing
        xGenData.Dispose()
        xGenData = Nothing
        If xUnitCount > 0 Then
            MsgBox((resManager.GetString("UnitsAreNotUpdatedResetUnitsFromHydrawOptions") & "."), vbCritical)
        End If
        Return oProp
    End Function

    ''' <summary>
    ''' Binds SubSysSearchDataTable to DGVSubSystem, labels and filters every column, orders the key
    ''' column by search kind, and then searches the linked symbols for the search text. A Nothing
    ''' table leaves the grid untouched, and errors are shown as a message box.
    ''' </summary>
    Private Sub PopulateListWithSubSystemSearchResults(ByVal searchby As String, ByVal dataComponent As ComponentData)
        Try
            If SubSysSearchDataTable Is Nothing Then
                Exit Sub
            Else
                'Fetch data from module
                Dim ohydrawSettings As Settings = CUtility.ReadData(oActiveDocument)
                Dim UnitType As Utilities.EnumUnitType = ohydrawSettings.DrawingUnit
                ' IsdatagridpopulateSubSys stays False unless every step below succeeds. A missing
                ' componenttypeid column throws into the Catch.
                IsdatagridpopulateSubSys = False
                ' A Nothing DataMember binds the whole table, so the grid generates one column per
                ' table column.
                Dim ubindingsource As BindingSource = New BindingSource(SubSysSearchDataTable, Nothing)
                DGVSubSystem.DataSource = ubindingsource

                For Each dgvcolumn As DataGridViewColumn In DGVSubSystem.Columns
                    ' The existing header cell is passed into the auto-filter cell, which replaces
                    ' it on the same column.
                    dgvcolumn.HeaderCell = New VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(dgvcolumn.HeaderCell)
                    dgvcolumn.HeaderText = dataComponent.GetPropertyDisplayname(dgvcolumn.Name, UnitType)
                    dgvcolumn.MinimumWidth = 80
                Next
                ' The search kind is kept in the first column's Tag, next to the data it produced.
                DGVSubSystem.Columns(0).Tag = searchby
                DGVSubSystem.Columns("ComponentTypeId").Visible = False
                ' Part searches put PartNumber first and freeze it so it stays visible when
                ' scrolling sideways. Other searches, except SubSystem ones, put ModelCode first.
                ' SubSystem searches keep the table's own order.
                If searchby.Trim.StartsWith("Part") Then
                    DGVSubSystem.Columns("PartNumber").DisplayIndex = 0
                    DGVSubSystem.Columns("PartNumber").Frozen = True
                ElseIf Not searchby.Trim.StartsWith("SubSystem") Then
                    DGVSubSystem.Columns("ModelCode").DisplayIndex = 0
                End If

                ' The last column takes up whatever width the others leave.
                DGVSubSystem.Columns(DGVSubSystem.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                IsdatagridpopulateSubSys = True
                StartingRows = 1
                HyDrawSubSysListViewSearch.SearchedFrom = "SEARCHSUBSYSTEM"
                ' Runs only after the flag and StartingRows are set, so the linked-symbol search
                ' sees a fully populated grid.
                SearchLinkedSymbolForSubSys(searchby)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every column whose value is an empty string in all rows; DBNull also converts to "",
    ''' so all-null columns go too. For columns A, B, C where only B is blank in every row, only B
    ''' is removed. Iterating from the last index down keeps RemoveAt from shifting columns not yet
    ''' checked. A table with no rows loses all of its columns.
    ''' </summary>
    Private Sub RemoveBlankColumn(ByRef oDatatable As DataTable)
        For i As Integer = oDatatable.Columns.Count - 1 To 0 Step -1
            Dim nCheck As Boolean = True
            For x As Integer = 0 To oDatatable.Rows.Count - 1
                If Not oDatatable.Rows(x).Item(i).ToString = "" Then
                    nCheck = False
                    Exit For
                End If
            Next
            If nCheck Then
                oDatatable.Columns.RemoveAt(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebinds DGVBaseModels to BaseSearchDataTable, sizes and orders its columns, then runs the
    ''' row-click handling and sets up the edit panel. A Nothing or empty table returns at once,
    ''' leaving the previous results on screen.
    ''' </summary>
    Private Sub PopulateListWithBaseSearchResults(ByVal searchby As String, ByVal BaseModel As String, ByVal dataComponent As ComponentData, ByVal ShowModelFamilyCol As Boolean)
        Try
            If BaseSearchDataTable Is Nothing Then
                Exit Sub
            ElseIf BaseSearchDataTable.Rows.Count = 0 Then
                Exit Sub
            Else
                Dim baseModelColumn As DataColumn
                DGVBaseModels.DataSource = Nothing
                DGVBaseModels.Columns.Clear()
                ' Model-code searches with the family column requested get a BaseModel column
                ' whose default value is the BaseModel passed in. It is added only once per table.
                If ShowModelFamilyCol Then
                    If searchby.ToUpper.Equals("MODEL CODE") Then

                        If Not BaseSearchDataTable.Columns.Contains("BaseModel") Then
                            baseModelColumn = New DataColumn("BaseModel")
                            baseModelColumn.DefaultValue = BaseModel
                            BaseSearchDataTable.Columns.Add(baseModelColumn)
                        End If
                    End If

                End If
                'Fetch data from module
                Dim ohydrawSettings As Settings = CUtility.ReadData(oActiveDocument)
                Dim UnitType As Utilities.EnumUnitType = ohydrawSettings.DrawingUnit
                ' Isdatagridpopulate stays False while the grid is rebound and only becomes True
                ' after the setup completes. Any exception exits through the Catch with it
                ' still False.
                Isdatagridpopulate = False
                ' Blank columns are dropped before binding so they never become grid columns.
                RemoveBlankColumn(BaseSearchDataTable)

                Dim ubindingsource As BindingSource = New BindingSource(BaseSearchDataTable, Nothing)
                ' The grid's handle is made before binding: Mono rebinds on handle creation, which regenerates the columns set up below.
                If Not DGVBaseModels.IsHandleCreated Then DGVBaseModels.Handle.ToString()
                DGVBaseModels.DataSource = ubindingsource
                Dim oComponentData As New ComponentData
                For Each dgvcolumn As DataGridViewColumn In DGVBaseModels.Columns
                    dgvcolumn.HeaderCell = New VESTDataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(dgvcolumn.HeaderCell)
                    ' Header names come from a ComponentData made just for this loop and disposed
                    ' right after it.
                    dgvcolumn.HeaderText = oComponentData.GetPropertyDisplayname(dgvcolumn.Name, UnitType)
                    ' Per-column auto-sizing is turned off so that only the fill column chosen
                    ' below stretches.
                    dgvcolumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    dgvcolumn.MinimumWidth = 80
                Next
                DGVBaseModels.Columns(0).Tag = searchby
                oComponentData.Dispose()
                DGVBaseModels.Columns("ComponentTypeId").Visible = False
                ' Part searches move PartNumber to the first position when present. Searches not
                ' starting with "Base" put BaseModel in the second position (index 1).
                If searchby.Trim.StartsWith("Part") Then
                    If DGVBaseModels.Columns.Contains("PartNumber") Then
                        DGVBaseModels.Columns("PartNumber").DisplayIndex = 0
                    End If
                ElseIf Not searchby.Trim.StartsWith("Base") Then
                    If DGVBaseModels.Columns.Contains("BaseModel") Then
                        DGVBaseModels.Columns("BaseModel").DisplayIndex = 1
                    End If
                End If
                ' The fill column is chosen by the last column. When it is BaseModel or the hidden
                ' ComponentTypeId, the column before it fills; for example, columns ending
                ' "Description, BaseModel" make Description fill. Otherwise the last column fills,
                ' with a minimum width of its header plus 22 DPI-scaled pixels.
                If DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).Name = "BaseModel" Then
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ElseIf DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).Name = "ComponentTypeId" Then
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Else
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).MinimumWidth = CInt(DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).HeaderCell.Size.Width + PublicModule.ChangeDimValueAccordingToDPI(22, Me))
                    DGVBaseModels.Columns(DGVBaseModels.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If
                DGVBaseModels.AutoResizeColumns()
                DGVBaseModels.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
                DGVBaseModels.AllowUserToResizeColumns = True

                ' Freezing the first column keeps the search key visible while scrolling sideways.
                DGVBaseModels.Columns(0).Frozen = True
                Isdatagridpopulate = True
                StartingRows = 1
                Dim stringArray(0) As String
                LsSearchedSymbol.SearchedFrom = "SearchComponent"
                ' Runs the row-click handling with True once the grid and flags are set, so the
                ' symbol list follows the new results.
                DGVBaseModels_MouseClick1(True)

                ' The edit controls are hidden when IsOpenINBE is true. They are shown with their
                ' buttons refreshed when BtnEditMode is not visible, and hidden otherwise.
                If PublicModule.IsOpenINBE() Then
                    PanelEditControlsInSearch.Visible = False
                ElseIf Not BtnEditMode.Visible Then
                    PanelEditControlsInSearch.Visible = True
                    ShowHideEditButtonsComponent()
                Else
                    PanelEditControlsInSearch.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a display name from the two lookup tables instead of the database. It returns an
    ''' empty string when oUnitCategory is Nothing or empty, and the internal name itself when no
    ''' row matches. Otherwise it returns the name in column 2, with the unit appended in braces
    ''' when the category ID in column 1 has a details row.
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal internalName As String, ByVal UnitType As Utilities.EnumUnitType, ByVal oUnitCategory As DataTable, ByVal oUnitDetails As DataTable) As String
        Dim PropertyDisplayname As String = String.Empty
        If oUnitCategory Is Nothing Then
            Return PropertyDisplayname
        End If
        If oUnitCategory.Rows.Count = 0 Then
            Return PropertyDisplayname
        End If

        Dim oRow As DataRow()
        ' Single quotes are doubled for the Select filter, so an internal name like O'Ring becomes
        ' InternalName ='O''Ring' instead of breaking the expression.
        oRow = oUnitCategory.Select("InternalName ='" & Replace(internalName, "'", "''") & "'")
        If oRow.Length = 0 Then
            Return internalName
        End If
        PropertyDisplayname = oRow(0).Item(2)
        Dim nUnitCatID As Integer = oRow(0).Item(1)
        ' Category ID 0 means a unitless property, so the plain display name is returned.
        If nUnitCatID = 0 Then
            Return PropertyDisplayname
        End If
        If oUnitDetails.Rows.Count > 0 Then
            Dim oDetailsRow As DataRow() = oUnitDetails.Select("UnitCategoryID ='" & nUnitCatID & "'")
            If oDetailsRow.Length = 0 Then
                Return PropertyDisplayname
            End If
            Dim ostrUnit As String

            ' The drawing's unit type picks the ImperialUnit or MetricUnit column. For example,
            ' "Length" with an imperial unit "in" gives "Length {in}".
            If UnitType = Utilities.EnumUnitType.Imperial Then
                ostrUnit = oDetailsRow(0).Item("ImperialUnit")
            Else
                ostrUnit = oDetailsRow(0).Item("MetricUnit")
            End If
            Return PropertyDisplayname & " {" & ostrUnit & "}"
        Else
            Return PropertyDisplayname
        End If
    End Function
    ''' <summary>
    ''' Builds one "path@drawing@library" entry per linked drawing row and shows them in
    ''' LsSearchedSymbol. Column 0 of drawingNames is the drawing name, and column 1 is passed to
    ''' GetLibraryName.
    ''' </summary>
    Private Sub PopulateSymbols(ByRef drawingNames As DataTable, ByVal isOnlineData As Boolean, ByVal defaultSelection As Boolean)
        Dim symbolList() As String
        Dim count As Integer = 0
        Dim dbName As String
        Dim XRefdatabaseName As String = String.Empty
        Dim ofptUtility As CUtility = New CUtility
        dbName = String.Empty
        Dim xRefName As String = String.Empty
        ' symbolList always keeps one unfilled slot past the last entry. Each found symbol grows
        ' it by one, so a length of 1 means nothing was found; two symbols give length 3 with
        ' indices 0 and 1 filled.
        ReDim Preserve symbolList(0)

        Dim sdrawing As SymbolLibraryData = Nothing
        Dim sdb As DataTable = Nothing
        Dim farPath As String = String.Empty
        Dim libPath As String = ofptUtility.SymbolLibraryPath + symbolLibPath

        Dim GenData As New HyDrawGenData
        Dim LinkedSymbolCount As Integer = drawingNames.Rows.Count
        ' Only the first 200 rows are processed. For example, 350 linked rows give a message
        ' naming 350, and the loop then covers rows 0 to 199.
        If LinkedSymbolCount > 200 Then
            Dim oExcept As New HyDrawCAD_Exception.HyDrawException
            oExcept.ShowHyDrawMessage(resManager.GetString("ThereAre") & drawingNames.Rows.Count & " " &
                                      resManager.GetString("SymbolsLinkedToTheSelectedModelFirst200SymbolsAreDisplayed"))
            oExcept = Nothing
            LinkedSymbolCount = 200
        End If
        For i As Integer = 0 To LinkedSymbolCount - 1
            Dim xLibraryName As String = GenData.GetLibraryName(drawingNames.Rows(i)(1))
            ' A new SymbolLibraryData is opened only when the row names a library, disposing the
            ' previous one first. A row with a blank library name reuses the previous row's
            ' library.
            If Not xLibraryName.Trim = String.Empty Then
                GetDatabaseNamebyLibraryName(xLibraryName, dbName, xRefName)
                Dim strXrefFullPath As String = ofptUtility.SymbolLibraryPath & xRefName
                If Not sdrawing Is Nothing Then
                    sdrawing.Dispose()
                End If
                sdrawing = New SymbolLibraryData(strXrefFullPath)
            End If

            If Not sdrawing Is Nothing Then
                Dim drawingName As String = drawingNames.Rows(i)(0)
                Dim folderpath As String = String.Empty

                sdb = sdrawing.GetSymbolDetailsByDrawingName(drawingName)
                farPath = String.Empty
                If Not sdb Is Nothing Then
                    If sdb.Rows.Count > 0 Then
                        ' When several detail rows exist, farPath ends as the Path of the last
                        ' one.
                        For j As Integer = 0 To sdb.Rows.Count - 1
                            farPath = sdb.Rows(j)("Path")
                        Next
                        If Not farPath = String.Empty Then
                            count += 1
                            ReDim Preserve symbolList(count)
                            symbolList(count - 1) = farPath & "@" & drawingName & "@" & symbolLibPath
                            sdb = Nothing
                        End If
                    ElseIf sdb.Rows.Count = 0 Then
                        ' A drawing with no detail rows clears the symbols already displayed.
                        LsSearchedSymbol.ClearDisplayedItems()
                    End If
                End If

            End If
        Next

        ' The SymbolLibraryData from the last row processed is disposed here.
        If Not sdrawing Is Nothing Then
            sdrawing.Dispose()
            sdrawing = Nothing
        End If
        If Not GenData Is Nothing Then
            GenData.Dispose()
            GenData = Nothing
        End If

        ' With nothing found, a message is shown only for online data that is not a default
        ' selection. It names the local or corporate library by IsLocalData, then returns without
        ' displaying anything.
        If symbolList.Length = 1 Then
            If isOnlineData And (Not defaultSelection) Then
                If ofptUtility.IsLocalData Then
                    MsgBox(resManager.GetString("TheSymbolDoesnotExistInYourLocalLibrary") & vbNewLine &
                           resManager.GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                Else
                    MsgBox(resManager.GetString("TheSymbolDoesnotExistInYourCorporateLibrary") & vbNewLine &
                           resManager.GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                End If
                Exit Sub
            End If
        End If
        Try
            LsSearchedSymbol.SearchedFrom = "SearchComponent"
            ' The list's online flag follows the local-data radio button rather than the
            ' isOnlineData argument.
            If rbLocalComponentData.Checked Then
                LsSearchedSymbol.IsOnline = False
            Else
                LsSearchedSymbol.IsOnline = True
            End If
            LsSearchedSymbol.DisplaySymbols(ofptUtility.SymbolLibraryPath, symbolList, False, "")
            LblHelp.Text = InsertStatusMsg
        Catch ex As Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Resizes the columns to their content whenever the binding context changes while data is
    ''' bound.
    ''' </summary>
    Private Sub DGVBaseModels_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVBaseModels.BindingContextChanged

        If DGVBaseModels.DataSource Is Nothing Then Exit Sub
        DGVBaseModels.AutoResizeColumns()
    End Sub

    ''' <summary>
    ''' Returns True when the model code has at least one linked document. An exception from
    ''' GetLinkDocs leaves the new empty table in place, so the result is False.
    ''' </summary>
    Private Function IsCatalogPresent(ByVal ModelCode As String) As Boolean
        Dim oCompData As ComponentData = New ComponentData
        Dim ModelCodeId = oCompData.getModelCodeIDbyModelCode(ModelCode)
        Dim LinkedCatalogData As New DataTable
        Try
            LinkedCatalogData = oCompData.GetLinkDocs(ModelCodeId)
        Catch ex As Exception

        End Try


        If Not oCompData Is Nothing Then
            oCompData.Dispose()
            oCompData = Nothing
        End If

        If LinkedCatalogData.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A selected linked symbol enables Show Linked Model and makes the edit button visible.
    ''' Editing is enabled only when BtnEditMode's Tag is True and IsOpenINBE is false, and delete
    ''' is enabled only in that same case. Deselecting keeps these buttons visible but disables all
    ''' three.
    ''' </summary>
    Private Sub LsSearchedSymbol_LinkedSymbolSelected(ByVal isSelected As Boolean) Handles LsSearchedSymbol.LinkedSymbolSelected
        If isSelected Then
            BtnShowLinkedModel.Visible = True
            BtnShowLinkedModel.Enabled = True
            BtnEditSymbolFromSearch.Visible = True
            If BtnEditMode.Tag = True Then
                If PublicModule.IsOpenINBE() Then
                    BtnEditSymbolFromSearch.Enabled = False
                Else
                    BtnEditSymbolFromSearch.Enabled = True
                    BtnDeleteSymbolFromSearch.Enabled = True
                End If

            Else
                BtnEditSymbolFromSearch.Enabled = False
            End If
        Else
            BtnShowLinkedModel.Visible = True
            BtnEditSymbolFromSearch.Visible = True
            BtnShowLinkedModel.Enabled = False
            BtnEditSymbolFromSearch.Enabled = False
            BtnDeleteSymbolFromSearch.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Records the model code and symbol file name for insertion, reading from DGVLinkedSymbol or
    ''' DGVBaseModels according to LinkedSymbolTableClick. It returns False only when the user
    ''' cancels the model-choice dialog; with no selected row it still stores the symbol name and
    ''' returns True.
    ''' </summary>
    Private Function InsertSearchedSymbol(ByVal SymbolFileName As String) As Boolean

        oUtility = New CUtility

        Dim DGVDATAMAIN As New SafeDataGridView
        If LinkedSymbolTableClick Then
            DGVDATAMAIN = DGVLinkedSymbol
        Else
            DGVDATAMAIN = DGVBaseModels

        End If
        If DGVDATAMAIN.SelectedRows.Count > 0 Then
            Dim str_component_name As String = "Sample"
            Dim linkedSymbolByPartNo As DataTable = Nothing
            Dim ReturnedModelcode = String.Empty
            If DGVDATAMAIN.Columns.Contains("BaseModel") Then
                str_component_name = DGVDATAMAIN.SelectedRows(0).Cells("BaseModel").Value
                ' The first cell's model code is used to find models linked to this symbol file. A
                ' single match is taken directly, and several matches open LinkedModelCode so the
                ' user picks one.
                linkedSymbolByPartNo = LinkedModelsWithSymbol("Model Code", DGVDATAMAIN.SelectedRows(0).Cells(0).Value, True, SymbolFileName)
                If Not linkedSymbolByPartNo Is Nothing Then
                    If linkedSymbolByPartNo.Rows.Count = 1 Then
                        SelectedModelCode = linkedSymbolByPartNo.Rows(0)("ModelCode").ToString
                    ElseIf linkedSymbolByPartNo.Rows.Count > 1 Then
                        LinkedModelCode.SetResourceManager(resManager)
                        Dim fForm As New LinkedModelCode(linkedSymbolByPartNo)
                        fForm.ShowDialog()
                        ReturnedModelcode = fForm.ReturnModelData
                        If fForm.DialogResult = DialogResult.Cancel Then
                            fForm.Close()
                            fForm.Dispose()
                            Return False
                        Else
                            fForm.Dispose()
                            SelectedModelCode = ReturnedModelcode
                        End If
                    End If
                End If
            End If
            ' When the grid has a ModelCode column, the selected row's value replaces any model
            ' code chosen above.
            If DGVDATAMAIN.Columns.Contains("ModelCode") Then
                SelectedModelCode = DGVDATAMAIN.SelectedRows(0).Cells("ModelCode").Value
            End If
        End If

        If DGVDATAMAIN.SelectedRows.Count > 0 Then
            If DGVDATAMAIN.Columns.Contains("ModelCode") Then
                SelectedModelCode = DGVDATAMAIN.SelectedRows(0).Cells("ModelCode").Value
            End If
        End If
        IsLocalComponentData = rbLocalComponentData.Checked
        SelectedSymbolName = SymbolFileName
        Return True
    End Function
    ''' <summary>
    ''' A False result (cancelled model choice) stops the insertion before any shared state is
    ''' changed.
    ''' </summary>
    Private Sub LsSearchedSymbol_SymbolDoubleClick(ByVal SymbolFileName As String) Handles LsSearchedSymbol.SymbolDoubleClick
        If Not InsertSearchedSymbol(SymbolFileName) Then Exit Sub

        ' The insertion point is cleared and flagged to be asked. Replacement text is filled only
        ' when replace-by-model is checked.
        AskForSymbolInsertionPoint = True
        SymbolInsertionPoint = Nothing
        If chkReplaceByModel.Checked = False Then
            TextSymbolReplace = String.Empty
        Else
            TextSymbolReplace = GetReplaceSymbolInfo()
        End If

        ' Focus moves to the AutoCAD main window before FindNInsertSymbol is sent, so the command
        ' runs in the drawing window rather than the palette.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        SendCommand("FindNInsertSymbol")
    End Sub
End Class
