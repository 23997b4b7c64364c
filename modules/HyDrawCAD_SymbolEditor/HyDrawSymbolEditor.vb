Namespace HyDrawCAD_SymbolEditor

    Public Class HyDrawSymbolEditor
        ''' <summary>The symbol editor palette, when one is shown.</summary>
        Public Shared Property EditorPaletteSet As Autodesk.AutoCAD.Windows.PaletteSet

        Public Shared Sub PalleteHide()
            If EditorPaletteSet IsNot Nothing Then EditorPaletteSet.Visible = False
        End Sub
    End Class

End Namespace
