' Stand-in for the AutoCAD API (not AutoCAD): plain versions of the AutoCAD commands the code sends or reacts to, SAVEAS/OPEN/LIST, SELECT/RCLICK.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace AcadStandIn
    Friend NotInheritable Class Builtins
        Private Const BackupName As String = "*BEDIT_BACKUP", SavedModel As String = "*BEDIT_MODEL"
        Private Shared ReadOnly Property Docs As DocumentCollection
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            End Get
        End Property
        Private Shared Function Ask(prompt As String) As String
            Dim a As String = Nothing
            Return If(Host.ReadAnswer(prompt, a), a.Trim(), Nothing)
        End Function

        Friend Shared Sub Register()
            Host.AddBuiltin("ABOUT", Sub(d) Console.WriteLine("acad.exe: stand-in host for the AutoCAD API (not AutoCAD)."))
            ' This prints the list of registered commands on the console, whereas AutoCAD's HELP
            ' opens the help system.
            Host.AddBuiltin("HELP", Sub(d) Console.WriteLine("Commands:" & vbLf & "  " & String.Join(vbLf & "  ", Host.CommandNames())))
            Host.AddBuiltin("QUIT", Sub(d) Host.Quit = True)
            Host.AddBuiltin("EXIT", Sub(d) Host.Quit = True)
            Host.AddBuiltin("OPEN", Sub(d)
                                        Dim f = Ask("Enter name of drawing to open: ")
                                        If Not String.IsNullOrEmpty(f) Then Docs.Open(f, False)
                                    End Sub)
            Host.AddBuiltin("SAVEAS", Sub(d)
                                          Dim f = Ask("Save drawing as <" & d.Name & ">: ")
                                          If f Is Nothing Then Return
                                          If f = "" Then f = d.Name
                                          If IO.Path.GetExtension(f) = "" Then f &= ".dwg"
                                          d.Database.SaveAs(f, DwgVersion.Current)
                                          d.Name = IO.Path.GetFullPath(f)
                                          Console.WriteLine("Saved " & d.Name)
                                      End Sub)
            Host.AddBuiltin("CLOSE", Sub(d) If d IsNot Nothing Then Docs.Close(d))
            Host.AddBuiltin("SELECT", Sub(d)
                                          Dim r = d.Editor.GetSelection()
                                          ' The chosen objects become the pickfirst set, which
                                          ' LIST, ERASE, MOVE, COPY and RCLICK then pick up.
                                          ' AutoCAD's SELECT instead fills the Previous selection
                                          ' set.
                                          If r.Status = PromptStatus.OK Then d.Editor.SetImpliedSelection(r.Value.GetObjectIds())
                                      End Sub)
            Host.AddBuiltin("LIST", Sub(d)
                                        Dim r = If(d.Editor.SelectImplied().Status = PromptStatus.OK, d.Editor.SelectImplied(), d.Editor.GetSelection())
                                        If r.Status = PromptStatus.OK Then List(d, r.Value.GetObjectIds())
                                    End Sub)
            Host.AddBuiltin("ERASE", Sub(d)
                                         Dim ids = Picked(d)
                                         If ids Is Nothing Then Return
                                         Using tr = d.Database.TransactionManager.StartTransaction()
                                             For Each id In ids
                                                 tr.GetObject(id, OpenMode.ForWrite).Erase()
                                             Next
                                             tr.Commit()
                                         End Using
                                         d.Editor.SetImpliedSelection(Nothing)
                                     End Sub)
            Host.AddBuiltin("MOVE", Sub(d) MoveCopy(d, False))
            ' COPY makes one copy per command. AutoCAD's COPY by default keeps asking for further
            ' second points and makes a copy for each one.
            Host.AddBuiltin("COPY", Sub(d) MoveCopy(d, True))
            Host.AddBuiltin("RCLICK", AddressOf RightClick)
            Host.AddBuiltin("ZOOM", AddressOf Zoom)
            Host.AddBuiltin("BEDIT", AddressOf BEdit)
            Host.AddBuiltin("BSAVE", Sub(d) If d.EditedBlock IsNot Nothing Then Backup(d, True) : Console.WriteLine("Block definition " & d.EditedBlock & " saved."))
            Host.AddBuiltin("BCLOSE", AddressOf BClose)
            Host.AddBuiltin("LINE", AddressOf DrawLine)
            Host.AddBuiltin("CIRCLE", AddressOf DrawCircle)
        End Sub

        ''' <summary>LINE: points until Enter, a Line per segment in the current space.</summary>
        Private Shared Sub DrawLine(d As Document)
            Dim p = d.Editor.GetPoint(New PromptPointOptions("Specify first point: "))
            Do While p.Status = PromptStatus.OK
                ' There is no Undo or Close option as in AutoCAD's LINE. Any answer that is not a
                ' point, including Enter, ends the command.
                Dim q = d.Editor.GetPoint(New PromptPointOptions("Specify next point: ") With {.BasePoint = p.Value, .UseBasePoint = True, .AllowNone = True})
                If q.Status <> PromptStatus.OK Then Return
                Append(d, New Line(p.Value, q.Value))
                p = q
            Loop
        End Sub
        ''' <summary>CIRCLE: center point, then radius.</summary>
        Private Shared Sub DrawCircle(d As Document)
            Dim c = d.Editor.GetPoint(New PromptPointOptions("Specify center point for circle: "))
            If c.Status <> PromptStatus.OK Then Return
            Dim r As Double
            ' Only a typed radius is accepted: there are no Diameter, 3P, 2P or TTR options and no
            ' picked radius point, all of which AutoCAD's CIRCLE offers. A radius of zero, a
            ' negative one or one that does not parse adds nothing.
            If Double.TryParse(Ask("Specify radius of circle: "), NumberStyles.Float, CultureInfo.InvariantCulture, r) AndAlso r > 0 Then Append(d, New Circle(c.Value, Vector3d.ZAxis, r))
        End Sub
        Private Shared Sub Append(d As Document, e As Entity)
            Using tr = d.Database.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(d.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
                tr.Commit()
            End Using
        End Sub

        ''' <summary>The pickfirst set when there is one, else a selection prompt; Nothing when empty or cancelled.</summary>
        Private Shared Function Picked(d As Document) As ObjectId()
            Dim r = d.Editor.SelectImplied()
            If r.Status <> PromptStatus.OK Then r = d.Editor.GetSelection()
            Return If(r.Status = PromptStatus.OK, r.Value.GetObjectIds(), Nothing)
        End Function
        ''' <summary>MOVE / COPY: objects, base point, second point; COPY appends clones to the same space and moves those.</summary>
        Private Shared Sub MoveCopy(d As Document, copy As Boolean)
            Dim ids = Picked(d)
            If ids Is Nothing Then Return
            Dim p1 = d.Editor.GetPoint(New PromptPointOptions("Specify base point: "))
            If p1.Status <> PromptStatus.OK Then Return
            Dim p2 = d.Editor.GetPoint(New PromptPointOptions("Specify second point: ") With {.BasePoint = p1.Value, .UseBasePoint = True})
            If p2.Status <> PromptStatus.OK Then Return
            Dim m = Matrix3d.Displacement(p1.Value.GetVectorTo(p2.Value))
            Using tr = d.Database.TransactionManager.StartTransaction()
                If copy Then
                    Dim map As New IdMapping
                    Dim col As New ObjectIdCollection(ids)
                    d.Database.DeepCloneObjects(col, DirectCast(tr.GetObject(ids(0), OpenMode.ForRead), Entity).OwnerId, map, False)
                    ids = map.Where(Function(p) p.IsPrimary AndAlso p.IsCloned).Select(Function(p) p.Value).ToArray()
                End If
                For Each id In ids
                    DirectCast(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(m)
                Next
                tr.Commit()
            End Using
            d.Editor.SetImpliedSelection(Nothing)
        End Sub
        ''' <summary>RCLICK: the context menu AutoCAD shows for the first object of the pickfirst set; the answer is an item's text (submenu item: "Menu/Item").</summary>
        Private Shared Sub RightClick(d As Document)
            Dim r = d.Editor.SelectImplied()
            If r.Status <> PromptStatus.OK Then Console.WriteLine("Nothing selected (use SELECT first).") : Return
            Dim cls = r.Value(0).ObjectId.ObjectClass
            Dim items As New Dictionary(Of String, Autodesk.AutoCAD.Windows.MenuItem)(StringComparer.OrdinalIgnoreCase)
            For Each ext In Autodesk.AutoCAD.ApplicationServices.Application.ObjectMenus.Where(Function(p) cls.IsDerivedFrom(p.Key)).Select(Function(p) p.Value)
                For Each mi In ext.MenuItems
                    items(mi.Text) = mi
                    For Each sb In mi.MenuItems
                        items(mi.Text & "/" & sb.Text) = sb
                    Next
                Next
            Next
            If items.Count = 0 Then Console.WriteLine("No menu items for " & cls.DxfName & ".") : Return
            Console.WriteLine(String.Join(vbLf, items.Keys.Select(Function(k) "  " & k)))
            Dim a = Ask("Item: ")
            Dim hit As Autodesk.AutoCAD.Windows.MenuItem = Nothing
            If Not String.IsNullOrEmpty(a) AndAlso items.TryGetValue(a, hit) Then hit.PerformClick()
        End Sub

        Private Shared Function F(p As Point3d) As String
            Return String.Format(CultureInfo.InvariantCulture, "X={0:0.####}  Y={1:0.####}  Z={2:0.####}", p.X, p.Y, p.Z)
        End Function
        ''' <summary>What AutoCAD's LIST shows, in short: type, layer, handle, geometry, attributes, texts and XData.</summary>
        Private Shared Sub List(d As Document, ids As ObjectId())
            Using tr = d.Database.TransactionManager.StartTransaction()
                For Each id In ids
                    Dim en = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If en Is Nothing Then Continue For
                    Console.WriteLine(String.Format("{0,-16}Layer: ""{1}""  Handle = {2:X}", id.ObjectClass.DxfName, en.Layer, id.Handle.Value))
                    Select Case True
                        Case TypeOf en Is BlockReference
                            Dim br = DirectCast(en, BlockReference)
                            Console.WriteLine("  Block: " & br.Name & "  at " & F(br.Position) & String.Format(CultureInfo.InvariantCulture, "  rotation {0:0.####}  scale X={1:0.####} Y={2:0.####}", br.Rotation * 180 / Math.PI, br.ScaleFactors.X, br.ScaleFactors.Y))
                            For Each aid As ObjectId In br.AttributeCollection
                                Dim ar = DirectCast(tr.GetObject(aid, OpenMode.ForRead), AttributeReference)
                                Console.WriteLine("  Attribute " & ar.Tag & " = " & ar.TextString & "  at " & F(ar.Position) & String.Format(CultureInfo.InvariantCulture, "  rotation {0:0.####}", ar.Rotation * 180 / Math.PI) & If(ar.Invisible, "  invisible", ""))
                            Next
                        Case TypeOf en Is DBText
                            Dim t = DirectCast(en, DBText)
                            Console.WriteLine("  Text: " & t.TextString & "  at " & F(t.Position))
                        Case TypeOf en Is MText : Console.WriteLine("  Contents: " & DirectCast(en, MText).Contents)
                        Case TypeOf en Is Line : Console.WriteLine("  from " & F(DirectCast(en, Line).StartPoint) & "  to " & F(DirectCast(en, Line).EndPoint))
                        Case TypeOf en Is Circle : Console.WriteLine("  center " & F(DirectCast(en, Circle).Center) & "  radius " & DirectCast(en, Circle).Radius.ToString(CultureInfo.InvariantCulture))
                        Case TypeOf en Is Arc : Console.WriteLine("  center " & F(DirectCast(en, Arc).Center) & "  radius " & DirectCast(en, Arc).Radius.ToString(CultureInfo.InvariantCulture))
                        Case TypeOf en Is Polyline
                            Dim pl = DirectCast(en, Polyline)
                            For i = 0 To pl.NumberOfVertices - 1
                                Console.WriteLine("  at " & F(pl.GetPoint3dAt(i)))
                            Next
                    End Select
                    For Each app In en.XDataApps
                        Dim vals = en.GetXDataForApplication(app).AsArray().Skip(1).Select(Function(v) Convert.ToString(v.Value, CultureInfo.InvariantCulture))
                        Console.WriteLine("  XData " & app & ": " & String.Join(" | ", vals))
                    Next
                Next
                tr.Commit()
            End Using
        End Sub

        ''' <summary>E/A: the view shows the drawing's extents; nX: the view is scaled by n.</summary>
        Private Shared Sub Zoom(d As Document)
            Dim o = Ask("Specify corner of window, enter a scale factor (nX or nXP), or [All/Extents]: ")
            If String.IsNullOrEmpty(o) Then Return
            o = o.TrimStart("_"c).ToUpperInvariant()
            Dim v = d.Editor.GetCurrentView()
            ' All is handled exactly like Extents here. AutoCAD's All also takes the drawing
            ' limits into account.
            If o.StartsWith("E") OrElse o.StartsWith("A") Then
                Dim b = Preview.Bounds(d.Database)
                If b.IsEmpty Then Return
                v.CenterPoint = New Point2d(b.X + b.Width / 2, b.Y + b.Height / 2) : v.Width = b.Width : v.Height = b.Height
            Else
                Dim n As Double
                ' A plain n, nX and nXP all scale the current view by n; for example, "2X" becomes
                ' "2", which halves the width and height. In AutoCAD, a plain n is relative to the
                ' drawing limits and nXP to paper-space units. A window corner, although the
                ' prompt offers it, is not accepted.
                If Not Double.TryParse(o.TrimEnd("P"c).TrimEnd("X"c), NumberStyles.Float, CultureInfo.InvariantCulture, n) OrElse n <= 0 Then Return
                v.Width /= n : v.Height /= n
            End If
            d.Editor.SetCurrentView(v)
        End Sub

        ''' <summary>_-BEDIT: the block's content becomes the current space (it takes the model space's name until BCLOSE).</summary>
        Private Shared Sub BEdit(d As Document)
            Dim name = Ask("Enter block name: ")
            If String.IsNullOrEmpty(name) OrElse d.EditedBlock IsNot Nothing Then Return
            Dim db = d.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If Not bt.Has(name) Then
                    bt.UpgradeOpen()
                    Dim rec As New BlockTableRecord With {.Name = name}
                    bt.Add(rec) : tr.AddNewlyCreatedDBObject(rec, True)
                End If
                Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim blk = DirectCast(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
                name = blk.Name
                ms.RecName = SavedModel : blk.RecName = BlockTableRecord.ModelSpace
                tr.Commit()
            End Using
            d.EditedBlock = name
            AddHandler db.ObjectAppended, AddressOf Changed
            AddHandler db.ObjectModified, AddressOf Changed
            AddHandler db.ObjectErased, AddressOf Changed
            Backup(d, False)
            Console.WriteLine("Block editor: " & name)
        End Sub
        ''' <summary>Keeps a copy of the edited block's entities (for BCLOSE Discard); replace drops the old copy first.</summary>
        Private Shared Sub Backup(d As Document, replace As Boolean)
            Dim db = d.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
                If bt.Has(BackupName) Then
                    If Not replace Then tr.Commit() : Return
                    EraseAll(tr, bt(BackupName), True)
                End If
                Dim rec As New BlockTableRecord With {.Name = BackupName}
                bt.Add(rec) : tr.AddNewlyCreatedDBObject(rec, True)
                CopyEntities(tr, bt(BlockTableRecord.ModelSpace), rec.ObjectId)
                tr.Commit()
            End Using
            d.BlockChanged = False
        End Sub
        ''' <summary>Marks the edited block changed (BCLOSE asks Save/Discard only then, as AutoCAD does).</summary>
        Private Shared Sub Changed(sender As Object, e As EventArgs)
            For Each d As Document In Docs
                If d.Database Is sender AndAlso d.EditedBlock IsNot Nothing Then d.BlockChanged = True
            Next
        End Sub
        Private Shared Sub CopyEntities(tr As Transaction, fromId As ObjectId, toId As ObjectId)
            Dim ids As New ObjectIdCollection
            For Each id As ObjectId In DirectCast(tr.GetObject(fromId, OpenMode.ForRead), BlockTableRecord)
                ids.Add(id)
            Next
            If ids.Count > 0 Then fromId.Database.DeepCloneObjects(ids, toId, New IdMapping, False)
        End Sub
        Private Shared Sub EraseAll(tr As Transaction, recId As ObjectId, andRecord As Boolean)
            Dim rec = DirectCast(tr.GetObject(recId, OpenMode.ForWrite), BlockTableRecord)
            For Each id As ObjectId In rec.Cast(Of ObjectId).ToList()
                tr.GetObject(id, OpenMode.ForWrite).Erase()
            Next
            If andRecord Then rec.Erase()
        End Sub
        ''' <summary>BCLOSE: Save keeps the edits, Discard restores the block as it was at BEDIT/BSAVE; names go back.</summary>
        Private Shared Sub BClose(d As Document)
            If d.EditedBlock Is Nothing Then Return
            Dim o = If(d.BlockChanged, Ask("Save changes to " & d.EditedBlock & "? [Save/Discard] <Save>: "), "")
            If o Is Nothing Then Return
            Dim discard = o.TrimStart("_"c).StartsWith("D", StringComparison.OrdinalIgnoreCase)
            Dim db = d.Database
            RemoveHandler db.ObjectAppended, AddressOf Changed
            RemoveHandler db.ObjectModified, AddressOf Changed
            RemoveHandler db.ObjectErased, AddressOf Changed
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim blkId = bt(BlockTableRecord.ModelSpace)
                If discard Then
                    EraseAll(tr, blkId, False)
                    CopyEntities(tr, bt(BackupName), blkId)
                End If
                DirectCast(tr.GetObject(blkId, OpenMode.ForRead), BlockTableRecord).RecName = d.EditedBlock
                DirectCast(tr.GetObject(bt(SavedModel), OpenMode.ForRead), BlockTableRecord).RecName = BlockTableRecord.ModelSpace
                EraseAll(tr, bt(BackupName), True)
                tr.Commit()
            End Using
            Console.WriteLine(If(discard, "Changes discarded: ", "Block saved: ") & d.EditedBlock)
            d.EditedBlock = Nothing
        End Sub
    End Class

    ''' <summary>The AutoLISP forms the code sends: (command "name" "answer" ...) and (princ).</summary>
    Friend NotInheritable Class Lisp
        Friend Shared Sub Eval(form As String)
            Dim body = form.Trim().TrimStart("("c).TrimEnd(")"c).Trim()
            ' Only a flat form is read. Nested lists, symbols and escaped quotes inside strings
            ' are not parsed as AutoLISP would parse them, and every argument reaches the host as
            ' text. Any function other than command or princ, such as setq, is reported as
            ' undefined instead of being evaluated.
            Dim args = Text.RegularExpressions.Regex.Matches(body, """([^""]*)""|(\S+)").Cast(Of Text.RegularExpressions.Match).
                Select(Function(m) If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)).ToList()
            If args.Count = 0 Then Return
            Select Case args(0).ToLowerInvariant()
                Case "command" : Host.PushFront(args.Skip(1))
                Case "princ"
                Case Else : Console.WriteLine("; error: no function definition: " & args(0).ToUpperInvariant())
            End Select
        End Sub
    End Class
End Namespace
