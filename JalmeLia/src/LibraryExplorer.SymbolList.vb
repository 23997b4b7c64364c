' Fills the symbol list view from a drawing menu table, switches toolbar buttons on or off as the
' library and list-view selections change, and prepares symbol insertion into the active AutoCAD
' drawing. Insertion works through shared fields: the handlers set the library name, symbol name
' and insertion point, then send the InsertSymbol command to the AutoCAD main window. Those fields
' must be set before the command is sent. When the replace checkbox is checked,
' GetReplaceSymbolInfo reads the block reference being replaced and stores what it finds in shared
' fields for the insertion step: its ITEM# text, part-list and assembly properties, port positions
' and sides, connected lines, and flip and rotate values. A small Log helper appends text to a
' fixed file.
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Menus = System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Linq
Imports HyDrawCAD_DataInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing.Drawing2D

#Region "***Namespaces***"
#End Region

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Turns the rows of a folder's menu table into "path@image@library@node" strings and passes
    ''' them to the symbol list view. When IsSelected is set, the view is shown with a selection,
    ''' optionally of SelectedDrawingName, and the edit and delete buttons are enabled to match. A
    ''' Nothing table produces an empty drawing set, so the view is cleared.
    ''' </summary>
    Private Sub PopulateImagesWithDisplayOrder(ByVal NodeID As Int16, ByVal menuDataTable As System.Data.DataTable,
                                               Optional ByVal IsSelected As Boolean = False, Optional ByVal SelectedDrawingName As String = "")
        Dim DisplayOrder As Integer
        Dim imageName As String
        Dim DrawingDetails As String = String.Empty
        Dim oDrawingData As New CDrawingData()
        SelectedLibraryName = ComLibrary.Text
        Dim sImage As String = String.Empty

        Dim szTransparentImageFile As String = String.Empty
        If oUtility Is Nothing Then oUtility = New HyDrawCAD2021_Utility.CUtility
        If Not menuDataTable Is Nothing Then
            For i As Integer = 0 To menuDataTable.Rows.Count - 1
                Try
                    ' A failed cast is ignored, so DisplayOrder keeps the value from the previous
                    ' row, or 0 if no earlier row has succeeded.
                    DisplayOrder = CType(menuDataTable.Rows(i).Item("DisplayOrder"), Integer)
                Catch ex0 As InvalidCastException
                End Try
                ' Rows whose order is 0 are added with an explicit 0. Other rows read the
                ' DisplayOrder column again as the order.
                If DisplayOrder = 0 Then
                    oDrawingData.AddDrawingData(CType(menuDataTable.Rows(i).Item("DrawingName"), String), CType(menuDataTable.Rows(i).Item("Path"), String), 0)
                Else
                    oDrawingData.AddDrawingData(CType(menuDataTable.Rows(i).Item("DrawingName"), String),
                                            CType(menuDataTable.Rows(i).Item("Path"), String), CType(menuDataTable.Rows(i).Item("DisplayOrder"), Integer))
                End If
            Next
        Else
            'we should not delete all the images in the Image list
        End If
        ' Only the local copy of the reference is cleared. The parameter is ByVal, so the caller's
        ' table is untouched.
        menuDataTable = Nothing

        Dim LibraryPath As String = oUtility.SymbolLibraryPath + symbolLibPath
        Dim arrSymbols() As String
        Dim nCount As Integer = 0

        arrSymbols = Nothing
        Dim DbConn As New HyDrawCAD_DataInterface.HyDrawGenData


        Try
            '2) populate the drawings present in that folder in the listview
            If oDrawingData.getCount <> 0 Then
                'now get all the images and add the symbols
                nCount = 0
                Dim n As Integer
                ' The drawing data is read with 1-based Int16 indexes, from 1 up to getCount
                ' inclusive.
                For n = 1 To oDrawingData.getCount
                    imageName = oDrawingData.getDrawingName(CType(n, Int16))

                    Dim SassetName As String = LibraryPath & "\" & oDrawingData.getDrawingPath(CType(n, Int16)) & "\" _
                        & oDrawingData.getDrawingPath(CType(n, Int16)) & "gif\" & imageName
                    ' Each pass resizes the array to nCount + 2 elements. After three drawings it
                    ' holds four slots, 0 to 3, and slot 3 stays Nothing.
                    ReDim Preserve arrSymbols(nCount + 1)
                    ' Packs folder path, image name, library sub-path and node into one string.
                    ' For example, "Valves", "Ball", "Lib1" and node 5 give "Valves@Ball@Lib1@5".
                    arrSymbols(nCount) = oDrawingData.getDrawingPath(CType(n, Int16)) & "@" & imageName & "@" & symbolLibPath & "@" & CStr(NodeID)
                    nCount = nCount + 1
                Next
                ' The source and folder ID are set on the view before it displays anything, in
                ' both the filled and the empty branch.
                LSviewMenuSymbol.SearchedFrom = "BaseModel"
                LSviewMenuSymbol.FolderID = NodeID
                If IsSelected Then
                    If SelectedDrawingName.Equals("") Then
                        LSviewMenuSymbol.DisplaySymbols(oUtility.SymbolLibraryPath, arrSymbols, True)
                    Else
                        LSviewMenuSymbol.DisplaySymbols(oUtility.SymbolLibraryPath, arrSymbols, True, SelectedDrawingName)
                    End If
                    Btn_EditSymbol_Component.Enabled = True
                    ' In a child library, delete stays disabled even when a symbol is selected.
                    ' Edit is allowed.
                    If (ChildLibrary) Then
                        Btn_DeleteSymbol_Component.Enabled = False
                    Else
                        Btn_DeleteSymbol_Component.Enabled = True
                    End If
                Else
                    LSviewMenuSymbol.DisplaySymbols(oUtility.SymbolLibraryPath, arrSymbols, False)
                End If
                LblHelp.Text = InsertStatusMsg

            Else
                LSviewMenuSymbol.SearchedFrom = "BaseModel"
                LSviewMenuSymbol.FolderID = NodeID
                ' A folder with no drawings clears the view instead of keeping the previous
                ' folder's symbols.
                LSviewMenuSymbol.ClearDisplayedItems()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            ' The data connection is disposed in Finally, so it is released even when display
            ' throws.
            If Not DbConn Is Nothing Then
                DbConn.Dispose()
                DbConn = Nothing
            End If
        End Try
        oDrawingData = Nothing
    End Sub 'PopulateImagesWithDisplayOrder

#Region "Event handlers"

    ''' <summary>
    ''' Shows the first panel of the insert split container, collapses the second, and restores the
    ''' navigation help text.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        SplitContainerInsertComponent.Panel1Collapsed = False
        SplitContainerInsertComponent.Panel2Collapsed = True
        LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
        SplitContainerInsertComponent.BorderStyle = BorderStyle.FixedSingle

    End Sub

    ''' <summary>
    ''' Reloads everything that depends on the chosen library: its ID, eval-version panel, child
    ''' flag, folder tree and toolbar state.
    ''' </summary>
    Private Sub ComLibrary_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComLibrary.SelectedIndexChanged
        ' A blank selection returns before any database call.
        If ComLibrary.Text.Trim() = String.Empty Then Return

        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        libMenuData = Nothing
        Dim DbConn As New HyDrawGenData
        Dim oLibTable As System.Data.DataTable

        oLibTable = DbConn.GetLibraryDetails(ComLibrary.Text)
        ' Row 0 is read with no row check, so the lookup must return at least one row for the
        ' selected library name.
        Dim blnIsEvalVersion As Boolean = CBool(oLibTable.Rows(0).Item("IsEvalVersion"))
        oLibraryID = CType(oLibTable.Rows(0).Item("ID"), Integer)
        ' Eval-version libraries show the info panel. Other libraries hide it.
        If blnIsEvalVersion = False Then
            PanelInfo.Visible = False
        Else
            PanelInfo.Visible = True
        End If
        ' The same library ID is pushed to all three list views so that later loads and searches
        ' use the new library.
        LsSearchedSymbol.LibraryID = oLibraryID
        LSviewMenuSymbol.LibraryID = oLibraryID
        ListViewSusSystem.LibraryID = oLibraryID

        DbConn.Dispose()
        DbConn = Nothing
        oUtility = Nothing
        ' ChildLibrary is kept in a shared field. Later handlers read it to block adding and
        ' deleting in child libraries.
        If isChildLibrary(ComLibrary.Text) Then
            ChildLibrary = True
        Else
            ChildLibrary = False
        End If
        PopulateTreeView(ComLibrary.Text)

        ' Saves the chosen library name with the VB SaveSetting store under the given app, section
        ' and key.
        SaveSetting("AppCAD2019", "Type", "Lib", ComLibrary.Text)
        ' Resets the layout to folder navigation. Folder tools are shown, but rename, delete and
        ' move stay disabled until a folder is picked. All symbol buttons are hidden.
        SplitContainerLibrary.Panel1Collapsed = False
        SplitContainerLibrary.Panel2Collapsed = True
        LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
        PictBoxUp.Visible = False
        Btn_AddNewFolder_Component.Visible = True
        Btn_RenameFolder_Component.Visible = True
        Btn_DeleteFolder_Component.Visible = True
        tsbMoveUp.Visible = True
        tsbMoveDown.Visible = True
        MoveUpToolStripMenuItem.Visible = True
        MoveDownToolStripMenuItem.Visible = True
        ' Child libraries cannot get new folders.
        If (ChildLibrary) Then
            Btn_AddNewFolder_Component.Enabled = False
        Else
            Btn_AddNewFolder_Component.Enabled = True
        End If
        Btn_RenameFolder_Component.Enabled = False
        Btn_DeleteFolder_Component.Enabled = False
        tsbFolderSeperator.Visible = True
        tsbMoveUp.Enabled = False
        tsbMoveDown.Enabled = False

        MoveUpToolStripMenuItem.Enabled = False
        MoveDownToolStripMenuItem.Enabled = False

        Btn_AddSymbol.Visible = False
        Btn_BuildNewSymbol_Component.Visible = False
        Btn_EditSymbol_Component.Visible = False
        Btn_DeleteSymbol_Component.Visible = False
        tsbSymbolSeperator.Visible = False
        tsbRenameFolder.Enabled = False
        tsbDeleteFolderBut.Enabled = False

    End Sub 'ComLibrary_SelectedIndexChanged

    Private Sub ChkReplaceSymbol_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkReplaceSymbol.CheckedChanged
        LSviewMenuSymbol.ReplaceSymbol = ChkReplaceSymbol.Checked
    End Sub 'ChkReplaceSymbol_CheckedChanged

    ''' <summary>
    ''' Passes the explode choice to the subsystem view and saves it in user settings, so it
    ''' survives restarts.
    ''' </summary>
    Private Sub ChkBxSubSysExplode_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkBxSubSysExplode.CheckedChanged
        ListViewSusSystem.ExplodeSystem = ChkBxSubSysExplode.Checked
        My.Settings.IsExplodeSubSys = ChkBxSubSysExplode.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it runs only when attached with AddHandler.
    ''' </summary>
    Private Sub ChkSubSystemSearchExploded_CheckedChanged(sender As System.Object, e As System.EventArgs)
        ListViewSusSystem.ExplodeSystem = ChkSubSystemSearchExploded.Checked
    End Sub

    ''' <summary>
    ''' In a child library, add and delete are always off and edit follows the selection. Otherwise
    ''' build and add are always on, while delete and edit follow the selection.
    ''' </summary>
    Private Sub LSviewMenuSymbol_ControlListViewClick(ByVal sender As Object, ByVal SymbolSelected As Boolean, ByVal DWGSymbolExist As Boolean) Handles LSviewMenuSymbol.ControlListViewClick
        If ChildLibrary = True Then
            Btn_AddSymbol.Enabled = False
            Btn_DeleteSymbol_Component.Enabled = False
            If SymbolSelected = True Then
                Btn_EditSymbol_Component.Enabled = True
            Else
                Btn_EditSymbol_Component.Enabled = False
            End If
        Else
            If SymbolSelected = True Then
                Btn_BuildNewSymbol_Component.Enabled = True
                Btn_AddSymbol.Enabled = True
                Btn_DeleteSymbol_Component.Enabled = True
                Btn_EditSymbol_Component.Enabled = True
            Else
                Btn_BuildNewSymbol_Component.Enabled = True
                Btn_AddSymbol.Enabled = True
                Btn_DeleteSymbol_Component.Enabled = False
                Btn_EditSymbol_Component.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' All four edit and delete buttons in the search panel are enabled together, and only while a
    ''' symbol is selected.
    ''' </summary>
    Private Sub LSviewSearchedSymbol_ControlListViewClick(ByVal sender As Object, ByVal SymbolSelected As Boolean, ByVal DWGSymbolExist As Boolean) Handles LsSearchedSymbol.ControlListViewClick
        If SymbolSelected = True Then
            BtnEditSymbolFromSearch.Enabled = True
            BtnDeleteSymbolFromSearch.Enabled = True
            BtnEditSubsysFromSearch.Enabled = True
            BtnDeleteSubsysFromSearch.Enabled = True
        Else
            BtnEditSymbolFromSearch.Enabled = False
            BtnDeleteSymbolFromSearch.Enabled = False
            BtnEditSubsysFromSearch.Enabled = False
            BtnDeleteSubsysFromSearch.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' After an edit command ends, the images are reloaded so that the list reflects the edited
    ''' symbol.
    ''' </summary>
    Private Sub LSviewMenuSymbol_EditCommandEnded(SelectinLV As Boolean, SelectedDrawing As String,
                                                   LibraryType As String, IsSearchedSymbol As Boolean) Handles LSviewMenuSymbol.EditCommandEnded
        PopulateImage(SelectinLV, SelectedDrawing, LibraryType, IsSearchedSymbol)
    End Sub

    ''' <summary>
    ''' Reloads the list that matches LibraryType, compared without regard to case. The
    ''' ImagePopulated flag is set before any work starts, so a second call is skipped while the
    ''' flag stays True. This method never resets the flag. Every exception is swallowed.
    ''' </summary>
    Private Sub PopulateImage(ByVal SelectinLV As Boolean, ByVal SelectedDrawing As String,
                              ByVal LibraryType As String, ByVal IsSearchedSymbol As Boolean)
        Try
            If ImagePopulated = False Then
                ImagePopulated = True
                If LibraryType.ToUpper().Equals("SUBSYSTEM") Then
                    If IsSearchedSymbol = True Then

                    Else
                        libSubsystemMenuData = Nothing
                        libSubsystemMenuData = GetSubsystemMenuData()
                        ' Fresh subsystem menu data is fetched before the page is read for the
                        ' current subsystem folder ID.
                        Dim sva As System.Data.DataTable = libSubsystemMenuData.GetPageData(mvrSubsystemFolderID)
                        PopulateImagesWithDisplayOrderInSubSys(mvrSubsystemFolderID, sva, SelectinLV, SelectedDrawing)
                    End If
                ElseIf LibraryType.ToUpper().Equals("COMPONENT") Then
                    If IsSearchedSymbol = True Then
                        ' A searched component reloads through the search-grid click handler
                        ' instead of through the folder page.
                        DGVBaseModels_MouseClick1(True)
                    Else
                        libMenuData = Nothing
                        libMenuData = GetMenuData()
                        ' The menu data is rebuilt, then the page is read for the current
                        ' component folder and passed with the selection to
                        ' PopulateImagesWithDisplayOrder.
                        Dim sva As System.Data.DataTable = libMenuData.GetPageData(mvrComponentFolderID)
                        PopulateImagesWithDisplayOrder(mvrComponentFolderID, sva, SelectinLV, SelectedDrawing)
                    End If
                ElseIf LibraryType.ToUpper().Equals("PORT") Then
                    ' Ports reload with selection on, keeping SelectedDrawing highlighted.
                    PopulatePortImages(True, SelectedDrawing)
                End If
            End If

        Catch
        End Try
    End Sub

    Private Sub LSviewMenuSymbol_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSviewMenuSymbol.GotFocus
        LblHelp.Text = InsertStatusMsg
    End Sub

    ''' <summary>
    ''' The replace data is collected when the drag starts. The drop handler does not refresh it, so
    ''' it must already be set when InsertSymbol runs.
    ''' </summary>
    Private Sub LSviewMenuSymbol_StartDrag() Handles LSviewMenuSymbol.StartDrag
        If Not ChkReplaceSymbol.Checked Then
            TextSymbolReplace = String.Empty
        Else
            TextSymbolReplace = GetReplaceSymbolInfo()
        End If
    End Sub 'LSviewMenuSymbol_StartDrag

#End Region

    ''' <summary>
    ''' Reads every connection in the document and finds the first line whose start or end is
    ''' attached to this block reference at the given port. For each connection the start end is
    ''' checked before the end end. The line's direction away from the port goes into Alignment. If
    ''' nothing matches, the default ObjectId is returned and Alignment is left unchanged.
    ''' </summary>
    Private Function GetConnectedLine(ByVal acTrans As Transaction, ByVal aDoc As Document,
                                      ByVal oConnectedPortObjID As ObjectId, ByVal blkRef As BlockReference, ByRef Alignment As String) As ObjectId
        Dim oLine As ObjectId = Nothing

        Dim oIDCol As New ObjectIdCollection
        Dim IsStartConnected As Boolean = False
        Dim Connections1 As New HyDrawCAD_Connections.Connections(aDoc)
        Connections1.ReadConnections()
        For Each oConnection As HyDrawCAD_Connections.Connection In Connections1.Connections.Values()
            If oConnection.isStartContsToSymbol = True Then
                If blkRef.ObjectId = oConnection.StartConnectedToSymbolID Then
                    If CBool(oConnectedPortObjID = oConnection.StartConnectedToPortID) Then
                        oLine = oConnection.ObjectId
                        IsStartConnected = True
                        Exit For
                    End If
                End If
            End If
            If oConnection.isEndContsToSymbol = True Then
                If blkRef.ObjectId = oConnection.EndConnectedToSymbolID Then
                    If CBool(oConnectedPortObjID = oConnection.EndConnectedToPortID) Then
                        oLine = oConnection.ObjectId

                        IsStartConnected = False
                        Exit For
                    End If
                End If
            End If
        Next
        Connections1 = Nothing
        If Not CBool(oLine.IsNull) Then
            ' The connected object is opened as a Polyline. The next reads need at least three
            ' vertices.
            Dim pline As Polyline = acTrans.GetObject(oLine, OpenMode.ForRead)
            Dim oStartPoint, oSecondPoint As Point3d
            If IsStartConnected = True Then
                oStartPoint = pline.StartPoint
                ' The vertex two steps from the port end is used to measure the direction, not the
                ' adjacent vertex.
                oSecondPoint = pline.GetPoint3dAt(2)
            Else
                oStartPoint = pline.EndPoint
                oSecondPoint = pline.GetPoint3dAt(pline.NumberOfVertices - 3)
            End If
            ' Alignment is set only for axis-aligned segments. For example, a start at (0,0) and a
            ' second point at (0,5) give "TOP". A diagonal segment leaves Alignment unchanged. If
            ' the two points coincide, the second test overrides the first and gives "LEFT".
            If oStartPoint.X = oSecondPoint.X Then
                If oStartPoint.Y < oSecondPoint.Y Then
                    Alignment = "TOP"
                Else
                    Alignment = "BOTTOM"
                End If
            End If
            If oStartPoint.Y = oSecondPoint.Y Then
                If oStartPoint.X < oSecondPoint.X Then
                    Alignment = "RIGHT"
                Else
                    Alignment = "LEFT"
                End If
            End If
            Return pline.ObjectId
        Else
        End If
    End Function 'GetConnectedLine

    ''' <summary>
    ''' Returns the ITEM# attribute text of the block being replaced, and fills shared fields for
    ''' the insert step as a side effect. It returns an empty string when no replace object is set,
    ''' and Nothing when the block has no ITEM# attribute.
    ''' </summary>
    Private Function GetReplaceSymbolInfo() As String
        If Not ReplaceSymbolObjectId.IsNull Then
            ' The port and line dictionaries are recreated on every call, so data from an earlier
            ' replacement is dropped.
            portsPositionDict = New Dictionary(Of Point3d, String)
            polyLineList = New Dictionary(Of ObjectId, String)
            Dim blkRef As BlockReference
            ' The transaction is committed on success, aborted on an AutoCAD exception and always
            ' disposed. Other exception types propagate after disposal.
            Dim acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
            Try
                Dim acEnt As Entity = acTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)
                If TypeOf acEnt Is BlockReference Then
                    blkRef = CType(acEnt, BlockReference)
                    If Not blkRef Is Nothing Then
                        ' The XY midpoint of the best-fit extents, with Z set to 0, is the
                        ' reference for port sides. For example, min (0,0) and max (10,4) give
                        ' (5,2).
                        Dim obextents As Extents3d = blkRef.GeometryExtentsBestFit
                        Dim MaxPoint As Point3d = obextents.MaxPoint
                        obextents = blkRef.GeometryExtentsBestFit
                        Dim MinPoint As Point3d = obextents.MinPoint
                        Dim Midpoint As New Point3d(((MinPoint.X + MaxPoint.X) / 2), ((MinPoint.Y + MaxPoint.Y) / 2), 0)
                        Dim attColl As AttributeCollection = blkRef.AttributeCollection
                        For Each objID As ObjectId In attColl
                            Dim DbObj As AttributeReference = acTrans.GetObject(objID, OpenMode.ForRead)
                            ' The tag match ignores case, and the first ITEM# attribute wins.
                            If DbObj.Tag.ToUpper = "ITEM#" Then
                                GetReplaceSymbolInfo = DbObj.TextString
                                Exit For
                            End If
                        Next

                        'Collect the Replace Symbol Assembly_ID For comparison purpose.
                        IsReplaceIncludedInPartList = oSymbolProperty.GetPropertyValueFromInternalName(blkRef,
                            "IncludedinPartsList", "InternalProperties")
                        AcceIDSymbolReplace = oSymbolProperty.GetPropertyValueFromInternalName(blkRef,
                            "AssemblyID", "InternalProperties")

                        'End of Collecting Replace symbol information.

                        Dim blockDef As BlockTableRecord = CType(acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim Curblock As DBObject = Nothing
                        Dim CurBlockDef As BlockReference = Nothing
                        ' Walks the entities of the block definition, looking for nested block
                        ' references such as ports.
                        Dim blckDef As BlockTableRecordEnumerator = blockDef.GetEnumerator()
                        While blckDef.MoveNext
                            Curblock = acTrans.GetObject(blckDef.Current, OpenMode.ForRead)
                            If TypeOf Curblock Is BlockReference Then
                                CurBlockDef = CType(Curblock, BlockReference)
                                Dim oExtent As Extents3d = CurBlockDef.GeometryExtentsBestFit
                                Dim LineWidth As Double = oExtent.MaxPoint.X - oExtent.MinPoint.X
                                ' dist is overwritten for every nested block, so it ends as the
                                ' last block's width times the X scale. For example, a width of 2
                                ' at scale 1.5 gives 3.
                                dist = LineWidth * blkRef.ScaleFactors.Coordinate(0)
                                If CurBlockDef.Name.ToUpper() = "PORT" Then
                                    Dim oPortPt As Point3d = CurBlockDef.Position
                                    ' Port positions are stored in definition space, so
                                    ' BlockTransform moves them to world coordinates.
                                    Dim portPos As Point3d = oPortPt.TransformBy(blkRef.BlockTransform)
                                    Dim IDs As AttributeCollection = CType(CurBlockDef, BlockReference).AttributeCollection
                                    For Each ID As ObjectId In IDs
                                        Dim PortAttRef As AttributeReference = acTrans.GetObject(ID, OpenMode.ForRead)
                                        If PortAttRef.Tag.ToUpper() = "PORT_NAME" Then

                                            ' Dictionary.Add throws ArgumentException if two ports
                                            ' share a world position. That exception is not one of
                                            ' the AutoCAD exceptions caught below.
                                            portsPositionDict.Add(portPos, PortAttRef.TextString.ToUpper())
                                            Dim GetPortPosition As Point3d = New Point3d(portPos.X, portPos.Y, portPos.Z)

                                            ' Only the first port found while PortText is empty
                                            ' gets its name, position, connected-line alignment
                                            ' and sides recorded. PortText is shared and is not
                                            ' reset here.
                                            If PortText.Trim = String.Empty Then
                                                PortText = PortAttRef.TextString.ToUpper()


                                                PortPosDict = New Dictionary(Of String, Point3d)
                                                PortPosDict.Add(PortText, GetPortPosition)

                                                'Figure out the connector symbol which is Connected to Port.

                                                Dim oLineId As ObjectId = GetConnectedLine(acTrans, oActiveDocument, CurBlockDef.ObjectId, blkRef,
                                                                                           PortAlignment)

                                                ' The sides are found by comparing the port with the
                                                ' block midpoint. For example, midpoint (5,2) and
                                                ' port (0,2) give "LEFT" and "TOP".
                                                Pos = IsPortLeftRight(Midpoint, GetPortPosition)
                                                PosTopBottom = IsPortTopBottom(Midpoint, GetPortPosition)

                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End While
                        ' The old position and the lines connected to the block are captured so
                        ' that they can be restored or reattached after replacement.
                        oldPosition = blkRef.Position
                        polyLineList = HyDrawCAD_CommonFunction.CCommand.GetConnectedLines(oActiveDocument, blkRef.ObjectId)


                        Dim xdata As New ResultBuffer
                        ' Reads the FlipAndRotate extended data. Only real values, type code 1040,
                        ' are counted, in this order: horizontal flip, vertical flip, rotate,
                        ' angle. A zero leaves a flag unchanged, because the flags are only ever
                        ' set to True here. For example, 1, 0, 1, 1.57 sets the horizontal flip,
                        ' rotate and an angle of 1.57.
                        xdata = blkRef.GetXDataForApplication("FlipAndRotate")
                        Dim iCount As Integer = 0
                        If Not xdata Is Nothing Then
                            For Each xd As TypedValue In xdata
                                If CBool(xd.TypeCode = 1040) Then
                                    If CDbl(xd.Value) <> 0 Then
                                        If iCount = 0 Then
                                            SymFlipHorz = True
                                        ElseIf iCount = 1 Then
                                            SymFlipVert = True
                                        ElseIf iCount = 2 Then
                                            SymRot = True
                                        ElseIf iCount = 3 Then
                                            SymRotAngle = CDbl(xd.Value)
                                        End If
                                    End If
                                    iCount = iCount + 1
                                End If
                            Next
                        End If


                    End If
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try
        Else
            Return String.Empty
        End If
        Return GetReplaceSymbolInfo
    End Function

    ''' <summary>
    ''' Values are rounded to four decimals before comparing, so tiny coordinate noise does not
    ''' change the result. A Y equal to the midpoint counts as "TOP". For example, 2.00001 against 2
    ''' gives "TOP".
    ''' </summary>
    Private Function IsPortTopBottom(ByVal Midpoint As Point3d, ByVal Point As Point3d) As String
        IsPortTopBottom = String.Empty
        If Math.Round(Point.Y, 4) < Math.Round(Midpoint.Y, 4) Then
            IsPortTopBottom = "BOTTOM"
        Else
            IsPortTopBottom = "TOP"
        End If
        Return IsPortTopBottom
    End Function

    ''' <summary>
    ''' Uses the same four-decimal rounding as IsPortTopBottom. An X equal to the midpoint counts as
    ''' "RIGHT". An X below it gives "LEFT".
    ''' </summary>
    Private Function IsPortLeftRight(ByVal Midpoint As Point3d, ByVal Point As Point3d) As String
        IsPortLeftRight = String.Empty
        If Math.Round(Point.X, 4) < Math.Round(Midpoint.X, 4) Then
            IsPortLeftRight = "LEFT"
        Else
            IsPortLeftRight = "RIGHT"
        End If
        Return IsPortLeftRight
    End Function

    ''' <summary>
    ''' A double-click inserts with a cursor prompt for the position and refreshes the replace data
    ''' first. The AutoCAD main window gets focus before the command is queued.
    ''' </summary>
    Private Sub LSviewMenuSymbol_SymbolDoubleClick(ByVal imgName As String) Handles LSviewMenuSymbol.SymbolDoubleClick
        SelectedLibraryName = ComLibrary.Text
        SelectedSymbolName = imgName
        AskForSymbolInsertionPoint = True 'Ask user for the CUrsor Position for Symbol Insertion.
        SymbolInsertionPoint = New Point3d
        If Not ChkReplaceSymbol.Checked Then
            TextSymbolReplace = String.Empty
        Else
            TextSymbolReplace = GetReplaceSymbolInfo()
        End If
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        SendCommand("InsertSymbol")
    End Sub 'LSviewMenuSymbol_SymbolDoubleClick

    ''' <summary>
    ''' A drop already supplies the insertion point, so no prompt is asked for. The replace data
    ''' comes from StartDrag.
    ''' </summary>
    Private Sub LSviewMenuSymbol_SymbolDroped(ByVal SymbolName As String, ByVal Point As Point3d) Handles LSviewMenuSymbol.SymbolDroped
        SelectedLibraryName = ComLibrary.Text
        SelectedSymbolName = SymbolName
        AskForSymbolInsertionPoint = False
        SymbolInsertionPoint = Point
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        SendCommand("InsertSymbol")
    End Sub

    ''' <summary>
    ''' Appends one line to a fixed log file, creating the file if it is absent. The folder must
    ''' already exist, or StreamWriter throws.
    ''' </summary>
    Public Sub Log(ByVal msg As String)  'Writes in a log file ... useful to keep track of events
        Dim path As String = "C:\VEST\LibraryExplorer.txt"
        Using logWriter As New System.IO.StreamWriter(path, True)
            logWriter.WriteLine(msg)
        End Using
    End Sub 'Log 

End Class
