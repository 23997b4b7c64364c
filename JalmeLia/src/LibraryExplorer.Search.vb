' Builds a list of component type IDs to use as a search filter, runs symbol and subsystem
' searches against library databases opened by path, follows base models or model codes to the
' symbols linked to them, and switches the explorer's split panels between browsing and results.
' The shared CompTypeIDList is filled from the group, type or stack-category combo boxes by
' GetComponentTypeFilterData, GetComponentTypeFilterDataSubSystem or the first part of
' SearchSubSystems. It is then read by SymbolLibraryData.SearchSymbols, PopulateBaseModels and
' PopulateSubSystemModels, so it must be built before any of those searches runs. Results are
' stored in the shared SymbolsDataTable before they are handed to the populate routines. Model
' searches against online data first check the user's subscription, and the close handler restores
' the browsing layout.
#Region "Imports"

Option Explicit On
Imports Autodesk.AutoCAD.Windows

Imports HyDrawCAD.CommonFunction.CommonFunctions

Imports HyDrawCAD.ObjectManager

Imports VestLocalization
Imports VestLocalization.My.Resources

Imports HyDrawCAD.CadSymbolEditor

Imports HyDrawCAD.HyDrawInsertSymbol

Imports HyDrawCAD.HyDrawAddSymbol

Imports HyDrawCAD.Connections

Imports HyDrawCAD.PropertyManager
Imports HyDrawCAD.Settings
Imports HyDrawCAD_DataInterface
Imports System.Drawing.Imaging
Imports HyDrawCAD.CommonFunction
Imports HyDrawCAD_Exception

Imports System.ComponentModel
Imports System

Imports System.Runtime.InteropServices
Imports System.Resources

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports MetroFramework
Imports System.Drawing.Drawing2D

Imports HyDrawLibraryManager.Utility
Imports HyDraw
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD.LicenseCheck
Imports HyDrawCAD

#End Region

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Searching Methods"

#Region "SubSystem Search Methods"

#Region "Search by Text value in Textboxes"

    ''' <summary>
    ''' Search subsystem based on Model Code, Manufacturer,Component Type, Component Group and Stack Category
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SearchSubSystems() As Boolean
        ' Builds the type-ID filter from the stack category, searches the subsystem library with
        ' it, and returns True only when results were shown. It returns False when nothing matched
        ' or when the user declined to show the results.
        Dim oComponentData As New ComponentData
        Dim ModelCode As String
        Dim DBName As String
        Dim SymbolLibraryData As SymbolLibraryData
        Dim LibraryPath As String
        Dim oUtility As CUtility
        Dim librarypartialPath As String
        Dim DatabaseName As String

        Dim i As Integer
        Dim CompTypeID As Integer
        Dim CompGroupInternalName As String
        Dim GetCompTypeDatatable As DataTable

        ' With the "all subsystem types" entry selected, every component type that has a symbol is
        ' added to the filter. Otherwise the filter becomes the single ID of the chosen category.
        If CombStackCategory.Text = resManager.GetString("AllSubSystemType") Then

            If CombStackCategory.Text = resManager.GetString("AllSubSystemType") Then
                ' Column 0 of each returned row holds the type ID. The True argument is passed
                ' here in place of the IsSubSystem field.
                GetCompTypeDatatable = oComponentData.GetComponentTypesWithSymbol(Applicationid, True)
                If Not GetCompTypeDatatable Is Nothing Then
                    ' Each ID is appended to CompTypeIDList, which grows by one slot per row. An
                    ' existing list is extended and is never cleared first, so IDs already in it
                    ' stay part of the filter.
                    For i = 0 To GetCompTypeDatatable.Rows.Count - 1
                        If CompTypeIDList Is Nothing Then
                            ' A list that is still Nothing gets its first slot here. Later rows
                            ' take the Preserve branch.
                            ReDim CompTypeIDList(0)
                            CompTypeIDList(0) = GetCompTypeDatatable.Rows(i)(0)
                        Else
                            ' ReDim Preserve to the current Length adds exactly one slot at the
                            ' end. For example, a length of 3 becomes indexes 0 to 3, and index 3
                            ' takes the new ID.
                            ReDim Preserve CompTypeIDList(CompTypeIDList.Length)
                            CompTypeIDList(CompTypeIDList.Length - 1) = GetCompTypeDatatable.Rows(i)(0)
                        End If
                    Next
                End If
            Else
                GetCompTypeDatatable = oComponentData.GetComponentTypesWithSymbol(Applicationid, IsSubSystem)
                If Not GetCompTypeDatatable Is Nothing Then
                    For i = 0 To GetCompTypeDatatable.Rows.Count - 1
                        CombStackCategory.Items.Add(GetCompTypeDatatable.Rows(i)(1))
                    Next
                End If

                CompGroupInternalName = oComponentData.GetComponentGroupInternalName(CombCompGroup.Text)
                GetCompTypeDatatable = oComponentData.GetComponentTypeFromComponentGroup(CompGroupInternalName, Applicationid)
                If Not GetCompTypeDatatable Is Nothing Then
                    For i = 0 To GetCompTypeDatatable.Rows.Count - 1

                        CompTypeID = oComponentData.GetCompTypeIDFromCompType(GetCompTypeDatatable.Rows(i)(0), Applicationid)
                        If CompTypeIDList Is Nothing Then
                            ReDim CompTypeIDList(0)
                            CompTypeIDList(0) = CompTypeID
                        Else
                            ReDim CompTypeIDList(0)
                            CompTypeIDList(CompTypeIDList.Length - 1) = CompTypeID
                        End If
                    Next
                End If
            End If
        Else
            ' The combo box text is resolved to its type ID through the local component data.
            CompTypeID = oComponentData.GetCompTypeIDFromCompType(CombStackCategory.Text, Applicationid)
            ' ReDim Preserve to upper bound 0 keeps only the first element, so the filter ends up
            ' holding just this one ID whatever it held before.
            ReDim Preserve CompTypeIDList(0)
            CompTypeIDList(0) = CompTypeID
        End If

        oUtility = New CUtility
        ' GetDatabaseNamebyLibraryNameSubSystem is given the fixed "Subsystems" library name. Its
        ' return value, not the DatabaseName argument, supplies the file name used below.
        librarypartialPath = "Subsystems"
        DBName = String.Empty
        DatabaseName = String.Empty
        DBName = GetDatabaseNamebyLibraryNameSubSystem(librarypartialPath, DBName, DatabaseName)

        ' The database file sits in the MenuData folder under SubSystemDataPath. If the returned
        ' name is "X", the path is SubSystemDataPath followed by \MenuData\X.
        DatabaseName = "\MenuData\" & DBName
        LibraryPath = oUtility.SubSystemDataPath & DatabaseName
        SymbolLibraryData = New SymbolLibraryData(LibraryPath)

        ' The symbol search runs against the whole type-ID filter. The result replaces
        ' SymbolsDataTable, which the linked-symbol and populate routines also use.
        SymbolsDataTable = SymbolLibraryData.SearchSymbols(CompTypeIDList)


        ' The library object is disposed as soon as the table is read, before any message box can
        ' block.
        SymbolLibraryData.Dispose()
        SymbolLibraryData = Nothing

        ' The "no result" label is hidden here. Unlike SearchSymbols, this method does not show it
        ' again when nothing matches.
        lblResultStatus.Visible = False

        If SymbolsDataTable.Rows.Count > 0 Then
            ' The user is asked for confirmation only when no subsystem search result is shown
            ' yet. The grid is cleared before the question, so answering No leaves it empty and
            ' returns False.
            If (SubSysSearchDataTable Is Nothing OrElse SubSysSearchDataTable.Rows.Count = 0) Then
                DGVSubSystem.DataSource = Nothing
                Dim result As DialogResult = MessageBox.Show(resManager.GetString("ThereAre") & SymbolsDataTable.Rows.Count & " " & resManager.GetString("SubsystemSymbolsFoundUsingSpecifiedCriteria") & vbNewLine & resManager.GetString("DoYouWantToPopulate"), resManager.GetString("LibraryExplorer"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                If result = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If
            ' Above 200 matches the user is told that only the first 200 are displayed. For
            ' example, 250 rows gives the message, and the full table is still passed on to
            ' PopulateSubSystemSearch.
            If SymbolsDataTable.Rows.Count > 200 Then
                Dim exwindow As New HyDrawException
                exwindow.ShowHyDrawMessage(resManager.GetString("ThereAre") & SymbolsDataTable.Rows.Count & " " & resManager.GetString("ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed"))
                exwindow = Nothing
            End If
            PopulateSubSystemSearch(SymbolsDataTable)
            Return True
        Else
            ' A search with zero rows returns False without showing any message.
            Return False
        End If
    End Function

#End Region

#Region "Search With Model Code"
    ''' <summary>
    ''' Search with only Model Code 
    ''' </summary>
    ''' <param name="ModelCode">Model Code Value</param>
    ''' <remarks></remarks>
    Private Sub SearchWithModelCodeSubSys(ByVal ModelCode As String)
        ' Settings are saved before the search so the current filter state is kept even if
        ' populating fails.
        SaveSettings()
        Dim sErrMsg As String = String.Empty

        ' Shows the replace-by-model option and enables the subsystem result list before it is
        ' filled.
        chkReplaceByModel.Visible = True
        'Enable the search result panel
        HyDrawSubSysListViewSearch.Enabled = True

        Dim oComponentData As New ComponentData

        ' Looks up subsystem models by the given code, restricted to the current CompTypeIDList.
        ' The ComponentData instance is lent to the call and disposed here once it returns.
        PopulateSubSystemModels("SubSystemModel", ModelCode, False, CompTypeIDList, oComponentData)

        If Not oComponentData Is Nothing Then
            oComponentData.Dispose()
            oComponentData = Nothing
        End If
    End Sub

#End Region
#End Region

#Region "Get Component type filter data"


    ''' <summary>
    ''' This function gets the filter data from component group, component type
    ''' and stack category and validates this data. This is used for Power Search
    ''' and in search textbox and list view controls inside the power search user control.
    ''' In Case of component mode, Search list will contain component type selected in
    ''' stack category while in case of subsystem mode, search list will contains
    ''' all sub types belonging to the stack category component type. So in such case
    ''' it will get all those sub component types. After getting the filter list it
    ''' will call the PopulateList() function to populate the component in the search
    ''' list view.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetComponentTypeFilterData() As Boolean

        ' Turns the component group and type combo boxes into CompTypeIDList. The function returns
        ' True only when it asks the user to pick a component type. On every other path it reaches
        ' End Function without a Return, so the caller receives False.
        Dim oCompData As New ComponentData
        Dim index As Integer
        Dim CompTypeID As Integer

        ' For online data, a specific group combined with "all component types" is refused. The
        ' user is prompted, the data object is disposed, and the function exits before touching
        ' the list.
        If rbVESTOnlineData.Checked Then
            If Not (CombCompGroup.Text = resManager.GetString("AllComponentGroups") Or CombCompGroup.Text = "") Then
                If (CombCompType.Text = resManager.GetString("AllComponentTypes")) Then
                    MsgBox(resManager.GetString("PleaseSelectTheComponentType"), , MsgCaption)
                    oCompData.Dispose()
                    Return True
                End If
            End If
        End If

        ' "All component types" fills the list from the oComponentType table that is already
        ' loaded. A specific type resolves to a single ID further down.
        If (CombCompType.Text = resManager.GetString("AllComponentTypes")) Then
            '' If All Component type list is selected in CombCompType control then

            '' If CombCompGroup have the All heading then get all compo type available in the library else get 
            '' all the compo type of given compo group.
            If (CombCompGroup.Text = resManager.GetString("AllComponentGroups")) Then
                ' With every group selected, the type ID is read from column 0 of oComponentType.
                ' IDs are appended to any existing list, one slot per row.
                If Not (oComponentType Is Nothing) Then
                    For index = 0 To oComponentType.Rows.Count - 1
                        If CompTypeIDList Is Nothing Then
                            ReDim CompTypeIDList(0)
                            CompTypeIDList(0) = oComponentType.Rows(index)(0)
                        Else
                            ReDim Preserve CompTypeIDList(CompTypeIDList.Length)
                            CompTypeIDList(CompTypeIDList.Length - 1) = oComponentType.Rows(index)(0)
                        End If
                    Next index
                End If
            Else

                '' Code to get the compo type id list for the compo group in case component tye list does not 
                '' have the All option selected
                If Not (oComponentType Is Nothing) Then
                    For index = 0 To oComponentType.Rows.Count - 1
                        ' With a specific group, the ID comes from column 1 of the same table, so
                        ' the table's layout is expected to differ between the two cases. A value
                        ' that cannot convert to Integer throws here.
                        CompTypeID = oComponentType.Rows(index)(1)

                        If CompTypeIDList Is Nothing Then
                            ReDim CompTypeIDList(0)
                            CompTypeIDList(0) = CompTypeID
                        Else
                            ReDim Preserve CompTypeIDList(CompTypeIDList.Length)
                            CompTypeIDList(CompTypeIDList.Length - 1) = CompTypeID
                        End If
                    Next index
                End If
            End If

        Else

            ' The specific type's ID is resolved through the online service when online data is
            ' selected, and through local component data otherwise.
            Dim oHyDrawService As HyDrawComponentDataService
            '' Code snippet to get the stack category filter list

            If rbVESTOnlineData.Checked = True Then
                oHyDrawService = New HyDrawComponentDataService
                CompTypeID = oHyDrawService.GetCompTypeIDFromCompType(CombCompType.Text, Applicationid)
                oHyDrawService = Nothing
            Else
                CompTypeID = oCompData.GetCompTypeIDFromCompType(CombCompType.Text, Applicationid)
            End If

            ' ReDim Preserve to index 0 reduces the list to this single ID.
            ReDim Preserve CompTypeIDList(0)
            CompTypeIDList(0) = CompTypeID

        End If
        ' The local data object is disposed on this path and on the early-return path. It is not
        ' disposed if the online lookup throws.
        oCompData.Dispose()
        oCompData = Nothing
    End Function

#Region "Symbol Search Methods"

#Region "Search Component"
    ''' <summary>
    ''' This function gets all the component types which fall under selected 
    ''' subsystem(stack category)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetComponentTypeFilterDataSubSystem()

        ' This is the stack-category counterpart of GetComponentTypeFilterData. selectedValue is
        ' captured here but is not read anywhere below.
        Dim selectedValue As String = CombStackCategory.Text

        Dim oComponentData As New ComponentData
        Dim index As Integer
        Dim CompTypeID As Integer

        ' The "all subsystem types" entry appends column 0 of every row in oSubSystemType to the
        ' existing list. Any other category reduces the list to that category's single type ID.
        If CombStackCategory.Text = resManager.GetString("AllSubSystemType") Then

            If Not (oSubSystemType Is Nothing) Then
                For index = 0 To oSubSystemType.Rows.Count - 1
                    If CompTypeIDList Is Nothing Then
                        ReDim CompTypeIDList(0)
                        CompTypeIDList(0) = oSubSystemType.Rows(index)(0)
                    Else
                        ReDim Preserve CompTypeIDList(CompTypeIDList.Length)
                        CompTypeIDList(CompTypeIDList.Length - 1) = oSubSystemType.Rows(index)(0)
                    End If
                Next index
            End If
        Else

            CompTypeID = oComponentData.GetCompTypeIDFromCompType(CombStackCategory.Text, Applicationid)

            ' ReDim Preserve to index 0 drops every element after the first before the single ID
            ' is stored.
            ReDim Preserve CompTypeIDList(0)
            CompTypeIDList(0) = CompTypeID

        End If
        oComponentData.Dispose()
        oComponentData = Nothing
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' Search symbol using the selected group text. 
    ''' </summary>
    ''' <param name="SearchBy">The text which needs to be used as search criteria 
    ''' for searching the 
    ''' symbol</param>
    ''' <remarks></remarks>
    Private Sub SearchLinkedSymbol(ByVal SearchBy As String)
        ' Collects the symbols linked to every row of BaseSearchDataTable into one table with no
        ' repeated names, shows it in LsSearchedSymbol, and stores it in SymbolsDataTable.
        Dim tobeSearchedTable As System.Data.DataTable
        Dim pAllLinkedSymbolTable As System.Data.DataTable = Nothing
        ' The Collection is used as a set keyed by the symbol name in column 0. The stored item is
        ' just 0, and Microsoft.VisualBasic.Collection compares its keys without regard to case.
        Dim uniqueTable As New Collection
        ' "And" evaluates both sides. The method does nothing only when the model code is blank
        ' and the manufacturer text is exactly "None".
        If Not (TextModelCode.Text.Trim = "" And CheckedComboBoxManufacturer.Text = "None") Then
            If Not (BaseSearchDataTable.Rows.Count <= 0) Then
                If rbLocalComponentData.Checked = True Then
                    Dim oComponentData As New ComponentData
                    Dim rowIndex As Integer
                    Dim colIndex As Integer
                    For rowIndex = 0 To BaseSearchDataTable.Rows.Count - 1
                        tobeSearchedTable = Nothing
                        ' For local data the lookup mode comes from the SearchBy argument. It uses
                        ' base model values from column 0 or the ModelCode column, and the latter
                        ' only when the grid has that column.
                        If SearchBy.Contains("Base") Then
                            tobeSearchedTable = oComponentData.GetSymbolNamesFromBaseModel(BaseSearchDataTable.Rows(rowIndex)(0))
                        Else
                            If DGVBaseModels.Columns.Contains("ModelCode") Then
                                tobeSearchedTable = oComponentData.GetSymbolNamesFromModelCode(BaseSearchDataTable.Rows(rowIndex)("ModelCode"))
                            End If
                        End If
                        If Not (tobeSearchedTable Is Nothing OrElse tobeSearchedTable.Rows.Count <= 0) Then
                            For colIndex = 0 To tobeSearchedTable.Rows.Count - 1
                                ' The first non-empty lookup is copied whole, including any
                                ' repeats inside it, and all of its names are recorded. Later
                                ' passes over the same table find those names already recorded, so
                                ' they add nothing more.
                                If pAllLinkedSymbolTable Is Nothing Then
                                    pAllLinkedSymbolTable = tobeSearchedTable.Copy
                                    For i As Integer = 0 To tobeSearchedTable.Rows.Count - 1
                                        If Not (uniqueTable.Contains(tobeSearchedTable.Rows(i)(0).ToString())) Then
                                            uniqueTable.Add(0, tobeSearchedTable.Rows(i)(0).ToString())
                                        End If
                                    Next
                                Else
                                    ' Rows from later lookups are added only if their name has not
                                    ' been seen. For example, lookups returning S1,S2 and then
                                    ' S2,S3 give S1,S2,S3.
                                    If Not (uniqueTable.Contains(tobeSearchedTable.Rows(colIndex)(0).ToString())) Then
                                        uniqueTable.Add(0, tobeSearchedTable.Rows(colIndex)(0).ToString())
                                        ' Only columns 0 and 1 are copied, as strings. This relies
                                        ' on the first copied table having two compatible leading
                                        ' columns.
                                        pAllLinkedSymbolTable.Rows.Add(tobeSearchedTable.Rows(colIndex)(0).ToString(), tobeSearchedTable.Rows(colIndex)(1).ToString())
                                    End If
                                End If
                            Next colIndex
                        End If
                    Next rowIndex
                    oComponentData.Dispose()
                    oComponentData = Nothing
                Else
                    Dim rowIndex As Integer
                    Dim colIndex As Integer
                    Dim oHyDrawCAD1_2ComponentData As New HyDrawComponentDataService
                    Cursor.Current = Windows.Forms.Cursors.WaitCursor
                    For rowIndex = 0 To BaseSearchDataTable.Rows.Count - 1
                        ' For online data the mode is read from the Tag of the grid's first column
                        ' instead of from SearchBy. The licence serial, the online-data flag and
                        ' the disk ID are sent along with each lookup.
                        If DGVBaseModels.Columns(0).Tag.ToString.Contains("Base") Then
                            tobeSearchedTable = oHyDrawCAD1_2ComponentData.GetSymbolNamesFromBaseModelServices(BaseSearchDataTable.Rows(rowIndex)(0), HyDrawLicenceSerialNo, IsUserOnlineData, DiskID)
                        Else
                            tobeSearchedTable = oHyDrawCAD1_2ComponentData.GetSymbolNamesFromModelCodeServices(BaseSearchDataTable.Rows(rowIndex)("ModelCode"), HyDrawLicenceSerialNo, IsUserOnlineData, DiskID)
                        End If
                        ' Each row triggers its own service call, which is why the wait cursor is
                        ' shown around the loop.
                        If Not (tobeSearchedTable.Rows.Count <= 0) Then
                            For colIndex = 0 To tobeSearchedTable.Rows.Count - 1
                                If pAllLinkedSymbolTable Is Nothing Then
                                    pAllLinkedSymbolTable = tobeSearchedTable.Copy
                                    For i As Integer = 0 To tobeSearchedTable.Rows.Count - 1
                                        If Not (uniqueTable.Contains(tobeSearchedTable.Rows(i)(0).ToString())) Then
                                            uniqueTable.Add(0, tobeSearchedTable.Rows(i)(0).ToString())
                                        End If
                                    Next
                                Else
                                    If Not (uniqueTable.Contains(tobeSearchedTable.Rows(colIndex)(0).ToString())) Then
                                        uniqueTable.Add(0, tobeSearchedTable.Rows(colIndex)(0).ToString())
                                        pAllLinkedSymbolTable.Rows.Add(tobeSearchedTable.Rows(colIndex)(0).ToString(), tobeSearchedTable.Rows(colIndex)(1).ToString())
                                    End If
                                End If
                            Next colIndex
                        End If
                    Next rowIndex
                    Cursor.Current = Windows.Forms.Cursors.Default
                    oHyDrawCAD1_2ComponentData = Nothing
                End If
                ' The list is cleared before the result is checked. When nothing was found, it
                ' stays empty and SymbolsDataTable keeps its previous value.
                LsSearchedSymbol.ClearDisplayedItems()
                If Not (pAllLinkedSymbolTable Is Nothing) Then
                    PopulateSymbols(pAllLinkedSymbolTable, False, False)
                Else
                    Exit Sub
                End If
                ' Stores the merged table so later steps work on the linked symbols and not on the
                ' earlier search result.
                SymbolsDataTable = pAllLinkedSymbolTable

            End If
        End If
    End Sub
    ''' <summary>
    ''' In Case of power search SubSys, search symbol using the selected group text. 
    ''' </summary>
    ''' <param name="SearchBy">The text which needs to be used as search criteria 
    ''' for searching the 
    ''' symbol</param>
    ''' <remarks></remarks>
    Private Sub SearchLinkedSymbolForSubSys(ByVal SearchBy As String)
        ' This is the subsystem version of SearchLinkedSymbol. It runs only when a subsystem model
        ' code is typed, always uses local component data, and reads rows from
        ' SubSysSearchDataTable.
        If Not (TxtSubSystemModelCode.Text.Trim = "") Then
            If Not (SubSysSearchDataTable.Rows.Count <= 0) Then
                Dim tobeSearchedTable As System.Data.DataTable
                Dim pAllLinkedSymbolTable As System.Data.DataTable = Nothing
                Dim uniqueTable As New Collection
                Dim oComponentData As New ComponentData
                Dim rowIndex As Integer
                Dim colIndex As Integer
                For rowIndex = 0 To SubSysSearchDataTable.Rows.Count - 1
                    tobeSearchedTable = Nothing
                    If SearchBy.Contains("Base") Then
                        tobeSearchedTable = oComponentData.GetSymbolNamesFromBaseModel(SubSysSearchDataTable.Rows(rowIndex)(0))
                    Else
                        If DGVSubSystem.Columns.Contains("ModelCode") Then
                            tobeSearchedTable = oComponentData.GetSymbolNamesFromModelCode(SubSysSearchDataTable.Rows(rowIndex)("ModelCode"))
                        End If
                    End If
                    ' The merge rules match SearchLinkedSymbol. The first non-empty table is
                    ' copied whole, and later tables add only names not yet in the key set.
                    If tobeSearchedTable IsNot Nothing AndAlso tobeSearchedTable.Rows.Count > 0 Then
                        For colIndex = 0 To tobeSearchedTable.Rows.Count - 1

                            If pAllLinkedSymbolTable Is Nothing Then
                                pAllLinkedSymbolTable = tobeSearchedTable.Copy
                                For i As Integer = 0 To tobeSearchedTable.Rows.Count - 1
                                    If Not (uniqueTable.Contains(tobeSearchedTable.Rows(i)(0).ToString())) Then
                                        uniqueTable.Add(0, tobeSearchedTable.Rows(i)(0).ToString())
                                    End If
                                Next
                            Else
                                If Not (uniqueTable.Contains(tobeSearchedTable.Rows(colIndex)(0).ToString())) Then
                                    uniqueTable.Add(0, tobeSearchedTable.Rows(colIndex)(0).ToString())
                                    pAllLinkedSymbolTable.Rows.Add(tobeSearchedTable.Rows(colIndex)(0).ToString(), tobeSearchedTable.Rows(colIndex)(1).ToString())
                                End If
                            End If
                        Next colIndex
                    End If
                Next rowIndex
                oComponentData.Dispose()
                oComponentData = Nothing
                ' The subsystem list is cleared first, so a search with no linked symbols leaves
                ' it empty.
                HyDrawSubSysListViewSearch.ClearDisplayedItems()

                If Not (pAllLinkedSymbolTable Is Nothing) Then
                    PopulateSubSystems(pAllLinkedSymbolTable, False)
                Else
                    Exit Sub
                End If

                SymbolsDataTable = pAllLinkedSymbolTable

            End If
        End If

    End Sub
    ''' <summary>
    ''' Searches the symbol library named in ComLibrary using the current CompTypeIDList and
    ''' switches the view to the results panel. The view switches whether or not anything was found.
    ''' </summary>
    Private Sub SearchSymbols()
        Dim LibraryPath As String
        Dim SymbolLibraryData As SymbolLibraryData
        Dim DatabaseName As String
        Dim oUtility As CUtility
        Dim DBName As String

        Dim Librrayname As String = String.Empty
        Dim UnzippedDBname As String = String.Empty

        oUtility = New CUtility

        '' Code snippet to get the library name.

        Librrayname = ComLibrary.Text

        DBName = String.Empty
        DatabaseName = String.Empty

        ' The library path is SymbolLibraryPath followed by DatabaseName as it stands after this
        ' call. No MenuData folder is inserted, unlike the subsystem search.
        GetDatabaseNamebyLibraryName(Librrayname, DBName, DatabaseName)

        LibraryPath = oUtility.SymbolLibraryPath & DatabaseName

        SymbolLibraryData = New SymbolLibraryData(LibraryPath)
        ' A filter list left as Nothing or holding old IDs is passed as it is, so the filter
        ' builders must run first.
        SymbolsDataTable = SymbolLibraryData.SearchSymbols(CompTypeIDList)

        SymbolLibraryData.Dispose()
        SymbolLibraryData = Nothing

        lblResultStatus.Visible = False

        ' With matches, the results are populated and the clear-search button is enabled. With
        ' none, the status label fills the panel and the clear button is disabled.
        If SymbolsDataTable.Rows.Count > 0 Then
            ' As in SearchSubSystems, more than 200 rows triggers a notice before the full table
            ' is passed on.
            If SymbolsDataTable.Rows.Count > 200 Then
                Dim exwindow As New HyDrawException
                exwindow.ShowHyDrawMessage(resManager.GetString("ThereAre") & SymbolsDataTable.Rows.Count & " " & resManager.GetString("ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed"))
                exwindow = Nothing
            End If
            PopulateSymbolSearch(SymbolsDataTable)
            PictureBoxClrSymbolSearch.Enabled = True
        Else
            lblResultStatus.Visible = True
            lblResultStatus.Dock = System.Windows.Forms.DockStyle.Fill
            PictureBoxClrSymbolSearch.Enabled = False
        End If

        ' Collapsing Panel1 in both containers shows the result panels. CloseSearchResult reverses
        ' these four settings.
        SplitContainerMain.Panel1Collapsed = True
        SplitContainerMain.Panel2Collapsed = False
        SplitContainerInsertComponent.Panel1Collapsed = True
        SplitContainerInsertComponent.Panel2Collapsed = False
    End Sub

    ''' <summary>
    ''' Search with only Model Code 
    ''' </summary>
    ''' <param name="ModelCode"></param>
    ''' <remarks></remarks>
    Private Sub SearchWithModelCode(ByVal ModelCode As String)
        ' Settings are saved and the grid row count is reset to 10 before each model search.
        SaveSettings()
        Dim sErrMsg As String = String.Empty

        chkReplaceByModel.Visible = True
        rowsDisplay = 10
        'Enable the search result panel
        If rbVESTOnlineData.Checked Then
            ' For online data, evaluation versions skip the subscription check. Other versions
            ' call the service only until OnlineDataUserValidated is set, and after that reuse the
            ' stored ValidOnlineDataUser.
            If Not (IsEvalVersion) Then
                If Not (OnlineDataUserValidated) Then
                    Try
                        Cursor.Current = Cursors.WaitCursor
                        ' DoEvents lets the wait cursor and the "connecting" label paint before
                        ' the blocking service call.
                        System.Windows.Forms.Application.DoEvents()
                        Dim objHYDCommonService As New HyDrawComponentDataService
                        Dim UserDetails As Boolean = False
                        Me.LblHelp.Text = resManager.GetString("ConnectingToFluidpowertoolsCom")

                        ' The call also fills the subscription start, expiry and expired fields.
                        ' UserDetails is passed as a plain local, and its value afterwards decides
                        ' the branch below.
                        ValidOnlineDataUser = objHYDCommonService.ValidateVESTOnlineDataUser(HyDrawLicenceSerialNo, UserDetails, SubscriptionStartDate, SubscriptionExpiryDate, SubscriptionExpired)

                        Me.LblHelp.Text = sErrMsg
                        objHYDCommonService = Nothing
                        Me.LblHelp.Text = sErrMsg


                        ' When UserDetails comes back True, the method exits without searching.
                        ' When it is False and the user is not valid, the session is flagged as
                        ' validated and the expiry dialog is shown.
                        If Not (UserDetails) Then
                            If Not (ValidOnlineDataUser) Then
                                ' Setting the flag only on this path means a valid user is checked
                                ' again on the next search, while an invalid one skips the service
                                ' and gets only the dialog.
                                OnlineDataUserValidated = True
                                Dim SubscriptionExpired As New SubscriptionExpired
                                ' Cancel on the expiry dialog stops the search. Any other result
                                ' continues, but the symbol list stays disabled because
                                ' ValidOnlineDataUser is False.
                                If SubscriptionExpired.ShowDialog() = DialogResult.Cancel Then
                                    SubscriptionExpired = Nothing
                                    Exit Sub
                                End If
                                SubscriptionExpired = Nothing
                            End If
                        Else
                            Exit Sub
                        End If

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        Me.LblHelp.Text = sErrMsg
                        ' Only AutoCAD runtime exceptions are caught and reported. Any other
                        ' exception leaves the method, and Finally still restores the cursor.
                        MsgBox(resManager.GetString("FollowingErrorOccurredWhileAuthenticatingTheUser") & Environment.NewLine & ex.Message, , MsgCaption)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    Finally
                        Cursor.Current = Cursors.Default
                    End Try
                Else
                    If Not (ValidOnlineDataUser) Then
                        Dim SubscriptionExpired As New SubscriptionExpired
                        If SubscriptionExpired.ShowDialog() = DialogResult.Cancel Then
                            SubscriptionExpired = Nothing
                            Exit Sub
                        End If
                        SubscriptionExpired = Nothing

                    End If
                End If
                ' The result list is usable only for a validated online user. Evaluation versions
                ' and local data always enable it.
                LsSearchedSymbol.Enabled = ValidOnlineDataUser
            Else
                LsSearchedSymbol.Enabled = True
            End If
        Else
            LsSearchedSymbol.Enabled = True
        End If

        Dim oComponentData As New ComponentData
        ' The same populate routine is told to match by "Base Model" or by "Part Number",
        ' depending on IsModelCodeSearch.
        If IsModelCodeSearch Then
            PopulateBaseModels("Base Model", ModelCode, False, CompTypeIDList, oComponentData, Nothing, False)
        Else
            PopulateBaseModels("Part Number", ModelCode, False, CompTypeIDList, oComponentData, Nothing, False)
        End If
        Cursor.Current = Cursors.Default
        If Not (oComponentData Is Nothing) Then
            oComponentData.Dispose()
            oComponentData = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Restores the browsing layout by showing Panel1 and hiding Panel2 in both containers, hides
    ''' the linked-symbol panel, and re-evaluates the search button.
    ''' </summary>
    Private Sub CloseSearchResult()
        SplitContainerInsertComponent.Panel1Collapsed = False
        SplitContainerInsertComponent.Panel2Collapsed = True
        SplitContainerMain.Panel1Collapsed = False
        SplitContainerMain.Panel2Collapsed = True
        SplitContainerLinkedSymbol.Panel2Collapsed = True
        ButtonSearchEnable()
    End Sub
#Region " PanelSearchResult Close Event "

    Private Sub PictureBoxClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxClose.Click
        ' After a symbol replace, the search panel is shown again and the replace panel is moved
        ' back to the linked-symbol container's Panel1. Adding a WinForms control to another
        ' parent already removes it from its old one, so the Remove that follows has nothing left
        ' to do.
        If BtnBack.Tag = "Symbol" Then
            SplitContainerSearch.Panel1Collapsed = False
            SplitContainerLinkedSymbol.Panel2Collapsed = True
            SplitContainerLinkedSymbol.Panel1.Controls.Add(PanelReplaceSymbolBottm)
            SplitContainerLinkedSymbol.Panel2.Controls.Remove(PanelReplaceSymbolBottm)
        End If
        SplitContainerInsertComponent.BorderStyle = BorderStyle.FixedSingle
        CloseSearchResult()
        ' Drops the family table and unbinds both grids so stale results are not shown when the
        ' panels reopen.
        ModelFamilyTable = Nothing
        DGVBaseModels.DataSource = Nothing
        DGVLinkedSymbol.DataSource = Nothing
        ' These two lines override the SplitContainerMain settings that CloseSearchResult just
        ' applied. The main container ends with Panel1 collapsed and Panel2 shown.
        SplitContainerMain.Panel2Collapsed = False
        SplitContainerMain.Panel1Collapsed = True
        PanelAvlSymbols.Visible = True
        MetroTextBoxCompSearch.Visible = True

        ' The help text depends on whether the up arrow is visible. The edit button is then
        ' updated to match the open state.
        If PictBoxUp.Visible = True Then
            LblHelp.Text = InsertStatusMsg
        Else
            LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
        End If

        'Set Edit Button To Open or Close 
        If PublicModule.IsOpenINBE() Then
            ChangeEditButtonState()
        Else
            ExpandedEditModeComponent(BtnEditMode.Checked, True)
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Enables the search button when any filter differs from its default: a non-blank model code,
    ''' a manufacturer other than "All", or a specific group or type. For example, all defaults
    ''' leave it disabled, and picking one component type enables it. The model code test appears
    ''' twice with the same effect.
    ''' </summary>
    Private Sub ButtonSearchEnable()
        '' Code snippet to handle enable or disable of search button.
        BtnSearch.Enabled = False
        If Not (TextModelCode.Text.Trim = "") Then
            BtnSearch.Enabled = True
        End If
        If Not (CheckedComboBoxManufacturer.Text = resManager.GetString("All")) Then
            BtnSearch.Enabled = True
        End If
        If Not (CombCompGroup.Text = resManager.GetString("AllComponentGroups")) Then
            BtnSearch.Enabled = True
        End If
        If Not (CombCompType.Text = resManager.GetString("AllComponentTypes")) Then
            BtnSearch.Enabled = True
        End If
        If Not (TextModelCode.Text.Trim = "") Then
            BtnSearch.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Re-evaluates the search button on every change to the model code text.
    ''' </summary>
    Private Sub TextModelCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextModelCode.TextChanged
        '' Code snippet to handle enable or disable of search button.
        ButtonSearchEnable()
    End Sub
#End Region

#End Region

End Class
