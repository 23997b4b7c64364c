' Plain stand-in for the product module HyDrawCAD_PartsList (bill of materials; insert from it): the parts list is
' the drawing's symbols grouped by block and model code, written as a table; insert places a copy of a listed part
' with its properties and item-ID balloon.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_PartsList
    Public Class PartsList
        Private Function Parts(tr As Transaction) As List(Of IGrouping(Of String, BlockReference))
            Return Entities(tr, "S").Cast(Of BlockReference)().GroupBy(Function(b) b.Name & "|" & Prop(b, "ModelCode")).OrderBy(Function(g) g.Key).ToList()
        End Function

        Public Sub CreatePartList()
            InDrawing(Function(tr)
                          Dim rows As New List(Of String()) From {New String() {"Items", "Qty", "Symbol", "Model code"}}
                          For Each g In Parts(tr)
                              Dim k = g.Key.Split("|"c)
                              rows.Add({String.Join(",", g.Select(Function(b) ItemID(b))), CStr(g.Count()), k(0), k(1)})
                          Next
                          If rows.Count = 1 Then Say("Parts list: the drawing has no symbols.") : Return False
                          Dim at = AskPoint("Top-left corner of the parts list: ")
                          If at Is Nothing Then Return False
                          WriteTable(tr, at.Value, rows)
                          Say(String.Format("Parts list: {0} parts, {1} symbols.", rows.Count - 1, rows.Skip(1).Sum(Function(r) CInt(r(1)))))
                          Return True
                      End Function)
        End Sub

        Public Sub InsertFromPartList()
            InDrawing(Function(tr)
                          Dim plist = Parts(tr)
                          If plist.Count = 0 Then Say("Insert from parts list: the drawing has no symbols.") : Return False
                          For i = 0 To plist.Count - 1 : Say((i + 1) & ": " & plist(i).Key.Replace("|", " ")) : Next
                          Dim n = AskNumber("Part number to insert", 1)
                          If n Is Nothing OrElse n.Value < 1 OrElse n.Value > plist.Count Then Return False
                          Dim src = plist(CInt(n.Value) - 1).First()
                          Dim at = AskPoint("Insertion point: ")
                          If at Is Nothing Then Return False
                          Dim br As New BlockReference(at.Value, src.BlockTableRecord)
                          br.Rotation = src.Rotation : br.ScaleFactors = src.ScaleFactors : br.Layer = src.Layer
                          ModelSpace(tr, OpenMode.ForWrite).AppendEntity(br)
                          tr.AddNewlyCreatedDBObject(br, True)
                          br.XData = src.XData
                          Dim shift = src.Position.GetVectorTo(at.Value)
                          For Each id As ObjectId In src.AttributeCollection
                              Dim a = CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
                              Dim c As New AttributeReference()
                              c.Tag = a.Tag : c.TextString = a.TextString : c.Height = a.Height : c.Rotation = a.Rotation
                              c.Position = a.Position + shift : c.Invisible = a.Invisible
                              br.AttributeCollection.AppendAttribute(c)
                              tr.AddNewlyCreatedDBObject(c, True)
                          Next
                          Dim used = Entities(tr, "S").Select(Function(e) ItemID(e)).Where(Function(s) IsNumeric(s)).Select(Function(s) CInt(s)).DefaultIfEmpty(0).Max()
                          Dim sp As New HyDrawCAD_InsertSymbol.SymbolProperty(Doc())
                          For Each g In PropGroups : sp.SaveSymbolProperties(br, sp.ReadSymbolProperties(src, g), g) : Next
                          SetItemID(br, CStr(used + 1))
                          sp.DrawBalloon(tr, br, Nothing)
                          Say(String.Format("Insert from parts list: {0} inserted as item {1}.", br.Name, used + 1))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
