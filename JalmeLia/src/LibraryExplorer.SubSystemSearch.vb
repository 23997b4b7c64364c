' Drives the subsystem part of the library explorer by turning the stacked search controls into
' criteria and conditions, querying subsystem models through a ComponentData object, and filling
' two subsystem list views with "path@drawing@..." entries built from menu tables or drawing
' names. PopulateSubSystemModels calls ValidateSearchParametersForSubSystem first, so the criteria
' arrays are sized and filled before any query runs. GetReplaceSubSystemInfo reads a placed
' subsystem block inside one transaction and returns its item number. It also leaves the block's
' ports, connected polylines, position and flip/rotate flags in form-level fields. Both list
' builders keep one unset slot at the end of their entry arrays.
Imports System.IO
Imports System.IO.Path
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawCAD_DataInterface.SymbolLibraryData
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_SymbolEditor
Imports HyDrawLibraryManager_Utility
Imports HyDrawCAD_AddSymbol_Utility
Imports HyDrawCAD_CommonFunction.CCommand
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports JalmeLia.AttributeKeys
Imports JalmeLia.DataAccessLayer
Imports HyDrawCAD_SymbolEditor.CConnectivity
Imports HyDrawCAD_Exception
Imports HyDrawCAD_SymbolEditor.clsSymbolInfo
Imports HyDrawCAD_CommonFunction.CommandFunctions

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' To Generate Search criteria and search condition for different properties selected in stack search
    ''' </summary>
    ''' <param name="ModelCode"></param>
    ''' <param name="selManufacturer"></param>
    ''' <param name="selModelCode"></param>
    ''' <param name="SearchCriteria"></param>
    ''' <param name="SearchCondition"></param>
    ''' <remarks></remarks>
    Private Sub ValidateSearchParametersForSubSystem(ByVal ModelCode As String, ByRef selManufacturer() As String, ByRef selModelCode As String,
                                        ByRef SearchCriteria() As String, ByRef SearchCondition() As String)

        ' Each populated property N (counting from 1) is read from the controls
        ' TextStackParameterN, TextStackParameterNComb and LblStackParameterN and takes three
        ' consecutive criteria slots: slot 0 holds the label's tag, slot 1 the value or lower
        ' bound, and slot 2 the upper bound. SearchCondition has one entry per property. The
        ' selManufacturer argument is passed through untouched.
        Dim paramCount As Integer
        Dim value1 As Double
        Dim value2 As Double
        Dim maxValue As Double
        Dim loopCounter As Integer
        Dim selStackParameterTxtSubsys() As Control
        Dim selStackParameterCmbSubsys() As Control
        Dim selStackParameterLblSubsys() As Control
        Dim SearchConditionForRange() As String


        'Handled the search for selected model code
        If (ModelCode <> String.Empty) Then
            ' selModelCode keeps the caller's value when ModelCode is empty.
            selModelCode = ModelCode
        End If

        'Find the property number from model codes and its search condition
        'Multiplied by 3 to store property number, search criteria text, range search values
        'Listview search used the search criteria data as it is

        ReDim SearchCriteria(PopulatedPropertiesCountSubSystem * 3 - 1)
        ' Both arrays are created fresh, so anything the caller passed in is discarded; with zero
        ' populated properties both come out with zero length.
        ReDim SearchCondition(PopulatedPropertiesCountSubSystem - 1)

        paramCount = 0

        With PanelSubsystemSearchCriteria.Controls

            For loopCounter = 0 To PopulatedPropertiesCountSubSystem - 1

                'TextBox Control
                selStackParameterTxtSubsys = .Find("TextStackParameter" & loopCounter + 1, True)

                'Condition is for Range Control
                selStackParameterCmbSubsys = .Find("TextStackParameter" & loopCounter + 1 & "Comb", True)

                ' Find searches nested containers too. The label must exist for every index,
                ' because its first match is read without a length check.
                selStackParameterLblSubsys = .Find("LblStackParameter" & loopCounter + 1, True)


                SearchCriteria(paramCount) = selStackParameterLblSubsys(0).Tag.ToString()

                If (selStackParameterTxtSubsys.Length = 1) Then 'Check if condition slected for range/ selected condtn is textbox

                    ' The textbox tag has the form "condition@percentage". The part after "@" must
                    ' be present, since index 1 is read unconditionally.
                    SearchConditionForRange = selStackParameterTxtSubsys(0).Tag.ToString().Split("@")

                    SearchCondition(loopCounter) = SearchConditionForRange(0)

                    value1 = DoubleFromString(SearchConditionForRange(1))
                    SearchCriteria(paramCount + 1) = selStackParameterTxtSubsys(0).Text
                    value2 = DoubleFromString(SearchCriteria(paramCount + 1))

                    'Find the max and min range for search value with respect to compare value
                    If (value1 > 0 And value2 > 0) Then
                        ' The tolerance is value × percentage / 100, rounded to 4 places. For
                        ' example, an entry of 50 with a tag percentage of 10 gives 5, so slots 1
                        ' and 2 become 45 and 55. If either number is not positive, slot 1 keeps
                        ' the raw text and slot 2 stays empty.
                        maxValue = System.Math.Round(((value2 * value1) / 100), 4)
                        SearchCriteria(paramCount + 1) = value2 - maxValue ' Actual value to minimize
                        SearchCriteria(paramCount + 2) = value2 + maxValue
                    End If

                ElseIf (selStackParameterCmbSubsys.Length = 1) Then 'Check if condition slected for range/ selected condtn is combobox

                    ' A combo selection is an exact match: its text goes into slot 1 with the
                    ' condition "=", and slot 2 is left empty. When neither control is found, the
                    ' condition entry stays Nothing and only the label tag is set.
                    SearchCriteria(paramCount + 1) = selStackParameterCmbSubsys(0).Text
                    SearchCondition(loopCounter) = "="
                End If


                ' paramCount stays equal to loopCounter × 3, so the property at index 1 writes
                ' slots 3, 4 and 5.
                paramCount = paramCount + 3 ' Increment value as 3 specified to store each propertie's identifier details


            Next

        End With

    End Sub
    '''<summary>
    ''' Populates all the symbols in the Subsystem node
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateImagesWithDisplayOrderInSubSys(ByVal NodeID As Short, ByVal menuDataTable As DataTable, Optional ByVal IsSelected As Boolean = False, Optional ByVal SelectedDrawingName As String = "")

        ' Collects the name, folder path and display order of each menu row, then builds list
        ' entries of the form "folder@drawing@\Symbols@NodeID" for ListViewSusSystem.
        Dim MenuDrawingContainer As CDrawingData = New CDrawingData()
        Dim displayOrder As Integer
        Dim iLoop As Integer
        Dim e As InvalidCastException
        Dim loopCount As Integer
        Dim drawingName As String
        Dim drawingNameCount As Integer
        Dim directoryPath As String
        Dim subDirectoryName() As String
        Dim imgPath As String
        Dim ReadSymbolData As HyDrawCAD_DataInterface.HyDrawGenData
        Dim ex As Autodesk.AutoCAD.Runtime.Exception

        If (oUtility Is Nothing) Then
            oUtility = New CUtility()
        End If

        If (Not menuDataTable Is Nothing) Then

            For iLoop = 0 To menuDataTable.Rows.Count - 1
                Try
                    ' A DisplayOrder that cannot be cast to an integer, such as a DBNull, falls
                    ' into the InvalidCastException catch and counts as 0. Other exception types
                    ' are not caught here.
                    displayOrder = CInt(menuDataTable.Rows(iLoop)("DisplayOrder"))
                Catch e
                    displayOrder = 0
                End Try

                ' The two branches differ only in passing 0 versus the column value; the second
                ' branch reads and converts the column again.
                If (displayOrder = 0) Then
                    MenuDrawingContainer.AddDrawingData(CStr(menuDataTable.Rows(iLoop)("DrawingName")),
                    CStr(menuDataTable.Rows(iLoop)("Path")), 0)
                Else
                    MenuDrawingContainer.AddDrawingData(CStr(menuDataTable.Rows(iLoop)("DrawingName")),
                    CStr(menuDataTable.Rows(iLoop)("Path")), CInt(menuDataTable.Rows(iLoop)("DisplayOrder")))
                End If
            Next

        Else
        End If
        ' This clears only the local reference; the caller's table object is not affected.
        menuDataTable = Nothing

        ReadSymbolData = New HyDrawCAD_DataInterface.HyDrawGenData()

        Try

            ' CDrawingData indices are used from 1 up to getCount() here.
            If Not (MenuDrawingContainer.getCount() = 0) Then
                loopCount = 0
                directoryPath = oUtility.SubSystemDataPath & "\Symbols"
                subDirectoryName = Nothing

                For drawingNameCount = 1 To MenuDrawingContainer.getCount()
                    drawingName = MenuDrawingContainer.getDrawingName(CShort(drawingNameCount))
                    imgPath = directoryPath & "\" & MenuDrawingContainer.getDrawingPath(CShort(drawingNameCount)) & "\" _
                            & MenuDrawingContainer.getDrawingPath(CShort(drawingNameCount)) & "gif\" & drawingName
                    ' The array is grown to loopCount + 2 elements, so after the loop it always
                    ' ends with one unset slot. For example, three drawings give a length of 4.
                    ReDim Preserve subDirectoryName(loopCount + 1)
                    ' NodeID is appended so each entry carries the folder it was listed under,
                    ' alongside the drawing's own folder path and name.
                    subDirectoryName(loopCount) = MenuDrawingContainer.getDrawingPath(CShort(drawingNameCount)) & "@" & drawingName & "@\Symbols@" & NodeID
                    loopCount = loopCount + 1
                Next

                ' The same three properties are also set in the empty branch, so the view's
                ' source, folder and library always match the last node requested, even when the
                ' view is cleared.
                ListViewSusSystem.SearchedFrom = "SubSystemModel"
                ListViewSusSystem.FolderID = NodeID
                ListViewSusSystem.LibraryID = ReadSymbolData.GetLibraryID("Subsystems")

                ' When IsSelected is true, the view is given True and SelectedDrawingName, which
                ' is empty when none is given, and the edit and delete buttons are enabled.
                ' Otherwise the buttons keep their current state. Both inner calls pass the same
                ' arguments, because the first branch runs only when SelectedDrawingName is "".
                If (IsSelected) Then
                    If (SelectedDrawingName.Equals("")) Then
                        ListViewSusSystem.DisplaySymbols(oUtility.SubSystemDataPath, subDirectoryName, True, "")
                    Else
                        ListViewSusSystem.DisplaySymbols(oUtility.SubSystemDataPath, subDirectoryName, True, SelectedDrawingName)
                    End If

                    Btn_EditSymbol_SubSymbol.Enabled = True
                    Btn_DeleteSymbol_SubSystem.Enabled = True

                Else
                    ListViewSusSystem.DisplaySymbols(oUtility.SubSystemDataPath, subDirectoryName, False, "")
                End If


            Else

                ListViewSusSystem.SearchedFrom = "SubSystemModel"
                ListViewSusSystem.FolderID = NodeID
                ListViewSusSystem.LibraryID = ReadSymbolData.GetLibraryID("Subsystems")
                ListViewSusSystem.ClearDisplayedItems()

            End If

            ' The current folder ID is stored only if no AutoCAD runtime exception was raised
            ' above; such exceptions are swallowed by the empty catch.
            mvrSubsystemFolderID = NodeID

        Catch ex

        Finally
            ' Disposal sits in Finally so it runs whether or not the display step threw.
            If Not (ReadSymbolData Is Nothing) Then
                ReadSymbolData.Dispose()
                ReadSymbolData = Nothing
            End If
        End Try
        MenuDrawingContainer = Nothing
    End Sub
    ''' <summary>
    ''' Returns the ITEM# attribute text of the block at ReplaceSubSystemObjectId. Along the way it
    ''' fills form-level state: port positions, the first port's details, connected polylines, the
    ''' original insertion point and the flip/rotate flags. It returns an empty string when no block
    ''' is set, and Nothing when the block has no ITEM# attribute.
    ''' </summary>
    Private Function GetReplaceSubSystemInfo() As String
        Dim AssemblyId As String

        If Not (ReplaceSubSystemObjectId.IsNull) Then
            ' Both dictionaries are replaced before reading, so entries from a previous call are
            ' not mixed in.
            portsPositionDict = New Dictionary(Of Point3d, String)
            polyLineList = New Dictionary(Of ObjectId, String)
            Using trans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
                Try
                    Dim subSystemBlkRef As BlockReference = trans.GetObject(ReplaceSubSystemObjectId, OpenMode.ForRead)
                    Dim maxPoint As Point3d = subSystemBlkRef.GeometryExtentsBestFit().MaxPoint
                    Dim minPoint As Point3d = subSystemBlkRef.GeometryExtentsBestFit().MinPoint
                    ' The midpoint of the block's extents on the XY plane is the reference for
                    ' deciding which side each port lies on.
                    Dim midPoint As Point3d = New Point3d((minPoint.X + maxPoint.X) / 2, (minPoint.Y + maxPoint.Y) / 2, 0.0)

                    If Not (subSystemBlkRef Is Nothing) Then

                        Dim attribCollection As AttributeCollection = subSystemBlkRef.AttributeCollection
                        Dim attrRefId As ObjectId
                        Dim attrRef As AttributeReference

                        For Each attrRefId In attribCollection
                            attrRef = trans.GetObject(attrRefId, OpenMode.ForRead)
                            ' The tag comparison ignores case, and only the first ITEM# attribute
                            ' is used.
                            If (attrRef.Tag.ToUpper() = "ITEM#") Then
                                AssemblyId = attrRef.TextString
                                Exit For
                            End If
                        Next
                        AcceIDSymbolReplace = oSymbolProperty.GetPropertyValueFromInternalName(subSystemBlkRef, "AssemblyID", "InternalProperties")

                        'First get the distance in between the two things
                        Dim subSystemBlkTableRecord As BlockTableRecord = DirectCast(trans.GetObject(subSystemBlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim obj As DBObject = Nothing
                        Dim blkRef As BlockReference = Nothing

                        For Each objId As ObjectId In subSystemBlkTableRecord
                            obj = trans.GetObject(objId, OpenMode.ForRead)
                            If TypeOf obj Is BlockReference Then

                                blkRef = DirectCast(obj, BlockReference)
                                ' Every time we come we have get the distance between them
                                Dim maxpoint1 As Point3d = blkRef.GeometryExtentsBestFit().MaxPoint
                                Dim minpoint1 As Point3d = blkRef.GeometryExtentsBestFit().MinPoint
                                ' dist is overwritten for every nested block reference, so it ends
                                ' up as the width of the last one found, scaled by the outer
                                ' block's X scale. For example, a nested width of 2 at an X scale
                                ' of 3 gives 6.
                                dist = (maxpoint1.X - minpoint1.X) * subSystemBlkRef.ScaleFactors.X

                                If (blkRef.Name.ToUpper() = "PORT") Then

                                    ' BlockTransform maps the port's insertion point from
                                    ' definition space to world space, and both the stored
                                    ' positions and the side tests use this world point.
                                    Dim attPortPosition As Point3d = blkRef.Position.TransformBy(subSystemBlkRef.BlockTransform)
                                    Dim attCol As AttributeCollection = blkRef.AttributeCollection
                                    Dim attReferenceId As ObjectId
                                    Dim attReference As AttributeReference

                                    'need to add ports
                                    For Each attReferenceId In attCol
                                        attReference = trans.GetObject(attReferenceId, OpenMode.ForRead)
                                        If (attReference.Tag.ToUpper() = "PORT_NAME") Then
                                            ' Keys are world points and values are upper-case port
                                            ' names.
                                            portsPositionDict.Add(attPortPosition, attReference.TextString.ToUpper())

                                            Dim ptAtt As New Point3d(attPortPosition.X, attPortPosition.Y, attPortPosition.Z)

                                            ' Only the first port found while PortText is blank
                                            ' sets PortPosDict, the connected-line alignment and
                                            ' the left/right and top/bottom results; later ports
                                            ' are only added to portsPositionDict. PortText is not
                                            ' cleared here, so a value left by an earlier call
                                            ' skips this branch.
                                            If PortText.Trim() = String.Empty Then
                                                PortText = attReference.TextString.ToUpper()
                                                PortPosDict = New Dictionary(Of String, Point3d)
                                                PortPosDict.Add(PortText, ptAtt)
                                                GetConnectedLine(trans, oActiveDocument, blkRef.ObjectId, subSystemBlkRef, PortAlignment)
                                                Pos = IsPortLeftRight(midPoint, attPortPosition)
                                                PosTopBottom = IsPortTopBottom(midPoint, attPortPosition)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next

                        ' Stores the block's current insertion point and the lines connected to
                        ' it.
                        oldPosition = subSystemBlkRef.Position
                        'COmmon function weill be change the poly line based on port name
                        polyLineList = GetConnectedLines(oActiveDocument, subSystemBlkRef.ObjectId)
                        'Here considering the symbol is mirror is applied to symbol 

                        Dim rb As New ResultBuffer
                        ' XData values with type code 1040 are reals and are read by position: the
                        ' first is horizontal flip, the second vertical flip, the third the rotate
                        ' flag, and the fourth the rotation angle. Other type codes do not advance
                        ' the counter.
                        rb = subSystemBlkRef.GetXDataForApplication("FlipAndRotate")
                        Dim i As Integer = 0
                        If Not rb Is Nothing Then
                            For Each typeValue As TypedValue In rb
                                If typeValue.TypeCode = 1040 Then
                                    ' A zero value leaves the matching field unchanged rather than
                                    ' resetting it, so flags from an earlier call remain unless
                                    ' this XData sets them. The counter still advances for zero
                                    ' values.
                                    If typeValue.Value <> 0 Then
                                        If i = 0 Then
                                            SymFlipHorz = True
                                        ElseIf i = 1 Then
                                            SymFlipVert = True
                                        ElseIf i = 2 Then
                                            SymRot = True
                                        ElseIf i = 3 Then
                                            SymRotAngle = typeValue.Value
                                        End If

                                    End If
                                    i += 1
                                End If
                            Next typeValue
                        End If
                    End If
                    ' Nothing was opened for write, so Commit only ends the read. On an AutoCAD
                    ' runtime exception the transaction is aborted, and the method still returns
                    ' whatever AssemblyId had been read.
                    trans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    trans.Abort()

                End Try
            End Using
            Return AssemblyId
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Runs a subsystem model search from the stack controls and shows the results in the grid. A
    ''' searchby containing "SubSystem" queries by that source. Any other value searches by model
    ''' code and falls back to base model, or searches by model family when ModelCodeByBaseModel is
    ''' set.
    ''' </summary>
    Private Sub PopulateSubSystemModels(ByVal searchby As String, ByVal modelcode As String, ByVal ModelCodeByBaseModel As Boolean, ByVal CompTypeIDs() As Integer,
    ByVal dataComponent As HyDrawCAD_DataInterface.ComponentData)


        Dim ModelcodeparamName As String = modelcode
        Dim propertyValueString() As String
        Dim searchCondition() As String
        Dim searchData As DataTable
        Dim hydrawException As HyDrawCAD_Exception.HyDrawException
        Dim SelectedStackManufacturer As String()
        Dim prevHelp As String
        Dim recCount As Integer
        Dim IsRecordLimited As Boolean

        LblSubsysNodata.Visible = False

        ' "All" becomes a single empty-string manufacturer; any other text is split on ";" into
        ' several names. An empty combo leaves the array as Nothing.
        If Not (CombStackManufacturer.Text = "") Then
            If (CombStackManufacturer.Text = resManager.GetString("All")) Then
                ReDim Preserve SelectedStackManufacturer(0)
                SelectedStackManufacturer(0) = ""
            Else
                SelectedStackManufacturer = CombStackManufacturer.Text.Split(";")
            End If
        End If

        ' For Search Criteria
        ValidateSearchParametersForSubSystem(modelcode, SelectedStackManufacturer, ModelcodeparamName, propertyValueString, searchCondition)
        'End Of Search Criteria

        DrawingSettings = CUtility.ReadData(oActiveDocument)

        searchData = Nothing
        prevHelp = String.Empty


        ' The criteria go through GetConvertedValue after validation and before any query.
        GetConvertedValue(dataComponent, propertyValueString, False)


        IsRecordLimited = False


        If searchby.Trim().Contains("SubSystem") Then


            ' The help label shows a progress message during each query and is then set to
            ' prevHelp, which is empty here, so the label is cleared.
            LblHelp.Text = resManager.GetString("PopulatingModelList")

            searchData = dataComponent.GetSearchDataBaseModel(CompTypeIDs, SelectedStackManufacturer, ModelcodeparamName, propertyValueString,
                                                          searchby, Applicationid, DrawingSettings.DrawingUnit, searchCondition, IsRecordLimited)


            LblHelp.Text = prevHelp

            ' When the first query does not report hitting the record limit, or returns nothing,
            ' the same query runs again and the results are then labelled "Model Code" for the
            ' list builder.
            If Not IsRecordLimited Or searchData Is Nothing Then

                searchData = dataComponent.GetSearchDataBaseModel(CompTypeIDs, SelectedStackManufacturer, ModelcodeparamName, propertyValueString,
                                                          searchby, Applicationid, DrawingSettings.DrawingUnit, searchCondition, IsRecordLimited)
                searchby = "Model Code"

                LblHelp.Text = prevHelp

            End If

        Else

            LblHelp.Text = resManager.GetString("PopulatingModelList")

            If Not ModelCodeByBaseModel Then
                searchData = dataComponent.GetSearchDataBaseModel(CompTypeIDs, SelectedStackManufacturer, ModelcodeparamName, propertyValueString,
                                                           "Model Code", Applicationid, DrawingSettings.DrawingUnit, searchCondition, IsRecordLimited)
                ' A model-code search with no rows is repeated as a "Base" search. In that case
                ' searchby becomes "Base Model", and this value is passed on to the list builder.
                If (searchData.Rows.Count = 0) Then
                    searchData = dataComponent.GetSearchDataBaseModel(CompTypeIDs, SelectedStackManufacturer, ModelcodeparamName, propertyValueString,
                                                               "Base", Applicationid, DrawingSettings.DrawingUnit, searchCondition, IsRecordLimited)

                    searchby = "Base Model"
                End If
            Else
                searchData = dataComponent.GetModelsLinkedByModelFamily(CompTypeIDs, SelectedStackManufacturer, ModelcodeparamName, propertyValueString,
                                                                 Applicationid, DrawingSettings.DrawingUnit, searchCondition)

            End If

            LblHelp.Text = prevHelp
        End If
        If (recCount > 200) Then
            hydrawException = New HyDrawCAD_Exception.HyDrawException()
            hydrawException.ShowHyDrawMessage(resManager.GetString("ThereAre") & CStr(recCount) & " " & resManager.GetString("ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed"))

            hydrawException = Nothing

        End If


        If Not searchData Is Nothing Then

            If (searchData.Rows.Count = 0) Then

                MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay"), vbOKOnly, MsgCaption)
                LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
            Else

                ' A copy of the results is kept in SubSysSearchDataTable before the list builder
                ' runs, and the grid selection is cleared afterwards.
                SubSysSearchDataTable = searchData.Copy()
                searchData = Nothing
                PopulateListWithSubSystemSearchResults(searchby, dataComponent)
                LblHelp.Text = InsertSelectedStatusMsg
                DGVSubSystem.ClearSelection()
            End If
        Else
            ' A Nothing result is handled the same way as an empty one.
            MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay"), vbOKOnly, MsgCaption)
            LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
        End If

    End Sub
    ''' <summary>
    ''' Looks up each drawing name from column 0 of drawingNames in the subsystem symbol database
    ''' and shows the symbols found in HyDrawSubSysListViewSearch. When none are found and
    ''' isOnlineData is set, it tells the user the symbol is missing from the local or corporate
    ''' library.
    ''' </summary>
    Private Sub PopulateSubSystems(ByRef drawingNames As DataTable, ByVal isOnlineData As Boolean)

        Dim searchData As DataTable
        Dim MenuDrawingContainer As CDrawingData
        Dim ReadSymbolData As SymbolLibraryData
        Dim ReadGenData As HyDrawCAD_DataInterface.HyDrawGenData
        Dim CommandPaletteDBPath As String
        Dim DB_Name As String = String.Empty
        Dim jLoop As Integer
        Dim directoryNameCount As Integer
        Dim EngSymbolDBInfo As String
        Dim dataPath As String
        Dim directoryPath As String
        Dim directoryName() As String
        Dim ex As Autodesk.AutoCAD.Runtime.Exception
        Dim readData As New CUtility()
        dataPath = String.Empty
        Dim EngSymbolDBPath As String
        Dim subDBPath As String = String.Empty

        ' directoryName starts with one slot and is always kept one element longer than the number
        ' of entries, so a length of 1 means nothing was found.
        ReDim Preserve directoryName(0)
        ReadSymbolData = Nothing
        directoryNameCount = 0

        directoryPath = readData.SubSystemDataPath & "\symbols"

        ReadGenData = New HyDrawCAD_DataInterface.HyDrawGenData()
        Dim i As Integer
        For i = 0 To drawingNames.Rows.Count - 1

            EngSymbolDBPath = "SubSystems"
            If (EngSymbolDBPath.Trim() <> String.Empty) Then

                ' The library name is fixed, yet the database path is resolved and a new
                ' SymbolLibraryData is opened for every row. The previous instance is disposed
                ' first, so only one is open at a time.
                CommandPaletteDBPath = GetDatabaseNamebyLibraryName(EngSymbolDBPath, dataPath, subDBPath)

                subDBPath = "\MenuData\" & CommandPaletteDBPath

                EngSymbolDBInfo = readData.SubSystemDataPath & subDBPath

                If Not ReadSymbolData Is Nothing Then
                    ReadSymbolData.Dispose()
                End If
                ReadSymbolData = New SymbolLibraryData(EngSymbolDBInfo)
            End If

            If Not (ReadSymbolData Is Nothing) Then

                Dim drawingname As String = drawingNames.Rows(i)(0)
                Dim DrawingPath As String = String.Empty
                searchData = ReadSymbolData.GetSymbolDetailsByDrawingName(drawingname)
                DrawingPath = String.Empty
                If Not searchData Is Nothing Then
                    For jLoop = 0 To searchData.Rows.Count - 1
                        ' When several rows match a drawing, the last row's Path is used. A
                        ' drawing with no rows or an empty Path adds no entry.
                        DrawingPath = CStr(searchData.Rows(jLoop)("Path"))
                    Next
                    If DrawingPath <> String.Empty Then
                        directoryNameCount = directoryNameCount + 1
                        ReDim Preserve directoryName(directoryNameCount)
                        ' These entries use "path@name@/Symbols" with a forward slash and no
                        ' folder ID, unlike the entries built for the node view.
                        directoryName(directoryNameCount - 1) = DrawingPath & "@" & drawingname & "@/Symbols"
                        searchData = Nothing
                    End If
                End If
            End If

        Next

        ' Disposed once after the loop, which covers the last instance opened inside it.
        If Not ReadSymbolData Is Nothing Then
            ReadSymbolData.Dispose()
            ReadSymbolData = Nothing
        End If
        If Not (ReadGenData Is Nothing) Then
            ReadGenData.Dispose()
            ReadGenData = Nothing
        End If

        ' With no entries, the list view is left as it was and the method returns. The message
        ' appears only for online data, and its wording depends on IsLocalData.
        If (directoryName.Length = 1) Then
            If (isOnlineData) Then
                If (readData.IsLocalData) Then
                    MsgBox(resManager.GetString("TheSymbolDoesnotExistInYourLocalLibrary") & vbNewLine &
                           resManager.GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                Else
                    MsgBox(resManager.GetString("TheSymbolDoesnotExistInYourCorporateLibrary") & vbNewLine &
                           resManager.GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                End If
            End If
            Exit Sub
        End If
        ' Only AutoCAD runtime exceptions are caught here; they are swallowed, and the help label
        ' is left unchanged.
        Try
            HyDrawSubSysListViewSearch.SearchedFrom = "SEARCHSUBSYSTEM"
            HyDrawSubSysListViewSearch.DisplaySymbols(readData.SubSystemDataPath, directoryName, False, "")
            LblHelp.Text = InsertStatusMsg

        Catch ex
        Finally
        End Try

    End Sub

End Class
