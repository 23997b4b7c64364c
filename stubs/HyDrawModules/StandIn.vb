' Plain stand-in support, not a product module: helpers shared by the stand-ins in stubs/HyDrawModules
' (active drawing, command-line output, prompts, model-space walks, symbol properties, text tables).
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Namespace HyDrawStubModules
    Public Module StandIn
        Public ReadOnly PropGroups As String() = {"InternalProperties", "ModelData", "DesignData"}

        Public Function Doc() As Document
            Return Application.DocumentManager.MdiActiveDocument
        End Function

        Public Sub Say(text As String)
            If Doc() Is Nothing Then Console.WriteLine(text) Else Doc().Editor.WriteMessage(vbLf & text)
        End Sub

        ' Runs work in the locked active drawing inside one transaction; commits when work returns True.
        Public Sub InDrawing(work As Func(Of Transaction, Boolean))
            Dim d As Document = Doc()
            Using lk As DocumentLock = d.LockDocument()
                Using tr As Transaction = d.Database.TransactionManager.StartTransaction()
                    If work(tr) Then tr.Commit()
                End Using
            End Using
        End Sub

        Public Function ModelSpace(tr As Transaction, Optional mode As OpenMode = OpenMode.ForRead) As BlockTableRecord
            Dim bt = CType(tr.GetObject(Doc().Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Return CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), mode), BlockTableRecord)
        End Function

        ' kind: "S" symbol, "P" port, "C" connector, "SC" symbol or connector, "" anything.
        Public Function IsKind(e As Entity, kind As String) As Boolean
            Dim sp As New SymbolProperty(Doc())
            Dim br = TypeOf e Is BlockReference, pl = TypeOf e Is Polyline
            Dim sym = br AndAlso sp.IsValidSymbol(e) AndAlso Not sp.IsPortSymbol(e)
            Dim con = pl AndAlso sp.IsHyDrawConnector(e) AndAlso Not sp.IsEnvelope(e)
            Select Case kind
                Case "S" : Return sym
                Case "P" : Return br AndAlso sp.IsPortSymbol(e)
                Case "C" : Return con
                Case "SC" : Return sym OrElse con
            End Select
            Return True
        End Function

        Public Function Entities(tr As Transaction, kind As String, Optional mode As OpenMode = OpenMode.ForRead) As List(Of Entity)
            Dim l As New List(Of Entity)
            For Each id As ObjectId In ModelSpace(tr)
                Dim e = TryCast(tr.GetObject(id, mode), Entity)
                If e IsNot Nothing AndAlso IsKind(e, kind) Then l.Add(e)
            Next
            Return l
        End Function

        ' The objects of the kind in the pickfirst set, else in a selection the user makes.
        Public Function Pick(tr As Transaction, message As String, kind As String, Optional mode As OpenMode = OpenMode.ForWrite, Optional implied As Boolean = True) As List(Of Entity)
            Dim ed As Editor = Doc().Editor
            Dim res As PromptSelectionResult = If(implied, ed.SelectImplied(), Nothing)
            If res IsNot Nothing AndAlso res.Status = PromptStatus.OK Then
                ed.SetImpliedSelection(Nothing)
            Else
                Dim o As New PromptSelectionOptions()
                o.MessageForAdding = message
                res = ed.GetSelection(o)
            End If
            Dim l As New List(Of Entity)
            If res.Status <> PromptStatus.OK Then Return l
            For Each id As ObjectId In res.Value.GetObjectIds()
                Dim e = TryCast(tr.GetObject(id, mode), Entity)
                If e IsNot Nothing AndAlso IsKind(e, kind) Then l.Add(e)
            Next
            Return l
        End Function

        ' Answer to a text prompt; def when the answer is empty; Nothing when cancelled.
        Public Function AskString(message As String, Optional def As String = Nothing) As String
            Dim r As PromptResult = Doc().Editor.GetString(vbLf & message & If(String.IsNullOrEmpty(def), "", " <" & def & ">") & ": ")
            If r.Status <> PromptStatus.OK Then Return Nothing
            If r.StringResult = "" Then Return def
            Return r.StringResult
        End Function

        Public Function AskNumber(message As String, def As Double) As Double?
            Dim s = AskString(message, def.ToString(CultureInfo.InvariantCulture))
            Dim v As Double
            If s IsNot Nothing AndAlso Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return v
            Return Nothing
        End Function

        Public Function AskPoint(message As String) As Point3d?
            Dim r As PromptPointResult = Doc().Editor.GetPoint(New PromptPointOptions(message))
            If r.Status <> PromptStatus.OK Then Return Nothing
            Return r.Value
        End Function

        ' One of the keywords; def on an empty answer; Nothing when cancelled.
        Public Function AskKeyword(message As String, def As String, ParamArray words As String()) As String
            Dim o As New PromptKeywordOptions(message)
            For Each w In words : o.Keywords.Add(w) : Next
            o.Keywords.Default = def
            Dim r As PromptResult = Doc().Editor.GetKeywords(o)
            If r.Status <> PromptStatus.OK Then Return Nothing
            Return If(r.StringResult = "", def, r.StringResult)
        End Function

        ' All properties of an object as (group, internal name, value).
        Public Function Props(e As Entity) As List(Of String())
            Dim sp As New SymbolProperty(Doc())
            Dim l As New List(Of String())
            For Each g In PropGroups
                Dim ps = sp.ReadSymbolProperties(e, g)
                If ps Is Nothing Then Continue For
                For i = 0 To ps.PropertyCount - 1
                    l.Add({g, CStr(ps.Item(i).InternalName), CStr(ps.Item(i).Value)})
                Next
            Next
            Return l
        End Function

        Public Function Prop(e As Entity, name As String) As String
            Dim p = Props(e).FirstOrDefault(Function(x) String.Equals(x(1), name, StringComparison.OrdinalIgnoreCase))
            Return If(p Is Nothing, "", p(2))
        End Function

        ' Sets an existing property; False when the object has no property of that name.
        Public Function SetProp(e As Entity, name As String, value As String) As Boolean
            Dim sp As New SymbolProperty(Doc())
            For Each g In PropGroups
                Dim ps = sp.ReadSymbolProperties(e, g)
                If ps Is Nothing Then Continue For
                For i = 0 To ps.PropertyCount - 1
                    If String.Equals(CStr(ps.Item(i).InternalName), name, StringComparison.OrdinalIgnoreCase) Then
                        ps.Item(i).Value = value
                        sp.SaveSymbolProperties(e, ps, g)
                        If TypeOf e Is BlockReference Then sp.UpdateEntityDisplayText(Doc().Database.TransactionManager.TopTransaction, e, name, name, value)
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ' Short description of a symbol or connector: item ID (or handle) and block name.
        Public Function Label(e As Entity) As String
            Dim id = ItemID(e)
            If id = "" Then id = "#" & e.Handle.ToString()
            Dim br = TryCast(e, BlockReference)
            Return id & If(br Is Nothing, " (" & ConnectionType(e) & " connector)", " (" & br.Name & ")")
        End Function

        Public Function AddText(tr As Transaction, pos As Point3d, text As String, Optional height As Double = 2.5) As DBText
            Dim t As New DBText()
            t.Position = pos : t.TextString = text : t.Height = height
            ModelSpace(tr, OpenMode.ForWrite).AppendEntity(t)
            tr.AddNewlyCreatedDBObject(t, True)
            Return t
        End Function

        ' Writes the rows as texts in model space below the corner point and echoes them on the command line.
        Public Sub WriteTable(tr As Transaction, corner As Point3d, rows As List(Of String()), Optional h As Double = 2.5)
            Dim widths(rows.Max(Function(r) r.Length) - 1) As Integer
            For Each r In rows
                For c = 0 To r.Length - 1 : widths(c) = Math.Max(widths(c), r(c).Length + 2) : Next
            Next
            For i = 0 To rows.Count - 1
                Dim x = corner.X
                For c = 0 To rows(i).Length - 1
                    AddText(tr, New Point3d(x, corner.Y - i * h * 1.6, 0), rows(i)(c), h)
                    x += widths(c) * h * 0.9
                Next
                Say(String.Join(" | ", rows(i)))
            Next
        End Sub

        Public Function Vertices(pl As Polyline) As List(Of Point3d)
            Dim l As New List(Of Point3d)
            For i = 0 To pl.NumberOfVertices - 1 : l.Add(pl.GetPoint3dAt(i)) : Next
            Return l
        End Function

        Public Function PathLength(pl As Polyline) As Double
            Dim v = Vertices(pl), s As Double = 0
            For i = 1 To v.Count - 1 : s += v(i - 1).DistanceTo(v(i)) : Next
            Return s
        End Function

        Public Sub RegApp(tr As Transaction, name As String)
            Dim rat = CType(tr.GetObject(Doc().Database.RegAppTableId, OpenMode.ForRead), RegAppTable)
            If rat.Has(name) Then Return
            rat.UpgradeOpen()
            Dim r As New RegAppTableRecord()
            r.Name = name
            rat.Add(r)
            tr.AddNewlyCreatedDBObject(r, True)
        End Sub

        ' The string value after the application name in an object's XData, Nothing when absent.
        Public Function XValue(o As DBObject, app As String) As String
            Dim rb = o.GetXDataForApplication(app)
            If rb Is Nothing OrElse rb.AsArray().Length < 2 Then Return Nothing
            Return CStr(rb.AsArray()(1).Value)
        End Function

        Public Sub SetXValue(tr As Transaction, o As DBObject, app As String, value As String)
            RegApp(tr, app)
            o.XData = New ResultBuffer(New TypedValue(1001, app), New TypedValue(1000, value))
        End Sub

        ' Attribute reference of a block reference by tag (case-insensitive), Nothing when absent.
        Public Function Attr(br As BlockReference, tag As String, Optional mode As OpenMode = OpenMode.ForRead) As AttributeReference
            For Each id As ObjectId In br.AttributeCollection
                Dim a = CType(id.GetObject(mode), AttributeReference)
                If a.Tag.Equals(tag, StringComparison.OrdinalIgnoreCase) Then Return a
            Next
            Return Nothing
        End Function

        ' Item ID of a symbol (attribute "ITEM#", else property ItemID); "" when it has none.
        Public Function ItemID(e As Entity) As String
            Dim br = TryCast(e, BlockReference)
            Dim a = If(br Is Nothing, Nothing, Attr(br, "ITEM#"))
            Return If(a IsNot Nothing, a.TextString, Prop(e, "ItemID"))
        End Function

        ' Value of a property for display: the item ID, else the property of that internal name.
        Public Function Value(e As Entity, name As String) As String
            Return If(name.Equals("ItemID", StringComparison.OrdinalIgnoreCase), ItemID(e), Prop(e, name))
        End Function

        Public Function SetItemID(e As Entity, value As String) As Boolean
            Dim br = TryCast(e, BlockReference)
            Dim a = If(br Is Nothing, Nothing, Attr(br, "ITEM#", OpenMode.ForWrite))
            If a Is Nothing Then Return SetProp(e, "ItemID", value)
            a.TextString = value
            Return True
        End Function

        ' Connection type (InternalName) of a HyDraw connector, from its "VESTHyDraw" XData.
        Public Function ConnectionType(pl As Entity) As String
            Dim rb = pl.GetXDataForApplication("VESTHyDraw")
            If rb Is Nothing OrElse rb.AsArray().Length < 3 Then Return ""
            Return CStr(rb.AsArray()(2).Value)
        End Function

        ' Marks a polyline as a HyDraw connector of the connection type and gives it that type's layer, colour and
        ' pattern from ConnectionConfig.
        Public Sub MakeConnector(tr As Transaction, pl As Polyline, internalName As String)
            Dim db = Doc().Database
            Dim ct = New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.ConnectionType(internalName)
            Dim layer As String = ct.Layer
            If layer <> "" Then
                Dim lt = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                If Not lt.Has(layer) Then
                    lt.UpgradeOpen()
                    Dim r As New LayerTableRecord()
                    r.Name = layer
                    lt.Add(r)
                    tr.AddNewlyCreatedDBObject(r, True)
                End If
                pl.Layer = layer
            End If
            Dim colour As String = ct.ConnectionLineColor
            If colour.ToUpperInvariant() = "BYLAYER" OrElse colour = "" Then
                pl.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByLayer, 256)
            Else
                pl.Color = Autodesk.AutoCAD.Colors.Color.FromColor(Drawing.ColorTranslator.FromOle(CInt(colour)))
            End If
            Dim pattern As String = ct.LinePattern
            Dim ltt = CType(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            If pattern.ToUpperInvariant() = "BYLAYER" OrElse ltt.Has(pattern) Then pl.Linetype = pattern
            RegApp(tr, "VESTHyDraw")
            pl.XData = New ResultBuffer(New TypedValue(1001, "VESTHyDraw"), New TypedValue(1000, "CONNECTOR"), New TypedValue(1000, internalName))
        End Sub

        ' Appends a new polyline through the points to model space.
        Public Function AddPolyline(tr As Transaction, pts As IEnumerable(Of Point3d)) As Polyline
            Dim pl As New Polyline()
            For Each p In pts : pl.AddVertexAt(pl.NumberOfVertices, New Point2d(p.X, p.Y), 0, 0, 0) : Next
            ModelSpace(tr, OpenMode.ForWrite).AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            Return pl
        End Function

        ' Connection points of a symbol in world coordinates: nested "PORT" block references of its definition,
        ' named by their PORT_NAME attribute; an external port symbol is one point named by its item ID.
        Public Function PortPoints(tr As Transaction, br As BlockReference) As List(Of KeyValuePair(Of String, Point3d))
            Dim l As New List(Of KeyValuePair(Of String, Point3d))
            If IsKind(br, "P") Then l.Add(New KeyValuePair(Of String, Point3d)(ItemID(br), br.Position)) : Return l
            Dim def = CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In def
                Dim p = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If p Is Nothing OrElse Not p.Name.Equals("PORT", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim a = Attr(p, "PORT_NAME")
                l.Add(New KeyValuePair(Of String, Point3d)(If(a Is Nothing, "?", a.TextString), p.Position.TransformBy(br.BlockTransform)))
            Next
            Return l
        End Function

        Public Function Num(v As Double) As String
            Return Math.Round(v, 3).ToString(CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
