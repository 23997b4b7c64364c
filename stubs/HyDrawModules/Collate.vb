' Plain stand-in for the product module HyDrawCAD_Collate (collect a drawing's CAD files and documents): copies
' the drawing and its symbols' library drawings, or the files its symbols' properties name, into a folder.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_Collate
    Public Class CollateDocuments
        Public Sub CollateCADFiles()
            Dim names As New List(Of String)
            InDrawing(Function(tr)
                          names = Entities(tr, "S").Cast(Of BlockReference)().Select(Function(b) b.Name).Distinct().ToList()
                          Return False
                      End Function)
            Dim libDir = New HyDrawCAD900_Utility.CUtility().SymbolLibraryPath
            Dim files = If(Directory.Exists(libDir), Directory.GetFiles(libDir, "*.dwg", SearchOption.AllDirectories), New String() {})
            Dim found = names.Select(Function(n) files.FirstOrDefault(Function(f) Path.GetFileNameWithoutExtension(f).Equals(n, StringComparison.OrdinalIgnoreCase))).ToList()
            Dim missing = found.Where(Function(f) f Is Nothing).Count()
            found.Add(Doc().Name)
            Collect("CAD files", found, missing)
        End Sub

        Public Sub CollateDocuments()
            Dim paths As New List(Of String)
            InDrawing(Function(tr)
                          For Each e In Entities(tr, "SC")
                              paths.AddRange(Props(e).Select(Function(p) p(2)).Where(Function(v) v <> "" AndAlso File.Exists(v)))
                          Next
                          Return False
                      End Function)
            Collect("documents", paths, 0)
        End Sub

        Private Sub Collect(what As String, files As List(Of String), missing As Integer)
            Dim dir = AskString("Folder to collate " & what & " into", Path.Combine(Path.GetDirectoryName(Doc().Name), "Collated"))
            If dir Is Nothing Then Return
            Directory.CreateDirectory(dir)
            Dim n = 0
            For Each f In files.Where(Function(x) x IsNot Nothing AndAlso File.Exists(x)).Distinct()
                File.Copy(f, Path.Combine(dir, Path.GetFileName(f)), True)
                Say("Collated " & f)
                n += 1
            Next
            Say(String.Format("Collate: {0} {1} copied to {2}{3}.", n, what, dir, If(missing > 0, ", " & missing & " symbols without a library drawing", "")))
        End Sub
    End Class
End Namespace
