Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_InsertSymbol

''' <summary>A symbol drawing "Valve" in a temp folder.</summary>
Public Class SymbolCommandsFixture
    Implements IDisposable
    ''' <summary>
    ''' Each fixture instance gets its own folder named with a fresh GUID, so separate runs do not
    ''' share Valve.dwg; Dispose removes the folder with everything in it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "HyDrawCmd " & Guid.NewGuid().ToString("N"))

    ''' <summary>Valve: a 10 x 6 box, ITEM# text at (3,7), ports A (0,3) and B (10,3) (nested "PORT" blocks with PORT_NAME).</summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' Database(True, True) builds a default drawing that is not tied to any open document.
        ' Everything is created in one transaction, which is committed before SaveAs so that the
        ' file holds it.
        Using db As New Database(True, True), tr = db.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim port As New BlockTableRecord With {.Name = "PORT"}
            ' The PORT definition goes into the block table first, because the two references
            ' created below point at its ObjectId.
            bt.Add(port) : tr.AddNewlyCreatedDBObject(port, True)
            ' The definition sits at (0.8,0.8) relative to the port circle's centre. For port A at
            ' (0,3), that puts its text at (0.8,3.8) once it is transformed.
            Dim ad As New AttributeDefinition(New Point3d(0.8, 0.8, 0), "", "PORT_NAME", "Port name", db.Textstyle) With {.Height = 1}
            Add(tr, port, New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5)) : Add(tr, port, ad)
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' The closed outline runs (0,0)-(10,0)-(10,6)-(0,6). Later tests judge extents and
            ' port positions against this 10 x 6 body.
            Add(tr, ms, SymbolDrawing.Pl(True, 0, 0, 10, 0, 10, 6, 0, 6))
            Add(tr, ms, New AttributeDefinition(New Point3d(3, 7, 0), "", "ITEM#", "Item", db.Textstyle) With {.Height = 1})
            ' Name and X offset pairs: A on the left edge and B on the right edge, both at Y=3.
            ' The connector in SymbolDrawing attaches at these points.
            For Each p In {("A", 0.0), ("B", 10.0)}
                Dim r As New BlockReference(New Point3d(p.Item2, 3, 0), port.ObjectId)
                Add(tr, ms, r)
                Dim ar As New AttributeReference
                ' SetAttributeFromBlock copies the definition's properties and places them through
                ' the reference's BlockTransform. The attribute therefore follows the port's
                ' position instead of staying at the definition's local point.
                ar.SetAttributeFromBlock(ad, r.BlockTransform)
                ar.TextString = p.Item1
                ' The attribute is appended only after the reference is already in model space,
                ' and is then registered with the transaction like any new object.
                r.AttributeCollection.AppendAttribute(ar) : tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
            db.SaveAs(Path.Combine(Folder, "Valve.dwg"), DwgVersion.Current)
        End Using
    End Sub

    ''' <summary>
    ''' Needs an owner already opened for write. The entity is registered with the transaction, so
    ''' it is committed or thrown away with it. The ObjectId is read last because an entity has one
    ''' only after AppendEntity.
    ''' </summary>
    Friend Shared Function Add(tr As Transaction, owner As BlockTableRecord, e As Entity) As ObjectId
        owner.AppendEntity(e)
        tr.AddNewlyCreatedDBObject(e, True)
        Return e.ObjectId
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' A new drawing: valves V1 at (0,0) (with its ItemID balloon) and V2 at (30,0) inserted by CInsertSymbol, a pressure
''' connector from V1's port B (10,3) to V2's port A (30,3), the shipped port symbol 00148Circle at (50,3) and a plain line.
''' </summary>
Public Class SymbolDrawing
    Implements IDisposable
    Public ReadOnly Doc As Document
    Public ReadOnly V1, V2, Port, Con, Plain, Balloon As ObjectId

    Public Sub New(f As SymbolCommandsFixture)
        ' Each SymbolDrawing works in a new document of its own, so one test's edits never reach
        ' another; Dispose discards the document.
        Doc = Application.DocumentManager.Add("")
        ' HyDrawCAD.dll loaded in the in-process host as NETLOAD does (once; with a drawing open, as acad.exe loads it)
        AcadStandIn.Host.LoadAssembly(GetType(HyDrawCommands).Assembly.Location)
        ' The preselection list is a shared field. Clearing it keeps a selection left by an
        ' earlier test out of this drawing's commands.
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
        ' V1 and V2 are both inserted from Valve.dwg, 30 units apart. V1's port B therefore lands
        ' at (10,3) and V2's port A at (30,3).
        V1 = Insert(f.Folder, "Valve", 0, 0, "V1")
        V2 = Insert(f.Folder, "Valve", 30, 0, "V2")
        ' The port symbol comes from the library folder shipped beside the test assembly, not from
        ' the fixture folder. It is inserted with component type Port instead of the default
        ' Valve.
        Port = Insert(Path.Combine(My.Application.Info.DirectoryPath, "Library", "Symbol Library", "Miscellaneous Symbols", "dwg"), "00148Circle", 50, 3, "P1", "Port")
        Using lk = Doc.LockDocument(), tr = Doc.Database.TransactionManager.StartTransaction()
            Dim ms = ModelSpace(Doc.Database, tr, OpenMode.ForWrite)
            ' A two-vertex open polyline from (10,3) to (30,3) joins V1's port B exactly to V2's
            ' port A. XData under VESTHyDraw tags it CONNECTOR with kind Pressure.
            Dim c = Pl(False, 10, 3, 30, 3)
            Con = SymbolCommandsFixture.Add(tr, ms, c)
            SetXData(c, tr, "VESTHyDraw", "CONNECTOR", "Pressure")
            Plain = SymbolCommandsFixture.Add(tr, ms, New Line(New Point3d(0, 40, 0), New Point3d(20, 40, 0)))
            ' DrawBalloon receives V1 opened for read and adds its balloon to model space. The
            ' last entity of model space is then kept as that balloon. Tests read it as a circle
            ' whose centre sits at V1's item text position.
            Call New SymbolProperty(Doc).DrawBalloon(tr, tr.GetObject(V1, OpenMode.ForRead), Nothing)
            Balloon = ms.Cast(Of ObjectId).Last()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a library drawing through CInsertSymbol with the Hydraulic data library, and fails
    ''' the test at once if InsertSymbol reports False. The new reference's id comes back through
    ''' the ByRef argument.
    ''' </summary>
    Private Function Insert(folder As String, name As String, x As Double, y As Double, item As String, Optional type As String = "Valve") As ObjectId
        Dim id As ObjectId
        Assert.True(New CInsertSymbol With {.DrawingFolderPath = folder, .DrawingName = name, .ComponentType = type, .DataLibrary = "Hydraulic",
                                              .ItemID = item, .InsertPointX = x, .InsertPointY = y}.InsertSymbol(id, ""))
        Return id
    End Function

    Public Shared Function Pl(closed As Boolean, ParamArray xy As Double()) As Polyline
        Dim p As New Polyline
        ' xy holds flat x,y pairs, so vertex i\2 takes xy(i) and xy(i+1). For example,
        ' Pl(True,0,0,10,0,10,6,0,6) makes four vertices. An odd count fails on the last pair.
        ' Zero bulge and zero widths keep every segment straight.
        For i = 0 To xy.Length - 1 Step 2
            p.AddVertexAt(i \ 2, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        p.Closed = closed
        Return p
    End Function

    ''' <summary>Runs a command as typed at the command line with its prompt answers ({V1} {V2} {P} {C} {L} = handles);
    ''' every answer must be taken. Returns the command-line text.</summary>
    Public Function Run(cmd As String, ParamArray answers As String()) As String
        For Each a In answers
            ' Each placeholder is replaced by that object's handle, the form the command-line
            ' picks accept. One answer may hold several placeholders, as in "{V1} {V2}".
            For Each kv In {("{V1}", V1), ("{V2}", V2), ("{P}", Port), ("{C}", Con), ("{L}", Plain)}
                a = a.Replace(kv.Item1, kv.Item2.Handle.ToString())
            Next
            ' All answers are queued before the command starts, and the command reads them in
            ' order as its prompts come up.
            AcadStandIn.Host.QueueInput(a)
        Next
        Dim out As New StringWriter, old = Console.Out, left As String = Nothing
        ' Output is redirected so the prompts and messages the command writes can be returned;
        ' tests search this text for strings such as "<Hide>".
        Console.SetOut(out)
        Try
            AcadStandIn.Host.RunCommand(cmd)
            ' ReadAnswer returning True means an answer is still queued, so the command ended
            ' before using it. The test then fails and shows that answer.
            Assert.False(AcadStandIn.Host.ReadAnswer("", left), "answer not taken: " & left)
        Finally
            ' Restored in Finally so that a failing command or assertion does not leave later
            ' output captured.
            Console.SetOut(old)
        End Try
        Return out.ToString()
    End Function

    Public Function [Get](Of T As DBObject)(id As ObjectId) As T
        ' Casts whatever AsObject returns; a wrong T makes CType throw.
        Return CType(AsObject(id), T)
    End Function
    Public Function Block(id As ObjectId) As BlockReference
        Return [Get](Of BlockReference)(id)
    End Function
    Public Function Vertices(id As ObjectId) As String
        Dim p = [Get](Of Polyline)(id)
        ' Writes each vertex as x,y rounded to 6 decimals, joined by spaces, such as "10,3 30,3"
        ' for the connector as built. The rounding hides floating error after turns, such as -3
        ' coming out of a quarter turn.
        Return String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) Math.Round(p.GetPoint2dAt(i).X, 6) & "," & Math.Round(p.GetPoint2dAt(i).Y, 6)))
    End Function
    Public Function ItemText(id As ObjectId) As AttributeReference
        ' Takes the reference's first attribute; for the valves that is expected to be the ITEM#
        ' text.
        Return [Get](Of AttributeReference)(Block(id).AttributeCollection(0))
    End Function
    Public Function Where(test As Func(Of Entity, Boolean)) As List(Of Entity)
        Using tr = Doc.Database.TransactionManager.StartTransaction()
            ' Searches the whole drawing with the test inside a read transaction that is never
            ' committed.
            Return FindAll(Doc.Database, tr, test)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the shared preselection again so this drawing's ids cannot reach the next test,
        ' then closes the document without saving.
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
        Doc.CloseAndDiscard()
    End Sub
End Class

''' <summary>
''' The symbol-editing commands of HyDrawCommands run by name in the host (behind the licence check), one
''' each; then the selection and transform rules they rest on.
''' </summary>
Public Class SymbolCommandsTests
    Implements IClassFixture(Of SymbolCommandsFixture)
    Private ReadOnly F As SymbolCommandsFixture

    Public Sub New(fixture As SymbolCommandsFixture)
        ' xUnit builds one SymbolCommandsFixture for all tests of this class, so Valve.dwg is
        ' written once and every SymbolDrawing reads it.
        F = fixture
    End Sub

    Private Shared Sub Same(x As Double, y As Double, p As Point3d)
        ' Compares X and Y within 1e-6 and ignores Z; on failure the message shows both points.
        Assert.True(Math.Abs(p.X - x) < 0.000001 AndAlso Math.Abs(p.Y - y) < 0.000001, $"expected {x},{y} got {p.X},{p.Y}")
    End Sub

    <Fact>
    Public Sub MoveSymbolTakesTheSymbolWithItsTextBalloonAndConnectorEnd()
        Using d As New SymbolDrawing(F)
            ' "0,10" is V1's new insertion point, which moves it up 10. The item text goes from
            ' (3,7) to (3,17) and the balloon follows. The connector start on port B moves to
            ' (10,13), and a bend at (30,13) keeps the last leg to (30,3) vertical.
            d.Run("MoveSymbol", "{V1}", "0,10")
            Same(0, 10, d.Block(d.V1).Position)
            Same(3, 17, d.ItemText(d.V1).Position)
            Same(3, 17, d.Get(Of Circle)(d.Balloon).Center)
            Assert.Equal("10,13 30,13 30,3", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub RotateLeftTurnsThePreselectedSymbolAboutItsInsertionPoint()
        Using d As New SymbolDrawing(F)
            Preselect(d.V1)
            ' With V1 preselected, the command takes no answers. A quarter turn anticlockwise
            ' about (0,0) maps port B (10,3) to (-3,10) and the item text (3,7) to (-7,3). The
            ' text keeps rotation 0, and the connector bends at (30,10).
            d.Run("RotateLeft")
            Assert.Equal(Math.PI / 2, d.Block(d.V1).Rotation, 6)
            Same(0, 0, d.Block(d.V1).Position)
            Same(-7, 3, d.ItemText(d.V1).Position)
            Assert.Equal(0, d.ItemText(d.V1).Rotation, 6)
            Assert.Equal("-3,10 30,10 30,3", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub RotateRightTurnsTheSymbolsPickedClockwise()
        Using d As New SymbolDrawing(F)
            ' V2 is picked and an empty answer ends the selection. A clockwise turn gives rotation
            ' 3π/2. Port A at local (0,3) maps to (3,0), so it sits at (33,0), and the connector
            ' gains the bend (33,3).
            d.Run("RotateRight", "{V2}", "")
            Assert.Equal(Math.PI * 3 / 2, d.Block(d.V2).Rotation, 6)
            Assert.Equal("10,3 33,3 33,0", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub FlipHorizontalMirrorsThePickedSymbolLeftToRight()
        Using d As New SymbolDrawing(F)
            ' Mirroring about V1's insertion point sends local X to -X. The item text goes to
            ' (-3,7) and port B to (-10,3). The connector stays level at Y=3, so no bend is added.
            d.Run("FlipHorizontal", "{V1}", "")
            Dim m = d.Block(d.V1).BlockTransform
            Assert.True(Vector3d.XAxis.TransformBy(m).IsEqualTo(-Vector3d.XAxis) AndAlso Vector3d.YAxis.TransformBy(m).IsEqualTo(Vector3d.YAxis))
            Same(-3, 7, d.ItemText(d.V1).Position)
            Assert.Equal("-10,3 30,3", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub FlipVerticalMirrorsThePreselectedSymbolTopToBottom()
        Using d As New SymbolDrawing(F)
            Preselect(d.V2)
            d.Run("FlipVertical")
            Dim m = d.Block(d.V2).BlockTransform
            ' Only local Y is reversed, and the insertion point stays at (30,0). Port A moves from
            ' (30,3) to (30,-3), so the connector gains a bend at (30,3).
            Assert.True(Vector3d.XAxis.TransformBy(m).IsEqualTo(Vector3d.XAxis) AndAlso Vector3d.YAxis.TransformBy(m).IsEqualTo(-Vector3d.YAxis))
            Same(30, 0, d.Block(d.V2).Position)
            Assert.Equal("10,3 30,3 30,-3", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSymbolErasesThePickedSymbolWithItsBalloon()
        Using d As New SymbolDrawing(F)
            ' The balloon goes with V1. The connector on V1's port B and the other valve remain.
            d.Run("DeleteSymbol", "{V1}", "")
            Assert.True(d.V1.IsErased)
            Assert.True(d.Balloon.IsErased)
            Assert.False(d.V2.IsErased OrElse d.Con.IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ShowHidePortNameHidesThePortNamesOnEnterAndOffersShowNext()
        Using d As New SymbolDrawing(F)
            ' The answers pick V1, end the selection and accept the default, which the prompt
            ' shows as <Hide>. V2 is checked afterwards even though only V1 was picked; both
            ' valves come from the same Valve drawing.
            Assert.Contains("<Hide>", d.Run("ShowHidePortName", "{V1}", "", ""))
            Assert.False(New CCommand(d.Doc).IsPortNameVisible(d.V2))
            ' This time the default offered is <Show>, and answering Show on V2 makes the names
            ' visible on V1 as well.
            Assert.Contains("<Show>", d.Run("ShowHidePortName", "{V2}", "", "Show"))
            Assert.True(New CCommand(d.Doc).IsPortNameVisible(d.V1))
        End Using
    End Sub

    <Fact>
    Public Sub InsertSymPortAddsANamedPortToThePreselectedSymbolsDefinition()
        Using d As New SymbolDrawing(F)
            Preselect(d.V2)
            ' With V2 preselected, the point (35,6) becomes port P3 after A and B. V1 then has P3
            ' at (5,6), which is (35-30, 6-0): the port goes into the definition the two valves
            ' share.
            d.Run("InsertSymPort", "35,6", "")
            Using tr = d.Doc.Database.TransactionManager.StartTransaction()
                Dim pts = Ports(d.Block(d.V2), tr)
                Assert.Equal({"A", "B", "P3"}, pts.Select(Function(p) p.Key))
                Same(35, 6, pts(2).Value.Value)
                Same(5, 6, Ports(d.Block(d.V1), tr)(2).Value.Value)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InsertTerminatorPutsABarOnTheNearestConnectorEnd()
        Using d As New SymbolDrawing(F)
            ' (29,2) is about 1.4 from the connector's end (30,3) and about 19 from its start
            ' (10,3), so the bar goes on the end.
            d.Run("InsertTerminator", "29,2")
            Dim t = Assert.Single(d.Where(Function(e) Kind(e) = "TERMINATOR"))
            Same(30, 3, CType(t, BlockReference).Position)
            Assert.Equal(0, CType(t, BlockReference).Rotation, 6)
        End Using
    End Sub

    <Fact>
    Public Sub EnvelopeDrawsAClosedOutlineRoundTheSymbolsPicked()
        Using d As New SymbolDrawing(F)
            ' Both valves are picked in one answer. The envelope's extents must lie strictly
            ' outside each valve's extents on all four sides.
            d.Run("Envelope", "{V1} {V2}", "")
            Dim env = CType(Assert.Single(d.Where(AddressOf IsEnvelopeObj)), Polyline)
            Assert.True(env.Closed AndAlso env.NumberOfVertices = 4)
            Dim e = env.GeometricExtents
            For Each id In {d.V1, d.V2}
                Dim b = d.Block(id).GeometricExtents
                Assert.True(e.MinPoint.X < b.MinPoint.X AndAlso e.MinPoint.Y < b.MinPoint.Y AndAlso e.MaxPoint.X > b.MaxPoint.X AndAlso e.MaxPoint.Y > b.MaxPoint.Y)
            Next
        End Using
    End Sub

    ' ---- selection rules ----

    ''' <summary>getActiveSelection keeps symbols, ports only when asked, connectors only when asked, envelopes always,
    ''' never other entities; it uses the preselection once.</summary>
    <Theory>
    <InlineData(False, False, "V1 E")>
    <InlineData(True, False, "V1 P E")>
    <InlineData(True, True, "V1 P C E")>
    Public Sub PreselectionKeepsOnlyTheKindsTheCommandTakes(ports As Boolean, cons As Boolean, expected As String)
        Using d As New SymbolDrawing(F)
            ' An empty answer to the selection prompt makes Envelope ask for two corners. (-5,-5)
            ' and (45,10) take in both valves and the connector, but not the port symbol at (50,3)
            ' or the plain line at Y=40.
            d.Run("Envelope", "", "-5,-5", "45,10")
            Dim env = d.Where(AddressOf IsEnvelopeObj).Single().ObjectId
            Dim names As New Dictionary(Of ObjectId, String) From {{d.V1, "V1"}, {d.Port, "P"}, {d.Con, "C"}, {env, "E"}, {d.Plain, "L"}, {d.Balloon, "B"}}
            ' All six ids are preselected, including the plain line and the balloon. Each case
            ' lists what getActiveSelection keeps, in the order given here.
            Preselect(names.Keys.ToArray())
            Dim cmds As New HyDrawCommands
            Assert.Equal(expected, String.Join(" ", cmds.getActiveSelection(ports, cons).Cast(Of ObjectId).Select(Function(i) names(i))))
            ' A second call returns nothing, because the preselection is used only once.
            Assert.Empty(cmds.getActiveSelection(ports, cons).Cast(Of ObjectId))
        End Using
    End Sub

    <Fact>
    Public Sub SelectASymbolAsksAgainUntilAHyDrawSymbolIsPicked()
        Using d As New SymbolDrawing(F)
            ' The plain line is rejected with a message and the prompt asks again. V2 is then
            ' accepted and moved to (30,10).
            Dim out = d.Run("MoveSymbol", "{L}", "{V2}", "30,10")
            Assert.Contains("Not a HyDraw symbol.", out)
            Same(30, 10, d.Block(d.V2).Position)
            ' ChrW(3), the Ctrl+C character, ends the repeated prompt after the connector is
            ' rejected.
            Assert.Contains("Not a HyDraw symbol.", d.Run("InsertSymPort", "{C}", ChrW(3)))
        End Using
    End Sub

    <Theory>
    <InlineData(False, 2)>
    <InlineData(True, 3)>
    Public Sub SelectSymbolsTakesSymbolsAndPortsOnlyWhenAsked(ports As Boolean, count As Integer)
        Using d As New SymbolDrawing(F)
            Dim ids As ObjectIdCollection = Nothing
            ' ALL selects everything and the empty answer ends the selection. Only the two valves
            ' are kept, plus the port symbol when ports is True.
            AcadStandIn.Host.QueueInput("ALL")
            AcadStandIn.Host.QueueInput("")
            Assert.True(CCommand.SelectSymbols(d.Doc, ids, ports))
            Assert.Equal(count, ids.Count)
        End Using
    End Sub

    ' ---- transform rules ----

    <Fact>
    Public Sub MovedPortKeepsTheBendOfItsConnectorSquare()
        Using d As New SymbolDrawing(F)
            Using lk = d.Doc.LockDocument(), tr = d.Doc.Database.TransactionManager.StartTransaction()
                ' The connector becomes (10,3),(20,3),(20,20): a bend is inserted at index 1, then
                ' the old end, now at index 2, is set to (20,20).
                Dim c = Write(CType(tr.GetObject(d.Con, OpenMode.ForRead), Polyline))
                c.AddVertexAt(1, New Point2d(20, 3), 0, 0, 0)
                c.SetPointAt(2, New Point2d(20, 20))
                tr.Commit()
            End Using
            ' V1 moves up 5, so the start goes to (10,8). The bend moves to (20,8) to keep the
            ' first leg horizontal, and the far end (20,20) stays put.
            d.Run("MoveSymbol", "{V1}", "0,5")
            Assert.Equal("10,8 20,8 20,20", d.Vertices(d.Con))
        End Using
    End Sub

    ''' <summary>Symbols and connectors wholly inside move along (the connector keeps its shape); the rest stays.</summary>
    <Fact>
    Public Sub MovedEnvelopeCarriesWhatLiesInsideIt()
        Using d As New SymbolDrawing(F)
            Using lk = d.Doc.LockDocument(), tr = d.Doc.Database.TransactionManager.StartTransaction()
                Dim c = Write(CType(tr.GetObject(d.Con, OpenMode.ForRead), Polyline))
                ' Each point is inserted just before the last vertex, so they keep their order:
                ' (10,3),(15,3),(15,8),(25,8),(25,3),(30,3).
                For Each p In {(15, 3), (15, 8), (25, 8), (25, 3)}
                    c.AddVertexAt(c.NumberOfVertices - 1, New Point2d(p.Item1, p.Item2), 0, 0, 0)
                Next
                tr.Commit()
            End Using
            d.Run("Envelope", "", "-5,-5", "45,10")
            ' With the envelope preselected, MoveSymbol takes only the destination. "-5,15" shifts
            ' everything by (0,20) from the corner (-5,-5): both valves, the balloon and every
            ' connector vertex rise 20. The port symbol outside the envelope stays at (50,3).
            Preselect(d.Where(AddressOf IsEnvelopeObj).Single().ObjectId)
            d.Run("MoveSymbol", "-5,15")
            Same(0, 20, d.Block(d.V1).Position)
            Same(30, 20, d.Block(d.V2).Position)
            Same(3, 27, d.Get(Of Circle)(d.Balloon).Center)
            Assert.Equal("10,23 15,23 15,28 25,28 25,23 30,23", d.Vertices(d.Con))
            Same(50, 3, d.Block(d.Port).Position)
        End Using
    End Sub

    <Fact>
    Public Sub MovedPortSymbolTakesTheConnectorEndOnIt()
        Using d As New SymbolDrawing(F)
            ' The first move puts the connector at (30,3)-(50,3), ending on the port symbol.
            ' Moving that symbol to (50,13) then drags the end there, with a bend at (50,3).
            d.Run("MoveSymbol", "{C}", "30,3")
            d.Run("MoveSymbol", "{P}", "50,13")
            Assert.Equal("30,3 50,3 50,13", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub CancelledMoveLeavesTheDrawingAsItWas()
        Using d As New SymbolDrawing(F)
            ' ChrW(3) cancels at the destination prompt, so neither V1 nor the connector may
            ' change.
            d.Run("MoveSymbol", "{V1}", ChrW(3))
            Same(0, 0, d.Block(d.V1).Position)
            Assert.Equal("10,3 30,3", d.Vertices(d.Con))
        End Using
    End Sub

    <Fact>
    Public Sub DeletedConnectorTakesItsTerminatorAlong()
        Using d As New SymbolDrawing(F)
            ' The terminator goes on the connector end at (30,3). Erasing the preselected
            ' connector must leave no TERMINATOR in the drawing.
            d.Run("InsertTerminator", "30,3")
            Preselect(d.Con)
            d.Run("DeleteSymbol")
            Assert.True(d.Con.IsErased)
            Assert.Empty(d.Where(Function(e) Kind(e) = "TERMINATOR"))
        End Using
    End Sub

    ''' <summary>Saving an edited symbol moves everything, plain points too, so that its InsertionPoint marker lands on the
    ''' origin, and restores the point size kept on the marker.</summary>
    <Fact>
    Public Sub EditedSymbolMovesItsPointsWithTheRestToTheInsertionPoint()
        Dim doc = Application.DocumentManager.Add("")
        Try
            Dim pt, ln As ObjectId
            Using lk = doc.LockDocument(), tr = doc.Database.TransactionManager.StartTransaction()
                Dim ms = ModelSpace(doc.Database, tr, OpenMode.ForWrite)
                ' The marker at (4,3) carries InsertionPoint XData "3" and "0.5", and the 0.5
                ' comes back as PDSIZE. Everything shifts by (-4,-3): the line start goes to (0,0)
                ' and the plain point (6,3) goes to (2,0).
                pt = SymbolCommandsFixture.Add(tr, ms, New DBPoint With {.Position = New Point3d(6, 3, 0)})
                Dim mark As New DBPoint With {.Position = New Point3d(4, 3, 0)}
                SymbolCommandsFixture.Add(tr, ms, mark)
                SetXData(mark, tr, "InsertionPoint", "3", "0.5")
                ln = SymbolCommandsFixture.Add(tr, ms, New Line(New Point3d(4, 3, 0), New Point3d(10, 3, 0)))
                tr.Commit()
            End Using
            ' The routine is reached through reflection by type and method name, and called with
            ' the document and False. A rename there fails only when this test runs.
            GetType(JalmeLia.LibraryExplorer).Assembly.GetType("JalmeLia.PublicModule").GetMethod("ChangeInsertionPointInEditSymbol").Invoke(Nothing, {doc, False})
            Using tr = doc.Database.TransactionManager.StartTransaction()
                Same(0, 0, CType(tr.GetObject(ln, OpenMode.ForRead), Line).StartPoint)
                Same(2, 0, CType(tr.GetObject(pt, OpenMode.ForRead), DBPoint).Position)
            End Using
            Assert.Equal(0.5, doc.Database.Pdsize)
        Finally
            ' The scratch document is discarded even when an assertion fails.
            doc.CloseAndDiscard()
        End Try
    End Sub
End Class
