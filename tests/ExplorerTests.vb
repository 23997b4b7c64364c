Imports System.Data
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports JalmeLia

''' <summary>
''' A copy of the shipped library, filled by hand with one symbol (V01, Directional Valve, linked to model
''' DV-100), one subsystem (S01) and the shipped port symbols; the palette built as LoadLibraryExplorer builds
''' it and filled as its Load handler does after the licence check (which refuses here).
''' </summary>
Public Class ExplorerFixture
    Inherits SymbolLibraryFixture

    ''' <summary>
    ''' The drawing the tests insert into; it is added only after the library files are written, and
    ''' ModelSpace and the insert helpers reach it through F.Doc.
    ''' </summary>
    Public ReadOnly Doc As Document
    ''' <summary>
    ''' Palette and Explorer are built by hand as LoadLibraryExplorer would build them, and
    ''' VESTCommands.mypalete points at the same Explorer, so every test works on this one control.
    ''' </summary>
    Public ReadOnly Palette As HyDrawPaletteSet
    Public ReadOnly Explorer As LibraryExplorer

    Public Sub New()
        ' Each run starts from the default My.Settings (one user.config is shared by every test run in this HOME; an unreadable one makes each settings read throw).
        Dim sSettings = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Mono development team")
        ' If(…, {}) yields an empty array when the settings folder is missing, so the loop then
        ' does nothing; only folders matching HyDrawCAD.Tests* are removed.
        For Each d In If(Directory.Exists(sSettings), Directory.GetDirectories(sSettings, "HyDrawCAD.Tests*"), {})
            Directory.Delete(d, True)
        Next
        ' The symbol and the subsystem both go into folder ID 1 of their menu databases, the
        ' folder the tests later open as General.
        AddSymbol(Root, "Hydraulic Symbols", "Valves", "V01", "Directional Valve", 1)
        AddSymbol(Root, "Subsystems", "Units", "S01", "Power Unit", 1)
        Dim ds As New DataSet
        Dim sData = Path.Combine(Root, "Data", "HyDrawData.xml")
        ds.ReadXml(sData)
        ' Rows.Add takes values by position, so each list must follow its table's column order in
        ' HyDrawData.xml: model 501 is DV-100, tied to symbol V01, with a RatedPressure of 210
        ' that L4 later reads off the inserted block.
        ds.Tables("Models").Rows.Add(501, "DV-100", "DV", "PN-100", "Acme", 4, 1, "Valve 100", "", False)
        ds.Tables("ModelSymbols").Rows.Add(501, "V01", 41)
        ds.Tables("Manufacturers").Rows.Add(1, "Acme")
        ds.Tables("ModelPropertyValues").Rows.Add(501, "RatedPressure", "210")
        ' Writing with the schema keeps the tables and column types for the next ReadXml of this
        ' file, including the one in L4_RightClickOnAnotherResultRowChecksThatRowsCatalog.
        ds.WriteXml(sData, XmlWriteMode.WriteSchema)

        Doc = Application.DocumentManager.Add("")
        Dim ResMan As New VestLocalization.ResManager
        ' The title is the same ResManager string the palette tab uses;
        ' LibraryExplorer.SetResourceManager is set before the explorer is constructed.
        Palette = New HyDrawPaletteSet(ResMan.GetString("HyDrawLibraryExplorer"), "LibraryExplorer", New Guid("52E011C5-2801-495E-9085-46097F799F33"))
        LibraryExplorer.SetResourceManager(ResMan)
        Explorer = New LibraryExplorer
        VESTCommands.mypalete = Explorer
        Palette.Add(ResMan.GetString("HyDrawLibraryExplorer"), Explorer)
        Palette.Size = New Drawing.Size(550, 800)
        Palette.Visible = True
        ' Trees and lists are filled first, then the search side, and DoEvents lets the messages
        ' this posted run before any test reads the controls.
        Explorer.PopulateLibraryExplorer()
        Explorer.SearchUsingLibrary()
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>A symbol drawing (a circle, a line, the ITEM# attribute), its thumbnail and its row in a folder of a library's menu database.</summary>
    Friend Shared Sub AddSymbol(sRoot As String, sLibrary As String, sFolder As String, sName As String, sType As String, nFolderID As Integer)
        ' Routes by library name: Subsystems goes to Root\Subsystems with Subsystems.xml, any
        ' other library to Root\Symbol Library\<library> with HydraulicSymbols.xml. For Hydraulic
        ' Symbols, Valves, V01 the drawing lands in ...\Symbols\Valves\Valvesdwg\V01.dwg and the
        ' thumbnail in ...\Valvesgif\V01.gif.
        Dim sLib = If(sLibrary = "Subsystems", Path.Combine(sRoot, "Subsystems"), Path.Combine(sRoot, "Symbol Library", sLibrary))
        Dim sMenuDb = Path.Combine(sLib, "MenuData", If(sLibrary = "Subsystems", "Subsystems.xml", "HydraulicSymbols.xml"))
        Dim sDir = Path.Combine(sLib, "Symbols", sFolder)
        Directory.CreateDirectory(Path.Combine(sDir, sFolder & "dwg"))
        Directory.CreateDirectory(Path.Combine(sDir, sFolder & "gif"))
        ' A fresh default database with no document behind it; the three entities are committed
        ' before SaveAs, so the saved file holds them.
        Using db As New Database(True, True), tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each e As Entity In New Entity() {New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5), New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0)), New AttributeDefinition(New Point3d(0, 12, 0), "?", "ITEM#", "", ObjectId.Null)}
                ms.AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
            Next
            tr.Commit()
            db.SaveAs(Path.Combine(sDir, sFolder & "dwg", sName & ".dwg"), DwgVersion.Current)
        End Using
        ' A blank 32 by 32 GIF is enough for the thumbnail file to exist beside the drawing.
        Using bmp As New Drawing.Bitmap(32, 32)
            bmp.Save(Path.Combine(sDir, sFolder & "gif", sName & ".gif"), Drawing.Imaging.ImageFormat.Gif)
        End Using
        Using oData As New HyDrawCAD_DataInterface.SymbolLibraryData(sMenuDb)
            ' Adds the symbol's row under folder nFolderID; the data object is disposed right
            ' after the row is added.
            oData.AddNewSymbolData(sName, nFolderID, sFolder, sType, "Hydraulic", True)
        End Using
    End Sub

    Public Overrides Sub Dispose()
        ' The palette is disposed before the base fixture's own clean-up runs.
        Palette.Dispose()
        MyBase.Dispose()
    End Sub
End Class

''' <summary>The Library Explorer's jobs (open, browse, insert, search, ports, subsystems, edit mode) through the explorer's own code, then the rules they rest on.</summary>
Public Class ExplorerTests
    Implements IClassFixture(Of ExplorerFixture)

    Private ReadOnly F As ExplorerFixture
    Private ReadOnly LE As LibraryExplorer
    ''' <summary>
    ''' Static and non-public members are included so the tests can reach the explorer's private
    ''' handlers and fields.
    ''' </summary>
    Private Const All As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Public Sub New(fixture As ExplorerFixture)
        F = fixture
        LE = fixture.Explorer
    End Sub

    Private Shared Function Invoke(o As Object, sName As String, ParamArray args As Object()) As Object
        ' Takes the first method with that name and argument count, so overloads with the same
        ' count cannot be told apart; First throws if none matches, and a static method is called
        ' with no target.
        Dim m = o.GetType().GetMethods(All).First(Function(x) x.Name = sName AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(If(m.IsStatic, Nothing, o), args)
    End Function

    Private Shared Function Field(o As Object, sName As String) As Object
        ' Private fields declared on a base class are not found with these flags; a missing name
        ' gives Nothing, so GetValue throws NullReferenceException.
        Return o.GetType().GetField(sName, All).GetValue(o)
    End Function

    Private Function Ctl(Of T As Control)(sName As String) As T
        ' Searches all nested child controls and takes the first match; an unknown name throws
        ' IndexOutOfRangeException.
        Return CType(LE.Controls.Find(sName, True)(0), T)
    End Function

    Private Function Tiles(sList As String) As List(Of String)
        ' Each HyDrawSymbolListView holds an inner ListView named ListViewExplorer; its item tags
        ' are @-separated, e.g. Valves@V01@\Hydraulic Symbols\Symbols for the first three parts of
        ' the valve tile.
        Dim lv = CType(Ctl(Of HyDrawSymbolListView)(sList).Controls.Find("ListViewExplorer", True)(0), ListView)
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) Convert.ToString(i.Tag)).ToList()
    End Function

    Private Shared Function Flatten(ns As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Depth-first, each parent before its children; every node is visited whether it is
        ' expanded or not.
        Return ns.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(Flatten(n.Nodes)))
    End Function

    ''' <summary>Clicks a leaf folder of the component tree as the user does.</summary>
    Private Sub OpenFolder(sTree As String, sHandler As String, sFolder As String)
        Dim tv = Ctl(Of TreeView)(sTree)
        Dim node = Flatten(tv.Nodes).First(Function(n) n.Text = sFolder)
        tv.SelectedNode = node
        ' The node is selected first, then the handler is called directly with a single left click
        ' at a point on the node's row (40 px in, 2 px down), as a mouse event would carry.
        Invoke(LE, sHandler, tv, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, node.Bounds.X + 40, node.Bounds.Y + 2))
    End Sub

    ''' <summary>Runs what the explorer sent to the command line (SendStringToExecute) as the host does; returns the commands.</summary>
    Private Shared Function RunSent() As List(Of String)
        Dim ran As New List(Of String), t As String = Nothing
        Do
            AcadStandIn.Host.ReadAnswer("", t)
            ' A Nothing answer ends the loop and returns the commands run so far.
            If t Is Nothing Then Return ran
            ' Cancel answers (containing ChrW(3)) and blank ones are dropped; anything else is
            ' recorded trimmed and executed as read, so L3 expects exactly InsertSymbol.
            If Not t.Contains(ChrW(3)) AndAlso t.Trim <> "" Then ran.Add(t.Trim) : AcadStandIn.Host.Execute(t)
        Loop
    End Function

    Private Function ModelSpace() As List(Of Entity)
        ' Nothing is written, so the document is not locked and the transaction is never
        ' committed; the returned list is used for counts and entity types.
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(F.Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            Return ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ''' <summary>What InsertSymbol (InsertSubSys) does behind its licence check, with the symbol the explorer chose.</summary>
    Private Function InsertChosenSymbol(Optional bSubsystem As Boolean = False) As ObjectId
        Dim pm = GetType(LibraryExplorer).Assembly.GetType("JalmeLia.PublicModule")
        ' args(1) and args(2) start empty and are filled through ByRef parameters, which
        ' MethodInfo.Invoke writes back into the array: args(1) becomes the DataLibrary and
        ' args(2) the suffix added to SymbolLibraryPath.
        Dim args As Object() = {If(bSubsystem, "Subsystems", Field(LE, "SelectedLibraryName")), "", ""}
        Dim sDb = CStr(pm.GetMethod(If(bSubsystem, "GetDatabaseNamebyLibraryNameSubSystem", "GetDatabaseNamebyLibraryName"), All).Invoke(Nothing, args))
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        ' CNodeData is created by reflection with its non-public constructor allowed;
        ' GetSymbolDetailsByDrawingName fills found(2) to found(5) ByRef, and found(2) is the
        ' symbol folder used twice in the drawing path.
        Dim nd = Activator.CreateInstance(GetType(LibraryExplorer).Assembly.GetType("JalmeLia.CNodeData"), True)
        ' Backslashes become slashes so the name splits on platforms whose separator is /;
        ' ...\Valvesdwg\V01.dwg gives V01.
        Dim sName = Path.GetFileNameWithoutExtension(CStr(Field(LE, "SelectedSymbolName")).Replace("\", "/"))
        Dim found As Object() = {If(bSubsystem, oUtility.SubSystemDataPath & "\MenuData\" & sDb, oUtility.SymbolLibraryPath & CStr(args(2))), sName, "", "", "", ""}
        Assert.True(CBool(nd.GetType().GetMethod("GetSymbolDetailsByDrawingName").Invoke(nd, found)))
        Dim pt = CType(Field(LE, "SymbolInsertionPoint"), Point3d)
        Dim sFolder = If(bSubsystem, oUtility.SubSystemDataPath & "\Symbols", oUtility.SymbolLibraryPath & CStr(Field(LE, "symbolLibPath")))
        ' With found(2) = Valves the folder ends \Valves\Valvesdwg, the layout AddSymbol writes.
        Dim oSymbol As New HyDrawCAD_InsertSymbol.CInsertSymbol With {
            .DrawingFolderPath = sFolder & "\" & CStr(found(2)) & "\" & CStr(found(2)) & "dwg", .IsSubSystem = bSubsystem,
            .DrawingName = sName & ".dwg", .DataLibrary = CStr(args(1)), .ComponentType = CStr(found(4)), .SymbolType = CStr(found(3)),
            .AskInsertionPoint = CBool(Field(LE, "AskForSymbolInsertionPoint")), .InsertPointX = pt.X, .InsertPointY = pt.Y, .ModelCode = CStr(Field(LE, "SelectedModelCode"))}
        Dim id As ObjectId, sMsg As String = ""
        ' A non-empty TextSubSystemReplace (L6 sets it to Explode) becomes the ItemID, which sends
        ' the subsystem down the exploded branch below.
        If bSubsystem AndAlso CStr(Field(LE, "TextSubSystemReplace")) <> "" Then oSymbol.ItemID = CStr(Field(LE, "TextSubSystemReplace"))
        Dim oldPos = CType(Field(LE, "oldPosition"), Point3d)
        Dim bReplace = Not bSubsystem AndAlso Not String.IsNullOrEmpty(CStr(Field(LE, "TextSymbolReplace")))
        ' Replace mode takes the ItemID from TextSymbolReplace and moves the insertion point to
        ' oldPosition, overriding SymbolInsertionPoint; L3 later finds the new block at the
        ' replaced block's place.
        If bReplace Then oSymbol.ItemID = CStr(Field(LE, "TextSymbolReplace")) : oSymbol.InsertPointX = oldPos.X : oSymbol.InsertPointY = oldPos.Y
        ' Locked because it writes outside a command; each branch asserts with sMsg as the failure
        ' text, and the commit keeps the inserted objects.
        Using oLock = F.Doc.LockDocument(), tr = F.Doc.Database.TransactionManager.StartTransaction()
            If bReplace Then
                Assert.True(oSymbol.InsertSymbol(id, sMsg, True, CType(Field(LE, "ReplaceSymbolObjectId"), ObjectId)), sMsg)
            ElseIf bSubsystem AndAlso oSymbol.ItemID <> "" Then
                Assert.True(oSymbol.InsertExplodedSymbol(id, sMsg, False), sMsg)
            Else
                Assert.True(oSymbol.InsertSymbol(id, sMsg), sMsg)
            End If
            tr.Commit()
        End Using
        Return id
    End Function

    <Fact>
    Public Sub L1_CommandRefusesAndPaletteOpensOnTheShippedLibrary()
        VESTCommands.LoadLibraryExplorer()
        ' The licence refusal leaves the command's own palette set as Nothing, while the fixture's
        ' hand-built explorer is already initialised.
        Assert.Null(VESTCommands.LibraryExplorerPaletteSet)
        Assert.True(LibraryExplorer.isInitialize)
        ' Only the symbol library is listed; the Subsystems library the fixture writes is shown
        ' apart, in TreeViewSubSystem.
        Assert.Equal({"Hydraulic Symbols"}, Ctl(Of ComboBox)("ComLibrary").Items.Cast(Of Object).Select(Function(x) x.ToString()))
        Assert.Equal("General", Ctl(Of TreeView)("TreeViewComponent").Nodes(0).Text)
        Assert.Equal("General", Ctl(Of TreeView)("TreeViewSubSystem").Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub L5_PortGridStartsWithTheDefaultPortType()
        ' The cleared port grid is filled again as the palette fills it when it opens.
        Invoke(LE, "butPortDataclear_Click", Nothing, EventArgs.Empty)
        Ctl(Of ComboBox)("ComboPortType").Items.Clear()
        Invoke(LE, "PopulatePortTypeList")
        ' Row 2 of the value column holds the port type, back at SAE Flange after both the grid
        ' and the type list were emptied.
        Assert.Equal("SAE Flange", CStr(Ctl(Of DataGridView)("DataGridPort").Rows(2).Cells(1).Value))
    End Sub

    ''' <summary>The saved data source is chosen, after the background fetch, on the palette's own thread.</summary>
    <Fact>
    Public Sub L1_SavedDataSourceIsChosenOnThePalettesThread()
        Dim rb = Ctl(Of RadioButton)("rbLocalComponentData")
        Dim worker = CType(LE.GetType().GetProperty("BackgroundWorker1", All).GetValue(LE), ComponentModel.BackgroundWorker)
        ' -1 marks that CheckedChanged never ran; rb is unchecked first so the saved choice shows
        ' up as a change.
        Dim nThread = -1
        Dim h As EventHandler = Sub() nThread = Threading.Thread.CurrentThread.ManagedThreadId
        rb.Checked = False
        AddHandler rb.CheckedChanged, h
        LE.PopulateLibraryExplorer()
        Dim tEnd = Date.Now.AddSeconds(10)
        ' Messages are pumped on this thread, which owns the palette, for up to 10 seconds until
        ' the worker is idle and rb is checked; work marshalled back to the palette's thread can
        ' only run while they are pumped.
        While (worker.IsBusy OrElse Not rb.Checked) AndAlso Date.Now < tEnd
            Windows.Forms.Application.DoEvents()
        End While
        RemoveHandler rb.CheckedChanged, h
        Assert.True(rb.Checked)
        ' The CheckedChanged handler must have run on the test thread, not the worker's.
        Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, nThread)
    End Sub
    <Fact>
    Public Sub L2_FolderShowsItsSymbols()
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "General")
        Assert.Equal({"Valves@V01@\Hydraulic Symbols\Symbols"}, Tiles("LSviewMenuSymbol").Select(Function(t) String.Join("@", t.Split("@"c).Take(3))))
        ' An add or edit ending (shared EditCommandEnded) refreshes the open folder.
        Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol").ClearDisplayedItems()
        ' Raises EditCommandEnded through the delegate field VB keeps for that event, with True,
        ' V01, COMPONENT, False; without a subscriber the field is Nothing and DynamicInvoke
        ' throws.
        CType(Field(Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol"), "EditCommandEndedEvent"), [Delegate]).DynamicInvoke(True, "V01", "COMPONENT", False)
        Assert.Single(Tiles("LSviewMenuSymbol"))
        ' The root folder is drawn (Mono lays root nodes out at X 0).
        Dim tv = Ctl(Of TreeView)("TreeViewComponent")
        Using bmp As New Drawing.Bitmap(200, 16), g = Drawing.Graphics.FromImage(bmp)
            g.Clear(Drawing.Color.White)
            Invoke(LE, "TreeViewComponent_DrawNode", tv, New DrawTreeNodeEventArgs(g, tv.Nodes(0), tv.Nodes(0).Bounds, TreeNodeStates.Default))
            ' Passes if any pixel of the white 200 by 16 bitmap has a red value under 128, i.e.
            ' something dark was drawn; index i maps to x = i Mod 200, y = i \ 200, so 405 is
            ' pixel (5, 2).
            Assert.True(Enumerable.Range(0, 200 * 16).Any(Function(i) bmp.GetPixel(i Mod 200, i \ 200).R < 128))
        End Using
    End Sub
    <Fact>
    Public Sub L3_DoubleClickAndDropInsertTheSymbol()
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "General")
        Dim lsv = Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol")
        Dim lv = CType(lsv.Controls.Find("ListViewExplorer", True)(0), ListView)
        lv.Items(0).Selected = True
        Invoke(lsv, "ListViewExplorer_MouseDoubleClick", lv, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.EndsWith("Valvesdwg\V01.dwg", CStr(Field(LE, "SelectedSymbolName")))
        ' The double-click only chooses the symbol and asks for a point; it sends InsertSymbol,
        ' and running that adds nothing to model space.
        Assert.True(CBool(Field(LE, "AskForSymbolInsertionPoint")))
        Dim nBefore = ModelSpace().Count
        Assert.Equal({"InsertSymbol"}, RunSent())
        Assert.Equal(nBefore, ModelSpace().Count)
        Invoke(LE, "LSviewMenuSymbol_StartDrag")
        ' StartDrag comes before the drop as in a real drag; the drop's 40,20 is what
        ' InsertChosenSymbol reads back from SymbolInsertionPoint.
        Invoke(LE, "LSviewMenuSymbol_SymbolDroped", CStr(Field(LE, "SelectedSymbolName")), New Point3d(40, 20, 0))
        Assert.Equal({"InsertSymbol"}, RunSent())
        Dim id = InsertChosenSymbol()
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim br = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
            Assert.Equal(New Point3d(40, 20, 0), br.Position)
            Assert.True(New HyDrawCAD_InsertSymbol.SymbolProperty(F.Doc).IsValidSymbol(br))
        End Using
    End Sub
    ''' <summary>Answers the next modal dialog or message box the code opens: types the text, clicks the button.</summary>
    Private Shared Pending As Timer

    ''' <summary>
    ''' Only one answer is armed at a time: the shared Pending timer is disposed before a new one
    ''' replaces it.
    ''' </summary>
    Private Shared Sub Answer(sButton As String, Optional sText As String = Nothing)
        If Pending IsNot Nothing Then Pending.Dispose()
        ' A Windows Forms timer ticks on the UI thread, so it still fires while the code under
        ' test blocks in a modal dialog; it polls every 50 ms, stops at the first modal form,
        ' types into its first TextBox if asked, and clicks the button whose text without &
        ' matches.
        Dim t As New Timer With {.Interval = 50}
        Pending = t
        AddHandler t.Tick, Sub()
                               Dim f = Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If f Is Nothing Then Return
                               t.Stop()
                               If sText IsNot Nothing Then f.Controls.OfType(Of TextBox).First().Text = sText
                               f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
                           End Sub
        t.Start()
    End Sub

    Private Function Click(sButton As String, Optional o As Object = Nothing) As Object
        o = If(o, LE)
        ' The toolbar button is reached as a property by name, then clicked; the item is returned
        ' for callers that need it.
        Dim b = CType(o.GetType().GetProperty(sButton, All).GetValue(o), ToolStripItem)
        b.PerformClick()
        Return b
    End Function

    Private Function MenuDb() As DataSet
        Dim ds As New DataSet
        ' Read fresh from disk on each call, so assertions see what the explorer saved, not its
        ' in-memory tables.
        ds.ReadXml(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml"))
        Return ds
    End Function

    <Fact>
    Public Sub L7_EditModeAddsRenamesMovesAndDeletesFolders()
        Dim tv = Ctl(Of TreeView)("TreeViewComponent")
        Click("BtnEditMode")
        ' With no folder selected the new folder goes to the root; Answer is armed before each
        ' click because the click blocks in the dialog.
        tv.SelectedNode = Nothing
        Answer("OK", "Pumps")
        Click("Btn_AddNewFolder_Component")
        Dim node = tv.SelectedNode
        Assert.Equal("Pumps", node.Text)
        Answer("OK", "Hand pumps")
        Click("Btn_RenameFolder_Component")
        Assert.Equal("Hand pumps", node.Text)
        ' The renamed row is found by NodeID, which is the node's Tag.
        Assert.Equal(1, MenuDb().Tables("MenuData").Select("NodeName = 'Hand pumps' AND NodeID = " & CInt(node.Tag)).Length)
        Dim prev = node.PrevNode
        Click("tsbMoveUp")
        Assert.Same(prev, node.NextNode)
        Dim order = MenuDb().Tables("MenuData").Select("ParentID = 0", "SortOrder").Select(Function(r) CStr(r("NodeName"))).ToList()
        ' Root rows sorted by SortOrder must put Hand pumps just before the node it passed: if
        ' prev sits at index k afterwards, Hand pumps must be at k - 1.
        Assert.Equal(order.IndexOf(prev.Text) - 1, order.IndexOf("Hand pumps"))
        Click("tsbMoveDown")
        Assert.Same(prev, node.PrevNode)
        Answer("Yes")
        Click("Btn_DeleteFolder_Component")
        Assert.DoesNotContain(node, tv.Nodes.Cast(Of TreeNode))
        Assert.Empty(MenuDb().Tables("MenuData").Select("NodeID = " & CInt(node.Tag)))
        ' Edit mode is toggled off again, since the shared explorer would carry it into later
        ' tests.
        Click("BtnEditMode")
    End Sub

    <Fact>
    Public Sub L7_FolderMovesIntoAnotherAndItsSymbolIsDeleted()
        Dim tv = Ctl(Of TreeView)("TreeViewComponent")
        Dim oData As New HyDrawCAD_DataInterface.SymbolLibraryData(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml"))
        Dim nFrom = oData.AddMenuItem(0, "From"), nTo = oData.AddMenuItem(0, "To")
        ExplorerFixture.AddSymbol(F.Root, "Hydraulic Symbols", "Motors", "M09", "Motor", nFrom)
        ' The library change handler is called so the trees pick up the two rows added on disk
        ' through SymbolLibraryData.
        Invoke(LE, "ComLibrary_SelectedIndexChanged", Nothing, EventArgs.Empty)
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "From")
        Dim target = tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "To")
        Dim pt = tv.PointToScreen(New Drawing.Point(target.Bounds.X + 5, target.Bounds.Y + 2))
        ' The dragged data is the From node itself and the point is in screen coordinates over the
        ' To node; DragOver runs before DragDrop, as in a real drag.
        Dim drag As New DragEventArgs(New DataObject(tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "From")), 0, pt.X, pt.Y, DragDropEffects.Move, DragDropEffects.Move)
        Invoke(LE, "TreeViewComponent_DragOver", tv, drag)
        Answer("Yes")
        Invoke(LE, "TreeViewComponent_DragDrop", tv, drag)
        Assert.Equal("From", target.Nodes(0).Text)
        ' Both the tree and the menu database must show From under To: its row's ParentID becomes
        ' To's ID.
        Assert.Equal(nTo, CInt(MenuDb().Tables("MenuData").Select("NodeID = " & nFrom)(0)("ParentID")))
        target.Expand()
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "From")
        Dim lv = CType(Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol").Controls.Find("ListViewExplorer", True)(0), ListView)
        lv.Items(0).Selected = True
        ' The mouse-up on the selected tile comes before the delete button, as in a user's click.
        Invoke(Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol"), "ListViewExplorer_Mouseup", lv, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Answer("Yes")
        Click("Btn_DeleteSymbol_Component")
        Assert.Empty(MenuDb().Tables("Symbols").Select("DrawingName = 'M09'"))
        ' Deleting removes the Symbols row, the drawing file under Motors\Motorsdwg, and the tile.
        Assert.False(File.Exists(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", "Motors", "Motorsdwg", "M09.dwg")))
        Assert.Empty(lv.Items)
    End Sub
    ''' <summary>One click on the delete button (the press, then the click) asks once.</summary>
    <Fact>
    Public Sub L7_OneClickOnDeleteAsksOnce()
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "General")
        Dim lv = CType(Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol").Controls.Find("ListViewExplorer", True)(0), ListView)
        lv.Items(0).Selected = True
        Dim nAsked = 0
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim f = Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                                   If f Is Nothing Then Return
                                   ' Every modal form is counted and answered No; the timer keeps
                                   ' polling, so a second question would raise nAsked to 2.
                                   nAsked += 1
                                   f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()
                               End Sub
            t.Start()
            Dim btn = CType(LE.GetType().GetProperty("Btn_DeleteSymbol_Component", All).GetValue(LE), ToolStripItem)
            ' The press and the click are sent separately through the item's protected OnMouseDown
            ' and OnClick, which Invoke reaches because its flags include non-public members.
            Invoke(btn, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Invoke(btn, "OnClick", EventArgs.Empty)
        End Using
        Assert.Equal(1, nAsked)
        ' No keeps the symbol's tile.
        Assert.NotEmpty(lv.Items)
    End Sub
    <Fact>
    Public Sub L7_SymbolTileDroppedOnAnotherFolderMovesThere()
        Dim oData As New HyDrawCAD_DataInterface.SymbolLibraryData(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml"))
        Dim nFrom = oData.AddMenuItem(0, "Tiles"), nTo = oData.AddMenuItem(0, "Target")
        ExplorerFixture.AddSymbol(F.Root, "Hydraulic Symbols", "Pumps", "P07", "Pump", nFrom)
        Invoke(LE, "ComLibrary_SelectedIndexChanged", Nothing, EventArgs.Empty)
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "Tiles")
        Dim tv = Ctl(Of TreeView)("TreeViewComponent"), target = tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Target")
        Dim lv = CType(Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol").Controls.Find("ListViewExplorer", True)(0), ListView)
        Dim pt = tv.PointToScreen(New Drawing.Point(target.Bounds.X + 5, target.Bounds.Y + 2))
        ' Here the dragged data is the tile's ListViewItem rather than a tree node, and no
        ' question is answered: the drop moves the symbol at once.
        Dim drag As New DragEventArgs(New DataObject(lv.Items(0)), 0, pt.X, pt.Y, DragDropEffects.Move, DragDropEffects.Move)
        Invoke(LE, "TreeViewComponent_DragOver", tv, drag)
        Invoke(LE, "TreeViewComponent_DragDrop", tv, drag)
        ' The symbol's FolderID becomes Target's ID, the tile leaves the open folder, and Target
        ' then shows P07 as its only tile.
        Assert.Equal(nTo, CInt(MenuDb().Tables("Symbols").Select("DrawingName = 'P07'")(0)("FolderID")))
        Assert.Empty(lv.Items)
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "Target")
        Assert.Equal("P07", Tiles("LSviewMenuSymbol").Single().Split("@"c)(1))
    End Sub
    <Fact>
    Public Sub L5_PortTabInsertsAnExternalPortWithTheGridsData()
        ' The port type chosen, then pressure and flow typed into the ports grid pick the port size.
        Ctl(Of ComboBox)("ComboPortType").SelectedItem = "SAE Flange"
        Dim grid = Ctl(Of DataGridView)("DataGridPort")
        grid.Rows(0).Cells(1).Value = "200"
        grid.Rows(1).Cells(1).Value = "100"
        ' SAE Flange at 200 pressure and 100 flow gives 3/4 in row 3, the port size row.
        Assert.Equal("3/4", CStr(grid.Rows(3).Cells(1).Value))
        Dim lsv = Ctl(Of HyDrawSymbolListView)("ListViewPort")
        ' The port tile's tag has an empty first part, then the drawing name and the Miscellaneous
        ' Symbols folder.
        Assert.Contains("@00148Circle@\Miscellaneous Symbols", Tiles("ListViewPort"))
        Dim lv = CType(lsv.Controls.Find("ListViewExplorer", True)(0), ListView)
        lv.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = "@00148Circle@\Miscellaneous Symbols").Selected = True
        Invoke(lsv, "ListViewExplorer_MouseDoubleClick", lv, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.EndsWith("Miscellaneous Symbols\dwg\00148Circle.dwg", CStr(Field(LE, "ExternalPortSymbolName")))
        Assert.Equal({"InsertExtPort"}, RunSent())
        ' Dropping sets the insertion point to 70,10 and sends InsertExtPort again; InsertPort is
        ' then called directly, as that command would call it after the licence check.
        Invoke(LE, "ListViewPort_SymbolDroped", CStr(Field(LE, "ExternalPortSymbolName")), New Point3d(70, 10, 0))
        Assert.Equal({"InsertExtPort"}, RunSent())
        Dim id As ObjectId
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            id = CType(Invoke(LE, "InsertPort"), ObjectId)
            tr.Commit()
        End Using
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim br = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)
            Assert.Equal(New Point3d(70, 10, 0), br.Position)
            Dim sp As New HyDrawCAD_InsertSymbol.SymbolProperty(F.Doc)
            ' The block is a port (compared case-insensitively), and the grid's values end up in
            ' its properties: size 3/4 in ModelData, pressure 200 and flow 100 in DesignData.
            Assert.Equal("PORT", sp.GetComponentType(br).ToUpperInvariant())
            Assert.Equal("3/4", CStr(sp.ReadSymbolProperties(br, "ModelData")("PortSize").Value))
            Assert.Equal("200", CStr(sp.ReadSymbolProperties(br, "DesignData")("DesignPressure").Value))
            Assert.Equal("100", CStr(sp.ReadSymbolProperties(br, "DesignData")("DesignFlow").Value))
        End Using
    End Sub
    ''' <summary>The shipped circle port dropped from the port list at a point, then inserted as InsertExtPort does after the licence check.</summary>
    Private Function DropAndInsertPort(pt As Point3d) As ObjectId
        ' The drop path is built from Root, so it does not depend on a tile being selected;
        ' RunSent discards the InsertExtPort the drop sends.
        Invoke(LE, "ListViewPort_SymbolDroped", Path.Combine(F.Root, "Symbol Library", "Miscellaneous Symbols", "dwg", "00148Circle.dwg"), pt)
        RunSent()
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            ' Assigning to the function name sets its return value inside the Using, before the
            ' commit.
            DropAndInsertPort = CType(Invoke(LE, "InsertPort"), ObjectId)
            tr.Commit()
        End Using
    End Function

    <Fact>
    Public Sub L5_PortDroppedOnAnEnvelopeLineIsTaggedWithThatLine()
        Dim env As ObjectId
        Using lk = F.Doc.LockDocument(), tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(F.Doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' A closed 100 by 50 rectangle from 150,0 to 250,50, tagged VESTHyDrawEnv ENVELOPE;
            ' the port's 200,0 lies on its bottom edge from 150,0 to 250,0.
            Dim pl = SymbolDrawing.Pl(True, 150, 0, 250, 0, 250, 50, 150, 50)
            env = SymbolCommandsFixture.Add(tr, ms, pl)
            HyDrawCAD_InsertSymbol.DrawingData.SetXData(pl, tr, "VESTHyDrawEnv", "ENVELOPE")
            tr.Commit()
        End Using
        ' OK is armed for a message the drop may show; Pending is disposed afterwards so an unused
        ' timer cannot click a dialog in a later test.
        Answer("OK")
        Dim id = DropAndInsertPort(New Point3d(200, 0, 0))
        Pending.Dispose()
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim xd = CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).GetXDataForApplication("EnvelopeData")
            Assert.NotNull(xd)
            ' The port's EnvelopeData XData holds the envelope's handle as its second value.
            Assert.Equal(env.Handle.ToString(), CStr(xd.AsArray()(1).Value))
        End Using
    End Sub
    <Fact>
    Public Sub L5_PortInsertedWithAnEmptyPressureTakesTheFlowTypedAndNoEarlierPressure()
        Ctl(Of ComboBox)("ComboPortType").SelectedItem = "SAE Flange"
        Dim grid = Ctl(Of DataGridView)("DataGridPort")
        Dim id As ObjectId
        ' Two inserts in a row at the same point: 200 and 100, then an empty pressure with 50;
        ' only the second block's id is kept and checked.
        For Each s In {("200", "100"), (Nothing, "50")}
            grid.Rows(0).Cells(1).Value = s.Item1
            grid.Rows(1).Cells(1).Value = s.Item2
            id = DropAndInsertPort(New Point3d(300, 10, 0))
        Next
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim design = New HyDrawCAD_InsertSymbol.SymbolProperty(F.Doc).ReadSymbolProperties(CType(tr.GetObject(id, OpenMode.ForRead), BlockReference), "DesignData")
            ' The empty pressure stays empty instead of reusing 200 from the first insert, and the
            ' flow is the newly typed 50.
            Assert.Equal("", CStr(design("DesignPressure").Value))
            Assert.Equal("50", CStr(design("DesignFlow").Value))
        End Using
    End Sub
    <Fact>
    Public Sub L6_SubsystemTabInsertsASubsystemAsBlockOrExploded()
        OpenFolder("TreeViewSubSystem", "TreeViewSubSystem_NodeMouseClick", "General")
        Dim lsv = Ctl(Of HyDrawSymbolListView)("ListViewSusSystem")
        Dim lv = CType(lsv.Controls.Find("ListViewExplorer", True)(0), ListView)
        ' Subsystem tiles carry the Units folder, S01 and \Symbols, where symbol tiles carry the
        ' library path.
        Assert.Equal("Units@S01@\Symbols", String.Join("@", CStr(lv.Items(0).Tag).Split("@"c).Take(3)))
        lv.Items(0).Selected = True
        For Each bExplode In {False, True}
            Ctl(Of CheckBox)("ChkBxSubSysExplode").Checked = bExplode
            Invoke(lsv, "ListViewExplorer_MouseDoubleClick", lv, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
            Assert.Equal({"InsertSubSys"}, RunSent())
            ' The explode box decides TextSubSystemReplace: Explode when ticked, empty otherwise,
            ' and InsertChosenSymbol turns that into the exploded or the block branch.
            Assert.Equal(If(bExplode, "Explode", ""), CStr(Field(LE, "TextSubSystemReplace")))
            Dim nBefore = ModelSpace().Count
            ' 30,60 answers the point prompt, since the double-click asks for an insertion point.
            AcadStandIn.Host.QueueInput("30,60")
            Dim id = InsertChosenSymbol(True)
            ' Exploded, the last model-space entity is not a block reference; inserted as a block,
            ' it is.
            Assert.Equal(bExplode, Not TypeOf ModelSpace().Last() Is BlockReference)
            Assert.True(ModelSpace().Count > nBefore)
        Next
        Dim oSettings As Object = GetType(LibraryExplorer).Assembly.GetType("JalmeLia.My.MySettings").GetProperty("Default").GetValue(Nothing)
        ' The last pass ticked the box, and the settings, read through late binding, must have
        ' kept it.
        Assert.True(CBool(oSettings.IsExplodeSubSys))
        Ctl(Of CheckBox)("ChkBxSubSysExplode").Checked = False
    End Sub
    <Fact>
    Public Sub L3_ReplaceTickedSwapsTheSelectedSymbol()
        OpenFolder("TreeViewComponent", "TreeView1_NodeMouseClick", "General")
        Dim lsv = Ctl(Of HyDrawSymbolListView)("LSviewMenuSymbol")
        Dim lv = CType(lsv.Controls.Find("ListViewExplorer", True)(0), ListView)
        Invoke(LE, "LSviewMenuSymbol_StartDrag")
        ' A first copy is dropped at 100,0 and inserted so there is a symbol to replace;
        ' GetSymbolPath turns the tile tag into the path the drop expects.
        Invoke(LE, "LSviewMenuSymbol_SymbolDroped", Invoke(lsv, "GetSymbolPath", CStr(lv.Items(0).Tag)), New Point3d(100, 0, 0))
        RunSent()
        Dim oldId = InsertChosenSymbol()
        AcadStandIn.Host.QueueInput(oldId.Handle.ToString() & vbLf)
        ' SELECT with the old block's handle queued picks it, which must enable the replace box.
        AcadStandIn.Host.RunCommand("SELECT")
        Dim chk = Ctl(Of CheckBox)("ChkReplaceSymbol")
        Assert.True(chk.Enabled)
        chk.Checked = True
        lv.Items(0).Selected = True
        Invoke(lsv, "ListViewExplorer_MouseDoubleClick", lv, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.Equal({"InsertSymbol"}, RunSent())
        AcadStandIn.Host.QueueInput("100,0")
        Dim newId = InsertChosenSymbol()
        chk.Checked = False
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            ' The old block is opened with openErased True so IsErased can be read; the new one
            ' sits at 100,0, the old block's position.
            Assert.True(tr.GetObject(oldId, OpenMode.ForRead, True).IsErased)
            Assert.Equal(New Point3d(100, 0, 0), CType(tr.GetObject(newId, OpenMode.ForRead), BlockReference).Position)
        End Using
    End Sub

    ''' <summary>Port sizes sorted on pressure flow keep their own mounting, nominal size, O-ring and bolt holes.</summary>
    <Fact>
    Public Sub L5_PortSizesSortedOnFlowKeepTheirOwnFittings()
        Dim l As New CPortSizeList
        For Each s In {("1/2", "20", True), ("1/4", "10", False)}
            Invoke(l, "AddItem")
            ' Each row's fittings are set from its own size string and Boolean, so a field left
            ' behind by the sort would show 1/2 or True.
            l.PortSize = s.Item1 : l.PressureMaxFlowGPM = s.Item2 : l.Mounting = s.Item1 : l.NominalID = s.Item1 : l.WithOring = s.Item3 : l.WithThroughBoltHoles = s.Item3
        Next
        l.SortAscOnFlow()
        l.Index = 1
        ' The sort puts the 10 flow row before the 20 flow row, and Index 1 must give the 1/4 row
        ' with all five of its own values.
        Assert.Equal({"1/4", "1/4", "1/4", "False", "False"}, {l.PortSize, l.Mounting, l.NominalID, CStr(l.WithOring), CStr(l.WithThroughBoltHoles)})
    End Sub

    ''' <summary>A right-click on a result row other than the current one offers the datasheet item for that row's model.</summary>
    <Fact>
    Public Sub L4_RightClickOnAnotherResultRowChecksThatRowsCatalog()
        Dim ds As New DataSet, sData = Path.Combine(F.Root, "Data", "HyDrawData.xml")
        ds.ReadXml(sData)
        ds.Tables("Models").Rows.Add(502, "DV-200", "DV", "PN-200", "Acme", 4, 1, "Valve 200", "", False)
        ' Model 502 gets a Catalog linked document, so its row is the one whose datasheet item
        ' must be enabled.
        ds.Tables("LinkedDocs").Rows.Add(1, "DV-200.pdf", "Catalog", "", "", False, 502)
        ds.WriteXml(sData, XmlWriteMode.WriteSchema)
        Ctl(Of ComboBox)("CombCompType").SelectedItem = "Directional Valve"
        Invoke(LE, "BtnSearch_Click", Nothing, EventArgs.Empty)
        Dim g = Ctl(Of DataGridView)("DGVBaseModels")
        g.CurrentCell = g.Rows(0).Cells(0)
        ' Row 0 is current while the right-click lands on row 1; the handler must move the
        ' selection to DV-200 and enable context menu item 2 for that row.
        Invoke(LE, "DGVBaseModels_CellMouseDown", g, New DataGridViewCellMouseEventArgs(0, 1, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        Assert.Equal("DV-200", CStr(g.SelectedRows(0).Cells("ModelCode").Value))
        Assert.True(g.ContextMenuStrip.Items(2).Enabled)
    End Sub
    <Fact>
    Public Sub L4_SearchByTypeFillsResultsAndInsertsTheChosenModel()
        Ctl(Of ComboBox)("CombCompType").SelectedItem = "Directional Valve"
        Invoke(LE, "BtnSearch_Click", Nothing, EventArgs.Empty)
        Dim g = Ctl(Of DataGridView)("DGVBaseModels")
        Assert.Equal("DV-100", CStr(g.Rows(0).Cells("ModelCode").Value))
        Assert.Equal({"Valves@V01@\Hydraulic Symbols\Symbols"}, Tiles("LsSearchedSymbol").Select(Function(t) String.Join("@", t.Split("@"c).Take(3))))
        g.Rows(0).Selected = True
        Dim lsv = Ctl(Of HyDrawSymbolListView)("LsSearchedSymbol")
        Dim lv = CType(lsv.Controls.Find("ListViewExplorer", True)(0), ListView)
        lv.Items(0).Selected = True
        Invoke(lsv, "ListViewExplorer_MouseDoubleClick", lv, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.Equal("DV-100", CStr(Field(LE, "SelectedModelCode")))
        ' Choosing from search results sends FindNInsertSymbol instead of InsertSymbol, and 0,100
        ' answers its point prompt.
        Assert.Equal({"FindNInsertSymbol"}, RunSent())
        AcadStandIn.Host.QueueInput("0,100")
        Dim id = InsertChosenSymbol()
        Using tr = F.Doc.Database.TransactionManager.StartTransaction()
            Dim oModel = New HyDrawCAD_InsertSymbol.SymbolProperty(F.Doc).ReadSymbolProperties(CType(tr.GetObject(id, OpenMode.ForRead), BlockReference), "ModelData")
            Assert.Equal("DV-100", CStr(oModel("ModelCode").Value))
            ' ModelData on the block carries the chosen model's code and the RatedPressure row the
            ' fixture wrote.
            Assert.Equal("210", CStr(oModel("RatedPressure").Value))
        End Using
        Invoke(LE, "BtnShowLinkedModel_Click1", Nothing, EventArgs.Empty)
        Assert.Equal("DV-100", CStr(Ctl(Of DataGridView)("DGVLinkedSymbol").Rows(0).Cells("ModelCode").Value))
        Dim cbo = Ctl(Of ComboBox)("CheckedComboBoxManufacturer")
        Invoke(LE, "CheckedComboBoxManufacturer_KeyPress", cbo, New KeyPressEventArgs("x"c))
        ' Typing into the manufacturer box must leave its text at All.
        Assert.Equal("All", cbo.Text)
        ' View Model Properties (the grid shown, so Mono has made its handle) opens DShowData on the chosen model's data.
        Dim sShown As String = Nothing, tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                               Dim d = Windows.Forms.Application.OpenForms.OfType(Of DShowData)().FirstOrDefault()
                               If d Is Nothing Then Return
                               tm.Dispose()
                               ' Each row becomes name=value and the rows are joined with ;, and
                               ' the timer disposes itself first so the form is read only once.
                               sShown = String.Join(";", CType(d.Controls.Find("DataGridView1", True)(0), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
                               d.Close()
                           End Sub
        tm.Start()
        Click("ViewModelPropToolStripViewData")
        ' sShown is read after Click returns; its first row must be Model Code with DV-100.
        Assert.StartsWith("Model Code=DV-100;", sShown)
    End Sub
    <Fact>
    Public Sub L7_FolderDroppedIntoItsOwnGrandchildIsRefused()
        Dim tv = Ctl(Of TreeView)("TreeViewComponent")
        Dim oData As New HyDrawCAD_DataInterface.SymbolLibraryData(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml"))
        Dim nOuter = oData.AddMenuItem(0, "Outer")
        oData.AddMenuItem(oData.AddMenuItem(nOuter, "Middle"), "Inner")
        Invoke(LE, "ComLibrary_SelectedIndexChanged", Nothing, EventArgs.Empty)
        Dim outer = tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Outer")
        ' ExpandAll and EnsureVisible put Inner on a visible row, since a hidden node's Bounds are
        ' empty and the drop point would miss it.
        outer.ExpandAll()
        Dim inner = Flatten(outer.Nodes).First(Function(n) n.Text = "Inner")
        inner.EnsureVisible()
        Dim pt = tv.PointToScreen(New Drawing.Point(inner.Bounds.X + 5, inner.Bounds.Y + 2))
        Dim drag As New DragEventArgs(New DataObject(outer), 0, pt.X, pt.Y, DragDropEffects.Move, DragDropEffects.Move)
        Invoke(LE, "TreeViewComponent_DragOver", tv, drag)
        ' Yes to the move question, OK to the refusal.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                               Dim f = Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               ' Answers every modal form, clicking whichever Yes or OK button the
                               ' form lists first.
                               If f IsNot Nothing Then f.Controls.OfType(Of Button).First(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                           End Sub
        tm.Start()
        Invoke(LE, "TreeViewComponent_DragDrop", tv, drag)
        tm.Dispose()
        Assert.Contains(outer, tv.Nodes.Cast(Of TreeNode))
        ' After the refusal Outer is still a root node, both in the tree and in the database
        ' (ParentID 0).
        Assert.Equal(0, CInt(MenuDb().Tables("MenuData").Select("NodeID = " & nOuter)(0)("ParentID")))
    End Sub

    <Fact>
    Public Sub L4_ComponentTypeChosenWithoutSearchCriteriaFile()
        Dim sFile = Path.Combine(F.Root, "Data", "Settings", "SearchCriteria.xml")
        Dim fCriteria = GetType(LibraryExplorer).GetField("SearchCriteriaSettings", All)
        Dim cbo = Ctl(Of ComboBox)("CombCompType")
        ' The criteria file is moved aside and the cached SearchCriteriaSettings cleared, so the
        ' explorer must look for the file again.
        File.Move(sFile, sFile & ".off")
        Try
            fCriteria.SetValue(LE, Nothing)
            cbo.SelectedIndex = 0
            ' Index 0 first, so choosing Directional Valve is a change of selection; with no
            ' criteria file, no properties may be populated.
            cbo.SelectedItem = "Directional Valve"
            Assert.Equal(0, CInt(Field(LE, "PopulatedPropertiesCount")))
        Finally
            ' The Finally puts the file back and clears the cache again, so the next use reads the
            ' real criteria.
            File.Move(sFile & ".off", sFile)
            fCriteria.SetValue(LE, Nothing)
            cbo.SelectedIndex = 0
        End Try
    End Sub
End Class
