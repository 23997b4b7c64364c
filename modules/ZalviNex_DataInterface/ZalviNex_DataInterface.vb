Namespace ZalviNex_DataInterface

    ' The library data classes under the name CLibraryList and CNodeData use (the same classes).
    Public Class JalnoVikGenData
        Inherits HyDrawCAD_DataInterface.HyDrawGenData
    End Class

    Public Class SymbolLibraryData
        Inherits HyDrawCAD_DataInterface.SymbolLibraryData
        Public Sub New(ByVal DatabasePath As String)
            MyBase.New(DatabasePath)
        End Sub
    End Class

    Public Class ComponentData
        Inherits HyDrawCAD_DataInterface.ComponentData
    End Class

End Namespace
