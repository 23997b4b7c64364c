Imports System.Data
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports AcadStandIn
Imports JalmeLia

''' <summary>A copy of the shipped library that the library paths point at while the symbol-flow tests run.</summary>
Public Class SymbolLibraryFixture
    Implements IDisposable

    Private Const Key As String = "Software\HyDrawCAD\Settings"
    Private ReadOnly Names As String() = {"IsLocalData", "LocalDataPath", "LocalSymbolLibraryPath", "LocalSubSystemDataPath"}
    Private ReadOnly Saved As New Dictionary(Of String, Object)
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "HyDrawSym " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        My.Computer.FileSystem.CopyDirectory(Path.Combine(My.Application.Info.DirectoryPath, "Library"), Root)
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In Names
                Saved(n) = k.GetValue(n)
            Next
            k.SetValue("IsLocalData", "True")
            k.SetValue("LocalDataPath", Path.Combine(Root, "Data"))
            k.SetValue("LocalSymbolLibraryPath", Path.Combine(Root, "Symbol Library"))
            k.SetValue("LocalSubSystemDataPath", Path.Combine(Root, "Subsystems"))
        End Using
        LibraryExplorer.oLibraryID = 41
        LibraryExplorer.mvrComponentFolderID = 1
        LibraryExplorer.mvrSubsystemFolderID = 1
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In Names
                If Saved(n) Is Nothing Then k.DeleteValue(n, False) Else k.SetValue(n, Saved(n))
            Next
        End Using
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>Jobs L8 (add to the library) and L9 (build, edit, save) through 003's own code, then the rules they rest on.</summary>
Public Class SymbolFlowTests
    Implements IClassFixture(Of SymbolLibraryFixture)

    Private ReadOnly F As SymbolLibraryFixture

    Public Sub New(fixture As SymbolLibraryFixture)
        F = fixture
    End Sub

    Private ReadOnly Property SymDb As String
        Get
            Return Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "MenuData", "HydraulicSymbols.xml")
        End Get
    End Property

    Private Shared Sub Draw(doc As Document, ParamArray ents As Entity())
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each e In ents
                ms.AppendEntity(e)
                tr.AddNewlyCreatedDBObject(e, True)
            Next
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Rows(sDb As String) As DataRow()
        Using o As New HyDrawCAD_DataInterface.SymbolLibraryData(sDb)
            Return o.GetPageData(1).Select()
        End Using
    End Function

    <Fact>
    Public Sub AddSymbolWritesDwgGifAndRow()
        Dim doc = Application.DocumentManager.Add("")
        Draw(doc, New Circle(New Point3d(5, 5, 0), Vector3d.ZAxis, 5), New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0)))
        Dim before = Rows(SymDb).Length
        Dim oAdd As New AddSymbol(False) With {.LibraryID = 41, .FolderID = 1}
        Host.QueueInput("ALL") : Host.QueueInput("")
        oAdd.AddValidSymbol(False)
        Windows.Forms.Application.DoEvents()
        CType(oAdd.Controls.Find("cmdOk", True)(0), Button).PerformClick()
        Dim after = Rows(SymDb)
        Assert.Equal(before + 1, after.Length)
        Dim r = after.Last()
        Dim sDir = Path.Combine(F.Root, "Symbol Library", "Hydraulic Symbols", "Symbols", CStr(r("Path")))
        For Each x In Directory.GetFiles(sDir, "*", SearchOption.AllDirectories) : File.Copy(x, "/tmp/sym_" & Path.GetFileName(x), True) : Next
        Assert.True(File.Exists(Path.Combine(sDir, r("Path") & "dwg", r("DrawingName") & ".dwg")))
        Assert.True(File.Exists(Path.Combine(sDir, r("Path") & "gif", r("DrawingName") & ".gif")))
    End Sub

End Class
