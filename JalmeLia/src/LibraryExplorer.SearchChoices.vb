' Fills the library explorer's search combo boxes and turns the search panel's inputs into arrays
' for a component search. Component groups and types come either from the local database through
' ComponentData or from the online tables FPTComponentGroup and FPTComponentType; the online
' tables are loaded through GetOnlineComponents when they are missing or empty. The
' rbVESTOnlineData and rbLocalComponentData buttons choose the source. Both type methods read
' CombCompGroup.Text, so the group combo must hold its selection before they run. Manufacturers
' are read from the database or from a serialized settings file, and ValidateSearchParameters
' packs manufacturer, model code and per-property criteria into ByRef arrays.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Lists local component types for the selected group by appending them to CombCompType, which
    ''' this method does not clear. A group that maps to a blank internal name, and the "all groups"
    ''' entry, both fall back to every type with a symbol for Applicationid and IsSubSystem.
    ''' </summary>
    Private Sub PopulateLocalComponentTypes(dataComponent As HyDrawCAD_DataInterface.ComponentData)

    Dim ComponentGroupInternalName As String
    Dim i, k As Integer

        If CombCompGroup.Text <> resManager.GetString("AllComponentGroups") Then

            ComponentGroupInternalName = dataComponent.GetComponentGroupInternalName(CombCompGroup.Text)
            If ComponentGroupInternalName.Trim = "" Then
                oComponentType = dataComponent.GetComponentTypesWithSymbol(Applicationid,IsSubSystem)
            Else
                oComponentType = dataComponent.GetComponentTypeFromComponentGroup(ComponentGroupInternalName,Applicationid)
            End If
        
            If Not oComponentType Is Nothing Then
                For i = 0 To oComponentType.Rows.Count - 1
                    ' The two queries return tables of different shape: the symbol query holds the
                    ' type name in column 1 and the group query in column 0, so the column index
                    ' follows which query ran.
                    CombCompType.Items.Add(oComponentType.Rows(i).Item(If(ComponentGroupInternalName.Trim = "", 1, 0)))
                Next
                ' Only this branch preselects the first type; the "all groups" branch below sets
                ' no selection.
                CombCompType.SelectedIndex = 0
            End If
        Else
            oComponentType = dataComponent.GetComponentTypesWithSymbol(Applicationid,IsSubSystem)
            If Not oComponentType Is Nothing Then
                For k = 0 To oComponentType.Rows.Count - 1
                    CombCompType.Items.Add(oComponentType.Rows(k).Item(1))
                Next
            End If

        End If
    
    End Sub

    ''' <summary>
    ''' Lists online types for the selected group from FPTComponentType, keeping only rows for
    ''' Applicationid that have a symbol and are not subsystems, sorted by the name column for the
    ''' current culture.
    ''' </summary>
    Private Sub PopulateFPTComponentTypes()
    Dim dr() As DataRow
    Dim CurrentComponentGroup As String
    Dim CurrentComponentGroupID As Integer
    Dim dr2() As DataRow
    Dim iRow As DataRow
    Dim dr3() As DataRow
    Dim j As Integer
    Dim CurrentPathToXML As String


        ' The online tables are loaded first when either one is missing or has no rows, because
        ' the lookups below read both.
        If FPTComponentType Is Nothing Or FPTComponentGroup Is Nothing Then
            GetOnlineComponents(False)
        Else
            If FPTComponentGroup.Rows.Count = 0 Or FPTComponentType.Rows.Count = 0 Then
                GetOnlineComponents(False)
            End If
        End If

        ' CurrentComponentGroup holds the UI culture name, not a group; "it-IT" switches every
        ' lookup below to the _IT columns.
        CurrentComponentGroup = resManager.GetCurrentCulture().ToString
        CurrentPathToXML = String.Empty
        If CombCompGroup.Text <> resManager.GetString("AllComponentGroups") And CombCompGroup.Text <> "" Then
            'get the CompGroupID
            If CurrentComponentGroup.Equals("it-IT") Then
                If FPTComponentGroup.Columns.Contains("GroupDisplayName_IT") Then
                    ' Quotes are doubled for the DataTable filter syntax, so a group shown as
                    ' O'Ring becomes GroupDisplayName='O''Ring'.
                    dr = FPTComponentGroup.Select("GroupDisplayName_IT='" & CombCompGroup.Text.Replace("'", "''") & "'")
                Else
                    dr = FPTComponentGroup.Select("GroupDisplayName='" & CombCompGroup.Text.Replace("'", "''") & "'")
                End If
            Else
                dr = FPTComponentGroup.Select("GroupDisplayName='" & CombCompGroup.Text.Replace("'", "''") & "'")
            End If
                
            ' A group whose internal name is blank lists a full copy of the online type table,
            ' without the application, symbol or subsystem filters.
            If dr(0)("GroupInternalName").Trim = "" Then
                oComponentType = New DataTable
                If Not FPTComponentType Is Nothing Then
                    oComponentType = FPTComponentType.Copy
                End If
            Else
                CurrentComponentGroupID = dr(0)("ID")
                If CurrentComponentGroup.Equals("it-IT") Then
                    ' The group ID and Applicationid are concatenated into the filter as numbers,
                    ' and rows are sorted by the Italian or default type name.
                    dr2 = FPTComponentType.Select("ComponentTypeGroupID=" & CurrentComponentGroupID & " And ApplicationID=" & Applicationid & " And HasSymbol <> 0 AND IsSubSystems=0", "ComponentType_IT ASC")
                Else
                    dr2 = FPTComponentType.Select("ComponentTypeGroupID=" & CurrentComponentGroupID & " And ApplicationID=" & Applicationid & " And HasSymbol <> 0 AND IsSubSystems=0", "ComponentType ASC")
                End If
                
                If Not FPTComponentType Is Nothing Then
                    ' Copying and then clearing keeps the column schema, so the filtered rows'
                    ' ItemArray values can be added back in the sort order of dr2.
                    oComponentType = FPTComponentType.Copy
                End If
                oComponentType.Rows.Clear()
                For Each iRow In dr2
                    oComponentType.Rows.Add(iRow.ItemArray)
                Next
            End If
        
        Else
            ' With "all groups" or no group selected, types are filtered only by application,
            ' symbol and subsystem. If the online type table has no rows, oComponentType stays an
            ' empty table without columns and nothing is listed.
            oComponentType = New DataTable
            If Not FPTComponentType Is Nothing Then

                If FPTComponentType.Rows.Count > 0 Then
                    oComponentType = FPTComponentType.Copy()
                    oComponentType.Rows.Clear()
                    If CurrentComponentGroup.Equals("it-IT") Then
                        dr3 = FPTComponentType.Select("ApplicationID=" & Applicationid & " And HasSymbol <> 0 AND IsSubSystems=0", "ComponentType_IT ASC")
                    Else
                        dr3 = FPTComponentType.Select("ApplicationID=" & Applicationid & " And HasSymbol <> 0 AND IsSubSystems=0", "ComponentType ASC")
                    End If
                    For Each iRow In dr3
                        oComponentType.Rows.Add(iRow.ItemArray)
                    Next
                End If
            End If
            
        End If

        If Not oComponentType Is Nothing Then
            For j = 0 To oComponentType.Rows.Count - 1
                If CurrentComponentGroup.Equals("it-IT") Then
                    ' The name column follows the same culture check as the filters, so an Italian
                    ' UI reads ComponentType_IT from each row.
                    CombCompType.Items.Add(oComponentType.Rows(j).Item("ComponentType_IT"))
                Else
                    CombCompType.Items.Add(oComponentType.Rows(j).Item("ComponentType"))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds CombCompGroup from the online group table or the local database and tries to keep
    ''' the group shown before. A failed database connection sets ErrorinConnection and leaves the
    ''' combo empty; PopulateManufacturerCombo exits early on that flag.
    ''' </summary>
    Private Sub PopulateComponentGroup(ByVal ShowAllOption As Boolean)
        Dim dataComponent As HyDrawCAD_DataInterface.ComponentData
        Dim oComponentGroupsTable As DataTable
        Dim LastSelectedcompgroup As String
        Dim CurrentComponentGroup As String

        ' Captured before Items.Clear so the previous choice can be restored at the end.
        LastSelectedcompgroup = CombCompGroup.Text
        CombCompGroup.Items.Clear()
        dataComponent = New HyDrawCAD_DataInterface.ComponentData

        If (dataComponent.ErrorInConnection) Then
            ErrorinConnection = True
        Else
            CurrentComponentGroup = resManager.GetCurrentCulture().ToString

            If rbVESTOnlineData.Checked = True Then
                If FPTComponentType Is Nothing Or FPTComponentGroup Is Nothing Then
                    GetOnlineComponents(False)
                Else
                    If FPTComponentGroup.Rows.Count = 0 Or FPTComponentType.Rows.Count = 0 Then
                        GetOnlineComponents(False)
                    End If
                End If
                ' Online groups come from the shared FPTComponentGroup table, which the type
                ' lookups also read.
                oComponentGroupsTable = FPTComponentGroup
            Else
                oComponentGroupsTable = dataComponent.GetComponentTypeGroup(Applicationid,False , False)
            End If
            
            ' The data object is only needed for the local query, so it is released before the
            ' combo is filled.
            If Not dataComponent Is Nothing Then
                dataComponent.Dispose()
                dataComponent = Nothing
            End If
            If ShowAllOption Then
                CombCompGroup.Items.Add(resManager.GetString("AllComponentGroups"))
            End If
            If Not oComponentGroupsTable Is Nothing Then
                If oComponentGroupsTable.Rows.Count > 0 Then
                    If CurrentComponentGroup.Equals("it-IT") Then
                        If oComponentGroupsTable.Columns.Contains("GroupDisplayName_IT") Then
                            ' ToTable on the sorted DefaultView yields a new sorted table for the
                            ' loop, though the sort setting stays on the source table's default
                            ' view.
                            oComponentGroupsTable.DefaultView.Sort = "GroupDisplayName_IT ASC"
                            oComponentGroupsTable = oComponentGroupsTable.DefaultView.ToTable
                        Else
                            oComponentGroupsTable.DefaultView.Sort = "GroupDisplayName ASC"
                            oComponentGroupsTable = oComponentGroupsTable.DefaultView.ToTable
                        End If                        
                    Else
                        oComponentGroupsTable.DefaultView.Sort = "GroupDisplayName ASC"
                        oComponentGroupsTable = oComponentGroupsTable.DefaultView.ToTable
                    End If
                End If
                Dim i As Integer
                For i = 0 To oComponentGroupsTable.Rows.Count - 1

                    If rbVESTOnlineData.Checked = True Then
                        If CurrentComponentGroup.Equals("it-IT") Then
                            If oComponentGroupsTable.Columns.Contains("GroupDisplayName_IT") Then
                                CombCompGroup.Items.Add(oComponentGroupsTable.Rows(i).Item("GroupDisplayName_IT"))
                            Else
                                CombCompGroup.Items.Add(oComponentGroupsTable.Rows(i).Item("GroupDisplayName"))
                            End If
                        Else
                            CombCompGroup.Items.Add(oComponentGroupsTable.Rows(i).Item("GroupDisplayName"))
                        End If

                    Else
                        ' Local group tables carry the display name in column 1.
                        CombCompGroup.Items.Add(oComponentGroupsTable.Rows(i).Item(1))
                    End If
                Next
            End If

            Try
                ' Assigning Text selects a matching item if one exists. A name no longer in the
                ' list leaves SelectedIndex at -1, which the next check turns into the first
                ' entry; that entry is the "all groups" item when ShowAllOption is True.
                If LastSelectedcompgroup.Trim <> String.Empty Then
                    CombCompGroup.Text = LastSelectedcompgroup
                Else
                    CombCompGroup.SelectedIndex = 0
                End If

                If CombCompGroup.SelectedIndex < 0 Then
                    CombCompGroup.SelectedIndex = 0
                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                CombCompGroup.SelectedIndex = 0
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the checked manufacturer list from the database in local mode or from the saved online
    ''' settings in online mode, checking index 0. It then passes the database table to
    ''' PopulateStackManufacturer.
    ''' </summary>
    Private Sub PopulateManufacturerCombo()
        Dim dataComponent As HyDrawCAD_DataInterface.ComponentData
        Dim oManufacturerTable As DataTable
        Dim FilteredManufTable As DataTable
        Dim i As Integer
        Dim Ex As Autodesk.AutoCAD.Runtime.Exception
        Dim IsLoadedManuToXML As Boolean
        Dim j As Integer


        If ErrorinConnection Then
            Exit Sub
        End If

        Try
            ' Held True while the list is rebuilt and cleared in Finally, including when an
            ' AutoCAD runtime exception is caught.
            ManufacturersLoading = True

            CheckedComboBoxManufacturer.Items.Clear()
            dataComponent = New HyDrawCAD_DataInterface.ComponentData

            oManufacturerTable = dataComponent.GetManufacturers


            FilteredManufTable = Nothing

            If rbLocalComponentData.Checked = True Then
                CheckedComboBoxManufacturer.Items.Add(resManager.GetString("All"))
                Try
                    If oManufacturerTable.Rows.Count > 0 Then
                        For i = 0 To oManufacturerTable.Rows.Count - 1
                            CheckedComboBoxManufacturer.Items.Add(oManufacturerTable.Rows(i).Item("Manufacturer").ToString)
                        Next
                        CheckedComboBoxManufacturer.SetItemChecked(0, True)
                    End If
                Catch Ex
                End Try
            ElseIf rbVESTOnlineData.Checked Then
                ' True means the settings file records IsChecked flags. In that case only
                ' manufacturers marked checked are listed; otherwise every saved name is listed.
                IsLoadedManuToXML = GetOnlineManufacturer()
                For j = 0 To mvarVESTOnlineDataSettings.Manufacturers.Count - 1
                    If IsLoadedManuToXML Then
                        If mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(j).IsChecked Then
                            CheckedComboBoxManufacturer.Items.Add(mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(j).Name)
                        End If
                    Else
                        CheckedComboBoxManufacturer.Items.Add(mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(j).Name)
                    End If
                Next
                If IsLoadedManuToXML Then
                    ' "All" is prepended only when the first saved manufacturer is unchecked and
                    ' more than one item is listed. In every online case index 0 is then checked,
                    ' whatever it holds.
                    If mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(0).IsChecked = False And CheckedComboBoxManufacturer.Items.Count > 1 Then
                        CheckedComboBoxManufacturer.Items.Insert(0, resManager.GetString("All"))
                    End If
                    CheckedComboBoxManufacturer.SetItemChecked(0, True)
                Else
                    CheckedComboBoxManufacturer.Items.Insert(0, resManager.GetString("All"))
                    CheckedComboBoxManufacturer.SetItemChecked(0, True)
                End If
              
            End If


            ' With more than one item the box text reads "All"; with exactly one it reads that
            ' item's name.
            If CheckedComboBoxManufacturer.Items.Count > 1 Then
                CheckedComboBoxManufacturer.Text = resManager.GetString("All")
            Else
                CheckedComboBoxManufacturer.Text = CheckedComboBoxManufacturer.Items(0)
            End If
            PopulateStackManufacturer(oManufacturerTable)

            dataComponent.Dispose()
            ' Set to Nothing so the Finally block does not dispose it a second time.
            dataComponent = Nothing
        Catch Ex
        Finally
            ManufacturersLoading = False
            If Not dataComponent Is Nothing Then dataComponent.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Returns True only when the file exists and its root element's inner XML contains the text
    ''' IsChecked anywhere. A missing file, malformed XML or a caught AutoCAD runtime exception
    ''' gives the default False. The XmlResolver is set to Nothing so loading resolves no external
    ''' resources.
    ''' </summary>
    Public Function IsSelectedNodeExists(ByVal pathToXMLFile As String) As Boolean
        Dim document As Xml.XmlDocument
        Dim mainRoot As Xml.XmlElement
        Dim Ex As Autodesk.AutoCAD.Runtime.Exception
        Try
            document = New Xml.XmlDocument
            document.XmlResolver = Nothing
            If My.Computer.FileSystem.FileExists(pathToXMLFile) Then
                document.Load(pathToXMLFile)
                mainRoot = document.DocumentElement
                If mainRoot.InnerXml.Contains("IsChecked") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch XmlEx As Xml.XmlException
            Return False
        Catch Ex
        End Try

    End Function
    ''' <summary>
    ''' Loads mvarVESTOnlineDataSettings from OnlineDataAccessSettings.xml in the utility's local
    ''' settings folder, or creates empty settings when the file is missing or cannot be
    ''' deserialized. The returned flag is computed from the raw file before deserializing, so it
    ''' reflects whether IsChecked appears in the file text, not in the loaded object.
    ''' </summary>
    Private Function GetOnlineManufacturer() As Boolean
        Dim IsCheckedExists As Boolean
        Dim util As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility()
        Dim PathToXMLFile As String = util.LocalSettingsPath + "\OnlineDataAccessSettings.xml"

        IsCheckedExists = IsSelectedNodeExists(PathToXMLFile)

        Try
            If System.IO.File.Exists(PathToXMLFile) Then
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_DataInterface.ManufacturersSettings))
                Using read As New System.IO.StreamReader(PathToXMLFile)
                    ' XmlSerializer raises InvalidOperationException for content that does not
                    ' match ManufacturersSettings, which the handler below turns into empty
                    ' settings.
                    mvarVESTOnlineDataSettings = xs.Deserialize(read)
                    read.Close()
                End Using
            Else
                mvarVESTOnlineDataSettings = New HyDrawCAD_DataInterface.ManufacturersSettings
            End If

        Catch ex As InvalidOperationException
            mvarVESTOnlineDataSettings = New HyDrawCAD_DataInterface.ManufacturersSettings
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return IsCheckedExists
    End Function

    ''' <summary>
    ''' Shows the display name of the property numbered by My.Settings.Parameter1 on
    ''' LblParameterTest, using the active drawing's unit, and stores that number in the label's
    ''' Tag. Selecting "all component types" disables the search criteria instead. A caught AutoCAD
    ''' runtime exception leaves the label as it was.
    ''' </summary>
    Private Sub PopulateParameters(ByVal DataComponent As HyDrawCAD_DataInterface.ComponentData, ByVal dataSubsystems As HyDrawCAD_DataInterface.Subsystems)
        Dim AcadSetting          As HyDrawCAD2021_Utility.Settings
        Dim DrawingUnit          As HyDrawSystem.Utilities.EnumUnitType
        Dim ParameterNumber      As Integer
        Dim ParameterNumber2     As Integer
        Dim ParameterNumber3     As Integer
        Dim ParameterName        As String
        Dim ex                   As Autodesk.AutoCAD.Runtime.Exception   

        Try
            AcadSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oActiveDocument)
            ParameterNumber = My.Settings.Parameter1
            ParameterNumber2 = My.Settings.Parameter2
            ParameterNumber3 = My.Settings.Parameter3

            ParameterName = String.Empty
            DrawingUnit = AcadSetting.DrawingUnit
            If CombCompType.SelectedItem = resManager.GetString("AllComponentTypes") Then
                SearchCriteriaDisable()
            Else
                ParameterName = DataComponent.GetPropertyDisplayname(ParameterNumber, DrawingUnit)
                ' A parameter number of 0 shows "None"; a nonzero number whose display name is
                ' empty keeps the label's previous text.
                If ParameterNumber = 0 Then
                    LblParameterTest.Text = resManager.GetString("None")
                Else

                    If ParameterName <> String.Empty Then LblParameterTest.Text = ParameterName
                End If
                LblParameterTest.Tag = ParameterNumber

                ParameterName = DataComponent.GetPropertyDisplayname(ParameterNumber2, DrawingUnit)
                ParameterName = DataComponent.GetPropertyDisplayname(ParameterNumber3, DrawingUnit)

            End If
        Catch ex
        End Try
   
    End Sub

    ''' <summary>
    ''' Collects the search inputs into the ByRef arrays. It returns False after showing a message
    ''' and focusing the field when a numeric property has non-numeric text. SearchCriteria holds
    ''' three slots per populated property: the property key from the label's Tag, the value or
    ''' lower bound, and the upper bound. SearchCondition holds one operator per property.
    ''' </summary>
    Private Function ValidateSearchParameters(ByVal ModelCode As String, ByRef selManufacturer() As String, ByRef selModelCode As String, ByRef SearchCriteria() As String, ByRef SearchCondition() As String, dataComponent As HyDrawCAD_DataInterface.ComponentData)

        Dim i, k As Integer
        Dim CollCont As System.Windows.Forms.Control.ControlCollection
        Dim PercentValue As Double
        Dim TextParamVal, TextParamPercent As Double

        Dim tempCont() As Control
        Dim FindCtrlArr() As Control

        Dim GetMask() As String
        Dim ParameterDisplayName As String

        ' An empty manufacturer text leaves selManufacturer as passed in; a specific selection is
        ' taken as the semicolon-separated text.
        If CheckedComboBoxManufacturer.Text <> "" Then
            If CheckedComboBoxManufacturer.Text = resManager.GetString("All") Then
                Dim AllOffset As Integer = If(CheckedComboBoxManufacturer.Items(0).ToString = resManager.GetString("All"), 1, 0)
                For i = 0 To CheckedComboBoxManufacturer.Items.Count - 1
                    If CheckedComboBoxManufacturer.Items(i) <> resManager.GetString("All") Then
                        ' Manufacturer items are stored one slot lower than their list position
                        ' when "All" is at index 0, so the list ["All","A","B"] yields selManufacturer
                        ' = ["A","B"].
                        ReDim Preserve selManufacturer(0 To i - AllOffset)
                        selManufacturer(i - AllOffset) = CheckedComboBoxManufacturer.Items(i).ToString
                    End If
                Next
            Else
                selManufacturer = CheckedComboBoxManufacturer.Text.Split(";")
            End If
        End If

        ' selModelCode is only changed for a non-empty model code.
        If ModelCode <> "" Then
            selModelCode = ModelCode
        End If

        ' Each index from 1 to PopulatedPropertiesCount looks up its controls by name, so a
        ' LblParameterN control must exist in the panel for every populated property.
        ReDim SearchCriteria(0 To (PopulatedPropertiesCount * 3) - 1)
        ReDim SearchCondition(0 To PopulatedPropertiesCount - 1)
        
        k = 0
        CollCont = PanelInsideAdvanceSearch.Controls
        For i = 0 To PopulatedPropertiesCount - 1

            ' Find with True also searches nested controls. A text box named TextParameterN takes
            ' priority over a combo named TextParameterNComb.
            tempCont = CollCont.Find("TextParameter" & i + 1, True)
            FindCtrlArr = CollCont.Find("TextParameter" & i + 1 & "Comb", True)

            Dim obj As Control() = CollCont.Find("LblParameter" & i + 1, True)
            SearchCriteria(k) = obj(0).Tag.ToString

            If tempCont.Length = 1 Then
                ' The text box Tag has the form "condition@percent": the part before @ becomes the
                ' operator and the part after is a tolerance percentage.
                GetMask = tempCont(0).Tag.ToString.Split("@")
                SearchCondition(i) = GetMask(0)
                PercentValue = DoubleFromString(GetMask(1))

                If dataComponent.IsNumericProperty(SearchCriteria(k)) Then
                    ' Blank text is accepted for numeric properties and passes through as an empty
                    ' criterion.
                    If tempCont(0).Text.Trim <> String.Empty Then
                        If Not IsNumeric(tempCont(0).Text) Then
                            ParameterDisplayName = dataComponent.GetPropertyDisplayname(SearchCriteria(k))
                            MsgBox(resManager.GetString("Invalid") & " " & ParameterDisplayName & " " & resManager.GetString("ValueShouldBeNumeric"), , MsgCaption)
                            tempCont(0).Focus()
                            Return False
                        End If
                    End If

                End If

                SearchCriteria(k + 1) = tempCont(0).Text
                TextParamVal = DoubleFromString(SearchCriteria(k + 1))

                ' A positive percent turns the value into a range stored back as strings. For
                ' example, a Tag percent of 5 and text of 200 give 200*5/100 = 10, so slots k+1
                ' and k+2 hold 190 and 210. Otherwise k+1 keeps the raw text and k+2 stays
                ' Nothing.
                If PercentValue > 0 And TextParamVal > 0 Then
                    TextParamPercent = Math.Round(((TextParamVal * PercentValue) / 100), 4)
                    SearchCriteria(k + 1) = TextParamVal - TextParamPercent
                    SearchCriteria(k + 2) = TextParamVal + TextParamPercent
                End If

            ElseIf FindCtrlArr.Length = 1 Then
                ' Combo-based properties match their selected text exactly, with no range.
                SearchCriteria(k + 1) = FindCtrlArr(0).Text

                SearchCondition(i) = "="
            End If

            k = k + 3
        Next

        Return True

    End Function
    ''' <summary>
    ''' Parses with the current culture and returns 0 when parsing fails, so blank or non-numeric
    ''' text never creates a range in ValidateSearchParameters.
    ''' </summary>
    Private Function DoubleFromString(ByVal Value As String) As Double
        Dim DoubleVal As Double
        Double.TryParse(Value, DoubleVal)
        Return DoubleVal
    End Function

End Class
