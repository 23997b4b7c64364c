' Stand-in host program (not AutoCAD): acad.exe [drawing] [assemblies...] opens the drawing, loads the add-ins, runs typed commands.
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Opens the drawing argument, or a new drawing named after it, loads the other arguments as
''' add-ins, then runs commands.
''' </summary>
Module Program
    <STAThread>
    Sub Main(args As String())
        Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
        Dim docs = Core.Application.DocumentManager
        Dim dwg = args.FirstOrDefault(Function(a) {".dwg", ".dwt"}.Contains(IO.Path.GetExtension(a).ToLowerInvariant()))
        If dwg IsNot Nothing AndAlso IO.File.Exists(dwg) Then
            docs.Open(dwg, False)
        Else
            Dim d = docs.Add("")
            If dwg IsNot Nothing Then d.Name = IO.Path.GetFullPath(dwg)
        End If
        Console.WriteLine("acad.exe (AutoCAD stand-in, not AutoCAD). Drawing: " & docs.MdiActiveDocument.Name)
        For Each a In args.Where(Function(x) x IsNot dwg)
            Dim path = If(IO.File.Exists(a), a, IO.Path.Combine(baseDir, a))
            Console.WriteLine("Loading " & IO.Path.GetFileName(path))
            AcadStandIn.Host.LoadAssembly(path)
        Next
        AcadStandIn.Host.Run()
    End Sub
End Module
