' Handles port symbols, their connection lines and the port-data grid of the library explorer in
' the active AutoCAD drawing. ConnectionReCreation walks the PORT blocks nested in an inserted
' symbol's definition and maps each port position into drawing coordinates. For every port whose
' name matches an entry in polyLineList, it hands that entry to reDrawConnections, which moves the
' matching polyline end and removes the entry. The port-data side reads the drawing settings,
' fills the port type and size combos from ExternalPortData, and writes results into fixed grid
' rows: 0 pressure, 1 flow, 2 type, 3 size, 4 description.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports VestLocalization

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds a closed rectangle from two opposite corners in the order minpt, (max.X, min.Y),
    ''' maxpt, (min.X, max.Y), dropping Z; for example, corners (0,0) and (4,2) give (0,0), (4,0),
    ''' (4,2), (0,2). The polyline is not appended to any block table record here, so the caller
    ''' must add or dispose it.
    ''' </summary>
    Private Function CreatePolyline(ByVal minpt As Point3d, ByVal maxpt As Point3d, ByVal midpt As Point3d)
        Dim pline1 As Polyline
        Dim p2 As Point3d = New Point3d(maxpt.X, minpt.Y, 0)
        Dim p3 As Point3d = New Point3d(minpt.X, maxpt.Y, 0)

        pline1 = New Polyline()
        pline1.SetDatabaseDefaults()
        pline1.AddVertexAt(0, New Point2d(minpt.X, minpt.Y), 0, 0, 0)
        pline1.AddVertexAt(1, New Point2d(p2.X, p2.Y), 0, 0, 0)
        pline1.AddVertexAt(2, New Point2d(maxpt.X, maxpt.Y), 0, 0, 0)
        pline1.AddVertexAt(3, New Point2d(p3.X, p3.Y), 0, 0, 0)
        pline1.Closed = True
        Return pline1
    End Function
    Private Sub DisplaceBalloon(ByVal trans As Transaction, ByVal Sym As BlockReference, ByVal oDisp As Matrix3d)
        Dim s As New SymbolProperty(oActiveDocument)
        Dim NewLeadersColl As New ObjectIdCollection
        Dim oBalloonCol As New Collection()
        Dim Flag As String = "HyDrawBalloon"
        Dim prefix As String = "ITEM#"
        Try

            ' Model space is scanned read-only and each entity's XData registered under the
            ' HyDrawBalloon application name is read; any exception during the scan is swallowed,
            ' so the move loop below still runs.
            Dim bt As BlockTable = CType(trans.GetObject(oActiveDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            Dim oEntEnum As BlockTableRecordEnumerator = btr.GetEnumerator()
            While oEntEnum.MoveNext()
                Dim oEnt As Entity = CType(trans.GetObject(oEntEnum.Current, OpenMode.ForRead), Entity)
                Dim rb As ResultBuffer = oEnt.GetXDataForApplication(Flag)
                Dim value As String = String.Empty
            End While
        Catch ex As System.Exception
        End Try

        ' An entity moves only when its entry in oBalloonCol, keyed by "k" plus the ObjectId text,
        ' equals the ITEM# prefix ignoring case; the move happens in the caller's transaction, so
        ' it lasts only if the caller commits.
        For Each a As ObjectId In NewLeadersColl
            Dim value1 As String = CStr(oBalloonCol("k" & a.ToString))
            If value1.ToUpper = prefix.ToUpper Then
                Dim curObj As Entity = CType(trans.GetObject(a, OpenMode.ForWrite), Entity)
                curObj.TransformBy(oDisp)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs in its own transaction and commits it, so the mirrored block is saved independently of
    ''' any transaction the caller holds.
    ''' </summary>
    Private Sub Flip(ByVal oInsertedBlkRefID As ObjectId)
        Using trans1 As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
            Dim oInsertedBlkRef As BlockReference = CType(trans1.GetObject(oInsertedBlkRefID, OpenMode.ForWrite), BlockReference)

            Dim minPt As Point3d = oInsertedBlkRef.GeometricExtents.MaxPoint
            Dim maxPt As Point3d = oInsertedBlkRef.GeometricExtents.MinPoint
            ' Because minPt holds the extents' MaxPoint, minPt.X - maxPt.X is the block width, so
            ' tempPt lies one width to the right of the insertion point and the mirror line is
            ' horizontal through it. Example: insertion point (10,5), width 4, so tempPt is
            ' (14,5); mirroring about y = 5 moves a point at y = 7 to y = 3, flipping the block
            ' vertically.
            Dim tempPt As New Point3d(oInsertedBlkRef.Position.X + (minPt.X - maxPt.X), oInsertedBlkRef.Position.Y, 0)
            Dim LineVector As New Line3d(oInsertedBlkRef.Position, tempPt)
            oInsertedBlkRef.TransformBy(Matrix3d.Mirroring(LineVector))
            trans1.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' Only the definition's nested BlockReferences named PORT (any case) are used; their
    ''' attributes supply the port name that links them to connection polylines.
    ''' </summary>
    Private Sub ConnectionReCreation(ByVal otrans As Transaction, ByVal SymbolObjId As ObjectId)
        Dim oInsertedBlkRef As BlockReference = CType(otrans.GetObject(SymbolObjId, OpenMode.ForRead), BlockReference), oDBRecord As BlockTableRecord = CType(otrans.GetObject(oInsertedBlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
        Dim oDBObject As DBObject = Nothing
        Dim oAttRef As BlockReference
        oAttRef = Nothing

        For Each obj As ObjectId In oDBRecord
            oDBObject = otrans.GetObject(obj, OpenMode.ForRead)
            If TypeOf oDBObject Is BlockReference Then
                oAttRef = CType(oDBObject, BlockReference)
                If oAttRef.Name.ToUpper = "PORT" Then
                    Dim oPortPosition As Point3d = oAttRef.Position
                    ' Port positions are stored in definition coordinates, so BlockTransform maps
                    ' them through the inserted block's position, scale and rotation to where the
                    ' port sits in the drawing.
                    Dim oPtInsert As Point3d = oPortPosition.TransformBy(oInsertedBlkRef.BlockTransform)
                    Dim attColl As AttributeCollection = oAttRef.AttributeCollection
                    Dim attref As AttributeReference
                    Dim id As ObjectId
                    For Each id In attColl
                        attref = otrans.GetObject(id, OpenMode.ForRead)
                        If attref.Tag = "PORT_NAME" Then
                            ' The name is compared upper-cased, so only upper-case values in
                            ' portsPositionDict can match.
                            If portsPositionDict.ContainsValue(attref.TextString.ToUpper) Then
                                For Each value As String In polyLineList.Values
                                    ' polyLineList values have the form end@portname, for example
                                    ' "StartPoint@P1"; field 1 is compared to the attribute text
                                    ' ignoring case.
                                    Dim pline As String() = value.Split(New [Char]() {"@"})
                                    Dim StrVal As String = pline(1)

                                    If StrVal.ToUpper = attref.TextString.ToUpper Then
                                        reDrawConnections(otrans, polyLineList, value, oPtInsert)
                                        ' Leaving the loop right after the call matters:
                                        ' reDrawConnections removes the entry from polyLineList,
                                        ' and further enumeration of its Values after that change
                                        ' would throw.
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the first key whose value equals strVal is changed; the polyline is opened for read and
    ''' upgraded only once found, and the new vertex takes X and Y from position, so its Z is
    ''' ignored.
    ''' </summary>
    Private Sub reDrawConnections(ByVal otrans As Transaction, ByVal ListColl As Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, String), ByVal strVal As String, ByVal position As Point3d)
        For Each a As ObjectId In ListColl.Keys
            If ListColl.Item(a) = strVal Then
                Dim pline As String() = strVal.Split(New [Char]() {"@"})
                Dim Polylin As Polyline = CType(otrans.GetObject(a, OpenMode.ForRead), Polyline)
                ' A first field of "StartPoint" moves vertex 0; any other value moves the last
                ' vertex, e.g. index 4 on a five-vertex polyline.
                If pline(0) = "StartPoint" Then
                    Polylin.UpgradeOpen()
                    Polylin.SetPointAt(0, New Point2d(position.X, position.Y))
                Else
                    Polylin.UpgradeOpen()
                    Polylin.SetPointAt((Polylin.NumberOfVertices - 1), New Point2d(position.X, position.Y))
                End If
                ' Removing the entry keeps a port from redrawing the same connection twice, and
                ' the Exit For below stops enumeration of a dictionary that has just changed when
                ' ListColl is polyLineList, as at its call site.
                polyLineList.Remove(a)
                CCommand.ChangeToRightAngleConnections(oActiveDocument, Polylin)
                Polylin.Dispose()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' IsSelected controls both the display mode and whether a Custom entry is forced into the
    ''' settings; the Edit and Delete buttons are enabled only in that mode.
    ''' </summary>
    Public Sub PopulatePortImages(Optional ByVal IsSelected As Boolean = False, Optional ByVal SelectedDrawingName As String = "")

        Try

            Dim oCUtility As New CUtility
            DrawingSettings = CUtility.ReadData(oActiveDocument)

            Dim oPortBalloons As New System.Collections.ObjectModel.Collection(Of String)
            Dim BalloonsArray() As String
            Dim ImagePath As String

            'Collect all update balloons addefd by Admin
            If Not DrawingSettings.PortSymbol.ToUpper.Contains("CUSTOM") And IsSelected = True Then
                ' Appending ";Custom" and saving persists the choice, so later calls find CUSTOM
                ' and do not append it again.
                DrawingSettings.PortSymbol = DrawingSettings.PortSymbol & "" & ";Custom"
                CUtility.SaveData(DrawingSettings, oActiveDocument)
            End If

            ' PortSymbol is a semicolon-separated list of shape names; an empty setting yields one
            ' empty element, which falls back to Circle. For example, "Circle;Oval" produces four
            ' entries.
            BalloonsArray = DrawingSettings.PortSymbol.Split(";")
            If String.IsNullOrEmpty(BalloonsArray(0)) Then BalloonsArray(0) = "Circle"
            Try
                For i As Integer = 0 To BalloonsArray.Length - 1
                    If BalloonsArray(i).ToUpper = "Circle".ToUpper Then
                        ' Each built-in shape adds two entries in the form @name@folder, the
                        ' second being the variant with a trailing 1.
                        oPortBalloons.Add("@00148Circle@\Miscellaneous Symbols")
                        oPortBalloons.Add("@00148Circle1@\Miscellaneous Symbols")
                    ElseIf BalloonsArray(i).ToUpper = "DoubleLine".ToUpper Then
                        oPortBalloons.Add("@00148D Line@\Miscellaneous Symbols")
                        oPortBalloons.Add("@00148D Line1@\Miscellaneous Symbols")
                    ElseIf BalloonsArray(i).ToUpper = "Oval".ToUpper Then
                        oPortBalloons.Add("@00148Elipse@\Miscellaneous Symbols")
                        oPortBalloons.Add("@00148Elipse1@\Miscellaneous Symbols")
                    ElseIf BalloonsArray(i).ToUpper = "Rectangle".ToUpper Then
                        oPortBalloons.Add("@00148Rectangle@\Miscellaneous Symbols")
                        oPortBalloons.Add("@00148Rectangle1@\Miscellaneous Symbols")
                    ElseIf BalloonsArray(i).ToUpper = "Square".ToUpper Then
                        oPortBalloons.Add("@00148Square@\Miscellaneous Symbols")
                        oPortBalloons.Add("@00148Square1@\Miscellaneous Symbols")
                    ElseIf BalloonsArray(i).ToUpper = "Custom".ToUpper Then
                        ImagePath = oCUtility.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\dwg"
                        If Directory.Exists(ImagePath) Then
                            Dim oDirectory As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(ImagePath)
                            Dim oFileInfo() As FileInfo = oDirectory.GetFiles
                            For j As Integer = 0 To oFileInfo.Length - 1
                                ' Every file whose name contains ".dwg" (case-sensitive) is added
                                ' by its name without extension, using the Custom subfolder
                                ' instead of a fixed name.
                                If oFileInfo(j).Name.Contains(".dwg") Then oPortBalloons.Add("@" & oFileInfo(j).Name.Replace(oFileInfo(j).Extension, "") & "@\Miscellaneous Symbols\Custom")
                            Next
                        End If
                    End If
                Next
            Catch
            End Try

            ' A VB array bound is its upper index, so this array has Count + 1 slots and the last
            ' one stays Nothing.
            Dim oSymbolArray(oPortBalloons.Count) As String
            For i As Integer = 0 To oPortBalloons.Count - 1
                oSymbolArray(i) = oPortBalloons(i)
            Next

            ListViewPort.SearchedFrom = "Port"
            If Not IsSelected Then
                ListViewPort.DisplaySymbols(oCUtility.SymbolLibraryPath, oSymbolArray, False, "")
            Else
                If SelectedDrawingName.Equals("") = True Then
                    ListViewPort.DisplaySymbols(oCUtility.SymbolLibraryPath, oSymbolArray, True, "")
                Else
                    ListViewPort.DisplaySymbols(oCUtility.SymbolLibraryPath, oSymbolArray, True, SelectedDrawingName)
                End If
                Btn_EditPort.Enabled = True
                Btn_DeletePort.Enabled = True
            End If
            oCUtility = Nothing

        Catch ae As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ae.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns byte Num of a 24-bit colour value: 1 is the low byte, 2 the middle, 3 the high.
    ''' Example: 1193046 (0x123456) with Num 2 gives 1193046 \ 256 = 4660, and 4660 And 255 = 52
    ''' (0x34). Values of 16777216 or more are reduced by 2^24 per recursion until they fit.
    ''' </summary>
    Private Shared Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer

        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
            Return CType((RGBVal \ 256 ^ (Num - 1)) And 255, Integer)
        Else
            Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function
    Private Sub PopulatePortTypeList()

        Dim oCUtility As New CUtility
        DrawingSettings = CUtility.ReadData(oActiveDocument)
        Dim portType As String = DrawingSettings.DefaultPortType
        oCUtility = Nothing

        ' An empty default port type falls back to SAE Flange before being matched against the
        ' database list.
        If portType = "" Then portType = "SAE Flange"

        Dim oExternal As New ExternalPortData

        Dim oDTDrawingData As DataTable = oExternal.GetPortType
        If Not oExternal Is Nothing Then
            oExternal.Dispose()
            oExternal = Nothing
        End If

        Dim PortTypeAvailable As Boolean

        If Not oDTDrawingData Is Nothing Then
            For i As Integer = 0 To oDTDrawingData.Rows.Count - 1
                ' The first column of each row is both the combo item and the value compared,
                ' ignoring case, with the default type; the grid's type row is set only when that
                ' default exists in the list.
                ComboPortType.Items.Add(oDTDrawingData.Rows(i)(0))

                If UCase(portType) = UCase(oDTDrawingData.Rows(i)(0)) Then
                    PortTypeAvailable = True
                End If
            Next
        End If

        If PortTypeAvailable Then
            DataGridPort.Rows(2).Cells(1).Value = portType
        End If
        PortDataRefresh()

    End Sub
    Private Sub PortDataRefresh()

        ' ClearingPortData suppresses refreshes, and an empty type combo leaves nothing to query.
        If ClearingPortData Then
            Exit Sub
        End If

        If ComboPortType.Text = String.Empty Then
            Exit Sub
        End If
        DataGridPort.Rows(2).Cells(1).Value = ComboPortType.Text
        Dim PortType As String = CStr(DataGridPort.Rows(2).Cells(1).Value)
        Dim PressureLine As Boolean = RadPressureLine.Checked
        Dim Pressure As String = CStr(DataGridPort.Rows(0).Cells(1).Value)
        Dim Flow As String = CStr(DataGridPort.Rows(1).Cells(1).Value)

        ' Empty pressure or flow is accepted; a non-numeric value is reported, cleared from its
        ' row and stops the refresh, so the size list keeps its previous contents.
        If Pressure = "" Then
        ElseIf Not IsNumeric(Pressure) Then
            MsgBox(resManager.GetString("EnterNumericValueForPressure"), vbOKOnly, MsgCaption)
            DataGridPort.Rows(0).Cells(1).Value = String.Empty
            Exit Sub
        End If

        If Flow = "" Then
        ElseIf Not IsNumeric(Flow) Then
            MsgBox(resManager.GetString("EnterNumericValueForFlow"), vbOKOnly, MsgCaption)
            DataGridPort.Rows(1).Cells(1).Value = String.Empty
            Exit Sub
        End If

        DrawingSettings = CUtility.ReadData(oActiveDocument)

        Dim oExternal As New ExternalPortData

        ' Pressure sits at index 1 and flow at index 4, with the names RatedPressure and
        ' PressureLineMaxFlow at indexes 10 and 13; this layout is what GetConvertedValue
        ' receives.
        Dim oConvertValues() As String = New String() {"", Pressure, "", "", Flow, "", "", "", "", "", "RatedPressure", "", "", "PressureLineMaxFlow", ""}
        GetConvertedValue(oExternal, oConvertValues, False)

        Dim oDrawingData As DataTable = oExternal.GetPortSizeData(PressureLine, PortType, Pressure, 0, DrawingSettings.DrawingUnit)
        If Not oExternal Is Nothing Then
            oExternal.Dispose()
            oExternal = Nothing
        End If

        If Not oPortSizeList Is Nothing Then
            oPortSizeList = Nothing
        End If
        ComboPortSize.Items.Clear()
        ComboPortSize.Text = String.Empty

        ' The size list is rebuilt on every refresh, so entries from an earlier port type never
        ' remain in ComboPortSize.
        oPortSizeList = New CPortSizeList

        If Not oDrawingData Is Nothing Then
            For i As Integer = 0 To oDrawingData.Rows.Count - 1
                oPortSizeList.AddItem()
                oPortSizeList.ID = CInt(oDrawingData.Rows(i)("PortSizeID"))
                oPortSizeList.CavityFootprintName = ""
                oPortSizeList.Description = CStr(oDrawingData.Rows(i)("Description"))
                oPortSizeList.MaxPressurePSI = CStr(oDrawingData.Rows(i)("RatedPressure"))
                oPortSizeList.PortSize = CStr(oDrawingData.Rows(i)("PortSize"))
                oPortSizeList.PortType = PortType
                oPortSizeList.PressureMaxFlowGPM = CStr(oDrawingData.Rows(i)("PressureLineMaxFlow"))
                oPortSizeList.ReturnMaxFlowGPM = CStr(oDrawingData.Rows(i)("ReturnLineMaxFlow"))
                oPortSizeList.CavityFootprintName = CStr(oDrawingData.Rows(i)("CavityName"))
                oPortSizeList.Mounting = oDrawingData.Rows(i)("Mounting").ToString()

                oPortSizeList.NominalID = oDrawingData.Rows(i)("NominalID").ToString
                oPortSizeList.WithOring = CBool(oDrawingData.Rows(i)("WithOring"))
                oPortSizeList.WithThroughBoltHoles = CBool(oDrawingData.Rows(i)("WithThroughBoltHoles"))
            Next
        End If

        ' Sorting by flow before the combo is filled keeps combo position i aligned with list
        ' Index i + 1.
        oPortSizeList.SortAscOnFlow()

        ' Index is 1-based and is set before each PortSize read, so the combo items follow the
        ' sorted list order.
        For Index As Integer = 1 To oPortSizeList.Count
            oPortSizeList.Index = Index
            ComboPortSize.Items.Add(oPortSizeList.PortSize)
        Next

        If ComboPortType.Text <> String.Empty Then
            Dim idx As Integer = 1
            If Flow <> String.Empty Then
                ' The indexer takes the line kind and a flow, with 0 when flow is empty, and
                ' returns a 1-based position; 0 or less means no size fits and the size row is
                ' cleared.
                idx = oPortSizeList(PressureLine, CDbl(Flow))
            Else
                idx = oPortSizeList(PressureLine, 0)
            End If
            oPortSizeList.Index = idx

            If ComboPortSize.Items.Count > 0 Then
                If idx > 0 Then
                    ' idx - 1 converts to the combo's 0-based items, e.g. idx 3 selects Items(2).
                    DataGridPort.Rows(3).Cells(1).Value = ComboPortSize.Items(idx - 1).ToString
                    ComboPortSize.Text = ComboPortSize.Items(idx - 1).ToString
                Else
                    DataGridPort.Rows(3).Cells(1).Value = String.Empty
                End If
            Else
                DataGridPort.Rows(3).Cells(1).Value = String.Empty
            End If

            DataGridPort.Rows(4).Cells(1).Value = String.Empty
            If oPortSizeList.Count > 0 Then
                ' Description comes from the item selected by Index, i.e. the size chosen above.
                DataGridPort.Rows(4).Cells(1).Value = oPortSizeList.Description
            Else
                DataGridPort.Rows(4).Cells(1).Value = String.Empty
            End If
        End If

        ' The type combo is hidden once its value has been copied into grid row 2.
        ComboPortType.Visible = False
    End Sub
    Private Sub ComboPortSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPortSize.SelectedIndexChanged
        ' Row 3 takes the combo text even when nothing is selected; the description is updated
        ' only for a real selection, converting the 0-based SelectedIndex to the list's 1-based
        ' Index.
        DataGridPort.Rows(3).Cells(1).Value = ComboPortSize.Text
        If ComboPortSize.SelectedIndex < 0 Then Exit Sub
        oPortSizeList.Index = ComboPortSize.SelectedIndex + 1
        DataGridPort.Rows(4).Cells(1).Value = oPortSizeList.Description

        If ComboPortSize.Tag <> ComboPortSize.Text Then
            Err.Clear()
        End If

        ComboPortSize.Visible = False

    End Sub
    Private Sub ComboPortType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPortType.SelectedIndexChanged
        DataGridPort.Rows(2).Cells(1).Value = ComboPortType.Text
        ' Changing the type reruns the whole refresh, which reloads the size list and picks a size
        ' again from the current flow.
        PortDataRefresh()

        If ComboPortType.Tag <> ComboPortType.Text Then
            Err.Clear()
        End If
    End Sub


End Class
