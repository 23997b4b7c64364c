' Palette set that keeps a string flag saying whether it should be shown, and clears that flag
' when it is closed while a drawing is open.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class HyDrawPaletteSet : Inherits PaletteSetWithCloseEvent
    Private display As String
    ''' <summary>
    ''' To display palette
    ''' </summary>
    Public Sub New(ByVal name As String, CommandName As String, CommandGuid As Guid)
        MyBase.New(name, CommandName, CommandGuid)
        ' Starts marked as shown.
        display = True
    End Sub

    Protected Overrides Sub OnPaletteSetClosed()
        ' The flag is cleared only while a document is active, so closing with no drawing open
        ' leaves it unchanged.
        If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then
            DisplayPalette = False
        End If
    End Sub

    Public Property DisplayPalette() As String
        Get
            Return display
        End Get
        Set(value As String)
            display = value
        End Set
    End Property

End Class
