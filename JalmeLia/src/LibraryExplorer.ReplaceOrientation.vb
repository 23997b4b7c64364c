' Reorients a newly inserted replacement symbol so the named port it connects through faces the
' side given by PortAlignment, then rebuilds connections and resets the replace controls.
' GetDWGOrientationForReplace erases the old reference and finds the nested PORT block whose
' PORT_NAME equals the shared PortText. It outlines that port with a polyline and takes the first
' definition Line that crosses the outline once; GetPortAlignment turns that crossing and the port
' centre into a side name. The side is compared with PortAlignment, and ±90 degree rotations or
' the undoing of pending mirrors (SymFlipHorz, SymFlipVert) follow, each followed by a shift that
' keeps the insertion point or bounding-box centre in place. CheckPortPosition and
' CheckPortPositionTopBottom locate the same named port relative to a reference's bounding-box
' centre, and the main method clears PortText and the flip flags when it finishes.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Imports HydrawCAD_AddSymbol.CAddSymbol
Imports HyDrawCAD_AddSymbol
Imports HyDrawCAD_Keys
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_ExceptionCollector
Imports HyDrawCAD_LibraryManagerUtility
Imports HyDrawCAD_CommonFunction

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs inside the caller's transaction, so the erase and transforms persist only if the caller
    ''' commits it. The old symbol comes from the ReplaceSymbolObjectId field rather than a
    ''' parameter; SymbolObjId is the replacement already placed in the drawing.
    ''' </summary>
    Private Sub GetDWGOrientationForReplace(ByVal oTrans As Transaction, ByVal SymbolObjId As ObjectId)
        'Symbol Orientation

        Dim oInsertSymbol As New CInsertSymbol

        ' Opened for read and upgraded below, because deleting balloons and erasing both need
        ' write access.
        Dim oBlkRef As BlockReference = oTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)

        oInsertSymbol = Nothing

        oBlkRef.UpgradeOpen()
        oSymbolProperty.DeleteAllBalloons(oTrans, oBlkRef)

        ' Centre of the old symbol's best-fit extents with Z forced to 0: extents from (0,0) to
        ' (10,4) give (5,2,0). It is taken before the erase and later serves as the target the
        ' rotated replacement is moved to.
        Dim objModelSpace As Point3d, objModelSpace1 As Point3d, ModelVerticalSpaceNew As Point3d
        objModelSpace = CType(oBlkRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
        objModelSpace1 = CType(oBlkRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
        ModelVerticalSpaceNew = New Point3d((objModelSpace.X + objModelSpace1.X) / 2, (objModelSpace.Y + objModelSpace1.Y) / 2, 0)

        ' Erased only after its extents were read; from here on only the replacement reference is
        ' used.
        oBlkRef.Erase()

        Dim oCCommand As New CCommand
        Dim oPolyLine As Polyline
        Dim Vertspace As Point3d
        ' Opened for write because the rotate, mirror and displacement steps below modify it; the
        ' block definition is only read.
        Dim oSymblockRef As BlockReference = oTrans.GetObject(SymbolObjId, OpenMode.ForWrite)
        Dim BlkTblRec As BlockTableRecord = oTrans.GetObject(oSymblockRef.BlockTableRecord, OpenMode.ForRead)
        Dim oBlkEnt As DBObject = Nothing
        Dim ofBlkRef As BlockReference = Nothing
        Dim oBlkTableEnum As BlockTableRecordEnumerator = BlkTblRec.GetEnumerator()

        ' Starts as an empty polyline so the vertex count below tells whether a matching port was
        ' found.
        oPolyLine = New Polyline

        ' Scans the definition's entities in order for nested PORT blocks; the first one whose
        ' name attribute matches ends the scan.
        Do While oBlkTableEnum.MoveNext()
            oBlkEnt = oTrans.GetObject(oBlkTableEnum.Current, OpenMode.ForRead)
            If TypeOf oBlkEnt Is BlockReference Then


                ofBlkRef = oBlkEnt
                ' The name is compared in upper case, so any casing of PORT matches. Nested ports
                ' are read from the block definition, so their positions and extents are in
                ' definition coordinates, not world coordinates.
                If ofBlkRef.Name.ToUpper() = "PORT" Then


                    Dim objspace As Point3d, objspace1 As Point3d
                    ' Extents of the nested port in definition space; Vertspace is their centre
                    ' with Z set to 0 and is moved to world space only when the side is computed.
                    objspace = CType(ofBlkRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
                    objspace1 = CType(ofBlkRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
                    Vertspace = New Point3d((objspace.X + objspace1.X) / 2, (objspace.Y + objspace1.Y) / 2, 0)
                    Dim PortPosition As Point3d = ofBlkRef.Position
                    Dim SymPortRelPos As Point3d = PortPosition.TransformBy(oSymblockRef.BlockTransform)
                    Dim oAttribute As AttributeCollection = ofBlkRef.AttributeCollection
                    Dim VisibleAttributeId As ObjectId
                    For Each VisibleAttributeId In oAttribute
                        Dim VisibleAttributeRef = CType(oTrans.GetObject(VisibleAttributeId, OpenMode.ForRead), AttributeReference)

                        If VisibleAttributeRef.Tag.ToUpper() = "PORT_NAME" Then
                            ' Ports whose PORT_NAME is empty are skipped here, so an empty
                            ' PortText cannot match one; the Check functions below have no such
                            ' test.
                            If Not VisibleAttributeRef.TextString = String.Empty Then
                                If VisibleAttributeRef.TextString = PortText Then
                                    ' The polyline built from the port's extents and centre
                                    ' becomes the outline that definition lines are tested
                                    ' against.
                                    oPolyLine = CreatePolyline(objspace, objspace1, Vertspace)
                                    ' Exit Do leaves the outer Do loop from inside the For Each.
                                    ' The line search below then starts again from the first
                                    ' entity.
                                    Exit Do


                                End If

                            End If
                        End If

                    Next


                End If
            End If
        Loop

        ' When a port matched, the enumerator is restarted so every entity in the definition is
        ' tested. If no port matched, the enumerator is already exhausted and this loop does
        ' nothing.
        If oPolyLine.NumberOfVertices > 0 Then oBlkTableEnum = BlkTblRec.GetEnumerator()
        Do While oBlkTableEnum.MoveNext()
            oBlkEnt = oTrans.GetObject(oBlkTableEnum.Current, OpenMode.ForRead)
            ' Only Line entities count; arcs, polylines and nested blocks are ignored in this
            ' search.
            If TypeOf oBlkEnt Is Line Then
                Dim objLine As Line
                objLine = CType(oBlkEnt, Line)
                Dim oIntersectPointCol As New Point3dCollection
                ' The line and the polyline are both in definition coordinates, so the
                ' intersection is found there; OnBothOperands keeps only points lying on both.
                objLine.IntersectWith(oPolyLine, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, oIntersectPointCol, Nothing, Nothing)
                ' Only a line crossing the outline exactly once is used; lines meeting it twice or
                ' not at all are passed over, and the first qualifying line in definition order
                ' wins.
                If oIntersectPointCol.Count = 1 Then
                    Dim oIntersectPnt As Point3d = oIntersectPointCol(0)

                    ' Both points go to world space through the same BlockTransform, so the side
                    ' reflects the replacement's current rotation, scale and mirroring. If no line
                    ' qualifies, Alignment keeps whatever value it held before this call.
                    Alignment = Me.GetPortAlignment(oIntersectPnt.TransformBy(oSymblockRef.BlockTransform), Vertspace.TransformBy(oSymblockRef.BlockTransform))
                    Exit Do
                End If
            End If
        Loop

        ' GetPortAlignment yields Nothing when neither coordinate matches, and VB string
        ' comparison treats Nothing as equal to String.Empty, so that case also skips all
        ' reorientation. And evaluates both sides, which only means two plain comparisons here.
        If PortAlignment <> String.Empty And Alignment <> String.Empty Then

            ' When the port already faces the wanted side, only pending mirrors are undone:
            ' MirrorSymbol is called again with the same axis flag, and the flag is cleared so the
            ' mirror is not applied twice.
            If PortAlignment = Alignment Then

                If SymFlipHorz = True Then
                    Dim OrgPnt, MirrorPoint As Point3d
                    OrgPnt = New Point3d
                    OrgPnt = oSymblockRef.Position

                    oCCommand.MirrorSymbol(SymbolObjId, True)
                    MirrorPoint = New Point3d
                    MirrorPoint = oSymblockRef.Position
                    ' Position is read before and after the mirror; the vector from the later
                    ' point back to the saved one returns the insertion point to where it was, and
                    ' DisplaceBalloon gets the same matrix. For example, saved (10,5) and (-10,5)
                    ' after the mirror give a displacement of (20,0).
                    Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                    CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                    DisplaceBalloon(oTrans, oSymblockRef, displace)
                    SymFlipHorz = False
                End If
                If SymFlipVert = True Then
                    Dim OrgPnt, MirrorPoint As Point3d
                    OrgPnt = New Point3d
                    OrgPnt = oSymblockRef.Position

                    oCCommand.MirrorSymbol(SymbolObjId, False)
                    MirrorPoint = New Point3d
                    MirrorPoint = oSymblockRef.Position
                    Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                    CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                    DisplaceBalloon(oTrans, oSymblockRef, displace)
                    SymFlipVert = False
                End If
            Else
                ' Each outer branch handles one found side, and only the listed PortAlignment
                ' values act, so pairs such as found LEFT with wanted TOP, or any found RIGHT,
                ' leave the symbol as it is. Trim lets padded values match in these tests.
                If Alignment.Trim() = "BOTTOM" Then
                    If PortAlignment.Trim() = "LEFT" Then
                        Dim OrgPnt, RevPnt As Point3d
                        OrgPnt = New Point3d
                        OrgPnt = oSymblockRef.Position

                        ' The code treats a -90 turn as moving the port from BOTTOM to LEFT and
                        ' records that in Alignment below without measuring again; as with the
                        ' mirrors, the insertion point is then moved back to where it was before
                        ' the turn.
                        CCommand.RotateSymbol(oTrans, oSymblockRef, -90)

                        RevPnt = New Point3d
                        RevPnt = oSymblockRef.Position

                        Dim displace As Matrix3d = Matrix3d.Displacement(RevPnt.GetVectorTo(OrgPnt))
                        CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                        DisplaceBalloon(oTrans, oSymblockRef, displace)

                        ' Set directly rather than measured again; the untrimmed comparison that
                        ' follows holds only when PortAlignment has no padding.
                        Alignment = "LEFT"

                        If Alignment = PortAlignment Then
                            Dim objModel As Point3d, objModel1 As Point3d, ModelVertical As Point3d
                            objModel = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
                            objModel1 = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
                            ModelVertical = New Point3d((objModel.X + objModel1.X) / 2, (objModel.Y + objModel1.Y) / 2, 0)

                            ' The centre of the rotated replacement's extents is compared exactly
                            ' with the old symbol's centre; any difference moves the replacement
                            ' so the two centres coincide. For example, (7,3,0) against (5,2,0)
                            ' gives a displacement of (-2,-1,0).
                            If ModelVertical <> ModelVerticalSpaceNew Then

                                ' A pending vertical mirror is undone and its flag cleared before
                                ' the centre shift.
                                If SymFlipVert = True Then
                                    oCCommand.MirrorSymbol(SymbolObjId, False)
                                    SymFlipVert = False
                                End If
                                Dim displace1 As Matrix3d = Matrix3d.Displacement(ModelVertical.GetVectorTo(ModelVerticalSpaceNew))
                                CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace1)
                                DisplaceBalloon(oTrans, oSymblockRef, displace1)
                            End If
                        End If


                    ElseIf PortAlignment.Trim() = "RIGHT" Then
                        Dim OrgPnt, RevPnt As Point3d
                        OrgPnt = New Point3d
                        OrgPnt = oSymblockRef.Position

                        ' Matches the BOTTOM/LEFT case with the opposite turn: +90 is taken as
                        ' moving the port from BOTTOM to RIGHT, then the insertion point is
                        ' restored and, if PortAlignment matches exactly, the centres are aligned
                        ' as above.
                        CCommand.RotateSymbol(oTrans, oSymblockRef, 90)

                        RevPnt = New Point3d
                        RevPnt = oSymblockRef.Position
                        Dim displace As Matrix3d = Matrix3d.Displacement(RevPnt.GetVectorTo(OrgPnt))
                        CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                        DisplaceBalloon(oTrans, oSymblockRef, displace)

                        Alignment = "RIGHT"
                        If Alignment = PortAlignment Then

                            Dim objModel As Point3d, objModel1 As Point3d, ModelVertical As Point3d
                            objModel = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
                            objModel1 = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
                            ModelVertical = New Point3d((objModel.X + objModel1.X) / 2, (objModel.Y + objModel1.Y) / 2, 0)

                            If ModelVertical <> ModelVerticalSpaceNew Then
                                If SymFlipVert = True Then
                                    oCCommand.MirrorSymbol(SymbolObjId, False)
                                    SymFlipVert = False
                                End If
                                Dim displace1 As Matrix3d = Matrix3d.Displacement(ModelVertical.GetVectorTo(ModelVerticalSpaceNew))
                                CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace1)
                                DisplaceBalloon(oTrans, oSymblockRef, displace1)
                            End If
                        End If

                    ElseIf PortAlignment.Trim() = "TOP" Then
                        ' Found BOTTOM and wanted TOP are opposite sides; no rotation is done, and
                        ' only pending vertical then horizontal mirrors are undone, each with the
                        ' insertion point restored.
                        If SymFlipVert = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position

                            oCCommand.MirrorSymbol(SymbolObjId, False)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position
                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipVert = False
                        End If
                        If SymFlipHorz = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position

                            oCCommand.MirrorSymbol(SymbolObjId, True)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position
                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipHorz = False
                        End If

                    Else
                    End If
                ElseIf Alignment.Trim() = "TOP" Then
                    ' From TOP the turn directions are reversed: +90 is taken to reach LEFT and
                    ' -90 to reach RIGHT, followed by the same restore and centre alignment steps.
                    If PortAlignment.Trim() = "LEFT" Then

                        Dim OrgPnt, RevPnt As Point3d
                        OrgPnt = New Point3d
                        OrgPnt = oSymblockRef.Position

                        CCommand.RotateSymbol(oTrans, oSymblockRef, 90)

                        RevPnt = New Point3d
                        RevPnt = oSymblockRef.Position
                        Dim displace As Matrix3d = Matrix3d.Displacement(RevPnt.GetVectorTo(OrgPnt))
                        CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                        DisplaceBalloon(oTrans, oSymblockRef, displace)

                        Alignment = "LEFT"
                        If Alignment = PortAlignment Then
                            Dim objModel As Point3d, objModel1 As Point3d, ModelVertical As Point3d
                            objModel = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
                            objModel1 = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
                            ModelVertical = New Point3d((objModel.X + objModel1.X) / 2, (objModel.Y + objModel1.Y) / 2, 0)

                            If ModelVertical <> ModelVerticalSpaceNew Then
                                If SymFlipVert = True Then
                                    oCCommand.MirrorSymbol(SymbolObjId, False)
                                    SymFlipVert = False
                                End If
                                Dim displace1 As Matrix3d = Matrix3d.Displacement(ModelVertical.GetVectorTo(ModelVerticalSpaceNew))
                                CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace1)
                                DisplaceBalloon(oTrans, oSymblockRef, displace1)
                            End If
                        End If

                    ElseIf PortAlignment.Trim() = "RIGHT" Then
                        Dim OrgPnt, RevPnt As Point3d
                        OrgPnt = New Point3d
                        OrgPnt = oSymblockRef.Position

                        CCommand.RotateSymbol(oTrans, oSymblockRef, -90)

                        RevPnt = New Point3d
                        RevPnt = oSymblockRef.Position
                        Dim displace As Matrix3d = Matrix3d.Displacement(RevPnt.GetVectorTo(OrgPnt))
                        CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                        DisplaceBalloon(oTrans, oSymblockRef, displace)

                        Alignment = "RIGHT"
                        If Alignment = PortAlignment Then
                            Dim objModel As Point3d, objModel1 As Point3d, ModelVertical As Point3d
                            objModel = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MinPoint
                            objModel1 = CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).GeometryExtentsBestFit().MaxPoint
                            ModelVertical = New Point3d((objModel.X + objModel1.X) / 2, (objModel.Y + objModel1.Y) / 2, 0)

                            If ModelVertical <> ModelVerticalSpaceNew Then
                                If SymFlipVert = True Then
                                    oCCommand.MirrorSymbol(SymbolObjId, False)
                                    SymFlipVert = False
                                End If
                                Dim displace1 As Matrix3d = Matrix3d.Displacement(ModelVertical.GetVectorTo(ModelVerticalSpaceNew))
                                CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace1)
                                DisplaceBalloon(oTrans, oSymblockRef, displace1)
                            End If
                        End If
                    ElseIf PortAlignment.Trim() = "BOTTOM" Then
                        ' Opposite sides again, so only pending mirrors are undone, vertical
                        ' first.
                        If SymFlipVert = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position

                            oCCommand.MirrorSymbol(SymbolObjId, False)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position
                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipVert = False
                        End If
                        If SymFlipHorz = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position

                            oCCommand.MirrorSymbol(SymbolObjId, True)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position
                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipHorz = False
                        End If
                    Else
                    End If
                ElseIf Alignment.Trim() = "LEFT" Then
                    ' A port found at LEFT acts only when RIGHT is wanted, undoing pending
                    ' horizontal then vertical mirrors; found LEFT with TOP or BOTTOM wanted
                    ' changes nothing.
                    If PortAlignment.Trim() = "RIGHT" Then
                        If SymFlipHorz = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position

                            oCCommand.MirrorSymbol(SymbolObjId, True)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position

                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipHorz = False
                        End If
                        If SymFlipVert = True Then
                            Dim OrgPnt, MirrorPoint As Point3d
                            OrgPnt = New Point3d
                            OrgPnt = oSymblockRef.Position
                            oCCommand.MirrorSymbol(SymbolObjId, False)
                            MirrorPoint = New Point3d
                            MirrorPoint = oSymblockRef.Position
                            Dim displace As Matrix3d = Matrix3d.Displacement(MirrorPoint.GetVectorTo(OrgPnt))
                            CType(oSymblockRef, Autodesk.AutoCAD.DatabaseServices.Entity).TransformBy(displace)
                            DisplaceBalloon(oTrans, oSymblockRef, displace)
                            SymFlipVert = False
                        End If
                    Else
                    End If
                End If
            End If
        End If
        ' The flags and PortText are cleared on each normal path, including when no port matched,
        ' so the next replace starts with no pending flips and no port name.
        SymFlipHorz = False
        SymFlipVert = False
        PortText = String.Empty

        ' Connections are rebuilt only when polyLineList holds entries; oReplacedSymbol is set
        ' first, and ConnectionReCreation runs in the same transaction as the reorientation.
        If polyLineList.Count > 0 Then
            oReplacedSymbol = True
            ConnectionReCreation(oTrans, SymbolObjId)

        End If

        ' Turns replace mode off both in this control and in the view menu.
        TextSymbolReplace = String.Empty
        ChkReplaceSymbol.Checked = False
        LSviewMenuSymbol.ReplaceSymbol = False
        ' The handler is called directly with Nothing arguments. WinForms raises CheckedChanged
        ' only when the value changes, so this call makes the handler run even when the box was
        ' already unchecked.
        ChkReplaceSymbol_CheckedChanged(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Declared without a return type, so it returns Object: the String from IsPortTopBottom, or
    ''' String.Empty when no port matches. The centre comes from bref's extents in world space, and
    ''' each PORT position is moved to world space through bref's BlockTransform so both points
    ''' share one space.
    ''' </summary>
    Private Function CheckPortPositionTopBottom(ByVal bref As BlockReference, ByVal acTrans As Transaction)
        Dim posinfo As String = String.Empty
        Dim btr As BlockTableRecord = acTrans.GetObject(bref.BlockTableRecord, OpenMode.ForRead)
        Dim oDBObj As DBObject = Nothing
        Dim oBRef As BlockReference = Nothing
        Dim btrenum As BlockTableRecordEnumerator = btr.GetEnumerator()

        Dim objVetical As Point3d, objVetical1 As Point3d, Vertical As Point3d

        objVetical = bref.GeometryExtentsBestFit().MinPoint
        objVetical1 = bref.GeometryExtentsBestFit().MaxPoint
        Vertical = New Point3d((objVetical.X + objVetical1.X) / 2, (objVetical.Y + objVetical1.Y) / 2, 0)

        While btrenum.MoveNext()
            oDBObj = acTrans.GetObject(btrenum.Current, OpenMode.ForRead)
            If TypeOf oDBObj Is BlockReference Then
                oBRef = oDBObj
                If oBRef.Name.ToUpper() = "PORT" Then
                    Dim PortPosition As Point3d = oBRef.Position
                    Dim SymPortRelPos As Point3d = PortPosition.TransformBy(bref.BlockTransform)
                    Dim attcol As AttributeCollection = oBRef.AttributeCollection
                    Dim attId As ObjectId
                    For Each attId In attcol
                        Dim attref = CType(acTrans.GetObject(attId, OpenMode.ForRead), AttributeReference)

                        If attref.Tag.ToUpper() = "PORT_NAME" Then
                            ' There is no empty-text test here, so an empty PortText matches a
                            ' port whose PORT_NAME is empty.
                            If attref.TextString = PortText Then
                                posinfo = IsPortTopBottom(Vertical, SymPortRelPos)
                                ' Exit While leaves the enumeration from inside the For Each, so
                                ' the first matching port in definition order decides the result.
                                Exit While
                            End If
                        End If
                    Next
                End If
            End If
        End While
        Return posinfo
    End Function
    ''' <summary>
    ''' Same search as CheckPortPositionTopBottom, but classified with IsPortLeftRight and also
    ''' returning Object. There is no early exit, so when several ports share the name, the last one
    ''' in definition order sets the result.
    ''' </summary>
    Private Function CheckPortPosition(ByVal bref As BlockReference, ByVal acTrans As Transaction)
        Dim posinfo As String = String.Empty
        Dim btr As BlockTableRecord = acTrans.GetObject(bref.BlockTableRecord, OpenMode.ForRead)
        Dim oDBObj As DBObject = Nothing
        Dim oBRef As BlockReference = Nothing
        Dim btrenum As BlockTableRecordEnumerator = btr.GetEnumerator()

        Dim objHorizontal As Point3d, objHorizontal1 As Point3d, Horizontal As Point3d
        Dim Center As Point3d

        objHorizontal = bref.GeometryExtentsBestFit().MinPoint
        objHorizontal1 = bref.GeometryExtentsBestFit().MaxPoint
        Horizontal = New Point3d((objHorizontal.X + objHorizontal1.X) / 2, (objHorizontal.Y + objHorizontal1.Y) / 2, 0)

        Center = Horizontal
        While btrenum.MoveNext()
            oDBObj = acTrans.GetObject(btrenum.Current, OpenMode.ForRead)
            If TypeOf oDBObj Is BlockReference Then
                oBRef = oDBObj
                If oBRef.Name.ToUpper() = "PORT" Then
                    Dim PortPosition As Point3d = oBRef.Position
                    Dim SymPortRelPos As Point3d = PortPosition.TransformBy(bref.BlockTransform)
                    Dim attcol As AttributeCollection = oBRef.AttributeCollection
                    Dim attId As ObjectId
                    For Each attId In attcol
                        Dim attref = CType(acTrans.GetObject(attId, OpenMode.ForRead), AttributeReference)

                        If attref.Tag.ToUpper() = "PORT_NAME" Then
                            If attref.TextString = PortText Then
                                posinfo = IsPortLeftRight(Center, SymPortRelPos)
                            End If
                        End If
                    Next
                End If
            End If
        End While
        ' String.Empty when no port matched.
        Return posinfo
    End Function

    ''' <summary>
    ''' Classifies which side of the port outline the crossing line lies on, using world-space
    ''' points rounded to 4 decimals so small floating-point noise does not break the match. When
    ''' neither coordinate matches, the function ends without a Return and yields Nothing.
    ''' </summary>
    Private Function GetPortAlignment(ByVal IntersectionPoint As Point3d, ByVal CenterPoint As Point3d) As String
        ' Equal X means the line meets the outline directly above or below the centre: a point
        ' above gives "BOTTOM", and a point below or level gives "TOP". For example, crossing
        ' (5.00003, 8) with centre (5, 2): both X values round to 5.0000 and 8 > 2, so the result
        ' is "BOTTOM".
        If Math.Round(IntersectionPoint.X, 4) = Math.Round(CenterPoint.X, 4) Then
            If IntersectionPoint.Y > CenterPoint.Y Then
                Return "BOTTOM"
            Else
                Return "TOP"
            End If
        ElseIf Math.Round(IntersectionPoint.Y, 4) = Math.Round(CenterPoint.Y, 4) Then
            ' Equal Y means the crossing lies left or right of the centre: a point to the right
            ' gives "LEFT", and one to the left or level gives "RIGHT". X is tested first, so a
            ' point that matches on both axes is classified by the X branch.
            If IntersectionPoint.X > CenterPoint.X Then
                Return "LEFT"
            Else
                Return "RIGHT"
            End If
        Else
        End If

    End Function

End Class
