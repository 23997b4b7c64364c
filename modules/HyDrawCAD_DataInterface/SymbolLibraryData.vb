Imports System.IO

Namespace HyDrawCAD_DataInterface

    ''' <summary>One library's menu database: the folder tree (MenuData) and the symbols in each folder (Symbols).</summary>
    Public Class SymbolLibraryData
        Implements IDisposable

        ''' <summary>
        ''' Fixed per instance: each instance loads one library's menu database in the constructor,
        ''' and every change is written back to the same path by Save.
        ''' </summary>
        Private ReadOnly mPath As String
        Private ReadOnly mData As DataSet

        Public Sub New(ByVal DatabasePath As String)
            mPath = DatabasePath
            mData = DataStore.Open(DatabasePath, True)
        End Sub

        Private ReadOnly Property Folders As DataTable
            Get
                Return mData.Tables("MenuData")
            End Get
        End Property

        Private ReadOnly Property Symbols As DataTable
            Get
                Return mData.Tables("Symbols")
            End Get
        End Property

        Private Sub Save()
            DataStore.Save(mData, mPath)
        End Sub

        ''' <summary>
        ''' Shared projections, so every folder query returns the same four columns and every symbol
        ''' query the same seven, whatever rows were selected.
        ''' </summary>
        Private Function FolderTable(rows As IEnumerable(Of DataRow)) As DataTable
            Return DataStore.Project(Folders, rows, "NodeID", "ParentID", "NodeName", "SortOrder")
        End Function

        ''' <summary>
        ''' IsUserSymbol is written by AddNewSymbolData but is not among the projected columns.
        ''' </summary>
        Private Function SymbolTable(rows As IEnumerable(Of DataRow)) As DataTable
            Return DataStore.Project(Symbols, rows, "DrawingName", "Path", "DisplayOrder", "FolderID", "ComponentTypeID", "ApplicationID", "DateModified")
        End Function

        ''' <summary>All folders, parents before their order among siblings (SortOrder).</summary>
        Public Function GetMenuData() As DataTable
            ' AddMenuItem takes SortOrder from one running maximum over all folders, so sorting
            ' the whole table also orders siblings; NodeID breaks ties.
            Return FolderTable(Folders.Select("", "SortOrder, NodeID"))
        End Function

        ''' <summary>The symbols of a folder in display order.</summary>
        Public Function GetPageData(ByVal FolderID As Object) As DataTable
            ' A non-numeric FolderID, such as Nothing, gives an empty table with the usual columns
            ' instead of an exception.
            If Not IsNumeric(FolderID) Then Return SymbolTable(New DataRow() {})
            Return SymbolTable(Symbols.Select("FolderID = " & CInt(FolderID), "DisplayOrder, DrawingName"))
        End Function

        Public Function GetSymbolDetailsByDrawingName(ByVal DrawingName As String) As DataTable
            ' Exact name match; every match is returned, so a name used in several folders gives
            ' several rows.
            Return SymbolTable(Symbols.Select("DrawingName = " & DataStore.Q(DrawingName)))
        End Function

        ''' <summary>The symbols of the given component types.</summary>
        Public Function SearchSymbols(ByVal ComponentTypeIDs As IEnumerable) As DataTable
            ' DataStore.InList builds the list for the IN filter; results are sorted as in
            ' GetPageData.
            Return SymbolTable(Symbols.Select("ComponentTypeID IN " & DataStore.InList(ComponentTypeIDs), "DisplayOrder, DrawingName"))
        End Function

        ''' <summary>The folders holding symbols of the given component types, with all their parent folders.</summary>
        Public Function GetManuDataWithComponentType(ByVal ComponentTypeIDs As IEnumerable) As DataTable
            ' Each symbol's folder is walked up through ParentID; HashSet.Add returning False
            ' stops the walk at a folder already collected, so shared parents are visited once and
            ' a ParentID cycle cannot loop forever.
            Dim ids As New HashSet(Of Integer)
            For Each s As DataRow In Symbols.Select("ComponentTypeID IN " & DataStore.InList(ComponentTypeIDs))
                Dim id As Integer = CInt(s("FolderID"))
                While id > 0 AndAlso ids.Add(id)
                    Dim f() As DataRow = Folders.Select("NodeID = " & id)
                    ' A missing folder row or a null ParentID gives 0, which ends the walk; e.g.
                    ' folder 7 under folder 3, whose ParentID is null, collects 7 and 3, then
                    ' stops.
                    id = If(f.Length = 0 OrElse IsDBNull(f(0)("ParentID")), 0, CInt(f(0)("ParentID")))
                End While
            Next
            ' The collected folders come back in the same order as GetMenuData.
            Return FolderTable(Folders.Select("NodeID IN " & DataStore.InList(ids), "SortOrder, NodeID"))
        End Function

        ''' <summary>The component types of the symbols in a folder (none for an empty folder).</summary>
        Public Function GetComponentTypeIDFromNode(ByVal FolderID As Integer) As DataTable
            ' Rows with a ComponentTypeID of 0 or less are left out, and ToTable(True, ...) keeps
            ' each type once.
            Dim view As New DataView(Symbols, "FolderID = " & FolderID & " AND ComponentTypeID > 0", "ComponentTypeID", DataViewRowState.CurrentRows)
            Return view.ToTable(True, "ComponentTypeID")
        End Function

        ''' <summary>Swaps the places of two sibling folders.</summary>
        Public Sub ChangeNodeOrder(ByVal NodeID1 As Object, ByVal NodeID2 As Object)
            ' CInt throws on a non-numeric ID; a missing row on either side leaves both unchanged
            ' and unsaved.
            Dim a() As DataRow = Folders.Select("NodeID = " & CInt(NodeID1))
            Dim b() As DataRow = Folders.Select("NodeID = " & CInt(NodeID2))
            If a.Length = 0 OrElse b.Length = 0 Then Exit Sub
            ' The old value is held as Object, so a null SortOrder is swapped as it is.
            Dim order As Object = a(0)("SortOrder")
            a(0)("SortOrder") = b(0)("SortOrder")
            b(0)("SortOrder") = order
            Save()
        End Sub

        Public Sub UpdateDisplayOrder(ByVal DisplayOrder As Integer, ByVal DrawingName As String)
            ' Every row with the drawing name gets the same order, whatever folder it sits in.
            For Each r As DataRow In Symbols.Select("DrawingName = " & DataStore.Q(DrawingName))
                r("DisplayOrder") = DisplayOrder
            Next
            Save()
        End Sub

        Public Sub UpdateSymbolFolder(ByVal DrawingName As String, ByVal FolderID As String)
            For Each r As DataRow In Symbols.Select("DrawingName = " & DataStore.Q(DrawingName))
                ' FolderID arrives as text; CInt throws at the first matching row if it is not
                ' numeric.
                r("FolderID") = CInt(FolderID)
            Next
            Save()
        End Sub

        Public Sub ChangeParentFolder(ByVal ParentID As String, ByVal FolderID As String)
            For Each r As DataRow In Folders.Select("NodeID = " & CInt(FolderID))
                ' Only this folder's ParentID changes; its symbols and subfolders refer to it by
                ' NodeID, so they move with it.
                r("ParentID") = CInt(ParentID)
            Next
            Save()
        End Sub

        ''' <summary>
        ''' A new symbol row: the drawing (file name without extension) in a folder, its folder under Symbols
        ''' (Path), its component type and application given by name; display order 0 (the caller sets it with UpdateDisplayOrder).
        ''' </summary>
        Public Sub AddNewSymbolData(ByVal DrawingName As String, ByVal FolderID As Integer, ByVal Path As String, ByVal ComponentType As String, ByVal ApplicationType As String, ByVal IsUserSymbol As Boolean)
            Dim general As New ComponentData()
            Dim appID As Integer = New HyDrawGenData().GetApplicationID(ApplicationType)
            ' The type is resolved within the application, so the same type name can give
            ' different IDs for different applications.
            Dim typeID As Integer = general.GetCompTypeIDFromCompType(ComponentType, appID)
            Dim r As DataRow = Symbols.NewRow()
            r("DrawingName") = DrawingName
            r("FolderID") = FolderID
            r("Path") = Path
            r("ComponentTypeID") = typeID
            r("ApplicationID") = appID
            r("DisplayOrder") = 0
            ' DateModified is stamped with local time on creation; UpdateDateModified refreshes it
            ' later.
            r("DateModified") = DateTime.Now
            r("IsUserSymbol") = IsUserSymbol
            ' Fields are assigned by name on NewRow, so column order does not matter here, unlike
            ' the positional Rows.Add calls elsewhere.
            Symbols.Rows.Add(r)
            Save()
        End Sub

        Public Sub DeleteSymbolDrawingName(ByVal DrawingName As String)
            ' Removes the rows only; the drawing and image files stay, unlike in
            ' DeleteFolderAndSymbol.
            For Each r As DataRow In Symbols.Select("DrawingName = " & DataStore.Q(DrawingName))
                r.Delete()
            Next
            Save()
        End Sub

        Public Sub UpdateDateModified(ByVal DrawingName As String, ByVal IsSubSystem As Boolean)
            For Each r As DataRow In Symbols.Select("DrawingName = " & DataStore.Q(DrawingName))
                ' All rows with the name get the same local timestamp.
                r("DateModified") = DateTime.Now
            Next
            Save()
        End Sub

        ''' <summary>Sets a symbol's component type and application, given by name (an unknown name leaves the value).</summary>
        Public Sub UpdateSymbolPropery(ByVal DrawingName As String, ByVal ComponentType As String, ByVal ApplicationType As String, ByVal IsUserSymbol As Boolean)
            Dim appID As Integer = New HyDrawGenData().GetApplicationID(ApplicationType)
            Dim typeID As Integer = New ComponentData().GetCompTypeIDFromCompType(ComponentType, appID)
            For Each r As DataRow In Symbols.Select("DrawingName = " & DataStore.Q(DrawingName))
                ' An application or type ID of 0 or less keeps the stored value; the type lookup
                ' uses the application ID found above.
                If appID > 0 Then r("ApplicationID") = appID
                If typeID > 0 Then r("ComponentTypeID") = typeID
            Next
            Save()
        End Sub

        ''' <summary>True when another folder under the same parent already has the name.</summary>
        Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
            ' NodeID is excluded so a folder keeping its own name is not counted as a clash.
            For Each r As DataRow In Folders.Select("ParentID = " & ParentNodeID & " AND NodeID <> " & NodeID)
                ' Names are compared trimmed and case-insensitively: " Valves " clashes with
                ' "valves".
                If String.Equals(CStr(r("NodeName")).Trim, If(NodeName, "").Trim, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function EditMenuItem(ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
            Dim rows() As DataRow = Folders.Select("NodeID = " & NodeID)
            ' Returns False only when the folder does not exist; the name is stored as given,
            ' untrimmed and without the check of IsMenuItemExist.
            If rows.Length = 0 Then Return False
            rows(0)("NodeName") = NodeName
            Save()
            Return True
        End Function

        ''' <summary>A new folder, last among its siblings; returns its NodeID.</summary>
        Public Function AddMenuItem(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Integer
            Dim id As Integer = DataStore.NextID(Folders, "NodeID")
            ' The maximum is over all folders, not just the parent's children: with SortOrder
            ' values up to 5 anywhere, the new folder gets 6; an empty table gives 1.
            Dim max As Object = Folders.Compute("Max(SortOrder)", "")
            ' Positional values: NodeID, ParentID, NodeName, SortOrder.
            Folders.Rows.Add(id, ParentNodeID, NodeName, If(IsDBNull(max), 1, CInt(max) + 1))
            Save()
            Return id
        End Function

        ''' <summary>
        ''' Deletes a folder with its symbol rows and their drawing and image files
        ''' (<SymbolPath>\<Path>\<Path>dwg\<name>.dwg and ...gif\<name>.gif). Subfolders are deleted by the caller.
        ''' </summary>
        Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolPath As String, ByVal LibraryName As String)
            For Each r As DataRow In Symbols.Select("FolderID = " & FolderID)
                ' A null Path becomes an empty folder part.
                Dim name As String = CStr(r("DrawingName")), folder As String = CStr(If(IsDBNull(r("Path")), "", r("Path")))
                For Each kind As String In {"dwg", "gif"}
                    ' For Path "Valves", drawing "V1" and kind dwg this is
                    ' SymbolPath\Valves\Valvesdwg\V1.dwg, passed through NativePath before use.
                    Dim file As String = HyDrawCAD900_Utility.CUtility.NativePath(SymbolPath & "\" & folder & "\" & folder & kind & "\" & name & "." & kind)
                    ' Missing files are skipped, so the row is deleted whether or not its files
                    ' exist.
                    If IO.File.Exists(file) Then IO.File.Delete(file)
                Next
                r.Delete()
            Next
            ' Files are deleted at once per symbol, while the row deletions are written only by
            ' the final Save.
            For Each r As DataRow In Folders.Select("NodeID = " & FolderID)
                r.Delete()
            Next
            Save()
        End Sub

        ''' <summary>
        ''' Empty; each change was already saved by its own method.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
