''' <summary>
''' Loads every library row from the data layer once, when the object is constructed. Each column
''' goes into its own parallel array, so callers read one library by a shared index. The constructor
''' resets the arrays to a single unused slot 0. GetLibraryData then appends one entry per row
''' through RedimArrays, which grows all the arrays together. Valid indices run from 1 to getCount,
''' and the getters index straight into the arrays without bounds checks.
''' </summary>
Friend Class CLibraryList

    Private mvarLibraryId() As String
    Private mvarLibraryName() As String
    Private mvarDatabaseName() As String
    Private mvarDatabasePath() As String
    Private mvarSymbolLibraryPath() As String
    Private mvarIsUserData() As String
    Private mvarIsDefaultData() As String
    Private mvarParentLibraryID() As String
    ''' <summary>
    ''' Number of filled entries, which is also the highest used index; as an Int16 it cannot pass
    ''' 32767.
    ''' </summary>
    Private mvarCount As Int16
    Private mvarIsSubSystem() As String

    ''' <summary>
    ''' An exception from GetLibraryDetailsList is not caught here, so it escapes the constructor
    ''' after the data object has been disposed.
    ''' </summary>
    Private Sub GetLibraryData()
        Dim strLibraryID As String
        Dim strLibraryName As String
        Dim strDBName As String
        Dim strDataSourceName As String
        Dim strSymbolLibrary As String
        Dim bIsUserData As Boolean
        Dim bIsDefaultData As Boolean
        Dim bIsSubSystem As Boolean
        Dim strPLibraryID As String = String.Empty
        ' Stays empty in this method, so the built paths begin with a backslash: a LibraryName
        ' "Lib" with DatabaseName "X.mdb" gives "\Lib\MenuData\X.mdb".
        Dim strCommonFilesPath As String = String.Empty
        Dim oJalnoVikGenData As ZalviNex_DataInterface.JalnoVikGenData
        Dim dtLibraryList As DataTable
        Dim i As Integer

        oJalnoVikGenData = New ZalviNex_DataInterface.JalnoVikGenData
        Try
            dtLibraryList = oJalnoVikGenData.GetLibraryDetailsList()
        Finally
            If Not oJalnoVikGenData Is Nothing Then
                oJalnoVikGenData.Dispose()
                oJalnoVikGenData = Nothing
            End If
        End Try

        strPLibraryID = String.Empty
        For i = 0 To dtLibraryList.Rows.Count - 1
            strLibraryID = dtLibraryList.Rows(i).Item("ID")
            strLibraryName = dtLibraryList.Rows(i).Item("LibraryName")
            strDBName = dtLibraryList.Rows(i).Item("DatabaseName")
            strSymbolLibrary = strCommonFilesPath & "\" & dtLibraryList.Rows(i).Item("SymbolLibraryPath") & "\Symbols"
            bIsUserData = dtLibraryList.Rows(i).Item("IsUserData")
            bIsDefaultData = dtLibraryList.Rows(i).Item("IsDefaultData")
            ' When the table has no IsSubSystem column, bIsSubSystem is never assigned and every
            ' entry stores False.
            If dtLibraryList.Columns.Contains("IsSubSystem") Then
                bIsSubSystem = dtLibraryList.Rows(i).Item("IsSubSystem")
            End If

            Try
                ' A DBNull parent gives an empty string through ToString. If the read throws, the
                ' error is dropped and strPLibraryID keeps the previous row's value, or empty for
                ' the first row.
                strPLibraryID = dtLibraryList.Rows(i).Item("ParentLibraryID").ToString.Trim()

            Catch ex As Exception
            End Try

            strDataSourceName = strCommonFilesPath & "\" & strLibraryName & "\MenuData\" & strDBName

            ' Growing first makes mvarCount point at the new slot, so the first row lands at index
            ' 1 and index 0 stays empty.
            RedimArrays()
            mvarLibraryId(mvarCount) = strLibraryID
            mvarLibraryName(mvarCount) = strLibraryName
            mvarDatabaseName(mvarCount) = strDBName
            mvarDatabasePath(mvarCount) = strDataSourceName
            mvarSymbolLibraryPath(mvarCount) = strSymbolLibrary
            ' The Boolean flags are stored in String arrays as their text form and are converted
            ' back to Boolean by the getters.
            mvarIsUserData(mvarCount) = bIsUserData
            mvarIsDefaultData(mvarCount) = bIsDefaultData
            mvarParentLibraryID(mvarCount) = strPLibraryID
            mvarIsSubSystem(mvarCount) = bIsSubSystem
        Next
        dtLibraryList = Nothing
    End Sub

    ''' <summary>
    ''' Every array is resized to the same new bound so that indices stay aligned across columns;
    ''' loading n rows does n ReDim Preserve calls per array.
    ''' </summary>
    Private Sub RedimArrays()
        mvarCount = mvarCount + 1
        ReDim Preserve mvarLibraryId(mvarCount)
        ReDim Preserve mvarLibraryName(mvarCount)
        ReDim Preserve mvarDatabaseName(mvarCount)
        ReDim Preserve mvarDatabasePath(mvarCount)
        ReDim Preserve mvarSymbolLibraryPath(mvarCount)
        ReDim Preserve mvarIsUserData(mvarCount)
        ReDim Preserve mvarIsDefaultData(mvarCount)
        ReDim Preserve mvarParentLibraryID(mvarCount)
        ReDim Preserve mvarIsSubSystem(mvarCount)
    End Sub

    ''' <summary>
    ''' Must run before GetLibraryData, because RedimArrays extends these arrays with Preserve and
    ''' counts on from mvarCount starting at zero.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarLibraryId(mvarCount)
        ReDim mvarLibraryName(mvarCount)
        ReDim mvarDatabaseName(mvarCount)
        ReDim mvarDatabasePath(mvarCount)
        ReDim mvarSymbolLibraryPath(mvarCount)
        ReDim mvarIsUserData(mvarCount)
        ReDim mvarIsDefaultData(mvarCount)
        ReDim Preserve mvarParentLibraryID(mvarCount)
        ReDim mvarIsSubSystem(mvarCount)
        GetLibraryData()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function getCount() As Int16
        getCount = mvarCount
    End Function

    Public Function GetLibraryID(ByVal Index As Int16) As String
        GetLibraryID = mvarLibraryId(Index)
    End Function

    Public Function GetLibraryName(ByVal Index As Int16) As String
        GetLibraryName = mvarLibraryName(Index)
    End Function

    Public Function GetDataBaseName(ByVal Index As Int16) As String
        GetDataBaseName = mvarDatabaseName(Index)
    End Function

    Public Function GetDataBasePath(ByVal Index As Int16) As String
        GetDataBasePath = mvarDatabasePath(Index)
    End Function

    Public Function GetSymbolLibraryPath(ByVal Index As Int16) As String
        GetSymbolLibraryPath = mvarSymbolLibraryPath(Index)
    End Function

    Public Function GetIsUserData(ByVal Index As Int16) As Boolean
        GetIsUserData = mvarIsUserData(Index)
    End Function

    Public Function GetIsDefaultData(ByVal Index As Int16) As Boolean
        GetIsDefaultData = mvarIsDefaultData(Index)
    End Function

    Public Function isChildLibrary(ByVal Index As Int16) As Boolean
        ' VB string comparison treats Nothing as equal to an empty string, so the unused slot 0
        ' reports False.
        If mvarParentLibraryID(Index) <> String.Empty Then
            isChildLibrary = True
        Else
            isChildLibrary = False
        End If
    End Function


    Public Function IsSubSystem(ByVal Index As Int16) As Boolean
        Return mvarIsSubSystem(Index)
    End Function

End Class
