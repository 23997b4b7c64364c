' Plain stand-in for the product module HyDrawCAD_ShowHideProperties (show/hide property texts dialog): shows or
' hides one displayed property (attribute) of the selected symbols.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_ShowHideProperties
    Public Class ShowProproperty
        Public Sub ShowHidePropertyDialog()
            InDrawing(Function(tr)
                          Dim syms = Pick(tr, "Select symbols: ", "S", OpenMode.ForRead).Cast(Of BlockReference)().ToList()
                          Dim atts = syms.SelectMany(Function(b) b.AttributeCollection.Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForWrite), AttributeReference))).ToList()
                          If atts.Count = 0 Then Say("Show/hide properties: the selection shows no property texts.") : Return False
                          Dim tags = atts.Select(Function(a) a.Tag).Distinct(StringComparer.OrdinalIgnoreCase).ToArray()
                          Say("Displayed properties: " & String.Join(", ", tags.Select(Function(t) t & If(atts.Where(Function(a) a.Tag = t).All(Function(a) a.Invisible), " (hidden)", ""))))
                          Dim tag = AskString("Property", tags(0))
                          If tag Is Nothing Then Return False
                          Dim hit = atts.Where(Function(a) a.Tag.Equals(tag, StringComparison.OrdinalIgnoreCase)).ToList()
                          Dim show = AskKeyword("Property texts", If(hit.Any(Function(a) a.Invisible), "Show", "Hide"), "Show", "Hide")
                          If show Is Nothing Then Return False
                          For Each a In hit : a.Invisible = (show = "Hide") : Next
                          Say(String.Format("Show/hide properties: {0} on {1} symbols: {2}.", tag, hit.Count, show.ToLowerInvariant()))
                          Return hit.Count > 0
                      End Function)
        End Sub
    End Class
End Namespace
