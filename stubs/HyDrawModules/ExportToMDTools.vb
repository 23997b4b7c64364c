' Plain stand-in for the product module HyDrawCAD_ExportToMDTools (circuit export to MDTools): writes the
' drawing's symbols, their properties and connectors to a CSV file the user names.
Imports System.IO
Imports HyDrawStubModules

Namespace HyDrawCAD_ExportToMDTools
    Public Class ClsExportToMDTools
        Public Sub LoadExportTOMDTools()
            Dim file = AskString("MDTools export file", Path.ChangeExtension(Doc().Name, ".mdtools.csv"))
            If file Is Nothing Then Return
            Dim lines As New List(Of String) From {"Kind,Item,Group,Property,Value"}
            InDrawing(Function(tr)
                          For Each e In Entities(tr, "SC")
                              Dim kind = If(TypeOf e Is Autodesk.AutoCAD.DatabaseServices.Polyline, "Connection", "Symbol")
                              lines.Add(kind & "," & Label(e) & ",,,")
                              For Each p In Props(e) : lines.Add(kind & "," & Label(e) & "," & String.Join(",", p)) : Next
                          Next
                          Return False
                      End Function)
            IO.File.WriteAllLines(file, lines)
            Say(String.Format("Export to MDTools: {0} lines written to {1}.", lines.Count - 1, file))
        End Sub
    End Class
End Namespace
