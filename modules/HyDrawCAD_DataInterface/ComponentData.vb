Imports System.Globalization

Namespace HyDrawCAD_DataInterface

    ''' <summary>Component data: component types and groups, manufacturers, properties, models and their links to symbols.</summary>
    Public Class ComponentData
        Implements IDisposable

        Private ReadOnly mPath As String
        Private ReadOnly mData As DataSet

        Public Sub New()
            Me.New(DataStore.GeneralDataPath())
        End Sub

        ''' <summary>Component data read from another data file of the same layout (the online service's copy).</summary>
        Public Sub New(ByVal DataFilePath As String)
            mPath = DataFilePath
            mData = DataStore.Open(DataFilePath, False)
            ErrorInConnection = Not IO.File.Exists(HyDrawCAD900_Utility.CUtility.NativePath(DataFilePath))
        End Sub

        ''' <summary>True when the data file cannot be found.</summary>
        Public ReadOnly Property ErrorInConnection As Boolean

        Private Function Table(name As String) As DataTable
            Return mData.Tables(name)
        End Function

#Region "Component types and groups"

        Private Function TypeTable(rows As IEnumerable(Of DataRow), ParamArray columns() As String) As DataTable
            Dim t As DataTable = DataStore.Project(Table("ComponentTypes"), rows, columns)
            If t.Columns.Contains("ID") Then t.Columns("ID").ColumnName = "ComponentTypeID"
            Return t
        End Function

        ''' <summary>The component types of an application that are drawn as symbols: [0] ComponentTypeID, [1] ComponentType.</summary>
        Public Function GetComponentTypesWithSymbol(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean) As DataTable
            Return TypeTable(Table("ComponentTypes").Select("ApplicationID = " & ApplicationID & " AND HasSymbol <> 0 AND IsSubSystems = " & If(IsSubSystem, 1, 0), "ComponentType"), "ID", "ComponentType")
        End Function

        ''' <summary>All component types of an application: [0] ComponentTypeID, [1] ComponentType.</summary>
        Public Function GetComponentTypes(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean) As DataTable
            Return TypeTable(Table("ComponentTypes").Select("ApplicationID = " & ApplicationID & " AND IsSubSystems = " & If(IsSubSystem, 1, 0), "ComponentType"), "ID", "ComponentType")
        End Function

        ''' <summary>The types whose name matches a SQL LIKE pattern ("%" wildcards): [0] ComponentTypeID.</summary>
        Public Function GetComponentTypeWithPartialName(ByVal IsSubSystem As Boolean, ByVal Pattern As String) As DataTable
            Dim rows = Table("ComponentTypes").Select("IsSubSystems = " & If(IsSubSystem, 1, 0), "ComponentType").Where(Function(r) DataStore.SqlLike(r("ComponentType"), Pattern))
            Return TypeTable(rows, "ID", "ComponentType")
        End Function

        Public Function GetComponentGroupInternalName(ByVal GroupDisplayName As String) As String
            Dim rows() As DataRow = Table("ComponentTypeGroups").Select("GroupDisplayName = " & DataStore.Q(GroupDisplayName) & " OR GroupDisplayName_IT = " & DataStore.Q(GroupDisplayName))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("GroupInternalName")))
        End Function

        ''' <summary>The types of a group ("" or an unknown group: all types of the application): [0] ComponentType, [1] ComponentTypeID.</summary>
        Public Function GetComponentTypeFromComponentGroup(ByVal GroupInternalName As String, ByVal ApplicationID As Integer) As DataTable
            Dim groups() As DataRow = Table("ComponentTypeGroups").Select("GroupInternalName = " & DataStore.Q(GroupInternalName))
            Dim filter As String = "ApplicationID = " & ApplicationID & " AND IsSubSystems = 0"
            If groups.Length > 0 Then filter &= " AND ComponentTypeGroupID = " & CInt(groups(0)("ID"))
            Return TypeTable(Table("ComponentTypes").Select(filter, "ComponentType"), "ComponentType", "ID")
        End Function

        ''' <summary>The component type groups of an application: ID, GroupDisplayName, GroupDisplayName_IT, GroupInternalName.</summary>
        Public Function GetComponentTypeGroup(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean, ByVal IsAll As Boolean) As DataTable
            Dim t As DataTable = Table("ComponentTypeGroups")
            Return DataStore.Project(t, t.Select("ApplicationID = " & ApplicationID, "GroupDisplayName"), "ID", "GroupDisplayName", "GroupDisplayName_IT", "GroupInternalName")
        End Function

        ''' <summary>The ID of a component type named in English or Italian, 0 when unknown.</summary>
        Public Function GetCompTypeIDFromCompType(ByVal ComponentType As String, ByVal ApplicationID As Integer) As Integer
            Dim names As String = "(ComponentType = " & DataStore.Q(ComponentType) & " OR ComponentType_IT = " & DataStore.Q(ComponentType) & ")"
            Dim rows() As DataRow = Table("ComponentTypes").Select(names & " AND ApplicationID = " & ApplicationID)
            If rows.Length = 0 Then rows = Table("ComponentTypes").Select(names)
            Return If(rows.Length = 0, 0, CInt(rows(0)("ID")))
        End Function

        Public Function GetCompTypeFromCompTypeID(ByVal ComponentTypeID As Object) As String
            If Not IsNumeric(ComponentTypeID) Then Return String.Empty
            Dim rows() As DataRow = Table("ComponentTypes").Select("ID = " & CInt(ComponentTypeID))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("ComponentType")))
        End Function

        ''' <summary>The manufacturers: [0] ID, [1] Manufacturer.</summary>
        Public Function GetManufacturers() As DataTable
            Dim t As DataTable = Table("Manufacturers")
            Return DataStore.Project(t, t.Select("", "Manufacturer"), "ID", "Manufacturer")
        End Function

#End Region

#Region "Properties"

        Friend Function PropertyRow(ByVal NameOrID As Object) As DataRow
            Dim rows() As DataRow
            If TypeOf NameOrID Is String AndAlso Not IsNumeric(NameOrID) Then
                rows = Table("Properties").Select("InternalName = " & DataStore.Q(NameOrID))
            ElseIf IsNumeric(NameOrID) Then
                rows = Table("Properties").Select("PropertyID = " & CInt(NameOrID))
            Else
                Return Nothing
            End If
            Return If(rows.Length = 0, Nothing, rows(0))
        End Function

        ''' <summary>All properties: InternalName, DisplayName, PropertyID, UnitCategoryID, Datatype.</summary>
        Public Function GetProperties() As DataTable
            Dim t As DataTable = Table("Properties")
            Return DataStore.Project(t, t.Select("", "SortKey, PropertyID"), "InternalName", "DisplayName", "PropertyID", "UnitCategoryID", "Datatype")
        End Function

        ''' <summary>
        ''' The display name of a property (by internal name or ID); with a unit type, followed by the unit the
        ''' values are shown in, e.g. "Pressure (bar)". An unknown name is given back as it is.
        ''' </summary>
        Public Function GetPropertyDisplayname(ByVal NameOrID As Object, Optional ByVal UnitType As Integer = -1) As String
            Dim r As DataRow = PropertyRow(NameOrID)
            If r Is Nothing Then Return CStr(If(NameOrID, ""))
            Dim name As String = CStr(r("DisplayName"))
            If UnitType >= 0 AndAlso Not IsDBNull(r("UnitCategoryID")) Then
                Dim unit As String = CategoryUnit(CInt(r("UnitCategoryID")), UnitType)
                Dim units() As DataRow = Table("Units").Select("InternalName = " & DataStore.Q(unit))
                If units.Length > 0 Then name &= " (" & CStr(units(0)("DisplayName")) & ")"
            End If
            Return name
        End Function

        Private Function CategoryUnit(ByVal CategoryID As Integer, ByVal UnitType As Integer) As String
            Dim rows() As DataRow = Table("UnitCategories").Select("ID = " & CategoryID)
            If rows.Length = 0 Then Return String.Empty
            Return CStr(If(UnitType = 1, rows(0)("ImperialUnit"), rows(0)("MetricUnit")))
        End Function

        ''' <summary>Numeric properties: data type 2 (integer) or 3 (decimal), or any property with a unit.</summary>
        Public Function IsNumericProperty(ByVal InternalName As String) As Boolean
            Dim r As DataRow = PropertyRow(InternalName)
            If r Is Nothing Then Return False
            Return (Not IsDBNull(r("Datatype")) AndAlso (CInt(r("Datatype")) = 2 OrElse CInt(r("Datatype")) = 3)) OrElse GetPropertyUnitCategoryID(InternalName) > 0
        End Function

        Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
            Dim r As DataRow = PropertyRow(InternalName)
            Return If(r Is Nothing OrElse IsDBNull(r("UnitCategoryID")), 0, CInt(r("UnitCategoryID")))
        End Function

        ''' <summary>The unit (internal name) a property's values are kept in for a unit type (0 metric, 1 imperial).</summary>
        Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As Integer) As String
            Return CategoryUnit(GetPropertyUnitCategoryID(InternalName), UnitType)
        End Function

        ''' <summary>The model property a design property is linked to, 0 when none.</summary>
        Public Function GetDesignPropLinkedModelPropertyID(ByVal InternalName As String) As Integer
            Dim r As DataRow = PropertyRow(InternalName)
            Return If(r Is Nothing OrElse IsDBNull(r("LinkedModelPropertyID")), 0, CInt(r("LinkedModelPropertyID")))
        End Function

        ''' <summary>The values a master table allows for a component type (and those for every type): [0] value.</summary>
        Public Function GetMasterTableByComponentType(ByVal ComponentType As String, ByVal TableName As String) As DataTable
            Dim typeID As Integer = 0
            Dim rows() As DataRow = Table("ComponentTypes").Select("ComponentType = " & DataStore.Q(ComponentType) & " OR ComponentType_IT = " & DataStore.Q(ComponentType))
            If rows.Length > 0 Then typeID = CInt(rows(0)("ID"))
            Dim view As New DataView(Table("MasterValues"), "TableName = " & DataStore.Q(TableName) & " AND (ComponentTypeID = 0 OR ComponentTypeID IS NULL OR ComponentTypeID = " & typeID & ")", "Value", DataViewRowState.CurrentRows)
            Return view.ToTable(True, "Value")
        End Function

        ''' <summary>A value kept in the data's unit given in the unit of a unit type (0 metric, 1 imperial); other values unchanged.</summary>
        Friend Function ToUnitType(ByVal InternalName As String, ByVal Value As Object, ByVal UnitType As Integer) As Object
            Dim category As Integer = GetPropertyUnitCategoryID(InternalName)
            If category = 0 OrElse Value Is Nothing OrElse IsDBNull(Value) Then Return Value
            Dim units As New HyDrawGenData()
            Return units.GetConvertedValue(CStr(Value), units.GetUnitIDByInternalName(CategoryUnit(category, units.GetCurrentDataUnitType())),
                                           units.GetUnitIDByInternalName(CategoryUnit(category, UnitType)))
        End Function

        Friend Function NewPropertySpec(ByVal r As DataRow, ByVal UnitType As Integer) As HyDrawSystem.PropertySpec
            Dim spec As New HyDrawSystem.PropertySpec(CStr(r("InternalName")), GetPropertyDisplayname(CStr(r("InternalName")), UnitType))
            spec.Datatype = If(IsDBNull(r("Datatype")), 1, CInt(r("Datatype")))
            spec.UnitCategory = If(IsDBNull(r("UnitCategoryID")), 0, CInt(r("UnitCategoryID")))
            spec.SortKey = If(IsDBNull(r("SortKey")), 0, CInt(r("SortKey")))
            spec.Visible = True
            Return spec
        End Function

        ''' <summary>
        ''' The properties of a component type (all component properties when none are assigned to it), named for
        ''' the unit type; with a model code, filled with that model's values.
        ''' </summary>
        Public Function GetPropertiesInsertSymbol(ByVal ComponentType As String, ByVal ApplicationID As Integer, ByVal UnitType As Integer, ByVal ModelCode As String) As HyDrawSystem.Properties
            Dim typeID As Integer = GetCompTypeIDFromCompType(ComponentType, ApplicationID)
            Dim ids As New List(Of Integer)
            For Each link As DataRow In Table("ComponentTypeProperties").Select("ComponentTypeID = " & typeID)
                ids.Add(CInt(link("PropertyID")))
            Next
            Dim filter As String = If(ids.Count > 0, "PropertyID IN " & DataStore.InList(ids), "IsSubSystem = False OR IsSubSystem IS NULL")
            Dim model As HyDrawSystem.Properties = If(String.IsNullOrEmpty(ModelCode), Nothing, GetModelProperties(ModelCode, UnitType))
            Dim result As New HyDrawSystem.Properties
            For Each r As DataRow In Table("Properties").Select(filter, "SortKey, PropertyID")
                Dim spec As HyDrawSystem.PropertySpec = NewPropertySpec(r, UnitType)
                If model IsNot Nothing AndAlso model.PropertyExists(spec.InternalName) Then spec.Value = model(spec.InternalName).Value
                result.AddProperty(spec)
            Next
            Return result
        End Function

        ''' <summary>A model's data (ModelCode, BaseModel, PartNumber, Manufacturer, Description, then its property values in the unit type); empty for an unknown model.</summary>
        Public Function GetModelProperties(ByVal ModelCode As String, ByVal UnitType As Integer) As HyDrawSystem.Properties
            Dim result As New HyDrawSystem.Properties
            Dim m As DataRow = ModelRow(ModelCode)
            If m Is Nothing Then Return result
            For Each c As String In {"ModelCode", "BaseModel", "PartNumber", "Manufacturer", "Description"}
                Dim r As DataRow = PropertyRow(c)
                Dim spec As HyDrawSystem.PropertySpec = If(r Is Nothing, New HyDrawSystem.PropertySpec(c, c), NewPropertySpec(r, UnitType))
                spec.Value = If(IsDBNull(m(c)), "", m(c))
                result.AddProperty(spec)
            Next
            For Each v As DataRow In Table("ModelPropertyValues").Select("ModelCodeID = " & CInt(m("ModelCodeID")))
                Dim name As String = CStr(v("InternalName"))
                If result.PropertyExists(name) Then Continue For
                Dim r As DataRow = PropertyRow(name)
                Dim spec As HyDrawSystem.PropertySpec = If(r Is Nothing, New HyDrawSystem.PropertySpec(name, name), NewPropertySpec(r, UnitType))
                spec.Value = ToUnitType(name, v("Value"), UnitType)
                result.AddProperty(spec)
            Next
            Return result
        End Function

#End Region

#Region "Model search"

        Private Shared Function ToNumber(ByVal value As Object, ByRef number As Double) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return False
            Return Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.InvariantCulture, number) OrElse Double.TryParse(CStr(value), number)
        End Function

        ''' <summary>A model's property values by internal name.</summary>
        Private Function ModelValues(ByVal ModelCodeID As Integer) As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In Table("ModelPropertyValues").Select("ModelCodeID = " & ModelCodeID)
                values(CStr(r("InternalName"))) = CStr(If(IsDBNull(r("Value")), "", r("Value")))
            Next
            Return values
        End Function

        ''' <summary>
        ''' True when a model meets every criterion. Criteria come as triples (internal name, value or lower
        ''' bound, upper bound), one condition per triple ("=", "&lt;", "&lt;=", "&gt;", "&gt;=", "&lt;&gt;"; blank means "=").
        ''' Both bounds: the value lies between them. One value: compared by the condition, numerically for
        ''' numeric properties, otherwise as text without regard to case. A blank value is no criterion.
        ''' </summary>
        Private Function MeetsCriteria(ByVal values As Dictionary(Of String, String), ByVal Criteria As String(), ByVal Conditions As String()) As Boolean
            If Criteria Is Nothing Then Return True
            For i As Integer = 0 To Criteria.Length - 3 Step 3
                Dim name As String = Criteria(i), low As String = If(Criteria(i + 1), "").Trim, high As String = If(Criteria(i + 2), "").Trim
                If String.IsNullOrEmpty(name) OrElse (low = "" AndAlso high = "") Then Continue For
                Dim condition As String = "="
                If Conditions IsNot Nothing AndAlso i \ 3 < Conditions.Length AndAlso Not String.IsNullOrEmpty(Conditions(i \ 3)) Then condition = Conditions(i \ 3).Trim
                Dim actual As String = Nothing
                If Not values.TryGetValue(name, actual) Then Return False
                Dim a, lo, hi As Double
                If IsNumericProperty(name) AndAlso ToNumber(actual, a) Then
                    If low <> "" AndAlso high <> "" AndAlso ToNumber(low, lo) AndAlso ToNumber(high, hi) Then
                        If a < lo OrElse a > hi Then Return False
                        Continue For
                    End If
                    If Not ToNumber(If(low <> "", low, high), lo) Then Return False
                    Dim ok As Boolean
                    Select Case condition
                        Case "<" : ok = a < lo
                        Case "<=" : ok = a <= lo
                        Case ">" : ok = a > lo
                        Case ">=" : ok = a >= lo
                        Case "<>" : ok = a <> lo
                        Case Else : ok = a = lo
                    End Select
                    If Not ok Then Return False
                Else
                    Dim equal As Boolean = String.Equals(actual.Trim, If(low <> "", low, high), StringComparison.OrdinalIgnoreCase)
                    If equal = (condition = "<>") Then Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>The models of the given types, manufacturers (Nothing or blanks: all) and application that meet the criteria.</summary>
        Private Function FindModels(ByVal ComponentTypeIDs As IEnumerable, ByVal Manufacturers As IEnumerable, ByVal ApplicationID As Integer, ByVal Criteria As String(), ByVal Conditions As String(), ByVal IsSubSystem As Boolean) As List(Of DataRow)
            Dim filter As String = "IsSubSystem = " & IsSubSystem.ToString
            If ComponentTypeIDs IsNot Nothing AndAlso ComponentTypeIDs.Cast(Of Object).Any(Function(x) IsNumeric(x) AndAlso CInt(x) > 0) Then
                filter &= " AND ComponentTypeID IN " & DataStore.InList(ComponentTypeIDs)
            End If
            If ApplicationID > 0 Then filter &= " AND (ApplicationID = " & ApplicationID & " OR ApplicationID = 0 OR ApplicationID IS NULL)"
            Dim names As New List(Of String)
            If Manufacturers IsNot Nothing Then
                For Each m As Object In Manufacturers
                    If m IsNot Nothing AndAlso CStr(m).Trim <> "" Then names.Add(DataStore.Q(CStr(m).Trim))
                Next
            End If
            If names.Count > 0 Then filter &= " AND Manufacturer IN (" & String.Join(",", names) & ")"
            Dim found As New List(Of DataRow)
            For Each r As DataRow In Table("Models").Select(filter, "ModelCode")
                If MeetsCriteria(ModelValues(CInt(r("ModelCodeID"))), Criteria, Conditions) Then found.Add(r)
            Next
            Return found
        End Function

        ''' <summary>A code the user typed as a LIKE pattern: "*" is a wildcard; text without one matches anywhere.</summary>
        Private Shared Function CodePattern(ByVal code As String) As String
            code = If(code, "").Trim
            Return If(code.Contains("*"), code.Replace("*", "%"), "%" & code & "%")
        End Function

        ''' <summary>
        ''' Result rows, one per model: the key column first (ModelCode, or PartNumber), then Manufacturer,
        ''' BaseModel, ModelCode, PartNumber, Description, ComponentTypeId, and one column per property (internal name).
        ''' A subsystem model table starts ModelCode, BaseModel.
        ''' </summary>
        Private Function ModelTable(ByVal models As IEnumerable(Of DataRow), ByVal KeyColumn As String, ByVal IsSubSystem As Boolean) As DataTable
            Dim t As New DataTable("Models")
            Dim fixedColumns As String() = If(IsSubSystem, {"ModelCode", "BaseModel", "Manufacturer", "PartNumber", "Description"},
                                              {KeyColumn, "Manufacturer", "BaseModel", "ModelCode", "PartNumber", "Description"})
            For Each c As String In fixedColumns
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            t.Columns.Add("ComponentTypeId", GetType(Integer))
            For Each m As DataRow In models
                Dim row As DataRow = t.NewRow()
                For Each c As String In {"ModelCode", "BaseModel", "Manufacturer", "PartNumber", "Description"}
                    row(c) = m(c)
                Next
                row("ComponentTypeId") = m("ComponentTypeID")
                For Each v In ModelValues(CInt(m("ModelCodeID")))
                    If Not t.Columns.Contains(v.Key) Then t.Columns.Add(v.Key)
                    row(v.Key) = v.Value
                Next
                t.Rows.Add(row)
            Next
            Return t
        End Function

        ''' <summary>
        ''' Searches the models. SearchBy selects what ModelCode matches: "Model Code" (model code), "Part Number"
        ''' (part number, rows keyed by it), "Base..." (model family) or "SubSystemModel" (subsystem models by
        ''' model code). When every model found belongs to a family and families group them, one row per family
        ''' is returned instead (BaseModel, Manufacturer, ComponentTypeId), SearchBy becomes "Base Model" and
        ''' IsMultipleBaseModel tells whether there is more than one family.
        ''' </summary>
        Public Function GetSearchDataBaseModel(ByVal ComponentTypeIDs As Integer(), ByVal Manufacturers As String(), ByVal ModelCode As String, ByVal Criteria As String(), ByRef SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As Integer, ByVal Conditions As String(), ByRef IsMultipleBaseModel As Boolean) As DataTable
            Dim by As String = If(SearchBy, "").Trim
            Dim isSub As Boolean = by.Equals("SubSystemModel", StringComparison.OrdinalIgnoreCase)
            Dim column As String = If(by.Contains("Part"), "PartNumber", If(by.StartsWith("Base", StringComparison.OrdinalIgnoreCase), "BaseModel", "ModelCode"))
            Dim models As List(Of DataRow) = FindModels(ComponentTypeIDs, Manufacturers, ApplicationID, Criteria, Conditions, isSub)
            If Not String.IsNullOrEmpty(If(ModelCode, "").Trim) Then
                Dim pattern As String = CodePattern(ModelCode)
                models = models.Where(Function(m) DataStore.SqlLike(m(column), pattern)).ToList()
            End If
            If Not isSub AndAlso column <> "PartNumber" AndAlso models.Count > 0 AndAlso models.All(Function(m) Not IsDBNull(m("BaseModel")) AndAlso CStr(m("BaseModel")).Trim <> "") Then
                Dim families = models.GroupBy(Function(m) CStr(m("BaseModel")).Trim.ToUpperInvariant & "|" & CStr(m("Manufacturer")) & "|" & CStr(m("ComponentTypeID"))).ToList()
                If families.Count < models.Count OrElse column = "BaseModel" Then
                    Dim t As New DataTable("Families")
                    t.Columns.Add("BaseModel")
                    t.Columns.Add("Manufacturer")
                    t.Columns.Add("ComponentTypeId", GetType(Integer))
                    For Each f In families
                        t.Rows.Add(f.First()("BaseModel"), f.First()("Manufacturer"), f.First()("ComponentTypeID"))
                    Next
                    SearchBy = "Base Model"
                    IsMultipleBaseModel = families.Count > 1
                    Return t
                End If
            End If
            Return ModelTable(models, If(column = "PartNumber", "PartNumber", "ModelCode"), isSub)
        End Function

        ''' <summary>The models of one family (BaseModel, without regard to case) that meet the criteria, one row each.</summary>
        Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeIDs As Integer(), ByVal Manufacturers As String(), ByVal BaseModel As String, ByVal Criteria As String(), ByVal ApplicationID As Integer, ByVal UnitType As Integer, ByVal Conditions As String()) As DataTable
            Dim models = FindModels(ComponentTypeIDs, Manufacturers, ApplicationID, Criteria, Conditions, False).Where(Function(m) String.Equals(CStr(If(IsDBNull(m("BaseModel")), "", m("BaseModel"))).Trim, If(BaseModel, "").Trim, StringComparison.OrdinalIgnoreCase))
            Return ModelTable(models, "ModelCode", False)
        End Function

        Private Function ModelRow(ByVal ModelCode As Object) As DataRow
            Dim rows() As DataRow = Table("Models").Select("ModelCode = " & DataStore.Q(CStr(If(ModelCode, ""))))
            Return If(rows.Length = 0, Nothing, rows(0))
        End Function

        Public Function getModelCodeIDbyModelCode(ByVal ModelCode As String) As Integer
            Dim r As DataRow = ModelRow(ModelCode)
            Return If(r Is Nothing, 0, CInt(r("ModelCodeID")))
        End Function

        ''' <summary>The documents linked to a model: ID, FileName, Description, DocPath, RootPath, IsOnline.</summary>
        Public Function GetLinkDocs(ByVal ModelCodeID As Integer) As DataTable
            Dim t As DataTable = Table("LinkedDocs")
            Return DataStore.Project(t, t.Select("ModelCodeID = " & ModelCodeID), "ID", "FileName", "Description", "DocPath", "RootPath", "IsOnline")
        End Function

        ''' <summary>A model's data sheet: a file path or a web address ("" when none).</summary>
        Public Function GetDataSheet(ByVal ModelCode As String) As String
            Dim r As DataRow = ModelRow(ModelCode)
            Return If(r Is Nothing OrElse IsDBNull(r("DataSheet")), String.Empty, CStr(r("DataSheet")))
        End Function

#End Region

#Region "Links between models and symbols"

        ''' <summary>Symbols linked to models: [0] DrawingName, [1] LibraryID.</summary>
        Private Function SymbolsOf(ByVal models As IEnumerable(Of DataRow)) As DataTable
            Dim t As New DataTable("ModelSymbols")
            t.Columns.Add("DrawingName")
            t.Columns.Add("LibraryID", GetType(Integer))
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each m As DataRow In models
                For Each s As DataRow In Table("ModelSymbols").Select("ModelCodeID = " & CInt(m("ModelCodeID")))
                    If seen.Add(CStr(s("DrawingName")) & "|" & CStr(s("LibraryID"))) Then t.Rows.Add(s("DrawingName"), s("LibraryID"))
                Next
            Next
            Return t
        End Function

        Private Function ModelsWhere(ByVal column As String, ByVal value As Object) As DataRow()
            Return Table("Models").Select(column & " = " & DataStore.Q(CStr(If(value, ""))))
        End Function

        Public Function GetSymbolNamesFromModelCode(ByVal ModelCode As Object) As DataTable
            Return SymbolsOf(ModelsWhere("ModelCode", ModelCode))
        End Function

        Public Function GetSymbolNamesFromBaseModel(ByVal BaseModel As Object) As DataTable
            Return SymbolsOf(ModelsWhere("BaseModel", BaseModel))
        End Function

        Public Function GetSymbolNamesFromPartNumber(ByVal PartNumber As Object) As DataTable
            Return SymbolsOf(ModelsWhere("PartNumber", PartNumber))
        End Function

        Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal Manufacturer As String, ByVal ComponentTypeIDs As Integer(), ByVal BaseModel As String) As DataTable
            Dim models = ModelsWhere("BaseModel", BaseModel).Where(Function(m) String.Equals(CStr(m("Manufacturer")), Manufacturer, StringComparison.OrdinalIgnoreCase) AndAlso
                (ComponentTypeIDs Is Nothing OrElse ComponentTypeIDs.Length = 0 OrElse ComponentTypeIDs.Contains(CInt(m("ComponentTypeID")))))
            Return SymbolsOf(models)
        End Function

        ''' <summary>
        ''' The models linked to a symbol of a library: ModelCode, BaseModel, Description, Manufacturer,
        ''' ComponentTypeId, ModelCodeId. HasMultipleModelFamily tells whether they come from more than one family.
        ''' </summary>
        Public Function GetModelDataLinkedToSymbolMultModelFamily(ByVal DrawingName As String, ByVal LibraryID As Integer, ByRef HasMultipleModelFamily As Boolean) As DataTable
            Dim t As New DataTable("LinkedModels")
            For Each c As String In {"ModelCode", "BaseModel", "Description", "Manufacturer"}
                t.Columns.Add(c)
            Next
            t.Columns.Add("ComponentTypeId", GetType(Integer))
            t.Columns.Add("ModelCodeId", GetType(Integer))
            Dim families As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each s As DataRow In Table("ModelSymbols").Select("DrawingName = " & DataStore.Q(DrawingName) & " AND LibraryID = " & LibraryID)
                For Each m As DataRow In Table("Models").Select("ModelCodeID = " & CInt(s("ModelCodeID")))
                    t.Rows.Add(m("ModelCode"), m("BaseModel"), m("Description"), m("Manufacturer"), m("ComponentTypeID"), m("ModelCodeID"))
                    families.Add(CStr(If(IsDBNull(m("BaseModel")), "", m("BaseModel"))))
                Next
            Next
            HasMultipleModelFamily = families.Count > 1
            Return t
        End Function

        Public Sub DeleteModelCodeSymbolLink(ByVal DrawingName As String, ByVal LibraryID As Integer)
            For Each s As DataRow In Table("ModelSymbols").Select("DrawingName = " & DataStore.Q(DrawingName) & " AND LibraryID = " & LibraryID)
                s.Delete()
            Next
            DataStore.Save(mData, mPath)
        End Sub

#End Region

#Region "Data version"

        Private Function Setting(ByVal Name As String) As String
            Dim rows() As DataRow = Table("Settings").Select("Name = " & DataStore.Q(Name))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("Value")))
        End Function

        Private Sub SetSetting(ByVal Name As String, ByVal Value As String)
            Dim rows() As DataRow = Table("Settings").Select("Name = " & DataStore.Q(Name))
            If rows.Length = 0 Then Table("Settings").Rows.Add(Name, Value) Else rows(0)("Value") = Value
        End Sub

        ''' <summary>True when the data has the layout of version 7.00 or later ("DataVersion" setting).</summary>
        Public Function isDataAlreadyMigratedFor700() As Boolean
            Dim version As Double
            Return ToNumber(Setting("DataVersion"), version) AndAlso version >= 700
        End Function

        ''' <summary>Sets the size of a text column of a table that has one; other tables and columns are left.</summary>
        Public Sub UpdateTableSize(ByVal TableName As String, ByVal ColumnName As String, ByVal DataType As String, ByVal Size As Integer)
            Dim t As DataTable = Table(TableName)
            If t Is Nothing OrElse Not t.Columns.Contains(ColumnName) OrElse t.Columns(ColumnName).DataType IsNot GetType(String) Then Exit Sub
            t.Columns(ColumnName).MaxLength = Size
        End Sub

        ''' <summary>Brings the data file in a data folder to the 2018 layout; False when the folder holds no data file.</summary>
        Public Function UpdatetoCAD2018(ByVal DataPath As String) As Boolean
            Dim path As String = DataPath & "\" & DataStore.GeneralDataFile
            If Not IO.File.Exists(HyDrawCAD900_Utility.CUtility.NativePath(path)) Then Return False
            Dim ds As DataSet = DataStore.Open(path, False)
            Dim rows() As DataRow = ds.Tables("Settings").Select("Name = 'CADVersion'")
            If rows.Length = 0 OrElse Val(rows(0)("Value")) < 2018 Then
                If rows.Length = 0 Then ds.Tables("Settings").Rows.Add("CADVersion", "2018") Else rows(0)("Value") = "2018"
                DataStore.Save(ds, path)
            End If
            Return True
        End Function

#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
