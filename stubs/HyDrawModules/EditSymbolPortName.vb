' Plain stand-in for the product module HyDrawCAD_EditSymbolPortName: renames the ports of a symbol (the PORT_NAME
' attributes of the "PORT" references in its block definition), one prompt per port, Enter keeps a name.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_EditSymbolPortName
    Public Class EditSymbolPort
        Public Sub EditPortName()
            InDrawing(Function(tr)
                          Dim syms = Pick(tr, "Select a symbol: ", "S", OpenMode.ForRead)
                          If syms.Count = 0 Then Say("Edit port name: no symbol selected.") : Return False
                          Return Edit(tr, CType(syms(0), BlockReference))
                      End Function)
        End Sub

        Public Sub EditPortName(id As ObjectId)
            InDrawing(Function(tr) Edit(tr, CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)))
        End Sub

        Private Function Edit(tr As Transaction, br As BlockReference) As Boolean
            Dim def = CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            Dim names = def.Cast(Of ObjectId)().Select(Function(i) TryCast(tr.GetObject(i, OpenMode.ForRead), BlockReference)).
                Where(Function(p) p IsNot Nothing AndAlso p.Name.Equals("PORT", StringComparison.OrdinalIgnoreCase)).
                Select(Function(p) Attr(p, "PORT_NAME", OpenMode.ForWrite)).Where(Function(a) a IsNot Nothing).ToList()
            If names.Count = 0 Then Say("Edit port name: " & Label(br) & " has no named ports.") : Return False
            Dim n = 0
            For Each a In names
                Dim v = AskString("Name of port " & a.TextString, a.TextString)
                If v Is Nothing Then Return False
                If v <> a.TextString Then Say(a.TextString & " -> " & v) : a.TextString = v : n += 1
            Next
            Say(String.Format("Edit port name: {0} of {1} ports of {2} renamed.", n, names.Count, br.Name))
            Return n > 0
        End Function
    End Class
End Namespace
