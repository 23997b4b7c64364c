Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace HyDrawCAD_CommonFunction

    ''' <summary>
    ''' Symbol editing on the drawing: selection of HyDraw objects, move, rotate, mirror, delete, ports,
    ''' terminators and envelopes. A symbol moves, turns and flips about its insertion point with its texts
    ''' (kept upright), balloons and the ends of the connection lines on its ports.
    ''' </summary>
    Public Class CCommand
        ''' <summary>
        ''' Every instance method works on this document. The parameterless constructor takes
        ''' whichever document is active when the object is built.
        ''' </summary>
        Private ReadOnly mDoc As Document
        ''' <summary>
        ''' Shared, so at most one status form is shown across all instances; ShowStatusMessage
        ''' closes the previous one first.
        ''' </summary>
        Private Shared mStatusForm As Form

        Public Sub New()
            mDoc = AcApp.DocumentManager.MdiActiveDocument
        End Sub
        Public Sub New(ByVal doc As Document)
            mDoc = doc
        End Sub

#Region "Selection"
        ''' <summary>
        ''' Block references are judged only by their Kind: "PORT" passes with ports, "SYMBOL" and
        ''' "SUBSYSTEM" pass with symbols, and any other kind fails. A block reference never reaches
        ''' the connector or envelope tests.
        ''' </summary>
        Private Shared Function Accept(ByVal o As DBObject, ByVal symbols As Boolean, ByVal ports As Boolean, ByVal conns As Boolean, ByVal envelopes As Boolean) As Boolean
            If TypeOf o Is BlockReference Then
                Dim k As String = Kind(o)
                If k = "PORT" Then Return ports
                Return symbols AndAlso (k = "SYMBOL" OrElse k = "SUBSYSTEM")
            End If
            If IsConnector(o) Then Return conns
            If IsEnvelopeObj(o) Then Return envelopes
            Return False
        End Function

        ''' <summary>
        ''' Keeps the accepted ids in input order, skipping erased ids before they are opened. The
        ''' result is empty, not Nothing, when nothing matches.
        ''' </summary>
        Private Shared Function Filter(ByVal doc As Document, ByVal ids As IEnumerable(Of ObjectId), ByVal symbols As Boolean, ByVal ports As Boolean, ByVal conns As Boolean, ByVal envelopes As Boolean) As ObjectIdCollection
            Dim res As New ObjectIdCollection
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                For Each id As ObjectId In ids
                    If Not id.IsErased AndAlso Accept(tr.GetObject(id, OpenMode.ForRead), symbols, ports, conns, envelopes) Then res.Add(id)
                Next
                tr.Commit()
            End Using
            Return res
        End Function

        ''' <summary>All HyDraw objects of the kinds flagged; Nothing when the drawing is empty.</summary>
        Public Shared Function SelectAllSymbols(ByVal doc As Document, ByVal symbols As Boolean, ByVal ports As Boolean, ByVal conns As Boolean, ByVal envelopes As Boolean) As ObjectIdCollection
            ' Any status other than OK (for example, nothing in the drawing) gives Nothing rather
            ' than an empty collection, so callers must check for both.
            Dim r As PromptSelectionResult = doc.Editor.SelectAll()
            If r.Status <> PromptStatus.OK Then Return Nothing
            Return Filter(doc, r.Value.GetObjectIds(), symbols, ports, conns, envelopes)
        End Function

        ''' <summary>
        ''' A cancelled or empty prompt returns Nothing, while a selection with no matching objects
        ''' returns an empty collection.
        ''' </summary>
        Public Shared Function SelectSymbolsPortConnectionLines(ByVal doc As Document, ByVal symbols As Boolean, ByVal ports As Boolean, ByVal conns As Boolean, ByVal envelopes As Boolean, ByVal prompt As String) As ObjectIdCollection
            Dim opts As New PromptSelectionOptions With {.MessageForAdding = vbLf & prompt}
            Dim r As PromptSelectionResult = doc.Editor.GetSelection(opts)
            If r.Status <> PromptStatus.OK Then Return Nothing
            Return Filter(doc, r.Value.GetObjectIds(), symbols, ports, conns, envelopes)
        End Function

        ''' <summary>The pickfirst set filtered to the kinds flagged, or else a prompted selection.</summary>
        Public Shared Function SelectSymbolsPortConnectionLinesWithActiveSelection(ByVal doc As Document, ByVal envelopes As Boolean, ByVal symbols As Boolean, ByVal ports As Boolean, ByVal conns As Boolean, ByVal terminators As Boolean, ByVal prompt As String) As ObjectIdCollection
            ' The parameter order differs from the other selectors (envelopes comes first), and
            ' terminators is not used. A pickfirst set whose items all fail the filter falls
            ' through to the prompt instead of returning empty.
            Dim r As PromptSelectionResult = doc.Editor.SelectImplied()
            If r.Status = PromptStatus.OK Then
                Dim ids As ObjectIdCollection = Filter(doc, r.Value.GetObjectIds(), symbols, ports, conns, envelopes)
                If ids.Count > 0 Then Return ids
            End If
            Return SelectSymbolsPortConnectionLines(doc, symbols, ports, conns, envelopes, prompt)
        End Function

        ''' <summary>Asks for one symbol (ports when includePorts; connectors and envelopes when includeOthers).</summary>
        Public Shared Function SelectASymbol(ByVal doc As Document, ByRef id As ObjectId, ByVal prompt As String, ByVal includePorts As Boolean, ByVal includeOthers As Boolean) As Boolean
            ' SingleOnly ends each selection after one pick. The loop re-prompts after every pick
            ' that matches nothing and ends only on a match or on cancel; on cancel, id is left
            ' unchanged. includeOthers stands for both connectors and envelopes.
            Dim opts As New PromptSelectionOptions With {.MessageForAdding = vbLf & prompt, .SingleOnly = True}
            Do
                Dim r As PromptSelectionResult = doc.Editor.GetSelection(opts)
                If r.Status <> PromptStatus.OK Then Return False
                Dim ids As ObjectIdCollection = Filter(doc, r.Value.GetObjectIds(), True, includePorts, includeOthers, includeOthers)
                If ids.Count > 0 Then
                    id = ids(0)
                    Return True
                End If
                doc.Editor.WriteMessage(vbLf & "Not a HyDraw symbol.")
            Loop
        End Function

        ''' <summary>
        ''' True only when the prompt was answered and at least one symbol (or port) survived the
        ''' filter. Connectors and envelopes are never included.
        ''' </summary>
        Public Shared Function SelectSymbols(ByVal doc As Document, ByRef ids As ObjectIdCollection, ByVal includePorts As Boolean) As Boolean
            ids = SelectSymbolsPortConnectionLines(doc, True, includePorts, False, False, "Select symbols")
            Return ids IsNot Nothing AndAlso ids.Count > 0
        End Function

        ''' <summary>Entities crossing the object's extents.</summary>
        Public Function SelectPolygonCrossing(ByVal id As ObjectId) As ObjectIdCollection
            ' The crossing window is the axis-aligned box of the object's extents, so it can also
            ' catch entities outside a non-rectangular outline. A failed selection gives an empty
            ' collection.
            Dim ext As Extents3d
            Using tr As Transaction = mDoc.Database.TransactionManager.StartTransaction()
                ext = CType(tr.GetObject(id, OpenMode.ForRead), Entity).GeometricExtents
                tr.Commit()
            End Using
            Dim r As PromptSelectionResult = mDoc.Editor.SelectCrossingWindow(ext.MinPoint, ext.MaxPoint, Nothing)
            If r.Status <> PromptStatus.OK Then Return New ObjectIdCollection
            Return New ObjectIdCollection(r.Value.GetObjectIds())
        End Function
#End Region

#Region "Connections"
        ''' <summary>Connector ends lying on the symbol's ports: (polyline id, start end?, port index).</summary>
        Private Shared Function ConnectedEnds(ByVal tr As Transaction, ByVal blk As BlockReference) As List(Of Tuple(Of ObjectId, Boolean, Integer))
            ' The first and last vertex of each connector are tested against every port. One
            ' polyline can give two entries, one per end, and an end near several ports is listed
            ' under each. Port indices follow the order of DrawingData.Ports, which FollowPorts
            ' relies on after the transform.
            Dim res As New List(Of Tuple(Of ObjectId, Boolean, Integer))
            Dim ports = DrawingData.Ports(blk, tr)
            If ports.Count = 0 Then Return res
            For Each e As Entity In FindAll(blk.Database, tr, AddressOf IsConnector)
                Dim pl As Polyline = e
                For i As Integer = 0 To ports.Count - 1
                    If Near(pl.GetPoint3dAt(0), ports(i).Value.Value) Then res.Add(Tuple.Create(pl.ObjectId, True, i))
                    If Near(pl.GetPoint3dAt(pl.NumberOfVertices - 1), ports(i).Value.Value) Then res.Add(Tuple.Create(pl.ObjectId, False, i))
                Next
            Next
            Return res
        End Function

        ''' <summary>Connection lines on a symbol's ports: polyline id → "StartPoint@PORT" or "EndPoint@PORT".</summary>
        Public Shared Function GetConnectedLines(ByVal doc As Document, ByVal id As ObjectId) As Dictionary(Of ObjectId, String)
            Dim res As New Dictionary(Of ObjectId, String)
            ' Joins any open top transaction through Run; an id that is not a block reference
            ' yields an empty dictionary.
            Dim work = Sub(tr As Transaction)
                           Dim blk As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                           If blk Is Nothing Then Return
                           Dim ports = DrawingData.Ports(blk, tr)
                           For Each c In ConnectedEnds(tr, blk)
                               ' Only the first end found per polyline is kept. A line joining P1
                               ' and P2 of the same symbol therefore reports only "StartPoint@P1",
                               ' and ports(i).Key supplies the port's name.
                               If Not res.ContainsKey(c.Item1) Then res.Add(c.Item1, If(c.Item2, "StartPoint", "EndPoint") & "@" & ports(c.Item3).Key)
                           Next
                       End Sub
            Run(doc, work)
            Return res
        End Function

        ''' <summary>Adds an elbow vertex to each segment that is neither horizontal nor vertical.</summary>
        Public Shared Sub ChangeToRightAngleConnections(ByVal doc As Document, ByVal pl As Polyline)
            ' Walks the segments in order. When a segment differs in both X and Y beyond
            ' PointTolerance, a corner at (b.X, a.Y) is inserted, giving a horizontal leg then a
            ' vertical one; for example (0,0)→(4,3) becomes (0,0)→(4,0)→(4,3). The extra i += 1
            ' skips the new vertical leg, and the bound is re-read because the vertex count grows.
            ' doc is not used.
            Dim i As Integer = 0
            While i < pl.NumberOfVertices - 1
                Dim a As Point2d = pl.GetPoint2dAt(i), b As Point2d = pl.GetPoint2dAt(i + 1)
                If Math.Abs(a.X - b.X) > PointTolerance AndAlso Math.Abs(a.Y - b.Y) > PointTolerance Then
                    Write(pl).AddVertexAt(i + 1, New Point2d(b.X, a.Y), 0, 0, 0)
                    i += 1
                End If
                i += 1
            End While
        End Sub

        ''' <summary>Moves connector ends recorded before a transform onto the ports' new places, keeping right angles.</summary>
        Private Shared Sub FollowPorts(ByVal doc As Document, ByVal tr As Transaction, ByVal blk As BlockReference, ByVal ends As List(Of Tuple(Of ObjectId, Boolean, Integer)))
            ' Needs ends collected before the block was transformed, because each end's old
            ' position is compared with its neighbour to decide which leg to keep straight.
            Dim ports = DrawingData.Ports(blk, tr)
            For Each c In ends
                Dim pl As Polyline = Write(CType(tr.GetObject(c.Item1, OpenMode.ForRead), Polyline))
                Dim n As Integer = pl.NumberOfVertices
                ' idx is the end vertex to move and nb is the vertex next to it along the line.
                Dim idx As Integer = If(c.Item2, 0, n - 1), nb As Integer = If(c.Item2, 1, n - 2)
                Dim oldP As Point2d = pl.GetPoint2dAt(idx)
                Dim p As Point3d = ports(c.Item3).Value.Value
                pl.SetPointAt(idx, New Point2d(p.X, p.Y))
                ' Only inner neighbours are shifted; on a two-vertex line the neighbour is the far
                ' end, so it stays put. A horizontal old leg gives the neighbour the port's new Y,
                ' and a vertical one gives it the new X. For example, end (0,0) with neighbour
                ' (5,0) and the port moved to (0,2) puts the neighbour at (5,2).
                If n >= 3 AndAlso nb > 0 AndAlso nb < n - 1 Then
                    Dim q As Point2d = pl.GetPoint2dAt(nb)
                    If Math.Abs(q.Y - oldP.Y) <= PointTolerance Then
                        pl.SetPointAt(nb, New Point2d(q.X, p.Y))
                    ElseIf Math.Abs(q.X - oldP.X) <= PointTolerance Then
                        pl.SetPointAt(nb, New Point2d(p.X, q.Y))
                    End If
                End If
                ' Any leg still slanted after the move, such as on a two-vertex line, gets an
                ' elbow.
                ChangeToRightAngleConnections(doc, pl)
            Next
        End Sub
#End Region

#Region "Transforms"
        ''' <summary>
        ''' With a top transaction already open, work runs in it without locking or committing, so
        ''' the result follows the caller's commit or abort. Otherwise it locks the document and
        ''' commits a new transaction. If work throws, that new transaction is disposed uncommitted
        ''' and rolled back.
        ''' </summary>
        Friend Shared Sub Run(ByVal doc As Document, ByVal work As Action(Of Transaction))
            Dim tm = doc.Database.TransactionManager
            If tm.TopTransaction IsNot Nothing Then
                work(tm.TopTransaction)
                Return
            End If
            Using lk As DocumentLock = doc.LockDocument()
                Using tr As Transaction = tm.StartTransaction()
                    work(tr)
                    tr.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Finds the open document owning db, falling back to the active document when none does.
        ''' </summary>
        Private Shared Function DocOf(ByVal db As Database) As Document
            For Each d As Document In AcApp.DocumentManager
                If d.Database Is db Then Return d
            Next
            Return AcApp.DocumentManager.MdiActiveDocument
        End Function

        ''' <summary>
        ''' Gives the reference point for move, rotate and mirror: the insertion point for blocks,
        ''' the first vertex for polylines, and otherwise the lower-left corner of the extents.
        ''' </summary>
        Private Shared Function BasePoint(ByVal ent As Entity) As Point3d
            If TypeOf ent Is BlockReference Then Return CType(ent, BlockReference).Position
            If TypeOf ent Is Polyline Then Return CType(ent, Polyline).GetPoint3dAt(0)
            Return ent.GeometricExtents.MinPoint
        End Function

        ''' <summary>
        ''' Centre of the XY extents, with Z forced to 0.
        ''' </summary>
        Private Shared Function Centre(ByVal ent As Entity) As Point3d
            Dim e As Extents3d = ent.GeometricExtents
            Return New Point3d((e.MinPoint.X + e.MaxPoint.X) / 2, (e.MinPoint.Y + e.MaxPoint.Y) / 2, 0)
        End Function

        ''' <summary>
        ''' Transforms a symbol with its texts (upright), balloons and connection ends; an envelope with what
        ''' lies inside it; any other entity alone.
        ''' </summary>
        Private Shared Sub TransformSymbol(ByVal doc As Document, ByVal tr As Transaction, ByVal ent As Entity, ByVal m As Matrix3d)
            ' Attribute rotations are saved before the transform and restored after it, and the
            ' mirror flags are cleared, so texts keep their angle and read normally. Connection
            ' ends are also gathered first, because after the transform the ports no longer sit
            ' where the lines end.
            Dim sp As New SymbolProperty(doc)
            If TypeOf ent Is BlockReference Then
                Dim blk As BlockReference = ent
                Dim ends = ConnectedEnds(tr, blk)
                Dim atts = Attributes(blk, tr)
                Dim rots = atts.Select(Function(a) a.Rotation).ToList()
                Write(blk).TransformBy(m)
                For i As Integer = 0 To atts.Count - 1
                    Dim a As AttributeReference = Write(atts(i))
                    a.Rotation = rots(i)
                    a.IsMirroredInX = False
                    a.IsMirroredInY = False
                Next
                ' Balloons move with the same matrix; the connectors then follow the ports to
                ' their new positions.
                sp.RelocateBalloons(blk, m, tr, False)
                FollowPorts(doc, tr, blk, ends)
            ElseIf IsEnvelopeObj(ent) Then
                ' Containment is tested against the envelope's bounding box as it was before the
                ' transform.
                Dim ext As Extents3d = ent.GeometricExtents
                Dim inExt = Function(p As Point3d) p.X >= ext.MinPoint.X AndAlso p.X <= ext.MaxPoint.X AndAlso p.Y >= ext.MinPoint.Y AndAlso p.Y <= ext.MaxPoint.Y
                ' symbols by insertion point; connectors with both ends inside (moved whole, before the symbols, so they keep their shape)
                Dim inside = FindAll(ent.Database, tr, Function(e) e.ObjectId <> ent.ObjectId AndAlso
                                                           If(TypeOf e Is BlockReference, inExt(CType(e, BlockReference).Position),
                                                              IsConnector(e) AndAlso inExt(CType(e, Polyline).StartPoint) AndAlso inExt(CType(e, Polyline).EndPoint)))
                ' Display texts tied to this envelope through its handle value as text move with
                ' it.
                Dim texts = FindAll(ent.Database, tr, Function(e) sp.GetEnvHandleOfDisplayText(e) = ent.Handle.Value.ToString())
                Write(ent).TransformBy(m)
                For Each t As Entity In texts
                    Write(t).TransformBy(m)
                Next
                sp.RelocateBalloons(ent, m, tr, False)
                ' OrderBy on a Boolean puts False first, so connectors move before blocks. When
                ' each block then gathers its connected ends, already-moved connectors no longer
                ' sit on its old ports; only lines coming from outside the envelope are adjusted.
                For Each e As Entity In inside.OrderBy(Function(x) TypeOf x Is BlockReference)
                    TransformSymbol(doc, tr, e, m)
                Next
            Else
                ' Anything else moves alone, and no connector ends are adjusted with it.
                Write(ent).TransformBy(m)
            End If
        End Sub

        ''' <summary>Asks for the new place of a symbol, port, connector or envelope and moves it there.</summary>
        Public Sub MoveSymbol(ByVal id As ObjectId)
            ' The lock and transaction stay open during the point prompt. Cancelling returns
            ' inside the Using blocks, so the uncommitted transaction rolls back and nothing
            ' moves. The displacement runs from BasePoint to the picked point.
            Using lk As DocumentLock = mDoc.LockDocument()
                Using tr As Transaction = mDoc.Database.TransactionManager.StartTransaction()
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                    Dim bp As Point3d = BasePoint(ent)
                    Dim opts As New PromptPointOptions(vbLf & "Specify new location: ") With {.UseBasePoint = True, .BasePoint = bp}
                    Dim r As PromptPointResult = mDoc.Editor.GetPoint(opts)
                    If r.Status <> PromptStatus.OK Then Return
                    TransformSymbol(mDoc, tr, ent, Matrix3d.Displacement(bp.GetVectorTo(r.Value)))
                    tr.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Runs in the caller's transaction, which the caller must commit; b is not used.
        ''' </summary>
        Public Sub MoveSelectedSymbolPart(ByVal id As ObjectId, ByVal m As Matrix3d, ByVal tr As Transaction, ByVal b As Boolean)
            TransformSymbol(mDoc, tr, tr.GetObject(id, OpenMode.ForRead), m)
        End Sub

        ''' <summary>Turns each symbol by angle degrees (counter-clockwise) about its insertion point.</summary>
        Public Sub RotateSymbols(ByVal ids As ObjectIdCollection, ByVal angle As Double)
            ' Degrees become radians (90 gives π/2). Each entity turns about its own BasePoint, so
            ' several symbols do not revolve around a shared centre.
            Run(mDoc, Sub(tr)
                          For Each id As ObjectId In ids
                              Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                              TransformSymbol(mDoc, tr, ent, Matrix3d.Rotation(angle * Math.PI / 180, Vector3d.ZAxis, BasePoint(ent)))
                          Next
                      End Sub)
        End Sub

        ''' <summary>Flips each symbol about its insertion point: horizontal = left/right, else top/bottom.</summary>
        Public Sub MirrorSymbols(ByVal ids As ObjectIdCollection, ByVal horizontal As Boolean)
            ' The mirror line runs through the base point, parallel to Y when horizontal (swapping
            ' left and right) and to X otherwise. For a block, the insertion point stays fixed.
            Run(mDoc, Sub(tr)
                          For Each id As ObjectId In ids
                              Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                              Dim p As Point3d = BasePoint(ent)
                              TransformSymbol(mDoc, tr, ent, Matrix3d.Mirroring(New Line3d(p, p + If(horizontal, Vector3d.YAxis, Vector3d.XAxis))))
                          Next
                      End Sub)
        End Sub

        ''' <summary>Flips one symbol about the centre of its extents (its insertion point moves).</summary>
        Public Sub MirrorSymbol(ByVal id As ObjectId, ByVal horizontal As Boolean)
            ' Unlike MirrorSymbols, the line passes through the centre of the extents, so the
            ' symbol flips in place and its insertion point moves.
            Run(mDoc, Sub(tr)
                          Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                          Dim c As Point3d = Centre(ent)
                          TransformSymbol(mDoc, tr, ent, Matrix3d.Mirroring(New Line3d(c, c + If(horizontal, Vector3d.YAxis, Vector3d.XAxis))))
                      End Sub)
        End Sub

        ''' <summary>Turns a symbol by angle degrees about the centre of its extents.</summary>
        Public Shared Sub RotateSymbol(ByVal tr As Transaction, ByVal blk As BlockReference, ByVal angle As Double)
            ' A zero angle returns before anything is changed. The transaction comes from the
            ' caller, and the document is found from the block's database rather than assumed to
            ' be active.
            If angle = 0 Then Return
            TransformSymbol(DocOf(blk.Database), tr, blk, Matrix3d.Rotation(angle * Math.PI / 180, Vector3d.ZAxis, Centre(blk)))
        End Sub

        Public Sub RotateBalloonsForSubSystem(ByVal doc As Document, ByVal blk As BlockReference)
            Run(doc, Sub(tr) Call New SymbolProperty(doc).ReDrawSymbolsBalloons(tr, blk, True))
        End Sub

        Public Sub AlignChildBalloonsAfterRotation(ByVal ids As ObjectIdCollection, ByVal tr As Transaction)
            ' Uses the caller's transaction; ids that SymbolProperty does not accept as symbols
            ' are skipped.
            Dim sp As New SymbolProperty(mDoc)
            For Each id As ObjectId In ids
                Dim o As DBObject = tr.GetObject(id, OpenMode.ForRead)
                If sp.IsValidSymbol(o) Then sp.ReDrawSymbolsBalloons(tr, o, True)
            Next
        End Sub
#End Region

#Region "Delete"
        Public Sub DeleteSymbol()
            ' All four kinds can be picked for deletion; a cancelled or empty selection ends
            ' without changes.
            Dim ids As ObjectIdCollection = SelectSymbolsPortConnectionLines(mDoc, True, True, True, True, "Select symbols to delete")
            If ids IsNot Nothing AndAlso ids.Count > 0 Then DeleteSymbol(ids)
        End Sub

        ''' <summary>Erases symbols with their balloons, envelopes with their texts, and connectors.</summary>
        Public Sub DeleteSymbol(ByVal ids As ObjectIdCollection)
            ' One transaction covers the whole batch. Ids already erased, for example by an
            ' earlier item in the same batch, are skipped.
            Run(mDoc, Sub(tr)
                          Dim sp As New SymbolProperty(mDoc)
                          For Each id As ObjectId In ids
                              If id.IsErased Then Continue For
                              Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite)
                              ' Balloons are removed before each entity is erased, whatever its
                              ' kind.
                              sp.DeleteAllBalloons(tr, ent)
                              If IsEnvelopeObj(ent) Then
                                  ' Envelope texts are matched by comparing their stored envelope
                                  ' handle with this envelope's handle value written as text.
                                  For Each t As Entity In FindAll(ent.Database, tr, Function(e) sp.GetEnvHandleOfDisplayText(e) = ent.Handle.Value.ToString())
                                      Write(t).Erase()
                                  Next
                              End If
                              ent.Erase()
                          Next
                          ' Once the connectors are gone, terminators left without a line end
                          ' beneath them are cleared in the same transaction.
                          DeleteAllUnUsedTerminators(mDoc, tr)
                      End Sub)
        End Sub
#End Region

#Region "Ports"
        ''' <summary>
        ''' Collects the PORT_NAME attributes of "PORT" blocks nested directly in the symbol's
        ''' definition, matching the name case-insensitively. Because they come from the shared
        ''' definition, changes reach every reference to that block.
        ''' </summary>
        Private Shared Function PortNames(ByVal tr As Transaction, ByVal blk As BlockReference) As List(Of AttributeReference)
            Dim res As New List(Of AttributeReference)
            Dim btr As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead)
            For Each id As ObjectId In btr
                Dim p As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If p IsNot Nothing AndAlso p.Name.ToUpperInvariant() = "PORT" Then res.AddRange(Attributes(p, tr).Where(Function(a) a.Tag = "PORT_NAME"))
            Next
            Return res
        End Function

        ''' <summary>
        ''' True when at least one port name is visible; false for ids that are not block references
        ''' and for blocks without ports.
        ''' </summary>
        Public Function IsPortNameVisible(ByVal id As ObjectId) As Boolean
            Dim res As Boolean = False
            Run(mDoc, Sub(tr)
                          Dim blk As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                          If blk IsNot Nothing Then res = PortNames(tr, blk).Any(Function(a) Not a.Invisible)
                      End Sub)
            Return res
        End Function

        ''' <summary>
        ''' Ids that are not block references are skipped. Since the names live in the shared
        ''' definition, every instance of the symbol changes together.
        ''' </summary>
        Public Sub ShowHidePortName(ByVal ids As ObjectIdCollection, ByVal show As Boolean)
            Run(mDoc, Sub(tr)
                          For Each id As ObjectId In ids
                              Dim blk As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                              If blk Is Nothing Then Continue For
                              For Each a As AttributeReference In PortNames(tr, blk)
                                  Write(a).Invisible = Not show
                              Next
                          Next
                      End Sub)
        End Sub

        ''' <summary>The "PORT" block (a small circle with the PORT_NAME attribute), defined when missing.</summary>
        Private Shared Function PortBlock(ByVal db As Database, ByVal tr As Transaction) As ObjectId
            ' Defines the block once per drawing: a circle of radius 0.5 at the origin and a
            ' PORT_NAME attribute at (0.8,0.8), height 1, in the current text style. Later calls
            ' return the existing definition unchanged.
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If bt.Has("PORT") Then Return bt("PORT")
            Dim btr As New BlockTableRecord With {.Name = "PORT"}
            Write(bt).Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            Dim c As New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5)
            btr.AppendEntity(c)
            tr.AddNewlyCreatedDBObject(c, True)
            Dim ad As New AttributeDefinition(New Point3d(0.8, 0.8, 0), "", "PORT_NAME", "Port name", db.Textstyle) With {.Height = 1.0}
            btr.AppendEntity(ad)
            tr.AddNewlyCreatedDBObject(ad, True)
            Return btr.ObjectId
        End Function

        ''' <summary>Asks for a point and a name and adds a port to the symbol's definition there.</summary>
        Public Sub InsertPort(ByVal id As ObjectId)
            ' The location is asked before any transaction starts. The name prompt runs inside
            ' one, and cancelling it leaves work without adding anything.
            Dim ed As Editor = mDoc.Editor
            Dim r As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Specify port location: "))
            If r.Status <> PromptStatus.OK Then Return
            Run(mDoc, Sub(tr)
                          Dim blk As BlockReference = tr.GetObject(id, OpenMode.ForRead)
                          ' The default name is the count of existing ports in the definition plus
                          ' one; for example, two ports give "P3". A blank answer also takes the
                          ' default.
                          Dim n As Integer = PortNames(tr, blk).Count + 1
                          Dim sr As PromptResult = ed.GetString(vbLf & "Enter port name <P" & n & ">: ")
                          If sr.Status <> PromptStatus.OK Then Return
                          Dim name As String = If(sr.StringResult.Trim = "", "P" & n, sr.StringResult.Trim)
                          Dim defId As ObjectId = PortBlock(mDoc.Database, tr)
                          Dim btr As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForWrite)
                          ' The inverse block transform maps the picked world point into
                          ' definition coordinates, so the port appears under the pick for this
                          ' reference even when it is moved, turned or scaled.
                          Dim pref As New BlockReference(r.Value.TransformBy(blk.BlockTransform.Inverse()), defId)
                          btr.AppendEntity(pref)
                          tr.AddNewlyCreatedDBObject(pref, True)
                          Dim pdef As BlockTableRecord = tr.GetObject(defId, OpenMode.ForRead)
                          For Each eid As ObjectId In pdef
                              Dim ad As AttributeDefinition = TryCast(tr.GetObject(eid, OpenMode.ForRead), AttributeDefinition)
                              If ad Is Nothing Then Continue For
                              Dim ar As New AttributeReference
                              ' Each attribute definition of the PORT block becomes an attribute
                              ' placed with the new reference's transform, and every one gets the
                              ' chosen name.
                              ar.SetAttributeFromBlock(ad, pref.BlockTransform)
                              ar.TextString = name
                              pref.AttributeCollection.AppendAttribute(ar)
                              tr.AddNewlyCreatedDBObject(ar, True)
                          Next
                          ed.WriteMessage(vbLf & "Port " & name & " added.")
                      End Sub)
        End Sub

        ''' <summary>
        ''' Projects pt onto each segment, clamps the parameter t to [0,1] and keeps the nearest
        ''' foot point. The modulo adds the closing segment of closed polylines, and bulges are
        ''' ignored, so arcs count as chords. For example, segment (0,0)→(10,0) with pt (4,3) gives
        ''' t=0.4 and the foot (4,0).
        ''' </summary>
        Private Shared Function ClosestPoint(ByVal pl As Polyline, ByVal pt As Point3d) As Point3d
            Dim best As Point3d = pl.GetPoint3dAt(0)
            Dim n As Integer = pl.NumberOfVertices
            For i As Integer = 0 To If(pl.Closed, n - 1, n - 2)
                Dim a As Point3d = pl.GetPoint3dAt(i), b As Point3d = pl.GetPoint3dAt((i + 1) Mod n)
                Dim ab As Vector3d = a.GetVectorTo(b)
                Dim t As Double = If(ab.Length = 0, 0, Math.Max(0, Math.Min(1, ab.DotProduct(a.GetVectorTo(pt)) / ab.DotProduct(ab))))
                Dim q As Point3d = a + ab * t
                If q.DistanceTo(pt) < best.DistanceTo(pt) Then best = q
            Next
            Return best
        End Function

        ''' <summary>Side of the envelope outline nearest pt (0 top, 1 bottom, 2 right, 4 left), the point on it and the turn.</summary>
        Public Function GetPortAlignmentOption(ByVal lineId As ObjectId, ByVal pt As Point3d, ByVal blk As BlockReference, ByRef portPt As Point3d, ByRef rotation As Integer) As Integer
            ' Defaults to side 2 and rotation 0; blk is not used.
            Dim res As Integer = 2, rot As Integer = 0
            Dim pp As Point3d = pt
            Run(mDoc, Sub(tr)
                          Dim pl As Polyline = tr.GetObject(lineId, OpenMode.ForRead)
                          pp = ClosestPoint(pl, pt)
                          Dim e As Extents3d = pl.GeometricExtents
                          ' Distances from the snapped point to the top, bottom, right and left
                          ' sides of the outline's extents; the smallest picks the side, and ties
                          ' go to the earlier entry. For example, extents (0,0)-(10,6) with the
                          ' point (9,3) give 3,3,1,9, so the result is code 2 (right) and rotation
                          ' 0. The left side's code is 4.
                          Dim d As Double() = {e.MaxPoint.Y - pp.Y, pp.Y - e.MinPoint.Y, e.MaxPoint.X - pp.X, pp.X - e.MinPoint.X}
                          Dim i As Integer = Array.IndexOf(d, d.Min())
                          res = {0, 1, 2, 4}(i)
                          rot = {90, -90, 0, 180}(i)
                      End Sub)
            portPt = pp
            rotation = rot
            Return res
        End Function
#End Region

#Region "Terminators"
        Private Shared Function TerminatorBlock(ByVal db As Database, ByVal tr As Transaction) As ObjectId
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If bt.Has("HyDrawTerminator") Then Return bt("HyDrawTerminator")
            Dim btr As New BlockTableRecord With {.Name = "HyDrawTerminator"}
            Write(bt).Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            Dim ln As New Line(New Point3d(0, -1.5, 0), New Point3d(0, 1.5, 0))
            btr.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            Return btr.ObjectId
        End Function

        ''' <summary>Asks for a point near a connection line end and puts a terminator bar across that end.</summary>
        Public Sub InsertTermininator()
            Dim ed As Editor = mDoc.Editor
            Dim r As PromptPointResult = ed.GetPoint(New PromptPointOptions(vbLf & "Pick near the connection line end: "))
            If r.Status <> PromptStatus.OK Then Return
            Run(mDoc, Sub(tr)
                          ' Checks both ends of every connector and keeps the single end nearest
                          ' the pick, with no distance limit.
                          Dim best As Polyline = Nothing, atStart As Boolean, d As Double = Double.MaxValue
                          For Each e As Entity In FindAll(mDoc.Database, tr, AddressOf IsConnector)
                              Dim pl As Polyline = e
                              For Each s As Boolean In {True, False}
                                  Dim dd As Double = pl.GetPoint3dAt(If(s, 0, pl.NumberOfVertices - 1)).DistanceTo(r.Value)
                                  If dd < d Then
                                      d = dd : best = pl : atStart = s
                                  End If
                              Next
                          Next
                          If best Is Nothing Then
                              ed.WriteMessage(vbLf & "No connection line found.")
                              Return
                          End If
                          Dim n As Integer = best.NumberOfVertices
                          Dim p As Point3d = best.GetPoint3dAt(If(atStart, 0, n - 1))
                          ' q is the vertex next to the chosen end, and the rotation is the angle
                          ' from q to p. A horizontal last segment such as (0,0)→(5,0) gives angle
                          ' 0, so the vertical bar crosses the line at right angles.
                          Dim q As Point3d = best.GetPoint3dAt(If(atStart, 1, n - 2))
                          Dim br As New BlockReference(p, TerminatorBlock(mDoc.Database, tr)) With {.Rotation = Math.Atan2(p.Y - q.Y, p.X - q.X)}
                          AddToModelSpace(br, tr, mDoc.Database)
                          SetXData(br, tr, AppName, "TERMINATOR", "", "Terminator")
                      End Sub)
        End Sub

        ''' <summary>Erases terminators that no longer sit on a connection line end.</summary>
        Public Shared Sub DeleteAllUnUsedTerminators(ByVal doc As Document, ByVal tr As Transaction)
            ' Gathers both end points of every connector, then erases each terminator block whose
            ' insertion point is not Near any of them. A terminator left behind when its line
            ' moves is therefore removed.
            Dim db As Database = doc.Database
            Dim ends As New List(Of Point3d)
            For Each e As Entity In FindAll(db, tr, AddressOf IsConnector)
                Dim pl As Polyline = e
                ends.Add(pl.GetPoint3dAt(0))
                ends.Add(pl.GetPoint3dAt(pl.NumberOfVertices - 1))
            Next
            For Each t As Entity In FindAll(db, tr, Function(e) TypeOf e Is BlockReference AndAlso Kind(e) = "TERMINATOR")
                Dim p As Point3d = CType(t, BlockReference).Position
                If Not ends.Any(Function(x) Near(x, p)) Then Write(t).Erase()
            Next
        End Sub
#End Region

#Region "Envelopes"
        ''' <summary>
        ''' Reuses existing vertices and appends any missing ones up to four; vertices beyond the
        ''' fourth are kept. The corners run a, (b.X,a.Y), b, (a.X,b.Y).
        ''' </summary>
        Private Shared Sub SetRectangle(ByVal pl As Polyline, ByVal a As Point3d, ByVal b As Point3d)
            Dim pts As Point2d() = {New Point2d(a.X, a.Y), New Point2d(b.X, a.Y), New Point2d(b.X, b.Y), New Point2d(a.X, b.Y)}
            For i As Integer = 0 To 3
                If i < pl.NumberOfVertices Then pl.SetPointAt(i, pts(i)) Else pl.AddVertexAt(i, pts(i), 0, 0, 0)
            Next
            pl.Closed = True
        End Sub

        ''' <summary>Draws an envelope around the symbols picked (or between two corners when none is picked).</summary>
        Public Sub DrawSmartEnvelope()
            ' Ports can be picked as well as symbols. With no valid pick, two corners are asked
            ' and sorted so that a is lower-left and b is upper-right.
            Dim ids As ObjectIdCollection = SelectSymbolsPortConnectionLines(mDoc, True, True, False, False, "Select symbols to enclose")
            Dim a, b As Point3d
            If ids Is Nothing OrElse ids.Count = 0 Then
                Dim r1 As PromptPointResult = mDoc.Editor.GetPoint(New PromptPointOptions(vbLf & "Specify first corner: "))
                If r1.Status <> PromptStatus.OK Then Return
                Dim r2 As PromptPointResult = mDoc.Editor.GetPoint(New PromptPointOptions(vbLf & "Specify opposite corner: ") With {.UseBasePoint = True, .BasePoint = r1.Value})
                If r2.Status <> PromptStatus.OK Then Return
                a = New Point3d(Math.Min(r1.Value.X, r2.Value.X), Math.Min(r1.Value.Y, r2.Value.Y), 0)
                b = New Point3d(Math.Max(r1.Value.X, r2.Value.X), Math.Max(r1.Value.Y, r2.Value.Y), 0)
            Else
                ' The first object's extents seed the box, and each later one is added to it.
                Dim ext As New Extents3d
                Dim first As Boolean = True
                Run(mDoc, Sub(tr)
                              For Each id As ObjectId In ids
                                  Dim e As Extents3d = CType(tr.GetObject(id, OpenMode.ForRead), Entity).GeometricExtents
                                  If first Then ext = e Else ext.AddExtents(e)
                                  first = False
                              Next
                          End Sub)
                ' The margin is 5% of the larger side, and at least 2 units. For example, a 100×40
                ' box gets 5, while a 20×10 box gets 2.
                Dim m As Double = Math.Max(2.0, 0.05 * Math.Max(ext.MaxPoint.X - ext.MinPoint.X, ext.MaxPoint.Y - ext.MinPoint.Y))
                a = New Point3d(ext.MinPoint.X - m, ext.MinPoint.Y - m, 0)
                b = New Point3d(ext.MaxPoint.X + m, ext.MaxPoint.Y + m, 0)
            End If
            ' A separate transaction adds the closed rectangle and tags it with the envelope
            ' XData.
            Run(mDoc, Sub(tr)
                          Dim pl As New Polyline
                          pl.SetDatabaseDefaults()
                          SetRectangle(pl, a, b)
                          AddToModelSpace(pl, tr, mDoc.Database)
                          SetXData(pl, tr, EnvAppName, "ENVELOPE")
                      End Sub)
        End Sub

        ''' <summary>Widens a rectangular envelope so that the ports that belong to it lie on or inside it.</summary>
        Public Shared Sub RegenerateEnvelope(ByVal envId As ObjectId)
            ' Null or erased ids, non-polylines and polylines without exactly four vertices are
            ' left alone. The box only grows to take in the ports; it never shrinks.
            If envId.IsNull OrElse envId.IsErased Then Return
            Dim doc As Document = DocOf(envId.Database)
            Run(doc, Sub(tr)
                         Dim pl As Polyline = TryCast(tr.GetObject(envId, OpenMode.ForRead), Polyline)
                         If pl Is Nothing OrElse pl.NumberOfVertices <> 4 Then Return
                         Dim sp As New SymbolProperty(doc)
                         Dim e As Extents3d = pl.GeometricExtents
                         Dim a As Point3d = e.MinPoint, b As Point3d = e.MaxPoint
                         ' Every PORT block in the drawing is checked, and only those that
                         ' SymbolProperty maps to this envelope widen the box.
                         For Each p As Entity In FindAll(envId.Database, tr, Function(x) TypeOf x Is BlockReference AndAlso Kind(x) = "PORT")
                             If sp.GetEnvelopeFromPort(p) <> envId Then Continue For
                             Dim q As Point3d = CType(p, BlockReference).Position
                             a = New Point3d(Math.Min(a.X, q.X), Math.Min(a.Y, q.Y), 0)
                             b = New Point3d(Math.Max(b.X, q.X), Math.Max(b.Y, q.Y), 0)
                         Next
                         ' The outline is rewritten only when a corner moved beyond Near's
                         ' tolerance, so unchanged envelopes are never opened for write.
                         If Not (Near(a, e.MinPoint) AndAlso Near(b, e.MaxPoint)) Then SetRectangle(Write(pl), a, b)
                     End Sub)
        End Sub
#End Region

#Region "Stacks (XData HyDrawStack: stack id, stack option 1..4 = top, bottom, left, right)"
        ''' <summary>
        ''' The stack XData on id holds the stack id first and the option second. Every entity whose
        ''' first value equals that stack id is gathered, including id itself. Missing or short
        ''' XData gives an empty collection, option 0 and False.
        ''' </summary>
        Public Function IsStackedSymbols(ByVal id As ObjectId, ByRef ids As ObjectIdCollection, ByRef stackOption As Integer) As Boolean
            Dim found As New ObjectIdCollection, opt As Integer = 0
            Run(mDoc, Sub(tr)
                          Dim v As List(Of String) = XValues(tr.GetObject(id, OpenMode.ForRead), "HyDrawStack")
                          If v Is Nothing OrElse v.Count < 2 Then Return
                          ' Val reads a leading number and returns 0 for text that does not start
                          ' with one.
                          opt = CInt(Val(v(1)))
                          For Each e As Entity In FindAll(mDoc.Database, tr, Function(x)
                                                                                  Dim w As List(Of String) = XValues(x, "HyDrawStack")
                                                                                  Return w IsNot Nothing AndAlso w.Count > 0 AndAlso w(0) = v(0)
                                                                              End Function)
                              found.Add(e.ObjectId)
                          Next
                      End Sub)
            ids = found
            stackOption = opt
            Return found.Count > 0
        End Function

        Public Sub RemoveSymbolFromStackXData(ByVal id As ObjectId, ByVal tr As Transaction, ByVal ids As ObjectIdCollection)
            Dim o As DBObject = tr.GetObject(id, OpenMode.ForWrite)
            ' An application name with no values clears this object's stack data; the id is also
            ' taken out of ids when present.
            o.XData = New ResultBuffer(New TypedValue(1001, "HyDrawStack"))
            If ids IsNot Nothing AndAlso ids.Contains(id) Then ids.Remove(id)
        End Sub

        Public Sub AddSymbolToStackXData(ByVal ids As ObjectIdCollection, ByVal id As ObjectId, ByVal tr As Transaction)
            If ids Is Nothing OrElse ids.Count = 0 Then Return
            ' Copies the stack values of the first member onto id, so it joins that stack with the
            ' same option. id is added to ids even when the first member has no stack data.
            Dim v As List(Of String) = XValues(tr.GetObject(ids(0), OpenMode.ForRead), "HyDrawStack")
            If v IsNot Nothing Then SetXData(tr.GetObject(id, OpenMode.ForWrite), tr, "HyDrawStack", v.ToArray())
            If Not ids.Contains(id) Then ids.Add(id)
        End Sub
#End Region

#Region "Other"
        ''' <summary>Opens the symbol's block definition in the block editor.</summary>
        Public Sub EditSymbolInPlace(ByVal id As ObjectId)
            Dim name As String = ""
            ' The name is read in a short transaction, then the BEDIT command line is queued to
            ' run once control returns to AutoCAD; vbCr ends the input.
            Run(mDoc, Sub(tr) name = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).Name)
            mDoc.SendStringToExecute("_-BEDIT " & name & vbCr, True, False, False)
        End Sub

        Public Sub ShowStatusMessage(ByVal message As String)
            Try
                ' Any earlier status form is closed first, so only one shows. The borderless,
                ' topmost form is shown modelessly and refreshed at once, so the message paints
                ' while the caller keeps working; on any failure the reference is cleared.
                HideStausMessage()
                mStatusForm = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen,
                    .Size = New Size(320, 40), .TopMost = True, .ShowInTaskbar = False}
                mStatusForm.Controls.Add(New Label With {.Text = message, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
                mStatusForm.Show()
                mStatusForm.Refresh()
            Catch
                mStatusForm = Nothing
            End Try
        End Sub

        Public Sub HideStausMessage()
            ' Does nothing when no form is shown.
            If mStatusForm Is Nothing Then Return
            mStatusForm.Close()
            mStatusForm = Nothing
        End Sub
#End Region
    End Class

End Namespace
