' Runs the Library Explorer's base-model and model-code searches against either local component
' data or the online component data service, and converts numeric values between the drawing's
' units and the per-category units listed in GetFPTUnitCollection. PopulateBaseModels drives the
' flow: it validates the criteria, converts them in place with GetConvertedValue, queries the
' chosen source, collapses duplicate model families with IsMultipleModelFamily, and for online
' results converts numeric columns back with ChangeTableValuesToCurrentUnit before showing the
' list. The conversions share the oFPTUnitCol collection, which GetFPTUnitCollection fills once
' with a category-to-unit map. They also share DrawingSettings, which PopulateBaseModels reloads
' from the active document before any conversion runs.
Imports System.Data.OleDb
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_Exception
Imports HyDrawSystem.Utilities

Imports System.Security.Cryptography
Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports PropertyInfo = JalmeLia.LibraryExplorer.PropertyInfo
Imports ModelParameter = JalmeLia.LibraryExplorer.ModelParameter


Partial Public Class LibraryExplorer
    Inherits UserControl

    ''' <summary>
    ''' Searches for base models or model codes and shows the result list. searchby selects the
    ''' query kind, ModelCodeByBaseModel switches to fetching every model linked to the model family
    ''' named by basemodel, and oManufaturer, when given, replaces the manufacturers taken from the
    ''' search controls. On an empty result the no-result panel is shown instead of the list.
    ''' </summary>
    Private Sub PopulateBaseModels(ByVal searchby As String, ByVal modelcode As String, ByVal ModelCodeByBaseModel As Boolean, ByVal CompTypeIDs() As Integer, _
                                   ByVal dataComponent As ComponentData, Optional ByVal oManufaturer() As String = Nothing, Optional ByVal ShowModelFamilyCol As Boolean = False)
        Dim basemodel As String = String.Empty
        Dim strModelFamilyMsg As String
        Dim bresult As Boolean
        Dim num As Integer
        Dim Search() As String, CtlValue() As String, Manufacturer() As String

        'Reset the result Message
        SerchresultMsg.Visible = False
        ' A False result ends the search with only the result message hidden; otherwise
        ' Manufacturer, basemodel, CtlValue and Search are used below with the values this call
        ' leaves in them.
        If ValidateSearchParameters(modelcode, Manufacturer, basemodel, CtlValue, Search, dataComponent) = False Then Exit Sub
        ' The caller's manufacturer list takes precedence over the one read from the controls.
        If Not oManufaturer Is Nothing Then
            Manufacturer = oManufaturer
        End If
        Dim oDtBaseMod As DataTable

        ' Reloaded on every search so the unit checks in GetConvertedValue and in the result
        ' conversion follow the active document's current drawing unit.
        DrawingSettings = HyDrawCAD2021_Utility.CUtility.ReadData(oActiveDocument)
        oDtBaseMod = Nothing
        strModelFamilyMsg = String.Empty

        ' Local data is queried in the drawing's own unit system; online data is always queried in
        ' imperial units and its results are converted afterwards.
        If rbLocalComponentData.Checked Then
            ' Criteria are converted in place; for local data the source unit is the one the data
            ' object reports for each property.
            GetConvertedValue(dataComponent, CtlValue, False)
            If IsModelCodeSearch Then
                ' Model-code searches start with searchby forced to "Model Code", whatever value
                ' was passed in.
                searchby = "Model Code"
                LblHelp.Text = resManager.GetString("PopulatingModelList")
                If Not ModelCodeByBaseModel Then
                    Dim isMultipleBaseModel As Boolean = False

                    oDtBaseMod = dataComponent.GetSearchDataBaseModel(CompTypeIDs, Manufacturer, basemodel, CtlValue, searchby, Applicationid, DrawingSettings.DrawingUnit, Search, isMultipleBaseModel)

                    ' The query may return one row per model family; after duplicates are
                    ' collapsed, exactly one remaining row means a single family.
                    If searchby.Trim.Contains("Base") Then
                        LblHelp.Text = strModelFamilyMsg
                        If Not oDtBaseMod Is Nothing Then
                            ' Removes rows that repeat a BaseModel, Manufacturer and
                            ' ComponentTypeId combination, so the row count below counts distinct
                            ' families rather than raw matches.
                            IsMultipleModelFamily(oDtBaseMod)
                            If oDtBaseMod.Rows.Count = 1 Then
                                isMultipleBaseModel = False
                            Else
                                isMultipleBaseModel = True
                            End If
                        End If
                        ' A missing table retries as a plain Model Code search. A single family,
                        ' e.g. two rows both (B1, M, 5) collapsing to one, loads every model
                        ' linked to B1. An empty table falls through with searchby reset, so the
                        ' no-result handling below runs. Several families keep the family list as
                        ' the result.
                        If isMultipleBaseModel = False Or oDtBaseMod Is Nothing OrElse oDtBaseMod.Rows.Count = 0 Then
                            If oDtBaseMod Is Nothing Then
                                oDtBaseMod = dataComponent.GetSearchDataBaseModel(CompTypeIDs, Manufacturer, basemodel, CtlValue, "Model Code", Applicationid, DrawingSettings.DrawingUnit, Search, isMultipleBaseModel)
                            ElseIf Not isMultipleBaseModel Then
                                ' The base model is taken from the one remaining row, replacing
                                ' the value from the search controls.
                                basemodel = oDtBaseMod.Rows(0).Item("BaseModel")
                                oDtBaseMod = dataComponent.GetModelsLinkedByModelFamily(CompTypeIDs, Manufacturer, basemodel, CtlValue, Applicationid, DrawingSettings.DrawingUnit, Search)
                            End If
                            searchby = "Model Code"
                        End If
                    End If
                Else 'modelcodebybasemodel
                    oDtBaseMod = dataComponent.GetModelsLinkedByModelFamily(CompTypeIDs, Manufacturer, basemodel, CtlValue, Applicationid, DrawingSettings.DrawingUnit, Search)
                End If
            Else
                If searchby.Contains("Part") Then
                    oDtBaseMod = dataComponent.GetSearchDataBaseModel(CompTypeIDs, Manufacturer, basemodel, CtlValue, "Part Number", Applicationid, DrawingSettings.DrawingUnit, Search, bresult)
                    ' An empty part-number search offers to repeat the search by model code.
                    If oDtBaseMod Is Nothing OrElse oDtBaseMod.Rows.Count = 0 Then
                        Dim Message As DialogResult = MessageBox.Show(resManager.GetString("ThereAreNoSearchResultsUsingPartNumber") & vbNewLine _
                                                                             & resManager.GetString("DoYouWantToSearchUsingModelCode"), _
                                                                             resManager.GetString("LibraryExplorer"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        ' The retry runs as a base-model search using the CompTypeIDList field
                        ' rather than CompTypeIDs, and without the manufacturer override.
                        ' IsModelCodeSearch is set only for the nested call and restored
                        ' afterwards. Exit Sub keeps this call from showing its own empty result
                        ' on top. Declining falls through to the no-result message.
                        If Message = Windows.Forms.DialogResult.Yes Then
                            IsModelCodeSearch = True
                            PopulateBaseModels("Base Model", modelcode, False, CompTypeIDList, dataComponent)
                            IsModelCodeSearch = False
                            Exit Sub
                        End If
                    End If
                End If
                ' strModelFamilyMsg is still empty here, so this clears the help text.
                LblHelp.Text = strModelFamilyMsg
            End If
        ElseIf rbVESTOnlineData.Checked Then
            ' Makes sure the category-to-unit map exists before criteria are converted from it.
            GetFPTUnitCollection(oFPTUnitCol)
            Dim ComponentType As Integer = 0
            ' The online service takes a single component type, so 0 is sent whenever zero or
            ' several types are selected.
            If CompTypeIDs.Length = 1 Then ComponentType = CompTypeIDs(0)
            Dim dataComponentServices As New HyDrawComponentDataService()
            Cursor.Current = Cursors.WaitCursor
            ' isOnline True makes each criterion's source unit the map's unit for its category,
            ' not the local property unit.
            GetConvertedValue(dataComponent, CtlValue, True)

            ' Online searches also start as Model Code searches.
            searchby = "Model Code"
            If Not ModelCodeByBaseModel Then
                LblHelp.Text = resManager.GetString("PopulatingModelList")
                oDtBaseMod = dataComponentServices.GetSearchDataBaseModelServices(HyDrawLicenceSerialNo, ComponentType, Manufacturer, basemodel, CtlValue, searchby, Applicationid, EnumUnitType.ImperialUnitType, Search, num, IsUserOnlineData, DiskID)
                ' Mirrors the local multiple-family handling above, using the service equivalents.
                If searchby.Trim.Contains("Base") Then
                    Dim ismultiplebasemodel As Boolean = False

                    If oDtBaseMod IsNot Nothing Then
                        IsMultipleModelFamily(oDtBaseMod)
                        If oDtBaseMod.Rows.Count = 1 Then
                            ismultiplebasemodel = False
                        Else
                            ismultiplebasemodel = True
                        End If
                    End If
                    If (oDtBaseMod Is Nothing OrElse oDtBaseMod.Rows.Count = 0) OrElse Not ismultiplebasemodel Then
                        If oDtBaseMod Is Nothing Then
                            oDtBaseMod = dataComponentServices.GetSearchDataBaseModelServices(HyDrawLicenceSerialNo, ComponentType, Manufacturer, basemodel, CtlValue, "Model Code", Applicationid, EnumUnitType.ImperialUnitType, Search, num, IsUserOnlineData, DiskID)
                        Else
                            If Not ismultiplebasemodel Then
                                basemodel = oDtBaseMod.Rows(0).Item("BaseModel")
                                oDtBaseMod = dataComponentServices.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, ComponentType, Manufacturer, basemodel, CtlValue, Applicationid, EnumUnitType.ImperialUnitType, Search, num, IsUserOnlineData, DiskID)
                            End If
                        End If
                        searchby = "Model Code"

                        LblHelp.Text = strModelFamilyMsg
                    End If
                End If

            Else
                'Search based on base model
                oDtBaseMod = dataComponentServices.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, ComponentType, Manufacturer, basemodel, CtlValue, Applicationid, EnumUnitType.ImperialUnitType, Search, num, IsUserOnlineData, DiskID)
            End If

            LblHelp.Text = strModelFamilyMsg
            Cursor.Current = Cursors.Default
            ' Online values arrive in the map's units; each numeric column is converted to the
            ' drawing's primary units before display.
            If Not oDtBaseMod Is Nothing Then
                ChangeTableValuesToCurrentUnit(dataComponent, oDtBaseMod, DrawingSettings.DrawingUnit)
            End If
        End If

        ' num is passed only to the online service calls, so in the local branch it stays 0 and
        ' the notice about more than 200 matches does not appear.
        Cursor.Current = Cursors.Default
        'User Story 3510: Maxis count for Search result data
        If num > 200 Then
            Dim Ex As New HyDrawCAD_Exception.HyDrawException
            Ex.ShowHyDrawMessage(resManager.GetString("ThereAre") & CStr(num) & " " & resManager.GetString("ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed"))
            Ex = Nothing
        End If
        ' A missing table and an empty table get the same no-result message and panel.
        If oDtBaseMod Is Nothing Then

            MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay"), vbOKOnly, MsgCaption)
            ShowHidePanel()
            LblSearchModel.ImageIndex = 3
            ExpandedModelCodeSearch()
        Else
            If oDtBaseMod.Rows.Count = 0 Then
                MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay"), vbOKOnly, MsgCaption)
                ShowHidePanel()
                LblSearchModel.ImageIndex = 3
                ExpandedModelCodeSearch()
            Else
                ' The independent copy is stored in BaseSearchDataTable before
                ' PopulateListWithBaseSearchResults runs, which takes no table argument, and
                ' before the local reference is cleared.
                BaseSearchDataTable = oDtBaseMod.Copy

                LblHelp.Text = InsertSelectedStatusMsg
                PopulateListWithBaseSearchResults(searchby, modelcode, dataComponent, ShowModelFamilyCol)
                oDtBaseMod = Nothing

                ' Collapses the main and insert panels and opens both search panels so the result
                ' list is visible; the splitter distance of 106 is scaled for the control's DPI.
                SplitContainerMain.Panel1Collapsed = True
                SplitContainerInsertComponent.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(106, Me))
                SplitContainerSearch.Visible = True
                SplitContainerInsertComponent.Panel1Collapsed = True
                SplitContainerInsertComponent.Panel2Collapsed = False
                SplitContainerSearch.Panel1Collapsed = False
                SplitContainerSearch.Panel2Collapsed = False
                LblAvlSymbolColapse.ImageIndex = 0
                LblSearchModel.ImageIndex = 4
                ExpandedModelCodeSearch()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collapses rows that share BaseModel, Manufacturer and ComponentTypeId, keeping one row per
    ''' combination. Walking from the last row down means removals never shift rows not yet visited,
    ''' and the row kept is the last occurrence: rows A, B, A become B, A. The table is modified in
    ''' place and never reassigned. A DBNull in any of the three columns cannot convert to String
    ''' and throws.
    ''' </summary>
    Private Sub IsMultipleModelFamily(ByRef otable As DataTable)
        Dim BaseModelTemp As String
        Dim manufacturerTemp As String
        Dim ComponentTypeTemp As String
        Dim ModelFamilyList As List(Of String) = New List(Of String)
        BaseModelTemp = String.Empty
        manufacturerTemp = String.Empty
        ComponentTypeTemp = String.Empty
        'Section added for User story 1537
        For r As Integer = otable.Rows.Count - 1 To 0 Step -1

            BaseModelTemp = otable.Rows(r).Item("BaseModel")
            manufacturerTemp = otable.Rows(r).Item("Manufacturer")
            ComponentTypeTemp = otable.Rows(r).Item("ComponentTypeId")
            ' The "|" separator keeps combinations apart that would otherwise concatenate to the
            ' same text, e.g. "AB"+"C" and "A"+"BC".
            If ModelFamilyList.Contains(BaseModelTemp + "|" + manufacturerTemp + "|" + ComponentTypeTemp) Then
                otable.Rows.Remove(otable.Rows(r))
            Else
                ModelFamilyList.Add(BaseModelTemp + "|" + manufacturerTemp + "|" + ComponentTypeTemp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes a row when more than one row has a BaseModel equal to that row's first-column value.
    ''' Walking backwards, each removal lowers the count seen by earlier duplicates. For rows X, X,
    ''' Y the second X is removed and the first is kept, since only one X is left by then. Single
    ''' quotes are doubled so the value stays valid inside the Select filter literal.
    ''' </summary>
    Private Sub FilterResult(ByRef oTable As DataTable)
        Dim basemodelTemp As String

        For r As Integer = oTable.Rows.Count - 1 To 0 Step -1
            basemodelTemp = oTable.Rows(r).Item(0)
            Dim selectCriteria As String = "BaseModel= '" + basemodelTemp.Replace("'", "''") + "'"
            If oTable.Select(selectCriteria).Length > 1 Then
                oTable.Rows.RemoveAt(r)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the no-result message filling its container.
    ''' </summary>
    Private Sub ShowHidePanel()
        SerchresultMsg.Visible = True
        SerchresultMsg.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Function will convert the values into current unit
    ''' </summary>
    ''' <param name="SearchCritera"></param>
    ''' <remarks></remarks>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef SearchCritera As String(), ByVal isOnline As Boolean)
        ' SearchCritera is read as consecutive triples of property name, first value and second
        ' value, and both values are rewritten in place. Its length must be a multiple of three,
        ' or the i + 1 and i + 2 reads run past the end. The localized "Any" entry is cleared to
        ' an empty string so it is skipped.
        Dim objHyDrawGenData As New HyDrawGenData
        Dim objHyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oActiveDocument, False)
        Dim UnitType As HyDrawSystem.Utilities.EnumUnitType
        Dim Prop1 As String
        Dim Prop2 As String
        Dim ConvertedValue1 As String
        Dim ConvertedValue2 As String
        Dim i As Integer

        GetFPTUnitCollection(oFPTUnitCol)
        ' The current data unit type picks which unit the local data object reports for a
        ' property.
        UnitType = objHyDrawGenData.GetCurrentDataUnitType()


        For i = 0 To SearchCritera.Length - 1 Step 3
            Dim Prop As String = SearchCritera(i)
            'Check for the null values and blank space which is not checked properly due to culture based conversion, its not able to replace & when language is Japanesse 888
            If SearchCritera(i + 1) = resManager.GetString("Any") Then SearchCritera(i + 1) = ""
            If SearchCritera(i + 2) = resManager.GetString("Any") Then SearchCritera(i + 2) = ""
            Prop1 = SearchCritera(i + 1)
            Prop2 = SearchCritera(i + 2)
            If Not Prop Is Nothing Then
                ' Nothing is converted unless both the property name and the first value are
                ' present, so a second value given alone stays unconverted.
                If Prop1 <> "" And Prop.Trim <> "" Then
                    Dim PrimaryUnit As String = String.Empty
                    Dim NewPrimaryUnit As Integer
                    Dim PrevPrimaryUnit As Integer
                    ' DataObject is late-bound. A category ID of 0 or less marks a property
                    ' without units, and its values pass through unchanged.
                    Dim CategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop)

                    If CategoryID > 0 Then
                        ' The target unit is the category's primary unit in the drawing's unit
                        ' system.
                        If DrawingSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.ImperialUnitType Then
                            PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitImperial
                        Else
                            PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitMetric
                        End If

                        NewPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(PrimaryUnit)

                        ' For online data the source unit comes from the map by category internal
                        ' name; for local data it is the data object's stored unit for the
                        ' property.
                        If isOnline Then
                            Dim CategoryName As String = objHyDrawUnit.Categories.UnitCategory(CategoryID).InternalName
                            PrevPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(oFPTUnitCol(CategoryName).ToString())
                        Else
                            Dim SecondaryUnit As String
                            SecondaryUnit = DataObject.GetPropertyUnits(Prop, UnitType)
                            PrevPrimaryUnit = objHyDrawGenData.GetUnitID(SecondaryUnit)
                        End If

                        ' The drawing unit is passed before the source unit, the reverse of the
                        ' order ChangeTableValuesToCurrentUnit uses when converting fetched rows.
                        ConvertedValue1 = objHyDrawGenData.GetConvertedValue(Prop1, NewPrimaryUnit, PrevPrimaryUnit)
                        SearchCritera(i + 1) = ConvertedValue1

                        If Not Prop2 Is Nothing Then
                            If Prop2.Trim <> "" Then
                                ConvertedValue2 = objHyDrawGenData.GetConvertedValue(Prop2, NewPrimaryUnit, PrevPrimaryUnit)
                                SearchCritera(i + 2) = ConvertedValue2
                            End If
                        End If
                    End If
                End If
            End If
        Next
        objHyDrawGenData.Dispose()
        objHyDrawGenData = Nothing
        objHyDrawUnit = Nothing

    End Sub


    ''' <summary>
    ''' Function will convert the value of Ovalue1, Ovalue2, Ovalue3 parameters from current unit to fpt required unit
    ''' </summary>
    ''' <param name="DataObject"></param>
    ''' <param name="Ovalue1"></param>
    ''' <param name="Ovalue2"></param>
    ''' <param name="Ovalue3"></param>
    ''' <param name="Prop1"></param>
    ''' <param name="Prop2"></param>
    ''' <param name="Prop3"></param>
    ''' <remarks>Convert search data before it's searched in HyDraw product Database in case of online data only (V51 UserStory 669)</remarks>
    Private Sub GetConvertedValueFromCurrentUnitToFPTUnit(ByVal DataObject As Object, ByRef Ovalue1 As String, ByRef Ovalue2 As String, _
                                              ByRef Ovalue3 As String, ByVal Prop1 As String, ByVal Prop2 As String, ByVal Prop3 As String)
        ' Converts each non-empty value independently with the same steps: find the property's
        ' unit category, target the drawing's primary unit for it, and look up the map unit for
        ' the category. A separate local map is built here rather than reusing oFPTUnitCol.
        Dim objHyDrawGenData As New HyDrawGenData
        Dim objHyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oActiveDocument, False)
        Dim oFPTUnit As New Collection
        GetFPTUnitCollection(oFPTUnit)

        If Ovalue1 <> "" Then
            Dim PrimaryUnit As String = String.Empty
            Dim CategoryName As String = String.Empty
            Dim NewPrimaryUnit As Integer
            Dim PrevPrimaryUnit As Integer
            Dim CategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop1)

            If CategoryID > 0 Then
                If DrawingSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.ImperialUnitType Then
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitImperial
                Else
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitMetric
                End If
                NewPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(PrimaryUnit)


                CategoryName = objHyDrawUnit.Categories.UnitCategory(CategoryID).InternalName
                ' Any failure in the lookup, such as a category missing from the map making the
                ' Collection indexer throw, yields 0, and the check below then leaves the value
                ' unchanged.
                Try
                    PrevPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(CStr(oFPTUnit(CategoryName)))
                Catch ex As Exception
                    PrevPrimaryUnit = 0
                End Try

                If PrevPrimaryUnit > 0 Then
                    ' Same argument order as in GetConvertedValue: drawing unit first, map unit
                    ' second.
                    Dim convertedValue1 As String = objHyDrawGenData.GetConvertedValue(Ovalue1, NewPrimaryUnit, PrevPrimaryUnit)
                    Ovalue1 = convertedValue1
                End If

            End If
        End If

        ' Same steps as for Ovalue1, applied with Prop2.
        If Ovalue2 <> "" Then
            Dim PrimaryUnit As String = String.Empty
            Dim CategoryName As String = String.Empty
            Dim NewPrimaryUnit As Integer
            Dim PrevPrimaryUnit As Integer
            Dim CategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop2)

            If CategoryID > 0 Then
                If DrawingSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.ImperialUnitType Then
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitImperial
                Else
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitMetric
                End If
                NewPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(PrimaryUnit)


                CategoryName = objHyDrawUnit.Categories.UnitCategory(CategoryID).InternalName
                Try
                    PrevPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(CStr(oFPTUnit(CategoryName)))
                Catch ex As Exception
                    PrevPrimaryUnit = 0
                End Try

                If PrevPrimaryUnit > 0 Then
                    Dim convertedValue2 As String = objHyDrawGenData.GetConvertedValue(Ovalue2, NewPrimaryUnit, PrevPrimaryUnit)
                    Ovalue2 = convertedValue2
                End If

            End If
        End If

        ' Same steps again for Ovalue3 with Prop3.
        If Ovalue3 <> "" Then
            Dim PrimaryUnit As String = String.Empty
            Dim CategoryName As String = String.Empty
            Dim NewPrimaryUnit As Integer
            Dim PrevPrimaryUnit As Integer
            Dim CategoryID As Integer = DataObject.GetPropertyUnitCategoryID(Prop3)

            If CategoryID > 0 Then
                If DrawingSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.ImperialUnitType Then
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitImperial
                Else
                    PrimaryUnit = objHyDrawUnit.Categories.UnitCategory(CategoryID).PrimaryUnitMetric
                End If
                NewPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(PrimaryUnit)


                CategoryName = objHyDrawUnit.Categories.UnitCategory(CategoryID).InternalName
                Try
                    PrevPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(CStr(oFPTUnit(CategoryName)))
                Catch ex As Exception
                    PrevPrimaryUnit = 0
                End Try

                If PrevPrimaryUnit > 0 Then
                    Dim convertedValue3 As String = objHyDrawGenData.GetConvertedValue(Ovalue3, NewPrimaryUnit, PrevPrimaryUnit)
                    Ovalue3 = convertedValue3
                End If

            End If
        End If
        oFPTUnit = Nothing
        objHyDrawGenData.Dispose()
        objHyDrawGenData = Nothing
        objHyDrawUnit = Nothing

    End Sub

#Region "Online Model search"
    ''' <summary>
    ''' Fills the map from unit category internal name to the unit the online data is stored in.
    ''' Because Add with an existing key would throw, entries are added only while the collection is
    ''' empty, so repeated calls leave it as it is.
    ''' </summary>
    Private Sub GetFPTUnitCollection(ByRef oFPTUnit As Collection)
        If oFPTUnit.Count = 0 Then
            oFPTUnit.Add("poundspersquareinch", "Pressure")
            oFPTUnit.Add("gallonsperminute", "Flow")
            oFPTUnit.Add("poundfeet", "Torque")
            oFPTUnit.Add("inches", "Length")
            oFPTUnit.Add("horsepowerelectric", "Power")
            oFPTUnit.Add("ampere", "Current")
            oFPTUnit.Add("cubicinchrevolution", "Displacement")
            oFPTUnit.Add("second", "Time")
            oFPTUnit.Add("gallonsImp", "Volume")
            oFPTUnit.Add("hertz", "Frequency")
            oFPTUnit.Add("degrees", "Angle")
            oFPTUnit.Add("squareinch", "Area")
        End If
    End Sub

    ''' <summary>
    ''' Converts every numeric, unit-bearing column of the table in place, from the map's unit for
    ''' its category to the primary unit of UnitType. Cells that are empty or do not parse as Double
    ''' are left as they are; parsed values are written back as the converted string.
    ''' </summary>
    Private Sub ChangeTableValuesToCurrentUnit(ByVal DataObject As Object, ByRef oTempTable As DataTable, ByVal UnitType As EnumUnitType)
        Dim FPTPrimaryUnit As String
        Dim CurrentPrimaryUnit As String = String.Empty
        Dim objHyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oActiveDocument, False)
        Dim objHyDrawGenData As New HyDrawGenData
        Dim col As HyDrawCAD2021_Utility.HyDrawUnits.Units

        'Assume all values will be in FPT unit for ONLINE data
        col = objHyDrawUnit.Categories

        'Define category and its FPT unit in collection
        GetFPTUnitCollection(oFPTUnitCol)
        For ColValue As Integer = 0 To oTempTable.Columns.Count - 1
            Dim strColumnName As String = oTempTable.Columns(ColValue).ColumnName
            Dim ChkIfPropertyCanBeNumeric As Boolean = DataObject.IsNumericProperty(strColumnName)

            If ChkIfPropertyCanBeNumeric = True Then

                'Get the Category name of each propert for which value is numeric
                Dim CategoryID As Integer = DataObject.GetPropertyUnitCategoryID(strColumnName)

                If CategoryID > 0 Then

                    ' Categories unknown to the unit data are skipped.
                    If objHyDrawGenData.IsUnitCategoryExist(CategoryID) Then
                        'Get the column value in the unit same as primary unit of the drawing's current unit 
                        If UnitType = EnumUnitType.ImperialUnitType Then
                            CurrentPrimaryUnit = col.UnitCategory(CategoryID).PrimaryUnitImperial
                        Else
                            CurrentPrimaryUnit = col.UnitCategory(CategoryID).PrimaryUnitMetric
                        End If

                        'Get the primary unit of the each category
                        Dim CategoryName As String = objHyDrawUnit.Categories.UnitCategory(CategoryID).InternalName

                        Dim PrevPrimaryUnit As Integer
                        Dim NewPrimaryUnit As Integer

                        ' Unlike GetConvertedValueFromCurrentUnitToFPTUnit, this lookup has no
                        ' Try, so a category missing from the map throws here.
                        FPTPrimaryUnit = oFPTUnitCol(CategoryName).ToString()

                        PrevPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(FPTPrimaryUnit)
                        NewPrimaryUnit = objHyDrawGenData.GetUnitIDByInternalName(CurrentPrimaryUnit)

                        ' For example, a Pressure column stored in poundspersquareinch is
                        ' rewritten in the category's metric primary unit when UnitType is metric.
                        For iRow As Integer = 0 To oTempTable.Rows.Count - 1
                            If oTempTable.Rows(iRow).Item(ColValue).ToString() <> String.Empty Then
                                Dim Value As Double
                                ' The parse and Value.ToString() both use the current culture.
                                If Double.TryParse(oTempTable.Rows(iRow).Item(ColValue).ToString(), Value) Then
                                    oTempTable.Rows(iRow).Item(ColValue) = objHyDrawGenData.GetConvertedValue(Value.ToString(), PrevPrimaryUnit, NewPrimaryUnit)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        objHyDrawGenData.Dispose()
        objHyDrawGenData = Nothing
    End Sub
#End Region
End Class
