' Handles the model-family side of the library explorer: it finds which model code belongs to a
' selected base model or linked symbol, and it inserts a symbol dropped from the search list.
' SearchByModelFamily reads the selected grid row. When that row holds a base model rather than a
' model code, it calls FindModelCodeLinkedWithModelFamily. That function resolves the symbol file
' to a library database, a component type and a set of search criteria, then queries either the
' local component data or the online service, as the radio buttons choose. LinkedModelsWithSymbol
' takes the same path but narrows the result to the model codes linked to the symbol. Both rely on
' UpdateSearchCriteria for the property list. Results land in shared fields such as
' SelectedModelCode; the drop handler likewise stores the symbol, point and replace text in fields
' before it queues an AutoCAD command.
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_Exception.ExceptionManager
Imports VestLocalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports HyDrawCAD_PropertyManager2021
Imports HyDrawCAD_Settings
Imports HyDrawSystem.Properties
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports HyDrawSystem.Common
Imports HyDrawCAD_SymbolEditor
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports System.Windows.Forms.VisualStyles
Imports System.Data.OleDb
Imports HyDrawSystem.General
Imports HyDraw.Base.UnitConverter
Imports VESTDataGridViewAutoFilter
Imports HyDrawCAD2021.Utility

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region " End Of Line Components resource file creator Variables "
#End Region

#Region " Search part based on Model Family "

    ''' <summary>
    ''' Returns False when no base-model row is selected or the user cancels the choice dialog.
    ''' Otherwise it returns True, even when no model code could be resolved; in that case
    ''' SelectedModelCode keeps its previous value.
    ''' </summary>
    Private Function SearchByModelFamily() As Boolean
        If DGVBaseModels.SelectedRows.Count > 0 Then
            Dim ModelCodeByBaseModel As String = "Sample"
            Dim LinkedModelData As DataTable = Nothing
            Dim modelData As String = String.Empty
            Dim IsDataFromModelCode As Boolean = False
            Dim BaseModelCode As String = ""

            ' The key column is at index 1 in the linked-symbol grid and at index 0 in the
            ' base-model grid. In either grid, a header that matches the localized ModelCode text
            ' (compared case-insensitively through ToUpper) means the row already holds a model
            ' code, so no lookup is needed.
            If IsLinkedSymbolPopulate Then
                If DGVLinkedSymbol.Columns(1).HeaderText.ToUpper = resManager.GetString("ModelCode").ToUpper Then
                    IsDataFromModelCode = True
                Else
                    IsDataFromModelCode = False
                    ModelCodeByBaseModel = DGVLinkedSymbol.SelectedRows(0).Cells("BaseModel").Value
                End If
                BaseModelCode = DGVLinkedSymbol.SelectedRows(0).Cells(1).Value
            Else
                If DGVBaseModels.Columns(0).HeaderText.ToUpper = resManager.GetString("ModelCode").ToUpper Then
                    IsDataFromModelCode = True
                Else
                    IsDataFromModelCode = False
                    ModelCodeByBaseModel = DGVBaseModels.SelectedRows(0).Cells("BaseModel").Value
                End If
                BaseModelCode = DGVBaseModels.SelectedRows(0).Cells(0).Value
            End If

            ' A base-model row needs a lookup, so a model-code search by model family is
            ' requested. With local data, the callee only queries when IsModelCodeSearch is set,
            ' because "Model Code" does not contain "Part"; without that flag the result is
            ' Nothing and SelectedModelCode stays unchanged.
            If IsDataFromModelCode = False Then
                LinkedModelData = FindModelCodeLinkedWithModelFamily("Model Code", BaseModelCode, True, SelectedSymbolName)

                ' A missing or empty table leaves SelectedModelCode as it was. A single row is
                ' taken directly. Two or more rows go to the LinkedModelCode dialog so the user
                ' can pick one.
                If Not LinkedModelData Is Nothing Then

                    If LinkedModelData.Rows.Count = 1 Then
                        SelectedModelCode = LinkedModelData.Rows(0)("ModelCode").ToString
                    ElseIf LinkedModelData.Rows.Count > 1 Then
                        LinkedModelCode.SetResourceManager(resManager)
                        Dim modelCodeDialog As New LinkedModelCode(LinkedModelData)
                        modelCodeDialog.ShowDialog()
                        modelData = modelCodeDialog.ReturnModelData
                        ' ReturnModelData is read before the result is checked. On Cancel that
                        ' value is discarded and False tells the caller to stop.
                        If modelCodeDialog.DialogResult = DialogResult.Cancel Then
                            modelCodeDialog.Close()
                            modelCodeDialog.Dispose()
                            Return False
                        Else
                            SelectedModelCode = modelData
                            modelCodeDialog.Dispose()
                        End If
                    End If
                End If

            Else
                ' When the row already holds a model code, the linked-symbol grid's ModelCode cell
                ' is preferred if that grid has such a column. If reading it throws, for example
                ' because that grid has no selected row, the base-model grid is tried, but only
                ' when it has a ModelCode column.
                Try
                    If DGVLinkedSymbol.Columns.Contains("ModelCode") Then
                        SelectedModelCode = DGVLinkedSymbol.SelectedRows(0).Cells("ModelCode").Value
                    Else
                        SelectedModelCode = DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value
                    End If
                Catch ex As System.Exception
                    If DGVBaseModels.Columns.Contains("ModelCode") Then
                        SelectedModelCode = DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value
                    End If
                End Try
            End If

            Return True
        Else

            Return False
        End If
    End Function

#Region " Update table with selected Compnent from Search "

    ''' <summary>
    ''' Runs when a symbol from the search list is dropped on the drawing. InsertSearchedSymbol
    ''' decides whether to go on. If it does, the symbol name, drop point and replace text are kept
    ''' in fields, because SendCommand passes only the command name as text.
    ''' AskForSymbolInsertionPoint is cleared because the drop has already supplied the point.
    ''' </summary>
    Private Sub LsSearchedSymbol_SymbolDroped(SymbolFileName As String, Point As Autodesk.AutoCAD.Geometry.Point3d) Handles LsSearchedSymbol.SymbolDroped
        If Not InsertSearchedSymbol(SymbolFileName) Then
            Return
        Else
            SelectedSymbolName = SymbolFileName
            AskForSymbolInsertionPoint = False
            SymbolInsertionPoint = Point
            ' Replace text is gathered only when Replace by model is ticked; otherwise it is
            ' cleared so text from an earlier drop is not reused.
            If chkReplaceByModel.Checked = False Then
                TextSymbolReplace = String.Empty
            Else
                TextSymbolReplace = GetReplaceSymbolInfo()
            End If
            SetFocus(AcApp.MainWindow.Handle)
            SendCommand("FindNInsertSymbol")
        End If
    End Sub

    ''' <summary>
    ''' Queues a command on the active document and refreshes the shared oActiveDocument field,
    ''' which the search functions below read drawing settings from. Each Chr(3) is a Ctrl+C, which
    ''' AutoCAD treats as cancel, so any command in progress ends before Name runs; vbCr acts as
    ''' Enter. SendStringToExecute queues the text rather than running it at once, so the command
    ''' starts after this handler returns. Only the second string is echoed to the command line.
    ''' </summary>
    Private Sub SendCommand(Name As String)
        oActiveDocument = AcApp.DocumentManager.MdiActiveDocument
        oActiveDocument.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
        oActiveDocument.SendStringToExecute(Name + vbCr, True, False, True)
    End Sub

#End Region

#End Region

#Region "search modelcode linked by modelfamily"


    ''' <summary>
    ''' Returns the models of the symbol's family that are also linked to the symbol itself. It
    ''' returns Nothing when the symbol details cannot be found or no search criteria can be built.
    ''' When the chosen source yields no table, it returns an empty DataTable with no columns rather
    ''' than Nothing.
    ''' </summary>
    Private Function LinkedModelsWithSymbol(ByVal searchby As String, ByVal modelcode As String, ByVal ModelCodeByBaseModel As Boolean, ByVal SymbolFileName As String) As DataTable
        Dim resultTable As DataTable = Nothing
        Dim ApplicationID As Integer
        Dim arrDepandControls() As String
        Dim ArrDependControlsValue() As String = {""}
        Dim ArrDependControlsOperator() As String
        Dim ArrCompTypeIDs() As Integer
        Dim BaseManufacturer As String
        Dim resultMessage As String
        Dim ProjPath As String
        Dim ApplicationName As String
        Dim FileName As String
        Dim CompType As String
        Dim RowCount As Integer
        Dim HgdDetails As New HyDrawCAD_DataInterface.HyDrawGenData

        SerchresultMsg.Visible = False
        ArrDependControlsOperator = New String() {""}

        BaseManufacturer = String.Empty
        resultMessage = String.Empty
        ProjPath = String.Empty
        CompType = String.Empty
        ApplicationName = String.Empty
        FileName = String.Empty
        ' The library name is the path segment four levels above the file. For C:\Lib\Hydraulic
        ' Symbols\A\B\C\valve.dwg the split gives seven parts, and index 7 - 5 = 2 picks Hydraulic
        ' Symbols. The path must therefore have at least five segments.
        Dim ProjectFile As String() = SymbolFileName.Split("\")
        Dim ProjectName As String = ProjectFile(ProjectFile.Length - 5)


        GetDatabaseNamebyLibraryName(ProjectName, ApplicationName, ProjPath)
        Dim SymbolName As String = oUtility.GetFileName(SymbolFileName)
        ' Only the text before the first dot is used as the drawing name, so valve.dwg and
        ' valve.v2.dwg both become valve.
        Dim sf As String() = SymbolName.Split(".")
        ' The library path returned for the project is made absolute by prefixing the symbol
        ' library root.
        ProjPath = oUtility.SymbolLibraryPath & ProjPath

        Dim libFolder As String

        libFolder = oUtility.SymbolLibraryPath & symbolLibPath
        Dim objConn As New CNodeData

        resultMessage = ""

        ' Gets components details of a library shape
        If objConn.GetSymbolDetailsByDrawingName(ProjPath, sf(0), BaseManufacturer, resultMessage, CompType, FileName) Then
            objConn = Nothing
            Dim ComponentData1 As New HyDrawCAD_DataInterface.ComponentData
            ' The application ID comes from the message returned by the lookup. Together with the
            ' component type, it gives the single type ID to search and the property list built by
            ' UpdateSearchCriteria.
            ApplicationID = GetApplicationIDFromString(resultMessage)

            ArrCompTypeIDs = New Integer() {ComponentData1.GetCompTypeIDFromCompType(CompType, ApplicationID)}
            UpdateSearchCriteria(CompType, ApplicationID, arrDepandControls, ComponentData1)

            ' arrDepandControls is declared without a value, so it stays Nothing only when the
            ' type has no properties or no display-property settings exist. In that case there is
            ' nothing to search by, and the data object is disposed before returning.
            If arrDepandControls Is Nothing Then
                ComponentData1.Dispose()
                Return Nothing
            End If
            'Update Settings
            DrawingSettings = CUtility.ReadData(oActiveDocument)


            Dim AllmodelCodeData As DataTable = Nothing
            Dim searchByFieldValue As String = String.Empty
            Dim IsModelCodeByBaseModel As Boolean = False
            Dim ModelCodeData As New DataTable

            ' Local data: the library is looked up by the name taken from the path, and the ID in
            ' its first row selects the symbol's linked models. IsModelCodeSearch runs the family
            ' search, and a searchby containing Part runs a part-number search instead. If neither
            ' applies, AllmodelCodeData stays Nothing.
            If rbLocalComponentData.Checked = True Then
                Dim dtHyDrawComonDataLibrary As DataTable
                dtHyDrawComonDataLibrary = HgdDetails.GetLibraryDetails(ProjectName)
                Dim LibraryId As Integer = dtHyDrawComonDataLibrary.Rows(0).Item("ID")
                ModelCodeData = ComponentData1.GetModelDataLinkedToSymbolMultModelFamily(sf(0), LibraryId, IsModelCodeByBaseModel)

                GetConvertedValue(ComponentData1, arrDepandControls, False)

                If IsModelCodeSearch Then
                    AllmodelCodeData = ComponentData1.GetModelsLinkedByModelFamily(ArrCompTypeIDs, ArrDependControlsValue, modelcode, arrDepandControls, ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator)
                ElseIf searchby.Contains("Part") Then
                    AllmodelCodeData = ComponentData1.GetSearchDataBaseModel(ArrCompTypeIDs, ArrDependControlsValue, modelcode,
                                                                                arrDepandControls, "Part Number", ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator, IsModelCodeByBaseModel)
                End If
            ElseIf rbVESTOnlineData.Checked = True Then
                ' Online data: the linked models always come from the Hydraulic Symbols library,
                ' whatever library the symbol came from, and the family query is sent in metric
                ' units.
                Dim hyDrawComponentService1 As New HyDrawCAD_DataInterface.HyDrawComponentDataService
                Dim dtHyDrawComonDataLibrary As DataTable
                dtHyDrawComonDataLibrary = HgdDetails.GetLibraryDetails("Hydraulic Symbols")
                Dim LibraryId As Integer = dtHyDrawComonDataLibrary.Rows(0).Item("ID")
                ModelCodeData = hyDrawComponentService1.GetModelDataLinkedToSymbol(sf(0), LibraryId)
                Dim dt As DataTable
                GetFPTUnitCollection(oFPTUnitCol)
                Dim compID As Integer = 0
                If ArrCompTypeIDs.Length = 1 Then compID = ArrCompTypeIDs(0)
                Dim hyDrawComponentService As New HyDrawCAD_DataInterface.HyDrawComponentDataService
                Dim arrManufacturer As String() = hyDrawComponentService.FetchManufacturersFromXml()
                Cursor.Current = Cursors.WaitCursor
                GetConvertedValue(ComponentData1, arrDepandControls, True)
                compID = hyDrawComponentService.GetCompTypeIDFromCompType(CompType, ApplicationID)
                dt = hyDrawComponentService.GetModelDataLinkedToSymbol(sf(0), 41)
                AllmodelCodeData = hyDrawComponentService.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, compID, arrManufacturer, modelcode, arrDepandControls, ApplicationID, HyDrawSystem.Utilities.EnumUnitType.Metric, ArrDependControlsOperator, RowCount, IsUserOnlineData, DiskID)
                hyDrawComponentService1 = Nothing

                'If data got from online then changed values into current unit, that is changing as per settings in drawing.
                If Not AllmodelCodeData Is Nothing Then
                    ' This conversion relies on the metric unit requested in the service call
                    ' above, with DrawingUnit freshly read from the active document.
                    ChangeTableValuesToCurrentUnit(ComponentData1, AllmodelCodeData, DrawingSettings.DrawingUnit)
                End If
            End If


            ' Builds a filter from the models linked to the symbol. Each code is quoted and
            ' followed by a comma, so codes A and B give 'A','B', inside ModelCode In (...). When
            ' there are no linked models, the family results are copied unfiltered.
            Dim FilterTable As New DataTable
            Dim FilterString As String = ""
            If Not ModelCodeData Is Nothing Then
                If ModelCodeData.Rows.Count > 0 Then
                    For Each row As DataRow In ModelCodeData.Rows
                        FilterString += ("'" & row("ModelCode") & "',")
                    Next
                End If
            End If
            If Not AllmodelCodeData Is Nothing Then
                If FilterString = "" Then
                    FilterTable = AllmodelCodeData.Copy
                Else
                    Dim DataQuery As String
                    DataQuery = "ModelCode In (" & FilterString & ")"
                    ' Clone copies only the schema, so ImportRow can add the matching rows from
                    ' the other table as copies.
                    FilterTable = AllmodelCodeData.Clone
                    Dim foundRows() As DataRow
                    foundRows = AllmodelCodeData.Select(DataQuery)
                    Dim i As Integer
                    For i = 0 To foundRows.Length - 1
                        FilterTable.ImportRow(foundRows(i))
                    Next i
                End If
            End If
            ComponentData1.Dispose()
            ComponentData1 = Nothing
            resultTable = FilterTable

        End If
        Return resultTable
    End Function
#End Region

#Region " find the modelcode linked with modelfamily "

    ''' <summary>
    ''' Finds the model codes for modelcode in the chosen data source and returns the search result
    ''' unfiltered. It returns Nothing when the symbol lookup fails or when no branch below runs a
    ''' query.
    ''' </summary>
    Private Function FindModelCodeLinkedWithModelFamily(ByVal searchby As String, ByVal modelcode As String, ByVal ModelCodeByBaseModel As Boolean, ByVal SymbolFileName As String) As DataTable
        Dim resultTable As DataTable = Nothing
        Dim ApplicationID As Integer
        Dim arrDepandControls() As String
        Dim ArrDependControlsValue() As String = {""}
        Dim ArrDependControlsOperator() As String
        Dim ArrCompTypeIDs() As Integer
        Dim BaseManufacturer As String
        Dim resultMessage As String
        Dim ProjPath As String
        Dim ApplicationName As String
        Dim FileName As String
        Dim CompType As String

        SerchresultMsg.Visible = False
        ArrDependControlsOperator = New String() {""}

        BaseManufacturer = String.Empty
        resultMessage = String.Empty
        ProjPath = String.Empty
        CompType = String.Empty
        ApplicationName = String.Empty
        FileName = String.Empty
        ' Uses the same path rule as LinkedModelsWithSymbol: the library name is the fifth segment
        ' from the end.
        Dim ProjectFile As String() = SymbolFileName.Split("\")
        Dim ProjectName As String = ProjectFile(ProjectFile.Length - 5)

        GetDatabaseNamebyLibraryName(ProjectName, ApplicationName, ProjPath)
        Dim SymbolName As String = oUtility.GetFileName(SymbolFileName)
        Dim sf As String() = SymbolName.Split(".")
        ProjPath = oUtility.SymbolLibraryPath & ProjPath

        Dim libFolder As String

        libFolder = oUtility.SymbolLibraryPath & symbolLibPath
        Dim objConn As New CNodeData

        resultMessage = ""

        ' Gets components details of a library shape
        If objConn.GetSymbolDetailsByDrawingName(ProjPath, sf(0), BaseManufacturer, resultMessage, CompType, FileName) = False Then
            Return Nothing
        Else
            objConn = Nothing
            Dim ComponentData1 As New HyDrawCAD_DataInterface.ComponentData
            ApplicationID = GetApplicationIDFromString(resultMessage)

            ArrCompTypeIDs = New Integer() {ComponentData1.GetCompTypeIDFromCompType(CompType, ApplicationID)}
            UpdateSearchCriteria(CompType, ApplicationID, arrDepandControls, ComponentData1)

            'Update Settings
            DrawingSettings = CUtility.ReadData(oActiveDocument)


            Dim AllmodelCodeData As DataTable = Nothing
            Dim searchByFieldValue As String = String.Empty
            Dim RowCount As Integer
            If rbLocalComponentData.Checked = True Then
                GetConvertedValue(ComponentData1, arrDepandControls, False)
                Dim searchAlsoBasemodel As Boolean = False
                ' Local data with IsModelCodeSearch: without ModelCodeByBaseModel, modelcode is
                ' first matched as a model code, and if no rows come back it is retried as a base
                ' model. With ModelCodeByBaseModel set, the model-family query runs instead, which
                ' is the path SearchByModelFamily takes.
                If IsModelCodeSearch Then
                    If Not ModelCodeByBaseModel Then
                        AllmodelCodeData = ComponentData1.GetSearchDataBaseModel(ArrCompTypeIDs, ArrDependControlsValue, modelcode,
                                                                                    arrDepandControls, "Model Code", ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator, searchAlsoBasemodel)
                        If AllmodelCodeData.Rows.Count = 0 Then
                            AllmodelCodeData = ComponentData1.GetSearchDataBaseModel(ArrCompTypeIDs, ArrDependControlsValue, modelcode,
                                                                                arrDepandControls, "Base", ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator, searchAlsoBasemodel)
                            searchby = "Base Model"
                        End If
                    Else
                        AllmodelCodeData = ComponentData1.GetModelsLinkedByModelFamily(ArrCompTypeIDs, ArrDependControlsValue, modelcode, arrDepandControls, ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator)
                    End If
                ElseIf searchby.Contains("Part") Then
                    AllmodelCodeData = ComponentData1.GetSearchDataBaseModel(ArrCompTypeIDs, ArrDependControlsValue, modelcode,
                                                                                arrDepandControls, "Part Number", ApplicationID, DrawingSettings.DrawingUnit, ArrDependControlsOperator, searchAlsoBasemodel)
                End If
            ElseIf rbVESTOnlineData.Checked = True Then
                GetFPTUnitCollection(oFPTUnitCol)
                Dim compID As Integer = 0
                If ArrCompTypeIDs.Length = 1 Then compID = ArrCompTypeIDs(0)
                Dim hyDrawComponentService As New HyDrawCAD_DataInterface.HyDrawComponentDataService
                Dim arrManufacturer As String() = hyDrawComponentService.FetchManufacturersFromXml()
                Cursor.Current = Cursors.WaitCursor
                GetConvertedValue(ComponentData1, arrDepandControls, True)
                ' Online data: a searchby containing Base skips the query, so the result is
                ' Nothing. Otherwise the help label shows progress, and either a model-code query
                ' or a model-family query is sent in metric units, depending on
                ' ModelCodeByBaseModel.
                If Not searchby.Trim.Contains("Base") Then
                    LblHelp.Text = resManager.GetString("PopulatingModelList")

                    If Not ModelCodeByBaseModel Then
                        AllmodelCodeData = hyDrawComponentService.GetSearchDataBaseModelServices(HyDrawLicenceSerialNo, compID, arrManufacturer, modelcode, arrDepandControls, "Model Code", ApplicationID, HyDrawSystem.Utilities.EnumUnitType.Metric, ArrDependControlsOperator, RowCount, IsUserOnlineData, DiskID)
                    Else
                        AllmodelCodeData = hyDrawComponentService.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, compID, arrManufacturer, modelcode, arrDepandControls, ApplicationID, HyDrawSystem.Utilities.EnumUnitType.Metric, ArrDependControlsOperator, RowCount, IsUserOnlineData, DiskID)
                    End If
                End If

                'If data got from online then changed values into current unit, that is changing as per settings in drawing.
                If Not AllmodelCodeData Is Nothing Then
                    ChangeTableValuesToCurrentUnit(ComponentData1, AllmodelCodeData, DrawingSettings.DrawingUnit)
                End If
            End If
            ComponentData1.Dispose()
            ComponentData1 = Nothing
            resultTable = AllmodelCodeData

        End If
        Return resultTable
    End Function


#End Region

#Region "updatesearchCriteria"
    ''' <summary>
    ''' Builds the property names used as search criteria for a component type and hands them back
    ''' through SearchCriteria. When the type has no properties, or SearchCriteriaSettings or its
    ''' DisplayProperty is Nothing, SearchCriteria is left exactly as it was passed in.
    ''' </summary>
    Private Sub UpdateSearchCriteria(ByVal CompType As String, ByVal ApplicationID As Integer, ByRef SearchCriteria() As String, ByVal dataComponent As ComponentData)
        Dim DisplayListTemp As HyDrawSystem.Properties = dataComponent.GetPropertiesInsertSymbol(CompType, ApplicationID, HyDrawSystem.Utilities.EnumUnitType.Metric, "")
        Dim DisplayList As New List(Of String)

        If DisplayListTemp.Count > 0 Then

            If SearchCriteriaSettings IsNot Nothing AndAlso SearchCriteriaSettings.DisplayProperty IsNot Nothing Then
                Dim counter As Integer = 1
                For PropIDX = 0 To DisplayListTemp.Count - 1
                    Dim dispProp As PropertySpec = DisplayListTemp.Item(PropIDX)
                    ' Only these four exact names are excluded. A name such as "Model" is kept.
                    If Array.IndexOf(New String() {"ModelCode", "BaseModel", "Manufaturer", "PartNumber"}, dispProp.InternalName) < 0 Then
                        ' Each kept property that the settings contain adds three entries: its
                        ' internal name, then two empty strings. For Pressure and Flow the list is
                        ' Pressure, "", "", Flow, "", "", so its length is always a multiple of
                        ' three.
                        If SearchCriteriaSettings.IsContains(dispProp.InternalName) Then
                            Dim strObject As String = dispProp.InternalName
                            DisplayList.Add(strObject)
                            DisplayList.Add("")
                            DisplayList.Add("")
                        End If
                    End If
                Next

                ' Resizing to Count - 1 makes the array exactly as long as the list. With no kept
                ' properties it becomes a zero-length array rather than Nothing, so callers that
                ' test for Nothing still go on. CopyTo then overwrites every element that Preserve
                ' kept.
                ReDim Preserve SearchCriteria(DisplayList.Count - 1)

                DisplayList.CopyTo(SearchCriteria)

            End If

        End If

    End Sub
#End Region

#Region "Textsymbol replace through Grid checkbox changeevent"


#End Region

End Class
