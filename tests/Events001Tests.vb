Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' HyDrawEventHandler made as clsRibbonMenu.SetUINEvents makes it (under Mono the ribbon built before it needs WPF and
''' fails, so Initialize never gets that far), on an open drawing; its application-wide handlers and menus are taken
''' off again at the end so that other tests' drawings are not watched.
''' </summary>
Public Class EventHandlerFixture
    Implements IDisposable
    ''' <summary>
    ''' Shared by every test in Events001Tests through IClassFixture, so one handler watches all
    ''' their drawings; Dispose unhooks its document-collection handlers by method name, so
    ''' OnDocumentCreated, OnDocumentBecameCurrent and OnDocumentToBeDestroyed must keep those
    ''' names.
    ''' </summary>
    Public ReadOnly Handler As HyDrawEventHandler
    Private ReadOnly First As Document

    Public Sub New()
        ' The drawing is added and Host001.Ready has run before the handler is constructed, so the
        ' handler starts up with a document already open.
        First = Application.DocumentManager.Add("")
        Host001.Ready()
        Handler = New HyDrawEventHandler()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        First.CloseAndDiscard()
        Dim dm = Application.DocumentManager
        ' RemoveHandler finds the subscription by delegate equality (same target, same method), so
        ' the delegate rebuilt by Handle matches the one the handler added; if none matches, the
        ' call does nothing.
        RemoveHandler dm.DocumentCreated, Handle("OnDocumentCreated")
        RemoveHandler dm.DocumentBecameCurrent, Handle("OnDocumentBecameCurrent")
        RemoveHandler dm.DocumentToBeDestroyed, Handle("OnDocumentToBeDestroyed")
        ' Every context menu extension registered for BlockReference and Polyline is removed,
        ' whoever added it, so no selection in a later test class finds these menus.
        For Each t In {GetType(BlockReference), GetType(Polyline)}
            For Each m In Application.GetObjectContextMenus(RXObject.GetClass(t))
                Application.RemoveObjectContextMenuExtension(RXObject.GetClass(t), m)
            Next
        Next
        Host001.RunQueued()
    End Sub
    Private Function Handle(name As String) As DocumentCollectionEventHandler
        ' Binds the named method to the fixture's own Handler instance; a wrong name makes
        ' CreateDelegate throw, so Dispose fails rather than leaving a handler attached.
        Return CType([Delegate].CreateDelegate(GetType(DocumentCollectionEventHandler), Handler, name), DocumentCollectionEventHandler)
    End Function
End Class

''' <summary>The event handler and the context menus it attaches, on drawings opened after it was made.</summary>
Public Class Events001Tests
    Implements IClassFixture(Of EventHandlerFixture)

    ''' <summary>
    ''' One fixture serves the whole class, so the handler and any menus it has attached are shared
    ''' between tests; several tests end by clearing the implied selection, which detaches the menus
    ''' that selection attached.
    ''' </summary>
    Private ReadOnly F As EventHandlerFixture

    Public Sub New(f As EventHandlerFixture)
        Me.F = f
    End Sub

    ' Starts behind the licence check: the handler's check is taken off the drawing and only what it does after a
    ' granted licence (the command is marked active) is kept.
    Private Sub BehindTheLicenceCheck(c As Circuit)
        ' The delegate must name F.Handler and OnCommandWillStart exactly, or it is not equal to
        ' the subscribed one and the licence check stays on this drawing.
        RemoveHandler c.Doc.CommandWillStart, CType([Delegate].CreateDelegate(GetType(CommandEventHandler), F.Handler, "OnCommandWillStart"), CommandEventHandler)
        ' Sets the shared VariablesNFunctions.mvarIsCommandActive flag on every command start of
        ' c.Doc, for as long as that drawing is open.
        AddHandler c.Doc.CommandWillStart, Sub(sender, e) VariablesNFunctions.mvarIsCommandActive = True
    End Sub

    <Fact>
    Public Sub EveryCommandIsCheckedForALicenceAndTheRefusalCancelsIt()
        Using c As New Circuit
            Dim out As New StringWriter, old = Console.Out, t As String = Nothing
            ' Console output is captured so the refusal text can be checked; the Finally restores
            ' the old writer even if Execute or ReadAnswer throws.
            Console.SetOut(out)
            Try
                AcadStandIn.Host.Execute("InsertTerminator 0,0")
                ' The first answer read back must be the cancel ChrW(3), the Ctrl+C character; the
                ' command's own 0,0 input only comes back on the second ReadAnswer, after it.
                AcadStandIn.Host.ReadAnswer("", t)
            Finally
                Console.SetOut(old)
            End Try
            Assert.Equal(ChrW(3), t)
            Assert.Contains("No valid HyDraw licence", out.ToString())
            Assert.Contains("*Cancel*", out.ToString())
            AcadStandIn.Host.ReadAnswer("", t)
            Assert.Equal("0,0", t)
        End Using
    End Sub

    <Fact>
    Public Sub ANewDrawingGetsTheIsoLayers()
        Using c As New Circuit
            Dim lt = c.Get(Of LayerTable)(c.Doc.Database.LayerTableId)
            Assert.All({"ISO_LIN_PRE", "ISO_LIN_RES", "ISO_LIN_CON", "ISO_LIN_DRA", "ISO_LIN_WOR"}, Sub(n) Assert.True(lt.Has(n)))
        End Using
    End Sub

    ' ---- command-end updates ----

    Private Shared Function Balloons(c As Circuit) As List(Of Circle)
        ' Every entity with HyDrawBalloon XData is cast to Circle; any other entity type carrying
        ' that application name makes Cast throw InvalidCastException.
        Return c.WithXData("HyDrawBalloon").Cast(Of Circle).ToList()
    End Function
    Private Shared Sub DrawBalloon(c As Circuit, id As ObjectId)
        ' The document is locked because this writes outside a command, and the transaction must
        ' be committed or the balloon is rolled back when it is disposed.
        Using lk = c.Doc.LockDocument(), tr = c.Doc.Database.TransactionManager.StartTransaction()
            Call New SymbolProperty(c.Doc).DrawBalloon(tr, CType(tr.GetObject(id, OpenMode.ForRead), BlockReference), Nothing)
            tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub CopyDrawsTheBalloonOfTheCopiedSymbol()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            c.Doc.Editor.SetImpliedSelection({c.Sym1})
            ' Exactly one balloon must exist afterwards; its first HyDrawBalloon value is a handle
            ' string, resolved back to the block reference it names, which must sit at 0,60.
            Run("COPY", "0,0", "0,60")
            Dim b = Assert.Single(Balloons(c))
            Dim owner = c.Get(Of BlockReference)(FromHandle(c.Doc.Database, XValues(b, "HyDrawBalloon")(0)))
            Assert.Equal(New Point3d(0, 60, 0), owner.Position)
        End Using
    End Sub

    <Fact>
    Public Sub MoveTakesTheSymbolsBalloonAndDesignNoteAlong()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            DrawBalloon(c, c.Sym1)
            Run("ShowHideDesignNotes")
            ' Both positions are read before the move; Single throws unless exactly one
            ' HyDrawDesignNote entity exists after ShowHideDesignNotes.
            Dim before = Balloons(c)(0).Center, note = CType(c.WithXData("HyDrawDesignNote").Single(), DBText).Position
            c.Doc.Editor.SetImpliedSelection({c.Sym1})
            Run("MOVE", "0,0", "100,0")
            ' Each follower must move by exactly the MOVE displacement: 0,0 to 100,0 gives
            ' Vector3d(100,0,0), so a balloon centred at (x,y) must end at (x+100,y).
            Assert.Equal(before + New Vector3d(100, 0, 0), Balloons(c)(0).Center)
            Assert.Equal(note + New Vector3d(100, 0, 0), CType(c.WithXData("HyDrawDesignNote").Single(), DBText).Position)
        End Using
    End Sub

    <Fact>
    Public Sub MoveWithAPlainTextStillTakesTheSymbolsBalloonAlong()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            DrawBalloon(c, c.Sym1)
            Dim before = Balloons(c)(0).Center
            c.Doc.Editor.SetImpliedSelection({c.Sym1, c.T1})
            Run("MOVE", "0,0", "100,0")
            Assert.Equal(before + New Vector3d(100, 0, 0), Balloons(c)(0).Center)
        End Using
    End Sub

    <Fact>
    Public Sub EraseRemovesTheBalloonOfTheErasedSymbolOnly()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            DrawBalloon(c, c.Sym1)
            DrawBalloon(c, c.Sym2)
            c.Doc.Editor.SetImpliedSelection({c.Sym2})
            Run("ERASE")
            ' Both symbols get balloons; after erasing Sym2 the only one left must name Sym1's
            ' handle, so the erase removes a balloon by its owner, not every balloon.
            Assert.Equal(c.Sym1.Handle.ToString(), XValues(Assert.Single(Balloons(c)), "HyDrawBalloon")(0))
        End Using
    End Sub

    <Fact>
    Public Sub CopyOfAnEnvelopeGivesTheCopyANewItemIdAndBalloon()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            c.Doc.Editor.SetImpliedSelection({c.Env})
            Run("COPY", "0,0", "0,100")
            Dim copy = c.WithXData("VESTHyDrawEnv").Single(Function(e) e.ObjectId <> c.Env)
            Assert.Contains(Balloons(c), Function(b) XValues(b, "HyDrawBalloon")(0) = copy.Handle.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub CopyOfTwoEnvelopesGivesEachCopyABalloon()
        Using c As New Circuit
            BehindTheLicenceCheck(c)
            c.Doc.Editor.SetImpliedSelection({c.Env})
            Run("COPY", "0,0", "0,100")
            Dim sel = c.WithXData("VESTHyDrawEnv").Concat(c.WithXData("VESTHyDrawEnvText")).Select(Function(e) e.ObjectId).ToArray()
            c.Doc.Editor.SetImpliedSelection(sel)
            Run("COPY", "0,0", "200,0")
            ' Envelopes not in the selection are the new ones: four in all after the second copy,
            ' minus the two selected, gives the two counted here.
            Dim copies = c.WithXData("VESTHyDrawEnv").Where(Function(e) Not sel.Contains(e.ObjectId)).ToList()
            Assert.Equal(2, copies.Count)
            Assert.All(copies, Sub(e) Assert.Contains(Balloons(c), Function(b) XValues(b, "HyDrawBalloon")(0) = e.Handle.ToString()))
        End Using
    End Sub

    ' ---- context menus ----

    Private Shared Function Menu(t As Type) As Dictionary(Of String, Autodesk.AutoCAD.Windows.MenuItem)
        ' Flattens every context menu extension for the class into one map: top-level items keyed
        ' by their text, their submenu items by parent/child; only one level of submenu is read,
        ' and a later item with the same key replaces an earlier one.
        Dim items As New Dictionary(Of String, Autodesk.AutoCAD.Windows.MenuItem)
        For Each m In Application.GetObjectContextMenus(RXObject.GetClass(t))
            For Each i In m.MenuItems
                items(i.Text) = i
                For Each s In i.MenuItems
                    items(i.Text & "/" & s.Text) = s
                Next
            Next
        Next
        Return items
    End Function

    <Fact>
    Public Sub SelectingASymbolAttachesTheSymbolMenuAndClearingDetachesIt()
        Using c As New Circuit
            c.Doc.Editor.SetImpliedSelection({c.Sym1})
            Assert.Equal({"Rotate Left", "Rotate Right", "Flip Vertical", "Flip Horizontal", "Move", "Delete"}, Menu(GetType(BlockReference)).Keys)
            c.Doc.Editor.SetImpliedSelection(Nothing)
            Assert.Empty(Menu(GetType(BlockReference)))
        End Using
    End Sub

    <Theory>
    <InlineData("Con", True)>
    <InlineData("Env", False)>
    <InlineData("Plain", False)>
    Public Sub OnlyAConnectorAttachesTheConnectorMenu(which As String, attached As Boolean)
        Using c As New Circuit
            ' The InlineData name is read as a public field of Circuit (Con, Env or Plain) holding
            ' the ObjectId to select; GetField returns Nothing for any other name.
            c.Doc.Editor.SetImpliedSelection({CType(GetType(Circuit).GetField(which).GetValue(c), ObjectId)})
            Dim types = New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.ConnectionTypes.Count
            ' The expected count is the number of connection types a fresh ConnectionConfig
            ' reports: with N types a connector yields N Change Connection Type/ keys, an envelope
            ' or plain polyline none.
            Assert.Equal(If(attached, types, 0), Menu(GetType(Polyline)).Keys.Where(Function(k) k.StartsWith("Change Connection Type/")).Count())
            c.Doc.Editor.SetImpliedSelection(Nothing)
        End Using
    End Sub

    <Fact>
    Public Sub SymbolMenuItemRunsItsCommandOnTheSelection()
        Using c As New Circuit
            c.Doc.Editor.SetImpliedSelection({c.Sym2})
            Menu(GetType(BlockReference))("Rotate Left").PerformClick()
            ' RunQueued runs after the click and before the rotation is read; Rotate Left must
            ' leave the block at PI/2 radians (90 degrees), compared to 6 decimal places.
            RunQueued()
            Assert.Equal(Math.PI / 2, c.Get(Of BlockReference)(c.Sym2).Rotation, 6)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectorMenuChangesTheConnectionTypeByItsName()
        Using c As New Circuit
            c.Doc.Editor.SetImpliedSelection({c.Con})
            Menu(GetType(Polyline))("Change Connection Type/Return").PerformClick()
            ' Choosing the Return item must leave the connector's VESTHyDraw XData as exactly
            ' CONNECTOR then Tank, with no RunQueued in between; the selection is cleared
            ' afterwards so the Polyline menu is detached for later tests.
            Assert.Equal({"CONNECTOR", "Tank"}, XValues(c.Get(Of Polyline)(c.Con), "VESTHyDraw"))
            c.Doc.Editor.SetImpliedSelection(Nothing)
        End Using
    End Sub
End Class
