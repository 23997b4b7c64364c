Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' A drawing as a user of 001 has it: two solenoid valve symbols (items 1 and 2, ports P and T; the first with model
''' code DV-100, a price and a design note), two external port symbols from the shipped library, a pressure connector
''' between the valves, an envelope round them, a plain line, two texts, and QuickManifolds data (the
''' CalneVelProperties Xrecord and QMProperties XData on both valves).
''' </summary>
Friend Class Circuit
    Implements IDisposable
    Public ReadOnly Doc As Document
    Public Sym1, Sym2, ExtPort, ExtPort2, Con, Env, Plain, T1, T2 As ObjectId

    Public Sub New()
        Doc = Application.DocumentManager.Add("")
        Host001.Ready()
        Dim db = Doc.Database
        Dim valve As ObjectId
        Using lk = Doc.LockDocument(), tr = db.TransactionManager.StartTransaction()
            Dim port = Def(tr, db, "PORT", New Circle(Point3d.Origin, Vector3d.ZAxis, 0.5), "PORT_NAME", New Point3d(0.6, 0, 0))
            valve = Def(tr, db, "SOLVALVE", Pl(True, 0, 0, 10, 0, 10, 10, 0, 10), "ITEM#", New Point3d(0, 12, 0))
            Dim vdef = CType(tr.GetObject(valve, OpenMode.ForWrite), BlockTableRecord)
            For Each p In {("P", 0.0), ("T", 10.0)}
                Dim pr As New BlockReference(New Point3d(5, p.Item2, 0), port)
                Add(tr, vdef, pr)
                Dim ar As New AttributeReference
                ar.SetAttributeFromBlock(AttDef(tr, port), pr.BlockTransform)
                ar.TextString = p.Item1
                pr.AttributeCollection.AppendAttribute(ar)
                tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
        End Using
        Sym1 = Insert(valve, 0, "Valve", "1", Nothing, "DV-100")
        Sym2 = Insert(valve, 40, "Valve", "2", Nothing, "")
        ExtPort = Insert(ObjectId.Null, 80, "Port", "", "00148Circle", "")
        ExtPort2 = Insert(ObjectId.Null, 90, "Port", "", "00148Circle", "")
        Dim sp As New SymbolProperty(Doc)
        Dim props = sp.ReadSymbolProperties(Sym1, "InternalProperties")
        props.AddProperty(New HyDrawSystem.PropertySpec("Price", "Price") With {.Value = "12.5"})
        sp.SaveSymbolProperties(Sym1, props, "InternalProperties")
        sp.SaveDesignNote(Sym1, "check seal")
        Using lk = Doc.LockDocument(), tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim c = Pl(False, 5, 10, 5, 20, 45, 20, 45, 10), e = Pl(True, -5, -5, 55, -5, 55, 30, -5, 30), l As New Line(New Point3d(0, 40, 0), New Point3d(20, 40, 0))
            Con = Add(tr, ms, c) : Env = Add(tr, ms, e) : Plain = Add(tr, ms, l)
            T1 = Add(tr, ms, New DBText With {.TextString = "A", .Position = New Point3d(0, 50, 0), .Height = 2.5})
            T2 = Add(tr, ms, New DBText With {.TextString = "B", .Position = New Point3d(30, 55, 0), .Height = 2.5})
            SetXData(c, tr, "VESTHyDraw", "CONNECTOR", "Pressure")
            SetXData(e, tr, "VESTHyDrawEnv", "ENVELOPE")
            Dim nod = tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite)
            nod.CreateExtensionDictionary()
            Dim xd = CType(tr.GetObject(nod.ExtensionDictionary, OpenMode.ForWrite), DBDictionary)
            Dim xr As New Xrecord With {.Data = New ResultBuffer(New TypedValue(1000, "Quote 42"))}
            xd.SetAt("CalneVelProperties", xr)
            tr.AddNewlyCreatedDBObject(xr, True)
            For Each id In {Sym1, Sym2}
                SetXData(tr.GetObject(id, OpenMode.ForWrite), tr, "QMProperties", "Price", "12.5")
            Next
            SetXData(tr.GetObject(Sym1, OpenMode.ForWrite), tr, "OtherApp", "kept")
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Pl(closed As Boolean, ParamArray xy As Double()) As Polyline
        Return SymbolDrawing.Pl(closed, xy)
    End Function
    Private Shared Function Add(tr As Transaction, owner As BlockTableRecord, e As Entity) As ObjectId
        Return SymbolCommandsFixture.Add(tr, owner, e)
    End Function
    Private Shared Function AttDef(tr As Transaction, def As ObjectId) As AttributeDefinition
        Return CType(tr.GetObject(def, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(i) TryCast(tr.GetObject(i, OpenMode.ForRead), AttributeDefinition)).First(Function(a) a IsNot Nothing)
    End Function
    Private Shared Function Def(tr As Transaction, db As Database, name As String, shape As Entity, tag As String, at As Point3d) As ObjectId
        Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
        Dim r As New BlockTableRecord With {.Name = name}
        bt.Add(r)
        tr.AddNewlyCreatedDBObject(r, True)
        Add(tr, r, shape)
        Add(tr, r, New AttributeDefinition(at, "", tag, tag, ObjectId.Null) With {.Height = 2.5})
        Return r.ObjectId
    End Function
    ''' <summary>Places a symbol as the Library Explorer does (CInsertSymbol), from a block or from a shipped library drawing.</summary>
    Private Shared Function Insert(block As ObjectId, x As Double, type As String, item As String, libDrawing As String, model As String) As ObjectId
        Dim ins As New CInsertSymbol With {.InsertPointX = x, .ComponentType = type, .DataLibrary = "Hydraulic", .ItemID = item, .ModelCode = model}
        Dim id As ObjectId
        If libDrawing Is Nothing Then
            ins.InsertSymbol(id, "", block)
        Else
            ins.DrawingFolderPath = Path.Combine(My.Application.Info.DirectoryPath, "Library", "Symbol Library", "Miscellaneous Symbols", "dwg")
            ins.DrawingName = libDrawing
            ins.InsertSymbol(id, "")
        End If
        Return id
    End Function

    ''' <summary>Text of a command answer with {S1} {S2} {P} {P2} {C} {E} {L} {T1} {T2} replaced by those objects' handles.</summary>
    Public Function Answer(s As String) As String
        For Each kv In {("{S1}", Sym1), ("{S2}", Sym2), ("{P2}", ExtPort2), ("{P}", ExtPort), ("{C}", Con), ("{E}", Env), ("{L}", Plain), ("{T1}", T1), ("{T2}", T2)}
            s = s.Replace(kv.Item1, kv.Item2.Handle.ToString())
        Next
        Return s
    End Function

    Public Shared Function Near(a As Vector3d, b As Vector3d) As Boolean
        Return (a - b).Length < 0.000001
    End Function

    Public Function [Get](Of T As DBObject)(id As ObjectId) As T
        Return CType(id.GetObject(OpenMode.ForRead), T)
    End Function

    ''' <summary>Objects of model space that carry XData of the application.</summary>
    Public Function WithXData(app As String) As List(Of Entity)
        Using tr = Doc.Database.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Doc.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
            Return ms.Cast(Of ObjectId).Select(Function(i) CType(tr.GetObject(i, OpenMode.ForRead), Entity)).Where(Function(e) e.GetXDataForApplication(app) IsNot Nothing).ToList()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host001.RunQueued()
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
        Doc.CloseAndDiscard()
    End Sub
End Class

Friend Module Host001
    Private Loaded As Boolean

    ''' <summary>HyDrawCAD.dll loaded in the in-process host as NETLOAD does (commands registered, Initialize run).</summary>
    Public Sub Ready()
        If Not Loaded Then
            Loaded = True
            AcadStandIn.Host.LoadAssembly(GetType(HyDrawCommands).Assembly.Location)
            ' AutoCAD loads 003 after 001 (LoadSettings), so 003's EditSymbol is the one that runs: keep that order
            ' when other tests loaded 003 first.
            Dim asm003 = GetType(JalmeLia.VESTCommands).Assembly
            If Autodesk.AutoCAD.Runtime.ExtensionLoader.IsLoaded(asm003.Location) Then
                GetType(AcadStandIn.Host).GetMethod("RegisterCommands", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {asm003})
            End If
        End If
        RunQueued()
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
    End Sub

    ''' <summary>The host's command loop over queued input only (text sent by SendStringToExecute, then queued answers).</summary>
    Public Sub RunQueued(Optional quiet As Boolean = True)
        Dim t As String = Nothing, old = Console.Out
        If quiet Then Console.SetOut(TextWriter.Null)
        Try
            Do While AcadStandIn.Host.ReadAnswer("", t) OrElse t IsNot Nothing
                AcadStandIn.Host.Execute(t)
                t = Nothing
            Loop
        Finally
            Console.SetOut(old)
        End Try
    End Sub

    ''' <summary>Runs a command by name with its prompt answers queued; returns what it wrote on the command line.</summary>
    Public Function Run(cmd As String, ParamArray answers As String()) As String
        Dim out As New StringWriter, old = Console.Out
        Console.SetOut(out)
        Try
            For Each a In answers
                AcadStandIn.Host.QueueInput(a)
            Next
            AcadStandIn.Host.RunCommand(cmd)
            RunQueued(False)
        Finally
            Console.SetOut(old)
        End Try
        Return out.ToString()
    End Function

    ''' <summary>Hands objects to the next command as the ribbon handler and the selection event do.</summary>
    Public Sub Preselect(ParamArray ids As ObjectId())
        VariablesNFunctions.ImpliedSelectedObjIDs = ids
    End Sub
End Module

''' <summary>
''' Answers the modal dialogs shown while it lives: keeps each dialog's caption and texts, then clicks the button
''' with the given text (or closes the dialog). A modal dialog under Mono would otherwise wait forever.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly Tmr As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New(button As String, Optional fill As Action(Of Form) = Nothing, Optional keys As String = "")
        Dim typed = Text.RegularExpressions.Regex.Matches(keys, "{\w+}|.").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Value).ToList(), filled As Form = Nothing
        AddHandler Tmr.Tick, Sub()
                                 For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                     If f IsNot filled Then fill?.Invoke(f)
                                     filled = f
                                     If typed.Count > 0 Then
                                         Dim x = XOpenDisplay(IntPtr.Zero)
                                         XSetInputFocus(x, f.Handle, 2, IntPtr.Zero)
                                         XCloseDisplay(x)
                                         SendKeys.Send(typed(0))
                                         typed.RemoveAt(0)
                                         Continue For
                                     End If
                                     Dim box = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                     Seen.Add(f.Text & ": " & If(box IsNot Nothing, CStr(box.GetValue(f)), String.Join(" ", Texts(f))))
                                     Dim b = All(f).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
                                     If b IsNot Nothing Then b.PerformClick() Else f.Close()
                                 Next
                             End Sub
        Tmr.Start()
    End Sub
    ' Xvfb has no window manager: the dialog is given the X input focus, so that SendKeys reaches it.
    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11" (display As IntPtr, window As IntPtr, revert As Integer, time As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
    Public Shared Function All(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function
    Private Shared Function Texts(c As Control) As IEnumerable(Of String)
        Return All(c).Select(Function(x) x.Text).Where(Function(s) Not String.IsNullOrEmpty(s))
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Stop()
        Tmr.Dispose()
    End Sub
End Class
