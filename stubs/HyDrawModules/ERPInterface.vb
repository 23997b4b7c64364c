' Plain stand-in for the product module HyDrawCAD_ERPInterface (ERP data into symbol properties): the "ERP" is a
' CSV export the user names (model code,property,value); matching symbol properties are set from it.
Imports System.IO
Imports HyDrawStubModules

Namespace HyDrawCAD_ERPInterface
    Public Class clsERPInterface
        Public Sub RefreshERPproperties()
            Dim file = AskString("ERP export file (CSV: model code,property,value)", Path.Combine(Path.GetDirectoryName(Doc().Name), "ERP.csv"))
            If file Is Nothing Then Return
            If Not IO.File.Exists(file) Then Say("ERP interface: file not found: " & file) : Return
            Dim rows = IO.File.ReadAllLines(file).Select(Function(l) l.Split(","c)).Where(Function(c) c.Length >= 3).ToList()
            Dim n = 0, syms = 0
            InDrawing(Function(tr)
                          For Each e In Entities(tr, "S", Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                              Dim code = Prop(e, "ModelCode")
                              If code = "" Then Continue For
                              syms += 1
                              For Each r In rows.Where(Function(c) c(0).Trim() = code)
                                  If SetProp(e, r(1).Trim(), r(2).Trim()) Then n += 1
                              Next
                          Next
                          Return True
                      End Function)
            Say(String.Format("ERP interface: {0} properties refreshed on {1} symbols with a model code, from {2}.", n, syms, file))
        End Sub
    End Class
End Namespace
