' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.Internal helpers the code calls.
Namespace Autodesk.AutoCAD.Internal
    Public NotInheritable Class Utils
        Private Sub New()
        End Sub
        ''' <summary>No drawing view exists; the main window takes the focus.</summary>
        Public Shared Sub SetFocusToDwgView()
            ApplicationServices.Core.Application.MainWindow.Focus()
        End Sub
    End Class
    Public NotInheritable Class AcAeUtilities
        Private Sub New()
        End Sub
        ''' <summary>Name of the block open in the block editor ("" when none).</summary>
        Public Shared Function GetBlockName() As String
            Return If(ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.EditedBlock, "")
        End Function
    End Class
End Namespace
