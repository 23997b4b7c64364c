Namespace HyDrawLibraryManager_Utility
    ' CUtility is nested in a module so that files importing both this namespace and
    ' HyDrawCAD2021_Utility still find that namespace's CUtility unqualified.
    Public Module LibraryManagerUtility
        ''' <summary>The library paths the Library Manager keeps: the same as the CAD module's.</summary>
        Public Class CUtility
            Private ReadOnly oUtility As New HyDrawCAD900_Utility.CUtility

            Public ReadOnly Property DataPath As String
                Get
                    Return oUtility.DataPath
                End Get
            End Property

            Public ReadOnly Property SymbolLibraryPath As String
                Get
                    Return oUtility.SymbolLibraryPath
                End Get
            End Property

            Public ReadOnly Property SubSystemDataPath As String
                Get
                    Return oUtility.SubSystemDataPath
                End Get
            End Property
        End Class
    End Module
End Namespace
