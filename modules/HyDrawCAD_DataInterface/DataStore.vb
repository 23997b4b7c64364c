Imports System.IO
Imports HyDrawCAD900_Utility

Namespace HyDrawCAD_DataInterface

    ' The library's data files: DataSets kept as XML with their schema. The general data (libraries,
    ' applications, component types, properties, models, units, ports) is <DataPath>\HyDrawData.xml; each
    ' library's menu database (folders and symbols) is the file the code names, <library>\MenuData\<database>.
    Friend NotInheritable Class DataStore

        ''' <summary>
        ''' File name of the general data, joined to the configured data folder by GeneralDataPath.
        ''' Menu databases are not built from this name; their full paths go straight to Open and
        ''' Save.
        ''' </summary>
        Friend Const GeneralDataFile As String = "HyDrawData.xml"

        Friend Shared Function GeneralDataPath() As String
            ' A new CUtility is created on each call to read DataPath, and a single backslash is
            ' always inserted between it and the file name.
            Return New CUtility().DataPath & "\" & GeneralDataFile
        End Function

        ''' <summary>Adds a table; each column is "Name" (text) or "Name:i|b|d|t" (Integer, Boolean, Double, Date).</summary>
        Friend Shared Function AddTable(ds As DataSet, name As String, ParamArray cols() As String) As DataTable
            ' Adding a name that already exists in the set throws, so each schema function starts
            ' from a fresh DataSet.
            Dim t As DataTable = ds.Tables.Add(name)
            For Each c As String In cols
                ' Only the text after the first colon picks the type. "ID:i" gives an Integer
                ' column ID, while "Name" or an unknown letter such as "Name:x" stays String.
                Dim p() As String = c.Split(":"c)
                Dim ty As Type = GetType(String)
                If p.Length > 1 Then
                    Select Case p(1)
                        Case "i" : ty = GetType(Integer)
                        Case "b" : ty = GetType(Boolean)
                        Case "d" : ty = GetType(Double)
                        Case "t" : ty = GetType(DateTime)
                    End Select
                End If
                t.Columns.Add(p(0), ty)
            Next
            Return t
        End Function

        ''' <summary>
        ''' Gives the fixed shape that Open fills from XML. These table and column names decide
        ''' which elements are kept, and the types decide how their text is parsed.
        ''' </summary>
        Friend Shared Function GeneralSchema() As DataSet
            Dim ds As New DataSet("HyDrawData")
            AddTable(ds, "Libraries", "ID:i", "LibraryName", "DataBaseName", "SymbolLibraryPath", "IsUserData:b", "IsDefaultData:b", "IsSubSystem:b", "ParentLibraryID:i", "IsEvalVersion:b")
            AddTable(ds, "Applications", "ApplicationName", "ID:i")
            AddTable(ds, "ComponentTypeGroups", "ID:i", "GroupDisplayName", "GroupDisplayName_IT", "GroupInternalName", "ApplicationID:i")
            AddTable(ds, "ComponentTypes", "ID:i", "ComponentType", "ComponentType_IT", "ComponentTypeGroupID:i", "ApplicationID:i", "HasSymbol:i", "IsSubSystems:i")
            AddTable(ds, "Manufacturers", "ID:i", "Manufacturer")
            AddTable(ds, "Properties", "PropertyID:i", "InternalName", "DisplayName", "UnitCategoryID:i", "Datatype:i", "SortKey:i", "TableName", "IsRequired:b", "LinkedModelPropertyID:i", "IsSubSystem:b")
            AddTable(ds, "ComponentTypeProperties", "ComponentTypeID:i", "PropertyID:i")
            AddTable(ds, "Models", "ModelCodeID:i", "ModelCode", "BaseModel", "PartNumber", "Manufacturer", "ComponentTypeID:i", "ApplicationID:i", "Description", "DataSheet", "IsSubSystem:b")
            AddTable(ds, "ModelPropertyValues", "ModelCodeID:i", "InternalName", "Value")
            AddTable(ds, "ModelSymbols", "ModelCodeID:i", "DrawingName", "LibraryID:i")
            AddTable(ds, "LinkedDocs", "ID:i", "FileName", "Description", "DocPath", "RootPath", "IsOnline:b", "ModelCodeID:i")
            AddTable(ds, "MasterValues", "TableName", "ComponentTypeID:i", "Value")
            AddTable(ds, "UnitCategories", "ID:i", "InternalName", "DisplayName", "MetricUnit", "ImperialUnit")
            AddTable(ds, "Units", "ID:i", "InternalName", "DisplayName", "UnitCategoryID:i", "Factor:d", "Offset:d")
            AddTable(ds, "PortSizes", "PortSizeID:i", "PortType", "Description", "RatedPressure:d", "PortSize", "PressureLineMaxFlow:d", "ReturnLineMaxFlow:d", "CavityName", "Mounting", "NominalID", "WithOring:b", "WithThroughBoltHoles:b")
            AddTable(ds, "Settings", "Name", "Value")
            Return ds
        End Function

        ''' <summary>
        ''' Gives the shape of a menu database file, used by Open when isMenu is True.
        ''' </summary>
        Friend Shared Function MenuSchema() As DataSet
            Dim ds As New DataSet("MenuData")
            AddTable(ds, "MenuData", "NodeID:i", "ParentID:i", "NodeName", "SortOrder:i")
            AddTable(ds, "Symbols", "DrawingName", "FolderID:i", "Path", "ComponentTypeID:i", "ApplicationID:i", "DisplayOrder:i", "DateModified:t", "IsUserSymbol:b")
            Return ds
        End Function

        ''' <summary>
        ''' Maps each normalized path, ignoring case, to the file's last write time and the DataSet
        ''' loaded from it, so every reader of an unchanged file gets the same instance.
        ''' </summary>
        Private Shared ReadOnly Cache As New Dictionary(Of String, KeyValuePair(Of DateTime, DataSet))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The DataSet of a data file (shared by all readers until the file changes); empty tables when the file is missing.</summary>
        Friend Shared Function Open(path As String, isMenu As Boolean) As DataSet
            ' A Nothing path becomes empty text before NativePath, and the normalized form is what
            ' the cache is keyed on.
            Dim p As String = CUtility.NativePath(If(path, ""))
            ' The whole check-and-load runs under the lock, so two threads opening the same stale
            ' file cannot both read it and replace each other's entry.
            SyncLock Cache
                ' A missing file gets DateTime.MinValue as its stamp. Its empty DataSet is then
                ' reused until the file appears and gets a real write time.
                Dim stamp As DateTime = If(File.Exists(p), File.GetLastWriteTimeUtc(p), DateTime.MinValue)
                Dim hit As KeyValuePair(Of DateTime, DataSet) = Nothing
                If Cache.TryGetValue(p, hit) AndAlso hit.Key = stamp Then Return hit.Value
                Dim ds As DataSet = If(isMenu, MenuSchema(), GeneralSchema())
                ' IgnoreSchema keeps the column types from the schema functions and drops data for
                ' tables or columns they do not define, including the schema that Save writes.
                If stamp <> DateTime.MinValue Then ds.ReadXml(p, XmlReadMode.IgnoreSchema)
                ' Marks the loaded rows Unchanged, so later edits by callers are the only pending
                ' changes.
                ds.AcceptChanges()
                Cache(p) = New KeyValuePair(Of DateTime, DataSet)(stamp, ds)
                Return ds
            End SyncLock
        End Function

        Friend Shared Sub Save(ds As DataSet, path As String)
            Dim p As String = CUtility.NativePath(path)
            SyncLock Cache
                ' Creates the target folder if needed, so saving to a new library's MenuData
                ' folder works.
                Directory.CreateDirectory(IO.Path.GetDirectoryName(p))
                ds.AcceptChanges()
                ds.WriteXml(p, XmlWriteMode.WriteSchema)
                ' Stores the new write time with the saved DataSet, so the next Open returns this
                ' same instance instead of rereading the file.
                Cache(p) = New KeyValuePair(Of DateTime, DataSet)(File.GetLastWriteTimeUtc(p), ds)
            End SyncLock
        End Sub

        ''' <summary>A text literal for a DataTable.Select filter.</summary>
        Friend Shared Function Q(value As Object) As String
            ' Quotes are doubled inside the literal: O'Ring becomes 'O''Ring'. Nothing becomes ''.
            Return "'" & CStr(If(value, "")).Replace("'", "''") & "'"
        End Function

        ''' <summary>SQL LIKE ("%" any text, "_" one character), case-insensitive.</summary>
        Friend Shared Function SqlLike(value As Object, pattern As String) As Boolean
            ' Regex.Escape leaves % and _ untouched, so only they become wildcards. For example,
            ' "A%_" becomes ^A.*.$ and matches "Axy" but not "A".
            Dim rx As String = "^" & Text.RegularExpressions.Regex.Escape(If(pattern, "")).Replace("%", ".*").Replace("_", ".") & "$"
            ' DBNull and Nothing compare as empty text, so they match "%" or "" only. Singleline
            ' lets % span line breaks.
            Return Text.RegularExpressions.Regex.IsMatch(If(IsDBNull(value) OrElse value Is Nothing, "", CStr(value)), rx, Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
        End Function

        ''' <summary>"(1,2,3)" for an IN filter over the given integers.</summary>
        Friend Shared Function InList(values As IEnumerable) As String
            Dim items As New List(Of String)
            If values IsNot Nothing Then
                For Each v As Object In values
                    ' Non-numeric items are skipped, and CInt rounds numeric text, so "2.6"
                    ' becomes 3.
                    If v IsNot Nothing AndAlso IsNumeric(v) Then items.Add(CInt(v).ToString)
                Next
            End If
            ' With no usable values the list holds Integer.MinValue alone, which keeps the IN
            ' filter valid and matches only a row with that value.
            If items.Count = 0 Then items.Add("-2147483648")
            Return "(" & String.Join(",", items) & ")"
        End Function

        Friend Shared Function NextID(t As DataTable, column As String) As Integer
            ' Over no rows Max gives DBNull, so the first ID is 1; otherwise it is the largest
            ' value plus one, so 7 gives 8.
            Dim max As Object = t.Compute("Max(" & column & ")", "")
            Return If(IsDBNull(max), 1, CInt(max) + 1)
        End Function

        ''' <summary>A table of the given rows with only the named columns, in that order.</summary>
        Friend Shared Function Project(source As DataTable, rows As IEnumerable(Of DataRow), ParamArray columns() As String) As DataTable
            Dim t As New DataTable(source.TableName)
            For Each c As String In columns
                ' Column lookup ignores case when there is no exact match, and the new column
                ' carries the name as passed, not the source's spelling.
                t.Columns.Add(c, source.Columns(c).DataType)
            Next
            For Each r As DataRow In rows
                Dim values(columns.Length - 1) As Object
                For i As Integer = 0 To columns.Length - 1
                    ' Values are copied by column name in the order given, and each new table is
                    ' detached from the source DataSet.
                    values(i) = r(columns(i))
                Next
                t.Rows.Add(values)
            Next
            Return t
        End Function

    End Class

End Namespace
