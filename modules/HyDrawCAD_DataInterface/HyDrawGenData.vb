Namespace HyDrawCAD_DataInterface

    ''' <summary>General library data: the library list, applications and units.</summary>
    Public Class HyDrawGenData
        Implements IDisposable

        ''' <summary>
        ''' This DataSet is the shared cached instance from DataStore.Open, fixed when the object is
        ''' constructed. A later change to the file is seen only by objects made afterwards.
        ''' </summary>
        Private ReadOnly mData As DataSet

        Public Sub New()
            mData = DataStore.Open(DataStore.GeneralDataPath(), False)
        End Sub

        ''' <summary>
        ''' Returns Nothing for a name the general schema lacks, and the callers then fail on
        ''' Select.
        ''' </summary>
        Private Function Table(name As String) As DataTable
            Return mData.Tables(name)
        End Function

        Public Function GetLibraryDetailsList() As DataTable
            Dim t As DataTable = Table("Libraries")
            ' The rows are sorted by ID. Passing "DatabaseName" finds the DataBaseName column
            ' without regard to case, but the returned column keeps that spelling, and unlike
            ' LibraryRows, IsEvalVersion is left out.
            Return DataStore.Project(t, t.Select("", "ID"), "ID", "LibraryName", "DatabaseName", "SymbolLibraryPath", "IsUserData", "IsDefaultData", "IsSubSystem", "ParentLibraryID")
        End Function

        Private Function LibraryRows(filter As String) As DataTable
            Dim t As DataTable = Table("Libraries")
            Return DataStore.Project(t, t.Select(filter), "ID", "LibraryName", "DataBaseName", "SymbolLibraryPath", "IsUserData", "IsDefaultData", "IsSubSystem", "ParentLibraryID", "IsEvalVersion")
        End Function

        Public Function GetLibraryDetail(ByVal LibraryID As Integer) As DataTable
            ' An Integer needs no quoting in the filter, so "ID = 5" is built directly.
            Return LibraryRows("ID = " & LibraryID)
        End Function

        Public Function GetLibraryDetails(ByVal LibraryName As String) As DataTable
            Return LibraryRows("LibraryName = " & DataStore.Q(LibraryName))
        End Function

        ''' <summary>The ID of the named library, 0 when there is none.</summary>
        Public Function GetLibraryID(ByVal LibraryName As String) As Integer
            Dim rows() As DataRow = Table("Libraries").Select("LibraryName = " & DataStore.Q(LibraryName))
            ' When names repeat, the first row Select returns wins. An unknown name gives 0, which
            ' callers must treat as "no library".
            Return If(rows.Length = 0, 0, CInt(rows(0)("ID")))
        End Function

        Public Function GetLibraryName(ByVal LibraryID As Object) As String
            ' Text such as "abc" or Nothing returns empty text. Numeric text is rounded by CInt,
            ' so "2.6" looks up ID 3.
            If Not IsNumeric(LibraryID) Then Return String.Empty
            Dim rows() As DataRow = Table("Libraries").Select("ID = " & CInt(LibraryID))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("LibraryName")))
        End Function

        ''' <summary>The parent library's ID of a child library, 0 for a library of its own.</summary>
        Public Function GetParentLibraryID(ByVal LibraryName As String) As Integer
            Dim rows() As DataRow = Table("Libraries").Select("LibraryName = " & DataStore.Q(LibraryName))
            ' Both an unknown library and a DBNull parent yield 0, so the two cases cannot be told
            ' apart.
            If rows.Length = 0 OrElse IsDBNull(rows(0)("ParentLibraryID")) Then Return 0
            Return CInt(rows(0)("ParentLibraryID"))
        End Function

        Public Function GetApplications() As DataTable
            Dim t As DataTable = Table("Applications")
            ' Columns come back as name then ID, sorted by ID.
            Return DataStore.Project(t, t.Select("", "ID"), "ApplicationName", "ID")
        End Function

        Public Function GetApplicationID(ByVal ApplicationName As String) As Integer
            Dim rows() As DataRow = Table("Applications").Select("ApplicationName = " & DataStore.Q(ApplicationName))
            Return If(rows.Length = 0, 0, CInt(rows(0)("ID")))
        End Function

        Public Function GetApplicationName(ByVal ApplicationID As Object) As String
            If Not IsNumeric(ApplicationID) Then Return String.Empty
            Dim rows() As DataRow = Table("Applications").Select("ID = " & CInt(ApplicationID))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("ApplicationName")))
        End Function

        ''' <summary>The unit type the data's values are kept in (0 metric, 1 imperial).</summary>
        Public Function GetCurrentDataUnitType() As Integer
            Dim rows() As DataRow = Table("Settings").Select("Name = 'DataUnitType'")
            ' The Value is trimmed and compared without case by its start only, so "Imperial (US)"
            ' gives 1. A missing setting, or any other text such as "Metric", gives 0.
            Return If(rows.Length > 0 AndAlso CStr(rows(0)("Value")).Trim.ToUpperInvariant.StartsWith("IMPERIAL"), 1, 0)
        End Function

        Private Function UnitRow(ByVal UnitID As Integer) As DataRow
            Dim rows() As DataRow = Table("Units").Select("ID = " & UnitID)
            ' Returns Nothing for an unknown ID, which GetConvertedValue checks before reading
            ' Factor.
            Return If(rows.Length = 0, Nothing, rows(0))
        End Function

        Public Function GetUnitIDByInternalName(ByVal InternalName As String) As Integer
            Dim rows() As DataRow = Table("Units").Select("InternalName = " & DataStore.Q(InternalName))
            Return If(rows.Length = 0, 0, CInt(rows(0)("ID")))
        End Function

        ''' <summary>The unit named by its internal or its display name.</summary>
        Public Function GetUnitID(ByVal UnitName As String) As Integer
            ' A single query matches either name, so when one unit's display name equals another's
            ' internal name, the first row returned decides.
            Dim rows() As DataRow = Table("Units").Select("InternalName = " & DataStore.Q(UnitName) & " OR DisplayName = " & DataStore.Q(UnitName))
            Return If(rows.Length = 0, 0, CInt(rows(0)("ID")))
        End Function

        Public Function GetUnitDisplayName(ByVal InternalName As String) As String
            Dim rows() As DataRow = Table("Units").Select("InternalName = " & DataStore.Q(InternalName))
            Return If(rows.Length = 0, String.Empty, CStr(rows(0)("DisplayName")))
        End Function

        Public Function IsUnitCategoryExist(ByVal CategoryID As Integer) As Boolean
            Return Table("UnitCategories").Select("ID = " & CategoryID).Length > 0
        End Function

        ''' <summary>
        ''' A value converted from one unit to another of the same category (value in base = value * Factor + Offset).
        ''' Text that is not a number, or units that are unknown or of different categories, give the value back unchanged.
        ''' </summary>
        Public Function GetConvertedValue(ByVal Value As String, ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As String
            Dim number As Double
            If Value Is Nothing OrElse Not Double.TryParse(Value, number) Then Return Value
            Dim source As DataRow = UnitRow(FromUnitID), target As DataRow = UnitRow(ToUnitID)
            If source Is Nothing OrElse target Is Nothing OrElse FromUnitID = ToUnitID Then Return Value
            If CInt(source("UnitCategoryID")) <> CInt(target("UnitCategoryID")) Then Return Value
            ' Converts in two steps through the category's base. For example, from Factor 2,
            ' Offset 0 to Factor 0.5, Offset 1, the value "3" has base 6, and (6 - 1) / 0.5 gives
            ' "10".
            Dim baseValue As Double = number * CDbl(source("Factor")) + CDbl(source("Offset"))
            ' The result is rounded to 4 decimals and formatted with the current culture, the same
            ' culture TryParse read the input with. When the input comes back unchanged, it is not
            ' rounded.
            Return Math.Round((baseValue - CDbl(target("Offset"))) / CDbl(target("Factor")), 4).ToString
        End Function

        ''' <summary>
        ''' Nothing is released here, since the DataSet stays owned by DataStore's cache.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
