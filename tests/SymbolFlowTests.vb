Imports System.Data
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports AcadStandIn
Imports JalmeLia

''' <summary>A copy of the shipped library that the library paths point at; 003's commands registered in the host.</summary>
Public Class SymbolLibraryFixture
    Implements IDisposable

    ''' <summary>
    ''' Key under HKEY_CURRENT_USER whose four values the fixture points at the temporary copy and
    ''' then restores.
    ''' </summary>
    Private Const Key As String = "Software\HyDrawCAD\Settings"
    Private ReadOnly Names As String() = {"IsLocalData", "LocalDataPath", "LocalSymbolLibraryPath", "LocalSubSystemDataPath"}
    ''' <summary>
    ''' Original value per name; Nothing means the value was absent, and Dispose then deletes it
    ''' instead of setting it.
    ''' </summary>
    Private ReadOnly Saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Unique per fixture instance, so the tests may change the copied library freely.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "HyDrawSym " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The whole shipped Library folder is copied first, so every read and write the tests
        ' cause hits the copy.
        My.Computer.FileSystem.CopyDirectory(Path.Combine(My.Application.Info.DirectoryPath, "Library"), Root)
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In Names
                ' GetValue returns Nothing for an absent value, and that is what gets saved.
                Saved(n) = k.GetValue(n)
            Next
            k.SetValue("IsLocalData", "True")
            k.SetValue("LocalDataPath", Path.Combine(Root, "Data"))
            k.SetValue("LocalSymbolLibraryPath", Path.Combine(Root, "Symbol Library"))
            k.SetValue("LocalSubSystemDataPath", Path.Combine(Root, "Subsystems"))
        End Using
        ' The library assembly is loaded into the host only after the paths point at the copy.
        Host.LoadAssembly(GetType(LibraryExplorer).Assembly.Location)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In Names
                ' DeleteValue with False does not throw when the value is already gone.
                If Saved(n) Is Nothing Then k.DeleteValue(n, False) Else k.SetValue(n, Saved(n))
            Next
        End Using
        ' The copy is removed only after the registry values point back at their originals.
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>Adding a symbol, subsystem or port to the library, and building, editing and ending the edit, through 003's own code, then the rules they rest on.</summary>
Public Class SymbolFlowTests
    Implements IClassFixture(Of SymbolLibraryFixture)

    Private ReadOnly F As SymbolLibraryFixture
    Private ReadOnly SymDb, SubDb As String

    Public Sub New(fixture As SymbolLibraryFixture)
        F = fixture
        ' Paths of the XML data that the assertions read directly, inside the temporary copy.
        SymDb = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml")
        SubDb = Path.Combine(F.Root, "Subsystems", "MenuData", "Subsystems.xml")
        ' These shared fields are reset for every test, because xUnit builds a new test class per
        ' test and BuildNewSubsystemIsFiledUnderTheSubsystemFolder changes the subsystem folder
        ' ID.
        LibraryExplorer.oLibraryID = 41
        LibraryExplorer.mvrComponentFolderID = 1
        LibraryExplorer.mvrSubsystemFolderID = 1
    End Sub

    Private Shared Function Doc() As Document
        ' Used after the code under test opens or closes documents, to reach whichever document is
        ' active at that moment.
        Return Application.DocumentManager.MdiActiveDocument
    End Function

    Private Shared Sub Draw(d As Document, ParamArray ents As Entity())
        Using tr = d.Database.TransactionManager.StartTransaction()
            ' All entities go into model space in one committed transaction. Each one must be new,
            ' since an entity already in a database cannot be appended again.
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(d.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each e In ents
                ms.AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
            Next
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Shape() As Entity()
        ' Returns new objects on every call: a radius-5 circle at (5,5) and the diagonal
        ' (0,0)-(10,10). Ents lists these as "CIRCLE,LINE".
        Return {New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5), New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0))}
    End Function

    Private Shared Function Rows(sDb As String, Optional iFolder As Integer = 1) As DataRow()
        Using o As New HyDrawCAD_DataInterface.SymbolLibraryData(sDb)
            ' Select() with no filter returns every row of that folder's page.
            Return o.GetPageData(iFolder).Select()
        End Using
    End Function

    Private Shared Function Row(sDb As String, sName As String) As DataRow
        Using o As New HyDrawCAD_DataInterface.SymbolLibraryData(sDb)
            ' Single throws unless exactly one row has that drawing name.
            Return o.GetSymbolDetailsByDrawingName(sName).Select().Single()
        End Using
    End Function

    ''' <summary>The drawing still carries the AddEditType record (SaveChanges/DiscardChanges act on it).</summary>
    Private Shared Function MarkedForEdit(d As Document) As Boolean
        Using tr = d.Database.TransactionManager.StartTransaction()
            Dim nod = tr.GetObject(d.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
            ' False when the named objects dictionary has no extension dictionary, or when that
            ' dictionary lacks the AddEditType entry.
            Return Not nod.ExtensionDictionary.IsNull AndAlso CType(tr.GetObject(nod.ExtensionDictionary, OpenMode.ForRead), DBDictionary).Contains("AddEditType")
        End Using
    End Function

    ''' <summary>The DXF names of a block record's entities, sorted.</summary>
    Private Shared Function Ents(btrId As ObjectId) As String
        Using tr = btrId.Database.TransactionManager.StartTransaction()
            ' The transaction is started on the record's own database, so this also works for side
            ' databases read from files. Sorting makes the result independent of creation order;
            ' an added attribute definition gives "ATTDEF,CIRCLE,LINE".
            Return String.Join(",", CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(i) i.ObjectClass.DxfName).OrderBy(Function(x) x))
        End Using
    End Function

    ''' <summary>The model space of a drawing file, as Ents gives it.</summary>
    Private Shared Function DwgEnts(sDwg As String) As String
        Using db As New Database(False, True)
            ' Opened with read sharing. True allows code-page conversion, and the empty string is
            ' the password.
            db.ReadDwgFile(sDwg, FileShare.Read, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                Return Ents(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace))
            End Using
        End Using
    End Function

    ''' <summary>A library symbol (or subsystem) written by hand: a drawing (circle and line) in Symbols\T\Tdwg and its row in folder 1.</summary>
    Private Function LibrarySymbol(sName As String, Optional iOrder As Integer = 0, Optional bSubsystem As Boolean = False) As String
        ' Symbols go under Symbol Library/Hydraulic Symbols and subsystems under Subsystems. For
        ' E1, the file is Symbols/T/Tdwg/E1.dwg.
        Dim sDwg = Path.Combine(F.Root, If(bSubsystem, "Subsystems", "Symbol Library/Hydraulic Symbols"), "Symbols", "T", "Tdwg", sName & ".dwg")
        Directory.CreateDirectory(Path.GetDirectoryName(sDwg))
        ' A matching Tgif folder is created next to Tdwg; elsewhere the layout pairs folders such
        ' as 001dwg with 001gif.
        Directory.CreateDirectory(Path.GetDirectoryName(sDwg).Replace("Tdwg", "Tgif"))
        Using db As New Database(True, True), tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each e In Shape()
                ms.AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
            Next
            tr.Commit()
            db.SaveAs(sDwg, DwgVersion.Current)
        End Using
        ' Uses SubDb for subsystems and SymDb otherwise, the same choice as for the folder above.
        Using o As New HyDrawCAD_DataInterface.SymbolLibraryData(If(bSubsystem, SubDb, SymDb))
            ' The row points at folder 1 with path T, matching the file written above.
            ' UpdateDisplayOrder then sets its order, which is 0 unless given.
            o.AddNewSymbolData(sName, 1, "T", "", "Hydraulic", False)
            o.UpdateDisplayOrder(iOrder, sName)
        End Using
        Return sDwg
    End Function

    ''' <summary>A library symbol placed in a new drawing as CInsertSymbol places it.</summary>
    Private Function Placed(sName As String) As ObjectId
        ' A new document is opened first, so the insertion goes into a drawing of its own.
        Application.DocumentManager.Add("")
        Dim sDwg = LibrarySymbol(sName)
        Dim id As ObjectId
        ' Inserted at X=50 from the folder that holds the file; InsertSymbol must report success.
        Dim oIns As New HyDrawCAD_InsertSymbol.CInsertSymbol With {.DrawingFolderPath = Path.GetDirectoryName(sDwg), .DrawingName = sName, .SymbolType = "Hydraulic", .InsertPointX = 50}
        Assert.True(oIns.InsertSymbol(id, ""))
        Return id
    End Function

    ''' <summary>A PORT block reference with its PORT_NAME attribute (a symbol's connection point).</summary>
    Private Shared Sub PortBlock(d As Document, pt As Point3d)
        Using tr = d.Database.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(d.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            ' The PORT definition is made once per drawing. Later calls reuse it and only add
            ' another reference.
            If Not bt.Has("PORT") Then
                Dim rec As New BlockTableRecord With {.Name = "PORT"}
                bt.Add(rec) : tr.AddNewlyCreatedDBObject(rec, True)
                For Each e As Entity In {New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5), New AttributeDefinition(Point3d.Origin, "P", "PORT_NAME", "", ObjectId.Null) With {.Height = 1}}
                    rec.AppendEntity(e) : tr.AddNewlyCreatedDBObject(e, True)
                Next
            End If
            Dim br As New BlockReference(pt, bt("PORT"))
            CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            ' The attribute reference is built directly at the reference point with tag PORT_NAME
            ' and value P, not copied from the definition.
            Dim ar As New AttributeReference(pt, "P", "PORT_NAME", ObjectId.Null)
            br.AttributeCollection.AppendAttribute(ar) : tr.AddNewlyCreatedDBObject(ar, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>The one port drawing the action adds to Miscellaneous Symbols\custom\dwg.</summary>
    Private Function NewPortFile(act As Action) As String
        Dim sDir = Path.Combine(F.Root, "Symbol Library", "Miscellaneous Symbols", "custom", "dwg")
        ' Lists the folder before and after the action. The folder may not exist before the first
        ' port, and Single fails unless exactly one new file appears.
        Dim before = If(Directory.Exists(sDir), Directory.GetFiles(sDir), New String() {})
        act()
        Return Directory.GetFiles(sDir).Except(before).Single()
    End Function

    ''' <summary>Clicks a button of the next modal dialog of type T once it shows (a modal dialog would wait forever here).</summary>
    Private Shared Sub ClickWhenShown(Of T As Form)(sButton As String)
        ' A Windows Forms timer ticks on the UI thread, including inside a modal dialog's message
        ' loop. It can therefore find and press the button while ShowDialog blocks the test, but
        ' only if it is started before the command that shows the dialog.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim frm = Windows.Forms.Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                If frm Is Nothing Then Return
                                ' Stopped and disposed before the click, so the handler acts only
                                ' once.
                                tm.Stop() : tm.Dispose()
                                ' Find searches child controls recursively, and index 0 takes the
                                ' first control with that name.
                                CType(frm.Controls.Find(sButton, True)(0), Button).PerformClick()
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next modal dialog or message box as a click on the button of that result would.</summary>
    Private Shared Sub AnswerNextModal(result As DialogResult)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Takes the first open form that is showing as modal.
                                Dim frm = Windows.Forms.Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                                If frm Is Nothing Then Return
                                tm.Stop() : tm.Dispose()
                                ' Setting DialogResult on a modal form closes it with that result,
                                ' as a button with that result would.
                                frm.DialogResult = result
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Palette "Add symbol/subsystem" on a selection that holds no HyDraw symbol: the AddSymbol form opens; OK adds.</summary>
    Private Shared Sub AddThroughForm(bSubsystem As Boolean)
        Draw(Application.DocumentManager.Add(""), Shape())
        Dim oAdd As New AddSymbol(bSubsystem) With {.LibraryID = 41, .FolderID = 1}
        ' The queued ALL and empty answers select the whole drawing and end the selection when the
        ' add code prompts.
        Host.QueueInput("ALL") : Host.QueueInput("")
        If bSubsystem Then oAdd.AddValidSubsystem(False) Else oAdd.AddValidSymbol(False)
        ' Visible shows the form opened without blocking, so the test can press its OK button
        ' itself.
        Assert.True(oAdd.Visible)
        CType(oAdd.Controls.Find("cmdOk", True)(0), Button).PerformClick()
    End Sub

    ' ---- add to the library ----

    <Fact>
    Public Sub AddSymbolFormWritesDwgGifAndRow()
        Dim before = Rows(SymDb).Length
        AddThroughForm(False)
        ' The new row is taken as the last one in folder 1.
        Dim r = Rows(SymDb).Last()
        Assert.Equal(before + 1, Rows(SymDb).Length)
        ' Files sit in Symbols/<Path>/<Path>dwg/<name>.dwg and <Path>gif/<name>.gif; the
        ' concatenation below adds the dwg or gif suffix to the folder.
        Dim sBase = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", CStr(r("Path")), CStr(r("Path")))
        ' The saved drawing gains an attribute definition next to the drawn circle and line.
        Assert.Equal("ATTDEF,CIRCLE,LINE", DwgEnts(sBase & "dwg/" & CStr(r("DrawingName")) & ".dwg"))
        ' Checks only the first byte of the written image file.
        Assert.Equal(&H89, File.ReadAllBytes(sBase & "gif/" & CStr(r("DrawingName")) & ".gif")(0))
    End Sub

    <Fact>
    Public Sub AddSubsystemFormWritesInto001AndRow()
        AddThroughForm(True)
        Dim r = Rows(SubDb).Last()
        ' Subsystems are filed under 001, and the new row's DisplayOrder equals the folder's row
        ' count.
        Assert.Equal("001", r("Path"))
        Assert.Equal(Rows(SubDb).Length, CInt(r("DisplayOrder")))
        Dim sBase = Path.Combine(F.Root, "Subsystems", "Symbols", "001", "001")
        Assert.True(File.Exists(sBase & "dwg/" & CStr(r("DrawingName")) & ".dwg"))
        Assert.True(File.Exists(sBase & "gif/" & CStr(r("DrawingName")) & ".gif"))
    End Sub

    <Fact>
    Public Sub AddPortWritesCustomFilesAndNoRow()
        Dim d = Application.DocumentManager.Add("")
        Draw(d, New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5))
        PortBlock(d, New Point3d(5, 0, 0))
        Dim before = Rows(SymDb).Length
        ' Three answers: ALL, the end of the selection, and Open as the port kind, which appears
        ' in the file name.
        Host.QueueInput("ALL") : Host.QueueInput("") : Host.QueueInput("Open")
        Dim sDwg = NewPortFile(Sub() Call New AddSymbol(False).AddPort(False))
        ' The name is Custom_, a 36-character GUID, the kind and a running number, such as
        ' _Open1.dwg at the end.
        Assert.Matches("^Custom_[0-9A-F-]{36}_Open\d+\.dwg$", Path.GetFileName(sDwg))
        ' Replace changes both the dwg folder name and the .dwg extension, giving
        ' custom/gif/<name>.gif.
        Assert.True(File.Exists(sDwg.Replace("dwg", "gif")))
        ' Ports are written as files only, so the symbol table keeps its row count.
        Assert.Equal(before, Rows(SymDb).Length)
    End Sub

    ''' <summary>A placed symbol whose reference carries a SOLENOID1ID attribute is added with its solenoid ID text (XData Solenoid1ID).</summary>
    <Fact>
    Public Sub AddedSymbolWithASolenoidIdAttributeKeepsItsSolenoidIdText()
        Dim id = Placed("V1")
        Using tr = Doc().Database.TransactionManager.StartTransaction()
            ' The SOLENOID1ID attribute with value Y1 is appended to the placed reference only.
            Dim ar As New AttributeReference(New Point3d(50, 12, 0), "Y1", "SOLENOID1ID", ObjectId.Null) With {.Height = 2.5}
            CType(tr.GetObject(id, OpenMode.ForWrite), BlockReference).AttributeCollection.AppendAttribute(ar)
            tr.AddNewlyCreatedDBObject(ar, True)
            tr.Commit()
        End Using
        ' The symbol is picked by its handle in hex, and the empty answer ends the selection.
        Host.QueueInput(id.Handle.Value.ToString("X")) : Host.QueueInput("")
        Call New AddSymbol(False) With {.LibraryID = 41, .FolderID = 1}.AddValidSymbol(False)
        Dim r = Rows(SymDb).Last()
        Using db As New Database(False, True)
            db.ReadDwgFile(Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", CStr(r("Path")), r("Path") & "dwg", r("DrawingName") & ".dwg"), FileShare.Read, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                Dim ms = CType(tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim texts = ms.Cast(Of ObjectId).Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).OfType(Of DBText)()
                ' The saved drawing must hold a DBText reading Y1 that carries XData under
                ' Solenoid1ID.
                Assert.Contains(texts, Function(t) t.TextString = "Y1" AndAlso t.GetXDataForApplication("Solenoid1ID") IsNot Nothing)
            End Using
        End Using
    End Sub

    ' ---- build ----

    <Fact>
    Public Sub BuildSymbolThenSaveChangesInsertsTheBuiltSymbol()
        Dim d = Application.DocumentManager.Add("")
        ' BLOCKEDITOR is a Short system variable, so 1S is compared; 1 means the block editor is
        ' open after the queued work has run.
        Host.RunCommand("BuildSymbol")
        Host.RunQueued()
        Assert.Equal(1S, Application.GetSystemVariable("BLOCKEDITOR"))
        Draw(d, Shape())
        Host.RunCommand("SaveChanges")
        ' SaveChanges asks for an insertion point, and 100,50 places the built symbol there.
        Host.QueueInput("100,50")
        Host.RunQueued()
        Assert.Equal(0S, Application.GetSystemVariable("BLOCKEDITOR"))
        ' The new reference is left as the implied selection; Single fails if anything else is
        ' selected.
        Dim ids = d.Editor.SelectImplied().Value.GetObjectIds()
        Using tr = d.Database.TransactionManager.StartTransaction()
            Dim br = CType(tr.GetObject(ids.Single(), OpenMode.ForRead), BlockReference)
            Assert.Equal(New Point3d(100, 50, 0), br.Position)
            Assert.Equal("ATTDEF,CIRCLE,LINE", Ents(br.BlockTableRecord))
            Assert.NotNull(br.GetXDataForApplication("VESTHyDraw"))
        End Using
        ' The AddEditType record must be gone once the edit is saved.
        Assert.False(MarkedForEdit(d))
    End Sub

    <Fact>
    Public Sub BuildSymbolThenDiscardChangesEndsTheEdit()
        Dim d = Application.DocumentManager.Add("")
        Host.RunCommand("BuildSymbol")
        Host.RunQueued()
        Draw(d, Shape())
        ' The timer is armed before DiscardChanges because its dialog blocks. In that dialog,
        ' Btn_SaveChanges ends the edit.
        ClickWhenShown(Of SaveForm)("Btn_SaveChanges")
        Host.RunCommand("DiscardChanges")
        Host.RunQueued()
        ' After the discard, a shape is drawn again and SaveChanges runs with 0,0. Model space
        ' ends with one circle, one line and one block reference.
        Draw(d, Shape())
        Host.RunCommand("SaveChanges")
        Host.QueueInput("0,0")
        Host.RunQueued()
        Using tr = d.Database.TransactionManager.StartTransaction()
            Assert.Equal("CIRCLE,INSERT,LINE", Ents(CType(tr.GetObject(d.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace)))
        End Using
    End Sub

    <Fact>
    Public Sub BuildNewSymbolThenSaveChangesAddsItToTheLibrary()
        Dim prev = Application.DocumentManager.Add("")
        Dim before = Rows(SymDb).Length
        ' COMPONENT builds into the symbol library. The build opens a document of its own, which
        ' becomes active.
        Dim oBuild As New BuildSymbol With {.LibraryType = "COMPONENT"}
        oBuild.BuildNewSymbol()
        Host.RunQueued()
        Assert.NotSame(prev, Doc())
        Draw(Doc(), Shape())
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        ' Saving returns to the previous document and adds one row to the symbol table.
        Assert.Same(prev, Doc())
        Assert.Equal(before + 1, Rows(SymDb).Length)
    End Sub

    <Fact>
    Public Sub BuildNewSubsystemIsFiledUnderTheSubsystemFolder()
        Using o As New HyDrawCAD_DataInterface.SymbolLibraryData(SubDb)
            ' A new top-level folder with a unique name avoids clashes in the library copy, which
            ' all tests of the class share. Its ID becomes the folder that new subsystems are
            ' filed under.
            LibraryExplorer.mvrSubsystemFolderID = o.AddMenuItem(0, "Units " & Guid.NewGuid().ToString("N"))
        End Using
        Application.DocumentManager.Add("")
        Dim oBuild As New BuildSymbol With {.LibraryType = "SUBSYSTEM"}
        oBuild.BuildNewSymbol()
        Host.RunQueued()
        Draw(Doc(), Shape())
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        ' Exactly one row in the new folder: the subsystem just saved.
        Assert.Single(Rows(SubDb, LibraryExplorer.mvrSubsystemFolderID))
    End Sub

    <Fact>
    Public Sub BuildNewPortThenSaveChangesWritesCustomPortFiles()
        Application.DocumentManager.Add("")
        ' Counted before the build document opens; after saving, the count must be back to this
        ' number.
        Dim before = Application.DocumentManager.Count
        Dim oBuild As New BuildSymbol With {.LibraryType = "PORT"}
        oBuild.BuildNewSymbol()
        Host.RunQueued()
        Draw(Doc(), New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5))
        PortBlock(Doc(), New Point3d(5, 0, 0))
        ' Open answers the port-kind prompt that SaveChanges raises.
        Host.QueueInput("Open")
        Dim sDwg = NewPortFile(Sub()
                                   Host.RunCommand("SaveChanges")
                                   Host.RunQueued()
                               End Sub)
        Assert.True(File.Exists(sDwg.Replace("dwg", "gif")))
        Assert.Equal(before, Application.DocumentManager.Count)
    End Sub

    <Fact>
    Public Sub BuildNewSubsystemCancelledAtTheSolenoidQuestionKeepsTheUsersDrawing()
        Dim prev = Application.DocumentManager.Add("")
        Dim before = Rows(SubDb).Length
        Dim oBuild As New BuildSymbol With {.LibraryType = "SUBSYSTEM"}
        oBuild.BuildNewSymbol()
        Host.RunQueued()
        Dim build = Doc()
        Dim txt As New DBText With {.TextString = "Y1", .Height = 2.5}
        Draw(build, Shape()(0), Shape()(1), txt)
        Using tr = build.Database.TransactionManager.StartTransaction()
            ' XData may only use an application name registered in the RegApp table, so
            ' Solenoid1ID is registered first.
            Dim rat = CType(tr.GetObject(build.Database.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            Dim ra As New RegAppTableRecord With {.Name = "Solenoid1ID"}
            rat.Add(ra) : tr.AddNewlyCreatedDBObject(ra, True)
            ' Group code 1001 names the application, and 1000 holds the string SOLENOID1.
            CType(tr.GetObject(txt.ObjectId, OpenMode.ForWrite), DBText).XData = New ResultBuffer(New TypedValue(1001, "Solenoid1ID"), New TypedValue(1000, "SOLENOID1"))
            tr.Commit()
        End Using
        ' The timer answers Cancel to the first modal form that SaveChanges shows.
        AnswerNextModal(DialogResult.Cancel)
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        ' The user's earlier document stays open, the build document is closed, and no subsystem
        ' row is added.
        Assert.Contains(prev, Application.DocumentManager.Cast(Of Document))
        Assert.DoesNotContain(build, Application.DocumentManager.Cast(Of Document))
        Assert.Equal(before, Rows(SubDb).Length)
    End Sub

    ' ---- edit a library symbol, then save, save as new or discard ----

    Private Function EditMaster(sName As String, Optional sType As String = "COMPONENT") As String
        Application.DocumentManager.Add("")
        Dim sDwg = LibrarySymbol(sName, 0, sType = "SUBSYSTEM")
        Dim oEdit As New EditSymbol(sDwg, False) With {.LibraryType = sType}
        ' EditMasterSymbol opens the library drawing for editing, and after RunQueued the block
        ' editor must be open.
        oEdit.EditMasterSymbol()
        Host.RunQueued()
        Assert.Equal(1S, Application.GetSystemVariable("BLOCKEDITOR"))
        ' The added diagonal (0,10)-(10,0) has length √200 ≈ 14.14, the same as the symbol's own
        ' line.
        Draw(Doc(), New Line(New Point3d(0, 10, 0), New Point3d(10, 0, 0)))
        Return sDwg
    End Function

    <Fact>
    Public Sub EditMasterThenSaveChangesOverwritesDwgGifAndDate()
        Dim sDwg = EditMaster("E1")
        Dim n = Application.DocumentManager.Count
        Dim dtBefore = CDate(Row(SymDb, "E1")("DateModified"))
        ' A short pause so that the new DateModified is strictly later than the old one.
        Threading.Thread.Sleep(20)
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        ' Saving closes the editing document, leaving one fewer than before.
        Assert.Equal(n - 1, Application.DocumentManager.Count)
        Assert.Equal("ATTDEF,CIRCLE,LINE,LINE", DwgEnts(sDwg))
        Using db As New Database(False, True)
            db.ReadDwgFile(sDwg, FileShare.Read, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                Dim ms = CType(tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim lens = ms.Cast(Of ObjectId).Select(Function(i) TryCast(tr.GetObject(i, OpenMode.ForRead), Line)).Where(Function(l) l IsNot Nothing).Select(Function(l) Math.Round(l.Length, 2))
                ' Both lines measure 14.14: the original diagonal and the one added in the editor.
                Assert.Equal({14.14, 14.14}, lens)
            End Using
        End Using
        Assert.True(File.Exists(sDwg.Replace("dwg", "gif")))
        Assert.True(CDate(Row(SymDb, "E1")("DateModified")) > dtBefore)
    End Sub

    <Fact>
    Public Sub EditedSubsystemIsDatedInTheSubsystemLibrary()
        Dim sDwg = EditMaster("S1", "SUBSYSTEM")
        Dim dtBefore = CDate(Row(SubDb, "S1")("DateModified"))
        Threading.Thread.Sleep(20)
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        Assert.Equal("ATTDEF,CIRCLE,LINE,LINE", DwgEnts(sDwg))
        Assert.True(CDate(Row(SubDb, "S1")("DateModified")) > dtBefore)
        ' Editing a subsystem must not create a symbol-table file in the Subsystems MenuData
        ' folder.
        Assert.False(File.Exists(Path.Combine(F.Root, "Subsystems", "MenuData", "HydraulicSymbols.xml")))
    End Sub

    <Fact>
    Public Sub EditMasterThenSaveAsNewAddsANewSymbolAndKeepsTheOld()
        Dim sDwg = EditMaster("E2")
        Dim n = Application.DocumentManager.Count
        Dim before = Rows(SymDb).Select(Function(x) CStr(x("DrawingName"))).ToList()
        Host.RunCommand("SaveAsNew")
        Host.RunQueued()
        Assert.Equal(n - 1, Application.DocumentManager.Count)
        ' The new row is the one whose drawing name was not there before; Single fails if none or
        ' several were added.
        Dim r = Rows(SymDb).Single(Function(x) Not before.Contains(CStr(x("DrawingName"))))
        Dim sNew = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", CStr(r("Path")), r("Path") & "dwg", r("DrawingName") & ".dwg")
        Assert.Equal("ATTDEF,CIRCLE,LINE,LINE", DwgEnts(sNew))
        ' The original file keeps only the circle and line it was written with.
        Assert.Equal("CIRCLE,LINE", DwgEnts(sDwg))
    End Sub

    <Fact>
    Public Sub EditMasterThenDiscardChangesClosesAndKeepsTheFile()
        Dim sDwg = EditMaster("E3")
        Dim n = Application.DocumentManager.Count
        ' The file content before the discard, compared as text afterwards.
        Dim sBefore = File.ReadAllText(sDwg)
        ClickWhenShown(Of SaveForm)("Btn_SaveChanges")
        Host.RunCommand("DiscardChanges")
        Host.RunQueued()
        Assert.Equal(n - 1, Application.DocumentManager.Count)
        Assert.Equal(sBefore, File.ReadAllText(sDwg))
    End Sub

    ' ---- edit a placed symbol ----

    Private Function EditPlaced(sName As String) As ObjectId
        Dim id = Placed(sName)
        ' Made the implied selection so that EditSymbol acts on it with no answers queued.
        Doc().Editor.SetImpliedSelection({id})
        Host.RunCommand("EditSymbol")
        Host.RunQueued()
        Draw(Doc(), New Line(New Point3d(0, 10, 0), New Point3d(10, 0, 0)))
        Using tr = Doc().Database.TransactionManager.StartTransaction()
            ' Returns the block record the reference uses, which the save and discard tests
            ' inspect.
            Return CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).BlockTableRecord
        End Using
    End Function

    <Fact>
    Public Sub EditPlacedSymbolThenSaveChangesUpdatesItsBlock()
        Dim blk = EditPlaced("P1")
        Host.RunCommand("SaveChanges")
        Host.RunQueued()
        Assert.Equal(0S, Application.GetSystemVariable("BLOCKEDITOR"))
        ' The placed definition had only the circle and the line; after saving, it also has the
        ' added line.
        Assert.Equal("CIRCLE,LINE,LINE", Ents(blk))
        Assert.False(MarkedForEdit(Doc()))
    End Sub

    <Fact>
    Public Sub EditPlacedSymbolThenDiscardChangesKeepsItsBlock()
        Dim blk = EditPlaced("P2")
        ' In this dialog, Btn_DiscardChanges leaves the block editor open. Only the second
        ' discard, answered with Btn_SaveChanges, closes the editor, and the block stays as it
        ' was.
        ClickWhenShown(Of SaveForm)("Btn_DiscardChanges")
        Host.RunCommand("DiscardChanges")
        Host.RunQueued()
        Assert.Equal(1S, Application.GetSystemVariable("BLOCKEDITOR"))
        ClickWhenShown(Of SaveForm)("Btn_SaveChanges")
        Host.RunCommand("DiscardChanges")
        Host.RunQueued()
        Assert.Equal(0S, Application.GetSystemVariable("BLOCKEDITOR"))
        Assert.Equal("CIRCLE,LINE", Ents(blk))
        Assert.False(MarkedForEdit(Doc()))
    End Sub

    ' ---- rules: file naming and display order ----

    <Fact>
    Public Sub AddedSymbolsAreNamedByGuidInYearFoldersAndGoLastInTheFolder()
        ' A symbol with display order 7 in folder 1, so the next two added get 8 and 9.
        LibrarySymbol("Z7", 7)
        Dim names As New List(Of String)
        For i = 1 To 2
            Dim id = Placed("Q" & i)
            ' Each placed symbol is picked by its hex handle and added through AddValidSymbol.
            Host.QueueInput(id.Handle.Value.ToString("X")) : Host.QueueInput("")
            Call New AddSymbol(False) With {.LibraryID = 41, .FolderID = 1}.AddValidSymbol(False)
            names.Add(CStr(Rows(SymDb).Last()("DrawingName")))
        Next
        Dim sYear = Date.Now.Year.ToString()
        Assert.Equal({8, 9}, names.Select(Function(s) CInt(Row(SymDb, s)("DisplayOrder"))))
        For Each s In names
            ' Drawing names are uppercase GUIDs in 8-4-4-4-12 form.
            Assert.Matches("^[0-9A-F]{8}(-[0-9A-F]{4}){3}-[0-9A-F]{12}$", s)
            ' The row's Path is the current year, and the files sit in <year>dwg and <year>gif
            ' under it.
            Assert.Equal(sYear, Row(SymDb, s)("Path"))
            Dim sBase = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", sYear, sYear)
            Assert.True(File.Exists(sBase & "dwg/" & s & ".dwg") AndAlso File.Exists(sBase & "gif/" & s & ".gif"))
        Next
    End Sub

    <Fact>
    Public Sub PortFilesAreNumberedPerKind()
        For i = 1 To 2
            Dim d = Application.DocumentManager.Add("")
            Draw(d, New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5))
            PortBlock(d, New Point3d(5, 0, 0))
            Host.QueueInput("ALL") : Host.QueueInput("") : Host.QueueInput("Plugged")
            Call New AddSymbol(False).AddPort(False)
        Next
        Dim files = Directory.GetFiles(Path.Combine(F.Root, "Symbol Library", "Miscellaneous Symbols", "custom", "dwg"), "*_Plugged*")
        ' Each file ends in _Plugged<n>.dwg; the two numbers, sorted as text, are 1 and 2.
        Assert.Equal({"1", "2"}, files.Select(Function(s) Regex.Match(s, "_Plugged(\d+)\.dwg$").Groups(1).Value).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub AYearFolderOf1000FilesSendsTheNextSymbolToTheNextFolder()
        Dim sYear = Date.Now.Year.ToString()
        Dim sSymbols = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols")
        Dim sFull = Path.Combine(sSymbols, sYear, sYear & "dwg")
        Directory.CreateDirectory(sFull)
        ' 1000 empty files fill the year's dwg folder. They are deleted in Finally so that later
        ' tests in the shared copy find the folder as before.
        Dim filler = Enumerable.Range(0, 1000).Select(Function(i) Path.Combine(sFull, "filler" & i & ".dwg")).ToList()
        Try
            filler.ForEach(Sub(s) File.WriteAllText(s, ""))
            AddThroughForm(False)
            Dim r = Rows(SymDb).Last()
            ' With the year folder full, the symbol goes to <year>-1, with its files in
            ' <year>-1dwg.
            Assert.Equal(sYear & "-1", r("Path"))
            Assert.True(File.Exists(Path.Combine(sSymbols, sYear & "-1", sYear & "-1dwg", r("DrawingName") & ".dwg")))
        Finally
            filler.ForEach(Sub(s) File.Delete(s))
        End Try
    End Sub

    <Fact>
    Public Sub APortDrawnWithItsPortBlockAtScale3IsSavedAtUnitSize()
        Dim d = Application.DocumentManager.Add("")
        ' Everything is drawn three times too large: a radius-15 circle, and the port block scaled
        ' by 3 below.
        Draw(d, New Circle(New Point3d(15, 15, 0), Vector3d.ZAxis, 15))
        PortBlock(d, New Point3d(15, 0, 0))
        Using tr = d.Database.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(d.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each br In ms.Cast(Of ObjectId).Select(Function(i) TryCast(tr.GetObject(i, OpenMode.ForWrite), BlockReference)).Where(Function(b) b IsNot Nothing)
                ' Every block reference in model space, here only the port, gets uniform scale 3.
                br.ScaleFactors = New Scale3d(3)
            Next
            tr.Commit()
        End Using
        Host.QueueInput("ALL") : Host.QueueInput("") : Host.QueueInput("Open")
        Dim sDwg = NewPortFile(Sub() Call New AddSymbol(False).AddPort(False))
        Using db As New Database(False, True)
            db.ReadDwgFile(sDwg, FileShare.Read, True, "")
            Using tr = db.TransactionManager.StartTransaction()
                Dim ms = CType(tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim radii = ms.Cast(Of ObjectId).Select(Function(i) TryCast(tr.GetObject(i, OpenMode.ForRead), Circle)).Where(Function(c) c IsNot Nothing).Select(Function(c) Math.Round(c.Radius, 3))
                ' Only model-space circles are counted, not the one inside the PORT definition;
                ' radius 15 is saved as 15 / 3 = 5.
                Assert.Equal({5.0}, radii)
            End Using
        End Using
    End Sub

End Class
