Imports Autodesk.AutoCAD.Windows
''' <summary>
''' A palette set that calls OnPaletteSetClosed when the user closes it (the set is then hidden).
''' </summary>
Public Class PaletteSetWithCloseEvent : Inherits PaletteSet
    Public Sub New(ByVal name As String, CommandName As String, CommandGuid As Guid)
        MyBase.New(name, CommandName, CommandGuid)
        AddHandler StateChanged, AddressOf PaletteSet_StateChanged
    End Sub

    Private Sub PaletteSet_StateChanged(sender As Object, e As PaletteSetStateEventArgs)
        If e.NewState = StateEventIndex.Hide Then OnPaletteSetClosed()
    End Sub

    Protected Overridable Sub OnPaletteSetClosed()
    End Sub
End Class
