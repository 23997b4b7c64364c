Namespace HyDrawCAD_DataInterface

    ''' <summary>
    ''' Subsystem data: subsystem types (categories: component types marked IsSubSystems), subsystem models
    ''' (models marked IsSubSystem, linked to their drawing) and the master values of their properties.
    ''' </summary>
    Public Class Subsystems
        Implements IDisposable

        ''' <summary>
        ''' Both fields are set at construction: each instance loads the general data store once and
        ''' works on that in-memory DataSet until Save hands it back to DataStore.Save at the same
        ''' path.
        ''' </summary>
        Private ReadOnly mPath As String = DataStore.GeneralDataPath()
        Private ReadOnly mData As DataSet = DataStore.Open(mPath, False)

        ''' <summary>
        ''' Tables are found by name in the loaded DataSet; DataTableCollection returns Nothing for
        ''' an unknown name, so any later call on the result would fail.
        ''' </summary>
        Private Function Table(name As String) As DataTable
            Return mData.Tables(name)
        End Function

        ''' <summary>
        ''' Every method that changes data ends by calling this, so each insert, update or delete is
        ''' written out at once rather than batched.
        ''' </summary>
        Private Sub Save()
            DataStore.Save(mData, mPath)
        End Sub

        ''' <summary>The subsystem types: [0] ComponentType, [1] ID.</summary>
        Public Function GetCategory() As DataTable
            Dim t As DataTable = Table("ComponentTypes")
            ' Only ComponentTypes rows flagged IsSubSystems = 1 count as subsystem types; they are
            ' sorted by ComponentType name and reduced to the two columns.
            Return DataStore.Project(t, t.Select("IsSubSystems = 1", "ComponentType"), "ComponentType", "ID")
        End Function

        Public Function IsCategoryExist(ByVal Category As String) As Boolean
            ' Uses the same IsSubSystems filter as GetCategory with an exact name match; the name
            ' goes through DataStore.Q before it enters the filter expression.
            Return Table("ComponentTypes").Select("IsSubSystems = 1 AND ComponentType = " & DataStore.Q(Category)).Length > 0
        End Function

        ''' <summary>The subsystem properties of an application: DisplayName, PropertyID, InternalName.</summary>
        Public Function GetProperties(ByVal Application As String) As DataTable
            Dim t As DataTable = Table("Properties")
            ' Rows flagged IsSubSystem, ordered by SortKey with PropertyID breaking ties, then
            ' reduced to the three columns.
            Return DataStore.Project(t, t.Select("IsSubSystem = True", "SortKey, PropertyID"), "DisplayName", "PropertyID", "InternalName")
        End Function

        Public Function GetPropertyDisplayName(ByVal InternalName As String, Optional ByVal UnitType As Integer = -1) As String
            ' Delegates to a ComponentData opened on the same data path; the default UnitType of
            ' -1 is passed on unchanged.
            Return New ComponentData(mPath).GetPropertyDisplayname(InternalName, UnitType)
        End Function

        ''' <summary>The values a subsystem property may take: [0] value (categories, manufacturers or its master values).</summary>
        Public Function GetModelPropertyValues(ByVal PropertyInternalName As String) As DataTable
            ' Category and Manufacturer have their own tables; any other internal name is looked
            ' up as a TableName in MasterValues, so an unknown name gives an empty one-column
            ' table.
            Select Case PropertyInternalName
                Case "Category" : Return GetCategory()
                Case "Manufacturer"
                    Dim t As DataTable = Table("Manufacturers")
                    Return DataStore.Project(t, t.Select("", "Manufacturer"), "Manufacturer")
                Case Else
                    ' ToTable(True, "Value") keeps distinct values only, so duplicate MasterValues
                    ' rows for one property appear once, sorted by Value.
                    Return New DataView(Table("MasterValues"), "TableName = " & DataStore.Q(PropertyInternalName), "Value", DataViewRowState.CurrentRows).ToTable(True, "Value")
            End Select
        End Function

        Public Function IsMasterPropertyValueExists(ByVal TableName As String, ByVal ColumnName As String, ByVal Value As String) As Boolean
            ' The list is chosen by TableName; the value is trimmed, Nothing becomes an empty
            ' string and case is ignored, so " pump " matches a stored "Pump".
            Return GetModelPropertyValues(TableName).Rows.Cast(Of DataRow).Any(Function(r) String.Equals(CStr(r(0)), If(Value, "").Trim, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds a value to a property's master list (a new category is a new subsystem type).</summary>
        Public Sub InsertMasterPropertyValue(ByVal PropertyInternalName As String, ByVal Value As String)
            Select Case PropertyInternalName
                Case "Category"
                    ' The new category gets the next ID and the trimmed name; the remaining values
                    ' are positional, so they must follow the ComponentTypes column order.
                    Table("ComponentTypes").Rows.Add(DataStore.NextID(Table("ComponentTypes"), "ID"), Value.Trim, Nothing, 0, 1, 1, 1)
                Case "Manufacturer"
                    Table("Manufacturers").Rows.Add(DataStore.NextID(Table("Manufacturers"), "ID"), Value.Trim)
                Case Else
                    ' MasterValues rows are positional: the property name as TableName, 0, then
                    ' the trimmed value. Duplicates are not checked here;
                    ' IsMasterPropertyValueExists is the check for that.
                    Table("MasterValues").Rows.Add(PropertyInternalName, 0, Value.Trim)
            End Select
            Save()
        End Sub

        Public Sub UpdateMasterPropertyValue(ByVal PropertyInternalName As String, ByVal OldValue As String, ByVal NewValue As String)
            Select Case PropertyInternalName
                Case "Category"
                    ' OldValue must match exactly here (no trim or case folding, unlike
                    ' IsMasterPropertyValueExists); every matching row is renamed, so duplicates
                    ' change together, and zero matches still end in a Save.
                    For Each r As DataRow In Table("ComponentTypes").Select("IsSubSystems = 1 AND ComponentType = " & DataStore.Q(OldValue))
                        r("ComponentType") = NewValue.Trim
                    Next
                Case "Manufacturer"
                    For Each r As DataRow In Table("Manufacturers").Select("Manufacturer = " & DataStore.Q(OldValue))
                        r("Manufacturer") = NewValue.Trim
                    Next
                Case Else
                    For Each r As DataRow In Table("MasterValues").Select("TableName = " & DataStore.Q(PropertyInternalName) & " AND Value = " & DataStore.Q(OldValue))
                        r("Value") = NewValue.Trim
                    Next
            End Select
            Save()
        End Sub

        ''' <summary>A subsystem model's data in one row: ModelCode, Manufacturer, Description, then its property values (columns by internal name).</summary>
        Public Function GetSubSystemPropertiesByID(ByVal ModelCodeID As Integer, ByVal UnitType As Integer) As DataTable
            Dim t As New DataTable("SubSystemModel")
            For Each c As String In {"ModelCode", "Manufacturer", "Description"}
                t.Columns.Add(c)
            Next
            ' The ID is tried both as ModelCodeID and as ModelCode text, so a model whose code is
            ' its own ID (as AddSubSystem creates, e.g. ID 12 with code "12") is found either way;
            ' only the first match is used.
            Dim models() As DataRow = Table("Models").Select("ModelCodeID = " & ModelCodeID & " OR ModelCode = " & DataStore.Q(ModelCodeID.ToString))
            ' With no model the caller still gets the three columns and zero rows.
            If models.Length = 0 Then Return t
            Dim row As DataRow = t.Rows.Add(models(0)("ModelCode"), models(0)("Manufacturer"), models(0)("Description"))
            For Each v As DataRow In Table("ModelPropertyValues").Select("ModelCodeID = " & CInt(models(0)("ModelCodeID")))
                ' Each property value becomes a column named by its InternalName, added on first
                ' sight; a repeated name writes the same cell again, so the last row read wins.
                If Not t.Columns.Contains(CStr(v("InternalName"))) Then t.Columns.Add(CStr(v("InternalName")))
                row(CStr(v("InternalName"))) = v("Value")
            Next
            Return t
        End Function

        ''' <summary>
        ''' Deletes a subsystem folder of a library's menu database (<SubSystemDataPath>\MenuData\<database>) with its
        ''' drawings, and the subsystem models linked to them.
        ''' </summary>
        Public Sub DeleteSubSystemNEW(ByVal FolderID As Object, ByVal SymbolPath As String, ByVal LibraryName As String)
            ' The library ID and DataBaseName come from the first detail row; an unknown library
            ' or a non-numeric FolderID ends the call with nothing changed.
            Dim library As DataTable = New HyDrawGenData().GetLibraryDetails(LibraryName)
            If library.Rows.Count = 0 OrElse Not IsNumeric(FolderID) Then Exit Sub
            Dim libraryID As Integer = CInt(library.Rows(0)("ID"))
            ' The menu database is the library's DataBaseName under MenuData in the utility's
            ' SubSystemDataPath.
            Dim menu As New SymbolLibraryData(New HyDrawCAD900_Utility.CUtility().SubSystemDataPath & "\MenuData\" & CStr(library.Rows(0)("DataBaseName")))
            For Each s As DataRow In menu.GetPageData(FolderID).Rows
                ' For each drawing in the folder, the ModelSymbols links for that drawing within
                ' this library name the models to remove.
                For Each link As DataRow In Table("ModelSymbols").Select("DrawingName = " & DataStore.Q(s("DrawingName")) & " AND LibraryID = " & libraryID)
                    Dim id As Integer = CInt(link("ModelCodeID"))
                    ' ToList takes a snapshot of the model rows and their property-value rows
                    ' before any Delete runs; model rows are limited to IsSubSystem ones, while
                    ' property values are matched by ModelCodeID alone.
                    For Each r As DataRow In Table("Models").Select("ModelCodeID = " & id & " AND IsSubSystem = True").
                        Concat(Table("ModelPropertyValues").Select("ModelCodeID = " & id)).ToList()
                        r.Delete()
                    Next
                    link.Delete()
                Next
            Next
            ' The general data is saved before the menu database removes the folder, so the model
            ' deletions are already stored when that second step runs.
            Save()
            menu.DeleteFolderAndSymbol(CInt(FolderID), SymbolPath, LibraryName)
        End Sub

        ''' <summary>
        ''' The properties a new subsystem is described by: TypeProperties gets its type (Category); the result holds
        ''' the other subsystem properties, named for the unit type.
        ''' </summary>
        Public Function GetHyDrawSubSystemProperties(ByVal Application As String, ByRef TypeProperties As HyDrawSystem.Properties, ByVal UnitType As Integer) As HyDrawSystem.Properties
            ' Rows are read in the same SortKey, PropertyID order as GetProperties, and each
            ' becomes a PropertySpec through ComponentData for the given unit type.
            Dim data As New ComponentData(mPath)
            Dim result As New HyDrawSystem.Properties
            ' TypeProperties is replaced, not appended to, so whatever the caller passed in is
            ' discarded.
            TypeProperties = New HyDrawSystem.Properties
            For Each r As DataRow In Table("Properties").Select("IsSubSystem = True", "SortKey, PropertyID")
                Dim spec As HyDrawSystem.PropertySpec = data.NewPropertySpec(r, UnitType)
                ' Only the Category property goes to TypeProperties; every other subsystem
                ' property goes into the returned set.
                If spec.InternalName = "Category" Then TypeProperties.AddProperty(spec) Else result.AddProperty(spec)
            Next
            Return result
        End Function

        ''' <summary>False, with the names in Message, when a required property has no value.</summary>
        Public Function ValidateForRequiredData(ByVal SubsystemProperties As HyDrawSystem.Properties, ByRef Message As String) As Boolean
            Dim missing As New List(Of String)
            For Each spec As HyDrawSystem.PropertySpec In SubsystemProperties
                ' A property counts as required only when a Properties row with its InternalName
                ' has IsRequired = True; specs without such a row are never reported.
                Dim r() As DataRow = Table("Properties").Select("InternalName = " & DataStore.Q(spec.InternalName) & " AND IsRequired = True")
                ' Nothing or only spaces counts as missing, and the spec's display Name is
                ' collected rather than its internal name.
                If r.Length > 0 AndAlso CStr(If(spec.Value, "")).Trim = "" Then missing.Add(spec.Name)
            Next
            ' With Pressure and Flow missing, Message becomes "Pressure, Flow" and the result is
            ' False; with none missing, Message is an empty string.
            Message = String.Join(", ", missing)
            Return missing.Count = 0
        End Function

        ''' <summary>
        ''' Records a new subsystem model: its drawing (GUID) in the Subsystems library, its type (category), its
        ''' manufacturer and description and its other property values (given in the unit type, kept in the data's unit).
        ''' </summary>
        Public Sub AddSubSystem(ByVal SubsystemProperties As Object, ByVal DrawingName As String, ByVal Application As String, ByVal Category As String, ByVal UnitType As Integer)
            ' ComponentData on the same path resolves type and property metadata; HyDrawGenData
            ' supplies the application, unit and library IDs.
            Dim data As New ComponentData(mPath), units As New HyDrawGenData()
            Dim appID As Integer = units.GetApplicationID(Application)
            Dim models As DataTable = Table("Models")
            ' The next ModelCodeID is also written as the ModelCode text, which is why
            ' GetSubSystemPropertiesByID can find the model by either column.
            Dim id As Integer = DataStore.NextID(models, "ModelCodeID")
            ' Values are positional, so their order must match the Models columns; the component
            ' type ID is resolved from the category within the application.
            Dim m As DataRow = models.Rows.Add(id, id.ToString, "", "", "", data.GetCompTypeIDFromCompType(Category, appID), appID, "", "", True)
            For Each spec As HyDrawSystem.PropertySpec In CType(SubsystemProperties, HyDrawSystem.Properties)
                Dim value As String = CStr(If(spec.Value, ""))
                ' A property that names a Models column is stored on the model row itself, even
                ' when empty; ModelCode is excluded so the ID-based code set above stays.
                If models.Columns.Contains(spec.InternalName) AndAlso spec.InternalName <> "ModelCode" Then
                    m(spec.InternalName) = value
                ElseIf value <> "" Then
                    Dim unitCategory As Integer = data.GetPropertyUnitCategoryID(spec.InternalName)
                    ' Values with a unit category above 0 are converted from the unit for the
                    ' given UnitType to the unit for the data's current unit type; otherwise the
                    ' text is stored as entered.
                    If unitCategory > 0 Then value = units.GetConvertedValue(value, units.GetUnitIDByInternalName(data.GetPropertyUnits(spec.InternalName, UnitType)),
                                                                         units.GetUnitIDByInternalName(data.GetPropertyUnits(spec.InternalName, units.GetCurrentDataUnitType())))
                    ' Properties that are not Models columns are stored only when non-empty, as
                    ' one ModelPropertyValues row each.
                    Table("ModelPropertyValues").Rows.Add(id, spec.InternalName, value)
                End If
            Next
            ' Links the drawing to the new model under the Subsystems library's ID.
            Table("ModelSymbols").Rows.Add(id, DrawingName, units.GetLibraryID("Subsystems"))
            ' A single Save at the end writes the model, its values and its link together; an
            ' exception in the loop leaves them unsaved.
            Save()
        End Sub

        ''' <summary>
        ''' Dispose is empty: nothing is released or saved here, so changes persist only through the
        ''' Save calls in each method.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
