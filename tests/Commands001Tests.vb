Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD
Imports HyDrawCAD_InsertSymbol

''' <summary>The commands of HyDrawCommands, each run by name in the host on a drawing of its own (Host001.vb); the symbol-editing ones are in SymbolCommandsTests.vb.</summary>
Public Class Commands001Tests

    ''' <summary>
    ''' Commands that hand over to a product module (stand-ins where the module is not this product's); each answer
    ''' is one prompt, the expected text is what the module reports of its work on this drawing.
    ''' </summary>
    <Theory>
    <InlineData("CopyProps", "{S1}|| {S2}||", "to 1 symbols")>
    <InlineData("RefreshProps", "", "Refresh properties: 2 symbols")>
    <InlineData("UpdateProps", "ModelCode|M-7|{S2}||", "ModelCode set to ""M-7"" on 1 of 1 symbols")>
    <InlineData("PurgeProps", "", "Purge properties: 0 texts")>
    <InlineData("ShowHideProps", "{S1}|||Hide", "ITEM# on 1 symbols: hide")>
    <InlineData("AddNewDispProps", "{S1}||", "1 (SOLVALVE)")>
    <InlineData("RotatePropText", "{T1}||90", "1 texts turned to 90 degrees")>
    <InlineData("ChangeTextHeight", "{T1} {T2}||5", "2 texts set to 5")>
    <InlineData("PartsList", "0,100", "Parts list: 2 parts, 2 symbols")>
    <InlineData("HosesList", "0,150", "Hose list: 1 hoses, total length 60")>
    <InlineData("DesignNoteList", "0,200", "Design note list: 1 notes")>
    <InlineData("PortsList", "0,250", "Port list: 2 ports")>
    <InlineData("NetList", "", "Net list: 1 nets, 1 connectors")>
    <InlineData("SolenoidList", "0,300", "Solenoid actuation chart: 2 solenoid symbols")>
    <InlineData("AssignItemID", "5", "Assign item ID: 2 symbols numbered")>
    <InlineData("AssignHoseID", "H", "1 connectors numbered H1 to H1")>
    <InlineData("AlignSymPorts", "{P} {P2}||", "Align: 1 objects aligned horizontal")>
    <InlineData("AlignExtPortNames", "{P} {P2}||", "Align: 1 objects aligned vertical")>
    <InlineData("AlignSymbols", "Horizontal|{S1} {S2}||", "Align: 1 objects aligned horizontal")>
    <InlineData("CreateStack", "{S1} {S2}||30", "Stack: 2 symbols stacked")>
    <InlineData("InsertTitleBlock", "0,-100|Pump unit", "Title block")>
    <InlineData("HyDrawUnit", "Bar|10", "10 bar = 145.038 psi")>
    <InlineData("PurgePrice", "", "Purge price: 1 price values removed from 1 objects")>
    <InlineData("ConvertToHydraw", "{L}||Pressure", "Convert to HyDraw: 1 objects made Pressure connections")>
    <InlineData("QMSubmitDesign", "hy", "Submit design: 2 symbols and 1 connections submitted by hy")>
    <InlineData("QMDesignStatus", "hy", "Design status: no design of this drawing has been submitted")>
    <InlineData("InsertGaugePort", "{C}||5,15", "Gauge port G1")>
    <InlineData("CollateCADFiles", "{TMP}/hd001", "1 symbols without a library drawing")>
    <InlineData("CollateDocs", "{TMP}/hd001", "Collate: 0 documents copied to")>
    <InlineData("ExportToMDTools", "{TMP}/hd001.csv", "lines written to")>
    <InlineData("SolenoidInfo", "{S1}||", "Solenoid info of 1 (SOLVALVE)")>
    <InlineData("EditPortName", "{S2}||A|", "Edit port name: 1 of 2 ports of SOLVALVE renamed")>
    Public Sub CommandRunsItsModule(cmd As String, answers As String, expected As String)
        Using c As New Circuit
            ' After Answer, {TMP} becomes the temp folder with any trailing "/" dropped, so
            ' "{TMP}/hd001" gets a single slash. "|" then splits the answers, one per prompt, and
            ' each empty piece is an empty answer. For HyDrawUnit, "Bar|10" gives bar and 10, and
            ' psi comes out as 10 × 100000 / 6894.757 ≈ 145.038.
            Dim out = Run(cmd, c.Answer(answers).Replace("{TMP}", Path.GetTempPath().TrimEnd("/"c)).Split("|"c))
            ' Only a fragment of the report is expected, so the text around it may change, but the
            ' counts and names inside the fragment must match exactly.
            Assert.Contains(expected, out)
        End Using
    End Sub

    <Fact>
    Public Sub InsertFromPartsListCopiesThePartWithItsPropertiesAndBalloon()
        Using c As New Circuit
            ' The drawing starts with two symbols, so the inserted copy is reported as item 3.
            Assert.Contains("SOLVALVE inserted as item 3", Run("InsertFromPartsList", "2", "100,100"))
            ' There are three symbols but still two parts, so the copy is counted as another
            ' symbol of an existing part.
            Assert.Contains("Parts list: 2 parts, 3 symbols", Run("PartsList", "0,100"))
            ' Exactly one balloon may exist. Its first HyDrawBalloon value is the handle of the
            ' symbol it labels, and that symbol must carry the Price 12.5 that came with the part.
            Dim b = Assert.Single(c.WithXData("HyDrawBalloon"))
            Assert.Equal("12.5", New SymbolProperty(c.Doc).GetPropertyValueFromInternalName(FromHandle(c.Doc.Database, XValues(b, "HyDrawBalloon")(0)), "Price", "InternalProperties"))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateBalloonRedrawsTheBalloonsOfSymbolsAndPortsAndErasesThoseOfErasedSymbols()
        Using c As New Circuit
            ' These writes happen outside any command, so the document is locked for them. The
            ' balloon is drawn for Sym2 before Sym2 is erased, which leaves a balloon whose owner
            ' is gone.
            Using lk = c.Doc.LockDocument(), tr = c.Doc.Database.TransactionManager.StartTransaction()
                Call New SymbolProperty(c.Doc).DrawBalloon(tr, tr.GetObject(c.Sym2, OpenMode.ForRead), Nothing)
                tr.GetObject(c.Sym2, OpenMode.ForWrite).Erase()
                tr.Commit()
            End Using
            Run("UpdateBalloon")
            ' Balloons are matched to owners by the handle in their first HyDrawBalloon value.
            ' Sorting both sides compares them regardless of order, and equal sequences need equal
            ' lengths. So a second balloon for one owner, or one left over for the erased Sym2,
            ' fails the test.
            Dim owners = c.WithXData("HyDrawBalloon").Select(Function(b) XValues(b, "HyDrawBalloon")(0))
            Assert.Equal({c.Sym1, c.ExtPort, c.ExtPort2}.Select(Function(i) i.Handle.ToString()).OrderBy(Function(h) h), owners.OrderBy(Function(h) h))
        End Using
    End Sub

    ''' <summary>Called on 001's own HyDrawCommands: EditSymbol is also 003's command, and the host runs the one loaded last.</summary>
    <Fact>
    Public Sub EditSymbolOpensThePreselectedSymbolsBlockInTheBlockEditor()
        Using c As New Circuit
            Preselect(c.Sym2)
            ' The block-editor message is read from Console.Out, so output is redirected for the
            ' call and restored in Finally even if the command throws.
            Dim out As New StringWriter, old = Console.Out
            Console.SetOut(out)
            Try
                Call New HyDrawCommands().EditSymbol()
                RunQueued(False)
            Finally
            Console.SetOut(old)
            End Try
            Assert.Contains("Block editor: SOLVALVE", out.ToString())
            ' This closes the block editor the command opened, discarding any changes made in it.
            Run("BCLOSE", "Discard")
        End Using
    End Sub

    <Fact>
    Public Sub ShowHideDesignNotesShowsTheNoteIconOfTheSymbolWithANote()
        Using c As New Circuit
            Run("ShowHideDesignNotes")
            ' Single also fails if more than one note icon appears, since only the one symbol with
            ' a note may get an icon.
            Assert.Single(c.WithXData("HyDrawDesignNote"))
        End Using
    End Sub

    <Fact>
    Public Sub EditTitleBlockSetsTheFieldsOfTheInsertedTitleBlock()
        Using c As New Circuit
            ' A title block is inserted first, with its corner at 0,-100 and the title Pump unit,
            ' so the edit has tagged texts to prompt for.
            Run("InsertTitleBlock", "0,-100", "Pump unit")
            ' The first answer is the new value of the first field asked for, and the empty
            ' answers after it cover the remaining prompts.
            Dim out = Run("EditTitleBlock", "Press unit", "", "", "", "", "", "", "")
            Assert.Contains("Edit title block:", out)
            ' "fields set" appears only in the message that carries a count of edited fields. A
            ' drawing where no title-block text is found gets a different message, so this checks
            ' that at least one field was edited, not how many.
            Assert.Contains("fields set", out)
        End Using
    End Sub

    <Fact>
    Public Sub ERPInterfaceRefreshesThePropertiesOfTheSymbolWithTheModelCode()
        Using c As New Circuit
            Dim csv = Path.Combine(Path.GetTempPath(), "hd001-erp.csv")
            ' The file holds a single line, DV-100, Price, 99. Its fixed name in the temp folder
            ' means each run overwrites it.
            File.WriteAllText(csv, "DV-100,Price,99" & vbLf)
            Assert.Contains("1 properties refreshed on 1 symbols", Run("ERPInterface", csv))
        End Using
    End Sub

    <Theory>
    <InlineData("ralvoVikPurgeData", "ralvoVikManifolds data deleted successfully.")>
    <InlineData("QMPurgeData", "Quote data purged successfully.")>
    Public Sub PurgeCommandsClearTheQuoteDataOfTheDrawingAndItsSymbols(cmd As String, done As String)
        ' The confirmation is answered with OK, and d.Seen collects the texts of the dialogs that
        ' appeared.
        Using c As New Circuit, d As New Dialogs("OK")
            Run(cmd)
            Assert.Contains(d.Seen, Function(t) t.EndsWith(done))
            ' The purge removes QMProperties XData from every entity that had it (two, as the
            ' cancel test shows). The entity tagged by OtherApp keeps its own XData, and the quote
            ' Xrecord is left with no values.
            Assert.Empty(c.WithXData("QMProperties"))
            Assert.Single(c.WithXData("OtherApp"))
            Assert.Empty(QuoteRecord(c).Data.AsArray())
        End Using
    End Sub

    <Fact>
    Public Sub PurgeCancelledKeepsTheQuoteData()
        Using c As New Circuit, d As New Dialogs("Cancel")
            Run("QMPurgeData")
            ' Cancel leaves the data as the drawing started: two entities with QMProperties and
            ' one value in the quote Xrecord.
            Assert.Equal(2, c.WithXData("QMProperties").Count)
            Assert.Single(QuoteRecord(c).Data.AsArray())
        End Using
    End Sub

    Private Shared Function QuoteRecord(c As Circuit) As Xrecord
        ' The quote record sits in the extension dictionary of the named objects dictionary, under
        ' the key CalneVelProperties. Each step opens its object through c.Get.
        Dim x = c.Get(Of DBDictionary)(c.Get(Of DBObject)(c.Doc.Database.NamedObjectsDictionaryId).ExtensionDictionary)
        Return c.Get(Of Xrecord)(x.GetAt("CalneVelProperties"))
    End Function

    <Fact>
    Public Sub CC1SavesTheQuickManifoldsSettingsTypedInItsForm()
        Dim u As New HyDrawCAD900_Utility.CUtility
        ' The form's changes are read back through u, which was made before the form opened, so
        ' these settings are shared rather than held per instance. The Finally block restores the
        ' old values so other tests see them unchanged.
        Dim old = {u.QMUserName, u.QMPassword, u.MDToolLibraryPath}, oldUse = u.UseMDToolsData
        Try
            Using c As New Circuit
                Run("CC1")
                ' CC1 returns with its form still open. Single fails if none, or more than one,
                ' settings form is open.
                Dim f = System.Windows.Forms.Application.OpenForms.OfType(Of FQMSettings).Single()
                ' Controls are looked up by Name anywhere under the form, so a renamed control
                ' makes First throw.
                Dim ctl = Function(n As String) Dialogs.All(f).First(Function(x) x.Name = n)
                ctl("txtQmUsername").Text = "qm-user"
                ctl("txtQMPassword").Text = "secret"
                ' Choosing this option is what the UseMDToolsData assertion below depends on.
                CType(ctl("optMyMDToolsLibrary"), RadioButton).Checked = True
                ctl("txtMDToolsLibrary").Text = "/data/mdtools"
                CType(ctl("ButtOK"), Button).PerformClick()
                Assert.Equal({"qm-user", "secret", "/data/mdtools"}, {u.QMUserName, u.QMPassword, u.MDToolLibraryPath})
                Assert.True(u.UseMDToolsData)
            End Using
        Finally
            u.QMUserName = old(0) : u.QMPassword = old(1) : u.MDToolLibraryPath = old(2) : u.UseMDToolsData = oldUse
        End Try
    End Sub

    <Fact>
    Public Sub CC1AsksForTheLibraryPathAndKeepsTheSettingsWhenItIsBlank()
        Dim u As New HyDrawCAD900_Utility.CUtility
        Dim old = {u.QMUserName, u.QMPassword, u.MDToolLibraryPath}, oldUse = u.UseMDToolsData
        Try
            ' Known values are set first, so the assertions can show that a rejected OK changes
            ' neither the path nor the flag.
            u.MDToolLibraryPath = "/data/mdtools" : u.UseMDToolsData = False
            Using c As New Circuit, d As New Dialogs("OK")
                Run("CC1")
                Dim f = System.Windows.Forms.Application.OpenForms.OfType(Of FQMSettings).Single()
                Dim ctl = Function(n As String) Dialogs.All(f).First(Function(x) x.Name = n)
                CType(ctl("optMyMDToolsLibrary"), RadioButton).Checked = True
                ' A single space counts as blank: the form asks for the path and stays open.
                ctl("txtMDToolsLibrary").Text = " "
                CType(ctl("ButtOK"), Button).PerformClick()
                ' Visibility is read before Close, because after closing the form could no longer
                ' show that it had stayed open.
                Dim stayed = f.Visible
                f.Close()
                Assert.Contains(d.Seen, Function(t) t.Contains("Enter the MDTools library path."))
                Assert.True(stayed)
                Assert.Equal("/data/mdtools", u.MDToolLibraryPath)
                Assert.False(u.UseMDToolsData)
            End Using
        Finally
            u.QMUserName = old(0) : u.QMPassword = old(1) : u.MDToolLibraryPath = old(2) : u.UseMDToolsData = oldUse
        End Try
    End Sub

    ''' <summary>The dialog commands: each opens its form (the settings dialog at its page), and the test answers it.</summary>
    <Theory>
    <InlineData("CC4", "OK", "Version: R1")>
    <InlineData("LicenseInfo", "OK", "None")>
    <InlineData("HyDrawOptions", "OK", "Settings")>
    <InlineData("ERPSetting", "Cancel", "ERPSettings")>
    <InlineData("InternetSettings", "Cancel", "QMSettings")>
    <InlineData("FPTDataSetting", "OK", "Component data access")>
    <InlineData("FTPSubsInfo", "OK", "ComponentData.example Data Service")>
    <InlineData("UserManual", "OK", "The user manual was not found.")>
    <InlineData("CC3", "OK", "error occurred while opening the web page")>
    <InlineData("FPTContact", "OK", "error occurred while opening the web page")>
    <InlineData("FPTCompData", "OK", "error occurred while opening the web page")>
    <InlineData("FPTTerms", "OK", "error occurred while opening the web page")>
    <InlineData("QMHome", "OK", "error occurred while opening the web page")>
    Public Sub DialogCommandsShowTheirForm(cmd As String, button As String, expected As String)
        ' Page, handed to Dialogs, adds the type of the object shown in the form's property grid
        ' to the form's title. This is how ERPSettings and QMSettings, two pages of one settings
        ' form, are told apart in d.Seen.
        Using c As New Circuit, d As New Dialogs(button, AddressOf Page)
            Dim out = Run(cmd)
            ' The command's output must hold no "; error" report, even where the expected dialog
            ' text is itself an error message.
            Assert.DoesNotContain("; error", out)
            Assert.Contains(d.Seen, Function(t) t.Contains(expected))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigConSavesATypeTypedIntoTheGridsNewRow()
        ' A click on the grid's new-row line, then a type typed cell by cell.
        Using c As New Circuit, d As New Dialogs("OK", Sub(f)
                                                         Dim g = CType(Dialogs.All(f).First(Function(x) x.Name = "GridConnections"), DataGridView)
                                                         g.CurrentCell = g.Rows(g.NewRowIndex).Cells(0)
                                                     End Sub, "Line3{ENTER}{UP}{RIGHT}Custom 3{TAB}BYLAYER{TAB}CONTINUOUS{TAB}0{ENTER}")
            ' The keys are in SendKeys notation. Line3 and Enter commit the new row's first cell
            ' and move down, Up and Right return to its second cell, and each Tab moves to the
            ' next cell.
            Run("ConfigCon")
            ' Only one dialog text is seen, so no other box, such as an error, appeared.
            Assert.Single(d.Seen)
            Dim types = New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.ConnectionTypes
            ' Seven types come before the new one. Joining every type after them means a second
            ' added row would also fail. The five fields come out in the order they were typed:
            ' internal name, type name, colour, pattern, layer.
            Assert.Equal("Line3|Custom 3|BYLAYER|CONTINUOUS|0", String.Join("|", types.Skip(7).Select(Function(t) String.Join("|", t.InternalName, t.ConnectionTypeName, t.ConnectionLineColor, t.LinePattern, t.Layer))))
        End Using
    End Sub

    Private Shared Sub Page(f As Form)
        Dim g = Dialogs.All(f).FirstOrDefault(Function(x) x.Name.StartsWith("Grid"))
        ' Only the first control whose name starts with Grid decides, and only if it is a
        ' PropertyGrid. A form without one keeps its title unchanged.
        If TypeOf g Is PropertyGrid Then f.Text &= " " & CType(g, PropertyGrid).SelectedObject.GetType().Name
    End Sub

    ' ---- start and ribbon ----

    <Fact>
    Public Sub InitializeSetsTheSystemVariablesOfTheOpenDrawing()
        Using c As New Circuit
            ' Both variables are set to values Initialize must change, so the assertion proves it
            ' wrote them: NAVVCUBEDISPLAY goes from 3 to 1 and VPCONTROL from 1 to 0.
            Application.SetSystemVariable("VPCONTROL", 1)
            Application.SetSystemVariable("NAVVCUBEDISPLAY", 3S)
            Call New clsRibbonMenu().Initialize()
            Assert.Equal({1, 0}, {CInt(Application.GetSystemVariable("NAVVCUBEDISPLAY")), CInt(Application.GetSystemVariable("VPCONTROL"))})
        End Using
    End Sub

    <Fact>
    Public Sub RibbonButtonHandsThePickfirstSetToItsCommand()
        Using c As New Circuit
            c.Doc.Editor.SetImpliedSelection({c.Sym2, c.Con})
            ' The trailing space in the command parameter ends the command name, as Enter would.
            Call New AdskCommandHandler().Execute(New Autodesk.Windows.RibbonButton With {.CommandParameter = "DeleteSymbol "})
            ' A failed SelectImplied shows the handler has already taken the pickfirst set before
            ' the command runs. The command then runs from the queue and erases both objects.
            Assert.Equal(PromptStatus.Error, c.Doc.Editor.SelectImplied().Status)
            RunQueued()
            Assert.True(c.Sym2.IsErased And c.Con.IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub CustomLineItemDrawsAConnectorOfItsType()
        Using c As New Circuit
            ' The CustomLine command is loaded from the Connections assembly that sits beside the
            ' test binaries.
            AcadStandIn.Host.LoadAssembly(Path.Combine(My.Application.Info.DirectoryPath, "HyDrawCAD Connections.dll"))
            Dim item As New Autodesk.Windows.RibbonMenuItem With {.Id = "Custom Line 1", .Tag = "CustomLine", .CommandParameter = "CustomLine "}
            Call New AdskCommandHandlerArx().Execute(item)
            AcadStandIn.Host.QueueInput("0,-20" & vbLf & "30,-20" & vbLf)
            RunQueued()
            Assert.Contains(c.WithXData("VESTHyDraw"), Function(e) XValues(e, "VESTHyDraw").SequenceEqual({"CONNECTOR", "Line1"}))
        End Using
    End Sub

    <Theory>
    <InlineData(True, 0)>
    <InlineData(False, 1)>
    Public Sub AutoConnectToggleKeepsItsStateInTheDrawingSettings(checked As Boolean, manual As Integer)
        Using c As New Circuit
            ' A checked toggle means automatic connection and is stored as IsManualConnection 0;
            ' unchecked stores 1.
            Call New AdskCommandHandlerChangeSettings().Execute(New Autodesk.Windows.RibbonToggleButton With {.IsChecked = checked})
            Assert.Equal(manual, HyDrawCAD900_Utility.CUtility.ReadData(c.Doc).IsManualConnection)
        End Using
    End Sub

    ' ---- the preselection the commands take (getActiveSelection) ----

    <Fact>
    Public Sub ActiveSelectionDropsBlocksThatAreNoHyDrawSymbol()
        Using c As New Circuit
            ' The plain reference uses Sym1's own block definition, so it differs from the symbol
            ' only in not having been made a HyDraw symbol.
            Dim def = c.Get(Of BlockReference)(c.Sym1).BlockTableRecord, plain As ObjectId
            Using lk = c.Doc.LockDocument(), tr = c.Doc.Database.TransactionManager.StartTransaction()
                plain = AddToModelSpace(New BlockReference(New Point3d(0, 80, 0), def), tr, c.Doc.Database)
                tr.Commit()
            End Using
            Preselect(plain, c.Sym1)
            ' Both objects are preselected, but only Sym1 comes back.
            Assert.Equal({c.Sym1}, New HyDrawCommands().getActiveSelection(True, True).Cast(Of ObjectId))
            Assert.Null(VariablesNFunctions.ImpliedSelectedObjIDs)
        End Using
    End Sub

End Class
