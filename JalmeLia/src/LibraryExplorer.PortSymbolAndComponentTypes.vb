' Runs the LibraryExplorer's port list and component-type combos inside AutoCAD. A double-click or
' drop on the port list stores the chosen symbol, grid values and insertion mode in shared fields
' through SetPortData, then sends InsertExtPort, whose handler InsertPortSymbol reads those fields
' inside a transaction and regenerates the entities that CCom.SelectPolygonCrossing returns for
' the new port. AlignPortWithEnvelope moves and rotates a placed port block onto an envelope
' polyline, lays out its attributes through setAttibuteAlignment, labels nested PORT blocks INT or
' EXT and records the link in EnvelopeData XData. The remaining methods fill the component-type
' combos from local or online data and keep the user's previous choice.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports System.Data.SqlClient
Imports HyDrawLibraryManager_Utility
Imports System.Data.OleDb
Imports System.Text
Imports Autodesk.AutoCAD.Runtime
Imports HyDraw_UnitConverter
Imports HyDrawCAD_CommonFunction

#If GRXCRX=1 Then
Imports Autodesk.AutoCAD.Windows
#End If

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Add is enabled on every click. Delete and Edit are enabled only when a symbol is selected
    ''' and IsHyDrawPort returns False, so ports for which it returns True can be added but not
    ''' edited or deleted from here.
    ''' </summary>
    Private Sub ListViewPort_ControlListViewClick(ByVal sender As Object, _
                                                  ByVal SymbolSelected As Boolean, _
                                                  ByVal DWGSymbolExist As Boolean) _
                                                  Handles ListViewPort.ControlListViewClick

        Btn_AddPort.Enabled = True
        If SymbolSelected Then
            If Not IsHyDrawPort() Then
                Btn_DeletePort.Enabled = True
                Btn_EditPort.Enabled = True
            Else
                Btn_DeletePort.Enabled = False
                Btn_EditPort.Enabled = False
            End If

        Else
            Btn_DeletePort.Enabled = False
            Btn_EditPort.Enabled = False
        End If
    End Sub



    ''' <summary>
    ''' Every field InsertPortSymbol reads is set before SendCommand, because the command runs later
    ''' from AutoCAD's queue and sees only these shared fields. AskForSymbolInsertionPoint True,
    ''' with SymbolInsertionPoint reset to the default point, marks that no location came with this
    ''' request.
    ''' </summary>
    Private Sub ListViewPort_SymbolDoubleClick(ByVal imgName As String) Handles ListViewPort.SymbolDoubleClick

        ExternalPortSymbolName = imgName
        SetPortData()
        isMiddlechecked = ChkMiddleAligned.CheckState
        AskForSymbolInsertionPoint = True
        SymbolInsertionPoint = Nothing

        ' TextSymbolReplace is cleared first so an unchecked replace box never carries over
        ' earlier replacement info. Only a checked box fills it from GetReplaceSymbolInfo.
        TextSymbolReplace = String.Empty
        If ChkReplacePort.Checked = False Then
            TextSymbolReplace = String.Empty
        Else
            TextSymbolReplace = GetReplaceSymbolInfo()
        End If
        ' AutoCAD's main window gets focus before the command is sent, so the command is issued
        ' with the drawing window active rather than this control.
        SetFocus(Core.Application.MainWindow.Handle)
        SendCommand("InsertExtPort")

    End Sub

    ''' <summary>
    ''' This is the drop form of the double-click path. The drop point becomes SymbolInsertionPoint
    ''' and AskForSymbolInsertionPoint is False, so the command receives a fixed location.
    ''' </summary>
    Private Sub ListViewPort_SymbolDroped(ByVal SymbolFileName As String, _
                                            ByVal Point As Geometry.Point3d) Handles ListViewPort.SymbolDroped

        ExternalPortSymbolName = SymbolFileName
        isMiddlechecked = ChkMiddleAligned.CheckState
        AskForSymbolInsertionPoint = False
        SymbolInsertionPoint = Point
        SetPortData()
        SetFocus(Core.Application.MainWindow.Handle)
        SendCommand("InsertExtPort")
    End Sub


    ''' <summary>
    ''' Copies the port name and grid values into the shared fields that InsertPortSymbol uses.
    ''' ClearingPortData stays True from start to end, across ClearPortSelection and the checkbox
    ''' reset.
    ''' </summary>
    Private Sub SetPortData()
        ClearingPortData = True
        ' The clear-data choice is captured before ChkClearData is unchecked below, so
        ' InsertPortSymbol still sees the user's choice through ClearPortData after the box is
        ' reset.
        ClearPortData = ChkClearData.Checked
        ExternalPortItemID = TxtPortName.Text.Trim
        ' A NullReferenceException while reading the grid is swallowed. Whichever of the two
        ' fields was not yet assigned keeps its earlier value.
        Try
            ' Row 0 holds pressure and row 1 flow, both in column 1. An empty cell gives an empty
            ' value, not the previous port's.
            ExternalPortOpPressure = Convert.ToString(Me.DataGridPort.Rows(0).Cells(1).Value)
            ExternalPortFlow = Convert.ToString(Me.DataGridPort.Rows(1).Cells(1).Value)
        Catch ex As NullReferenceException

        End Try
        ' The selection and the checkbox are reset only after their values were read above, so the
        ' next insertion starts cleared unless the user ticks the box again.
        If ChkClearData.Checked = True Then
            ClearPortSelection()
            ChkClearData.Checked = False
        End If
        ClearingPortData = False

    End Sub

    ''' <summary>
    ''' Runs when SendCommand issues InsertExtPort. Nothing happens without a symbol name or when
    ''' the license check fails.
    ''' </summary>
    <CommandMethod("InsertExtPort")> _
    Public Sub InsertPortSymbol()
        If ExternalPortSymbolName = String.Empty Then Exit Sub

        Dim oLicenseCheck As HyDrawCAD2021_LicenseCheck.CLicenseCheck
        oLicenseCheck = New HyDrawCAD2021_LicenseCheck.CLicenseCheck
        Dim LicenseMessage As String = ""
        If Not oLicenseCheck.CheckLicenseOnCommandRun(LicenseMessage) Then
            oLicenseCheck = Nothing
            Exit Sub
        End If
        oLicenseCheck = Nothing

        ' PortID stays ObjectId.Null unless InsertPort returns, so a failed insertion skips the
        ' regeneration step below.
        Dim PortID As ObjectId = Nothing
        ' InsertPort runs inside this transaction. The replace box is unchecked and the size list
        ' dropped only on the success path before Commit; an AutoCAD runtime exception from
        ' InsertPort aborts the transaction before either is changed.
        Using acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
            Try
                PortID = InsertPort()
                ChkReplacePort.Checked = False
                If ClearPortData Then
                    oPortSizeList = Nothing
                End If
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
        End Using

        ' After the commit, the entities returned by CCom.SelectPolygonCrossing for the new port
        ' are regenerated.
        If Not PortID.IsNull Then
            Dim CCom As CCommand
            CCom = New CCommand(oActiveDocument)
            Dim oIdCollection As ObjectIdCollection = CCom.SelectPolygonCrossing(PortID)
            RegenEntity(oIdCollection)
            CCom = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Places a port block on an envelope polyline given by its handle and records the link.
    ''' GetPortAlignmentOption supplies the code (0 top, 1 bottom, 2 right, 4 left). The block is
    ''' then moved and rotated, its attributes laid out, nested PORT blocks labelled, XData attached
    ''' and the polyline flagged for redraw, all in one transaction. An AutoCAD runtime exception
    ''' shows its message and aborts everything.
    ''' </summary>
    Private Sub AlignPortWithEnvelope(ByVal AlignMiddle As Boolean, _
                                  ByVal SelectedLineHandle As Handle, _
                                  ByVal PortSymbol As BlockReference)
        Dim Index As Integer = 0
        Using acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
            Try

                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                Dim SelectedLineProtPSId As ObjectId
                Dim SelectedLineProtP As Polyline
                Dim SelectedPortPoint As Geometry.Point3d
                Dim MaxSym, MinSym As Geometry.Point3d
                Dim RotationAngle As Integer
                Dim Alignment As Integer
                With oActiveDocument.Database
                    ' The handle is resolved with createIfNotFound False and identifier 0, so it
                    ' must name an existing object in this database. The object is then opened as
                    ' a Polyline.
                    SelectedLineProtPSId = .GetObjectId(False, SelectedLineHandle, Index)
                    SelectedLineProtP = acTrans.GetObject(SelectedLineProtPSId, OpenMode.ForRead)

                    SelectedPortPoint = PortSymbol.Position
                    ' The value 5 matches none of the codes below. If the call returns 5 or any
                    ' other value outside 0, 1, 2 and 4, no attribute is moved and no PORT_TYPE is
                    ' set.
                    Alignment = 5
                    Dim CCom As CCommand

                    CCom = New CCommand(oActiveDocument)
                    ' RotationAngle starts at 0 and SelectedPortPoint starts at the block's
                    ' position. The code below uses whatever values they hold after this call.
                    Alignment = CCom.GetPortAlignmentOption(SelectedLineProtPSId, SymbolInsertionPoint, PortSymbol, SelectedPortPoint, RotationAngle)

                    ' Middle alignment centres the best-fit extents on the port point, with Z
                    ' forced to 0. Extents (10,20)-(14,26) give a middle of (12,23), and a port
                    ' point of (50,40) moves the block by (38,17). The move comes before the
                    ' rotation, so the final centre depends on where RotateSymbol pivots.
                    If AlignMiddle = True Then

                        MaxSym = PortSymbol.GeometryExtentsBestFit.MaxPoint
                        MinSym = PortSymbol.GeometryExtentsBestFit.MinPoint
                        Dim PortMiddle As New Geometry.Point3d(MinSym.X + (MaxSym.X - MinSym.X) / 2, _
                                                               MinSym.Y + (MaxSym.Y - MinSym.Y) / 2, 0)

                        PortSymbol.TransformBy(Geometry.Matrix3d.Displacement(PortMiddle.GetVectorTo(SelectedPortPoint)))

                        acBlkTbl = acTrans.GetObject(oActiveDocument.Database.BlockTableId, OpenMode.ForWrite)
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        If Not RotationAngle.Equals(0) Then

                            Call CCommand.RotateSymbol(acTrans, PortSymbol, RotationAngle)
                            MaxSym = PortSymbol.GeometryExtentsBestFit.MaxPoint
                            MinSym = PortSymbol.GeometryExtentsBestFit.MinPoint
                        Else

                            Call CCommand.RotateSymbol(acTrans, PortSymbol, RotationAngle)

                        End If


                    Else
                        ' Here the rotation comes first and the insertion point is then moved onto
                        ' the port point. Position therefore ends equal to SelectedPortPoint,
                        ' whatever pivot RotateSymbol uses.
                        If Not RotationAngle.Equals(0) Then
                            Call CCommand.RotateSymbol(acTrans, PortSymbol, RotationAngle)
                        End If
                        PortSymbol.Position = PortSymbol.Position.TransformBy(Geometry.Matrix3d.Displacement(PortSymbol.Position.GetVectorTo(SelectedPortPoint)))

                    End If
                    CCom = Nothing

                    ' Must run after the block is placed, because setAttibuteAlignment lays
                    ' attributes out against the block's current extents.
                    Call setAttibuteAlignment(acTrans, PortSymbol, Alignment)  '0=Top;1==Bottom;2=Right;4=left
                    Dim BlkTableRecBTR As BlockTableRecord
                    ' Each nested reference named PORT (in any case) inside the port's block
                    ' definition gets its PORT_TYPE attribute set. The attributes edited belong to
                    ' the nested reference in the definition, not to PortSymbol's own collection.
                    BlkTableRecBTR = acTrans.GetObject(PortSymbol.BlockTableRecord, OpenMode.ForRead)

                    ' Check the block name, to see whether it's
                    ' equal to the one we're searching for

                    Dim AcBlkRef As BlockReference
                    Dim AcPort As AttributeReference
                    Dim en As DBObject
                    For Each EntID As ObjectId In BlkTableRecBTR
                        en = acTrans.GetObject(EntID, OpenMode.ForRead)
                        If TypeOf (en) Is BlockReference Then
                            AcBlkRef = en
                            If AcBlkRef.Name.ToUpper = "PORT" Then
                                With AcBlkRef
                                    Dim PortPoint As New Geometry.Point3d
                                    Dim iLoc As Geometry.Point3d
                                    Dim attColl As AttributeCollection
                                    'get the location of Port block
                                    iLoc = .Position
                                    ' The nested position is in block coordinates, so
                                    ' BlockTransform maps it into the drawing for comparison with
                                    ' SelectedPortPoint.
                                    PortPoint = iLoc.TransformBy(PortSymbol.BlockTransform)
                                    attColl = .AttributeCollection

                                    For Each AttID As ObjectId In attColl
                                        AcPort = acTrans.GetObject(AttID, OpenMode.ForWrite)
                                        If AcPort.Tag.ToUpper = "PORT_TYPE" Then
                                            ' A point is INT when it lies below SelectedPortPoint
                                            ' for top, above it for bottom, right of it for right
                                            ' and left of it for left; all other points are EXT,
                                            ' including equal coordinates. For top with
                                            ' SelectedPortPoint.Y = 100, a PORT at Y = 98 is INT
                                            ' and one at Y = 100 is EXT.
                                            If Alignment = 0 Then  'Top
                                                If PortPoint.Y < SelectedPortPoint.Y Then
                                                    AcPort.TextString = "INT"
                                                Else
                                                    AcPort.TextString = "EXT"
                                                End If
                                            ElseIf Alignment = 1 Then   ' Bottom
                                                If PortPoint.Y > SelectedPortPoint.Y Then
                                                    AcPort.TextString = "INT"
                                                Else
                                                    AcPort.TextString = "EXT"
                                                End If
                                            ElseIf Alignment = 2 Then  'Right
                                                If PortPoint.X > SelectedPortPoint.X Then
                                                    AcPort.TextString = "INT"
                                                Else
                                                    AcPort.TextString = "EXT"
                                                End If
                                            ElseIf Alignment = 4 Then 'Left
                                                If PortPoint.X < SelectedPortPoint.X Then
                                                    AcPort.TextString = "INT"
                                                Else
                                                    AcPort.TextString = "EXT"
                                                End If

                                            End If
                                        End If

                                    Next
                                End With
                            End If
                        End If


                    Next
                    ' XData codes 1040 to 1042 take a Double, so the whole-degree angle is
                    ' converted, and so are the alignment code and the middle flag (1 or 0).
                    Dim Angle As Double = CDbl(RotationAngle)


                    ' Group 1001 must name a registered application, so the EnvelopeData table
                    ' entry is added below when missing, before the XData is assigned. The 1000
                    ' entry stores the polyline handle as text.
                    Dim resBuf As New ResultBuffer
                    resBuf.Add(New TypedValue(1001, "EnvelopeData"))
                    resBuf.Add(New TypedValue(1000, SelectedLineHandle.ToString()))
                    resBuf.Add(New TypedValue(1040, CDbl(Alignment)))
                    resBuf.Add(New TypedValue(1041, If(AlignMiddle, 1.0, 0.0)))
                    resBuf.Add(New TypedValue(1042, Angle))

                    Dim acRegAppId As ObjectId = oActiveDocument.Database.RegAppTableId
                    Dim acRegAppTbl As RegAppTable = acRegAppId.GetObject(OpenMode.ForWrite)
                    ' resBuf.AsArray(0).Value is the EnvelopeData name from the buffer's first
                    ' entry.
                    If acRegAppTbl.Has(resBuf.AsArray(0).Value) = False Then
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = resBuf.AsArray(0).Value
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If


                    ' Assigning XData replaces the block's existing EnvelopeData entries with this
                    ' buffer.
                    PortSymbol.XData = resBuf

                    ' The polyline was opened only for read. It is upgraded just long enough to
                    ' record a graphics change, so AutoCAD redraws it when the transaction
                    ' commits.
                    SelectedLineProtP.UpgradeOpen()
                    SelectedLineProtP.RecordGraphicsModified(True)
                    SelectedLineProtP.DowngradeOpen()
                    acTrans.Commit()
                End With
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
                acTrans.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Lays out PortSymbol's visible attributes around its best-fit extents for the given code;
    ''' invisible ones stay where they are. offPoint is half the text height. Top and bottom stack
    ''' the attributes away from the symbol, each one raising VInc by its height plus offPoint. With
    ''' MaxSym.Y = 10 and height 2, the first lower edge lands at 11 and the next at 14. Codes 2 and
    ''' 4 shift horizontally only.
    ''' </summary>
    Private Shared Sub setAttibuteAlignment(ByVal acTrans As Transaction, _
                                    ByVal PortSymbol As BlockReference, _
                                    ByVal Alignment As Integer)

        Dim MaxSym As Geometry.Point3d = PortSymbol.GeometryExtentsBestFit.MaxPoint
        Dim MinSym As Geometry.Point3d = PortSymbol.GeometryExtentsBestFit.MinPoint
        Dim VInc As Double = 0
        Dim HInc As Double = 0

        Dim PortAttributes As New Collection
        Dim attColl = PortSymbol.AttributeCollection
        For Each AttID As ObjectId In attColl
            Dim AcAttRef As AttributeReference = acTrans.GetObject(AttID, OpenMode.ForWrite)
            Try
                If AcAttRef.Invisible = False Then

                    Dim AttDBtext As DBText = AcAttRef
                    Dim ProtAttExt As Extents3d

                    ' Empty text has no usable extents, so a box six heights wide and one height
                    ' tall is built from Position. Height 2.5 at (0,0) gives (0,0)-(15,2.5).
                    If AcAttRef.TextString.Trim <> String.Empty Then
                        ProtAttExt = AcAttRef.GeometricExtents
                    Else
                        Dim P1 As Geometry.Point3d = New Geometry.Point3d(AttDBtext.Position.X + AttDBtext.Height * 6, AttDBtext.Position.Y + AttDBtext.Height, 0)
                        ProtAttExt = New Extents3d(AttDBtext.Position, P1)
                    End If
                    Dim TopPoint, BottomPoint, RightPoint, LeftPoint As Geometry.Point3d
                    Dim offPoint As Double = (AttDBtext.Height) / 2
                    If Alignment = 0 Then       'Top
                        Dim SourcePoint As Geometry.Point3d
                        SourcePoint = ProtAttExt.MinPoint
                        TopPoint = New Geometry.Point3d(SourcePoint.X, MaxSym.Y + (offPoint) + VInc, 0)

                        ' Moving AlignmentPoint is tried first. If that throws, Position is moved
                        ' by the same vector instead.
                        Try
                            AcAttRef.AlignmentPoint = AcAttRef.AlignmentPoint.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(TopPoint)))
                        Catch
                            AcAttRef.Position = AcAttRef.Position.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(TopPoint)))
                        End Try

                        VInc = VInc + AttDBtext.Height + offPoint

                    ElseIf Alignment = 1 Then   ' Bottom
                        Dim SourcePoint As Geometry.Point3d
                        SourcePoint = ProtAttExt.MaxPoint
                        BottomPoint = New Geometry.Point3d(SourcePoint.X, MinSym.Y - (offPoint) - VInc, 0)
                        Try
                            AcAttRef.AlignmentPoint = AcAttRef.AlignmentPoint.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(BottomPoint)))
                        Catch
                            AcAttRef.Position = AcAttRef.Position.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(BottomPoint)))
                        End Try
                        VInc = VInc + AttDBtext.Height + offPoint

                    ElseIf Alignment = 2 Then  'Right
                        ' Code 2 moves the text so that its right edge, plus two heights for empty
                        ' text, lands half a height left of the symbol's minimum X. With MinSym.X
                        ' = 20, height 2 and a right edge at 30, the text shifts by -11 in X and
                        ' keeps its Y.
                        Dim TagHInc As Double = 0
                        Dim SourcePoint As Geometry.Point3d
                        If AcAttRef.TextString.Trim = String.Empty Then
                            TagHInc = AttDBtext.Height * 2
                        End If

                        SourcePoint = ProtAttExt.MaxPoint
                        RightPoint = New Geometry.Point3d((SourcePoint.X) + TagHInc, ProtAttExt.MaxPoint.Y, 0)
                        LeftPoint = New Geometry.Point3d(MinSym.X - (offPoint), RightPoint.Y, 0)
                        Try
                            AcAttRef.AlignmentPoint = AcAttRef.AlignmentPoint.TransformBy(Geometry.Matrix3d.Displacement(RightPoint.GetVectorTo(LeftPoint)))
                        Catch
                            AcAttRef.Position = AcAttRef.Position.TransformBy(Geometry.Matrix3d.Displacement(RightPoint.GetVectorTo(LeftPoint)))
                        End Try

                    ElseIf Alignment = 4 Then 'Left
                        ' Code 4 moves the text's left edge to half a height right of the symbol's
                        ' maximum X and leaves Y unchanged.
                        Dim SourcePoint As Geometry.Point3d
                        SourcePoint = ProtAttExt.MinPoint
                        LeftPoint = New Geometry.Point3d(MaxSym.X + (offPoint), SourcePoint.Y, 0)
                        Try
                            AcAttRef.AlignmentPoint = AcAttRef.AlignmentPoint.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(LeftPoint)))
                        Catch
                            AcAttRef.Position = AcAttRef.Position.TransformBy(Geometry.Matrix3d.Displacement(SourcePoint.GetVectorTo(LeftPoint)))
                        End Try

                    End If
                End If

            Catch ex As System.Exception

            End Try
            ' A System.Exception on one attribute is swallowed so the rest are still processed.
            ' Every attribute, visible or not, is then downgraded back to read.
            AcAttRef.DowngradeOpen()

        Next
    End Sub


    ''' <summary>
    ''' Refills one combo from the data layer and restores the user's previous choice.
    ''' ErrorinConnection is set on a failed connection and is not cleared here, so later calls
    ''' return at once. IsSubsystem picks CombStackCategory, filled from column 1 of the subsystem
    ''' types, instead of CombCompType, filled from online or local data. Both lists start with an
    ''' "all" entry from resources at index 0.
    ''' </summary>
    Private Sub PopulateComponentType(ByVal ShowAllOption As Boolean, ByVal IsSubsystem As Boolean)
        If ErrorinConnection Then Exit Sub
        Dim str, str1 As String

        ' Both texts are read before the lists are cleared, because clearing would lose the
        ' current selection.
        str1 = Me.CombCompType.Text
        str = Me.CombStackCategory.Text 'subsytemType

        Dim oComponentData As HyDrawCAD_DataInterface.ComponentData
        oComponentData = New HyDrawCAD_DataInterface.ComponentData()
        If oComponentData.ErrorInConnection Then
            ErrorinConnection = True
        Else
            If IsSubsystem Then
                CombStackCategory.Items.Clear()
                CombStackCategory.Items.Add(resManager.GetString("AllSubSystemType"))
                oSubSystemType = oComponentData.GetComponentTypesWithSymbol(Applicationid, IsSubsystem)

                If Not oSubSystemType Is Nothing Then
                    Dim i, g As Integer
                    g = oSubSystemType.Rows.Count - 1
                    For i = 0 To g
                        CombStackCategory.Items.Add(oSubSystemType.Rows(i).Item(1))
                    Next i
                End If


                ' A non-blank previous text is reapplied. If it matches no item, SelectedIndex
                ' stays below 0 and is reset to the "all" entry.
                Try
                    If str.Trim <> String.Empty Then
                        CombStackCategory.Text = str
                    Else
                        Me.CombStackCategory.SelectedIndex = 0
                    End If
                    If Me.CombStackCategory.SelectedIndex < 0 Then
                        Me.CombStackCategory.SelectedIndex = 0
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Me.CombStackCategory.SelectedIndex = 0
                End Try
            Else
                CombCompType.Items.Clear()
                CombCompType.Items.Add(resManager.GetString("AllComponentTypes"))
                If rbVESTOnlineData.Checked Then
                    PopulateFPTComponentTypes()
                Else
                    PopulateLocalComponentTypes(oComponentData)
                End If

                Try

                    ' Here the previous text is reapplied only when the list contains it;
                    ' otherwise the "all" entry is chosen. Both conditions are evaluated because
                    ' And does not short-circuit.
                    If str1.Trim <> String.Empty And CombCompType.Items.Contains(str1) Then
                        CombCompType.Text = str1
                    Else
                        Me.CombCompType.SelectedIndex = 0
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Me.CombCompType.SelectedIndex = 0
                End Try

            End If

            If Not oComponentData Is Nothing Then
                oComponentData.Dispose()
                oComponentData = Nothing
            End If

        End If


    End Sub
    ''' <summary>
    ''' Fetches the online component groups once. FPTComponentsFetched is set True after the first
    ''' attempt even when nothing came back, so later calls never retry. The ComponentTypes table is
    ''' fetched only when the group table has more than one row; with exactly one row,
    ''' FPTComponentType keeps its earlier value.
    ''' </summary>
    Private Sub GetOnlineComponents(Optional ByVal IsFirstTime As Boolean = False)
        If FPTComponentsFetched = False Then
            Dim oComponentData As New HyDrawCAD_DataInterface.HyDrawComponentDataService
            FPTComponentGroup = oComponentData.GetCompTypeGroup(Applicationid, False, False, IsFirstTime)
            If FPTComponentGroup IsNot Nothing Then
                If FPTComponentGroup.Rows.Count > 1 Then
                    FPTComponentType = oComponentData.GetTableData("ComponentTypes")
                End If
            End If
            oComponentData = Nothing
            FPTComponentsFetched = True
        End If
    End Sub

End Class
