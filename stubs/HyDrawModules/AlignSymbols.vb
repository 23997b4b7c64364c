' Plain stand-in for the product module HyDrawCAD_AlignSymbols: lines up the selected symbols, port symbols or
' external port names (the ITEM# attributes of port symbols) with the first one selected.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_AlignSymbols
    Public Class AlignSymbols
        Public Sub AlignSymbolPorts()
            Align("Select port symbols: ", "P", "Horizontal")
        End Sub

        Public Sub AlignSystemPortNames()
            Align("Select external port names: ", "T", "Vertical")
        End Sub

        Public Sub AlignSymbol()
            Dim dir = AskKeyword("Align", "Vertical", "Horizontal", "Vertical")
            If dir IsNot Nothing Then Align("Select symbols: ", "S", dir)
        End Sub

        ' Horizontal: same Y as the first; Vertical: same X as the first.
        Private Sub Align(message As String, kind As String, dir As String)
            InDrawing(Function(tr)
                          Dim objs = If(kind = "T", Pick(tr, message, "P").Select(Function(b) CType(Attr(b, "ITEM#", OpenMode.ForWrite), Entity)).Where(Function(a) a IsNot Nothing).ToList(), Pick(tr, message, kind))
                          If objs.Count < 2 Then Say("Align: select two objects or more.") : Return False
                          Dim p0 = Pos(objs(0))
                          For Each e In objs.Skip(1)
                              Dim p = Pos(e)
                              Dim target = If(dir = "Horizontal", New Point3d(p.X, p0.Y, p.Z), New Point3d(p0.X, p.Y, p.Z))
                              e.TransformBy(Matrix3d.Displacement(p.GetVectorTo(target)))
                          Next
                          Say(String.Format("Align: {0} objects aligned {1} with the first.", objs.Count - 1, dir.ToLowerInvariant()))
                          Return True
                      End Function)
        End Sub

        Private Shared Function Pos(e As Entity) As Point3d
            Return If(TypeOf e Is DBText, CType(e, DBText).Position, CType(e, BlockReference).Position)
        End Function
    End Class
End Namespace
