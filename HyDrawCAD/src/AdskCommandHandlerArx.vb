Imports System.Windows.Input
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Windows
Imports HyDrawCAD900_Utility

''' <summary>
''' Runs the connection-line buttons: the line command of CommandParameter. A "CustomLine" item adds
''' its connection type; the More button, which has no CommandParameter, draws the type it shows (Line1).
''' </summary>
Public Class AdskCommandHandlerArx : Implements ICommand

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        Dim oItem As RibbonCommandItem = TryCast(parameter, RibbonCommandItem)
        If oItem Is Nothing Then Exit Sub
        Dim strData As String = "CustomLine "
        Dim strType As String = "Line1"
        If oItem.CommandParameter IsNot Nothing Then strData = oItem.CommandParameter.ToString
        If "CustomLine".Equals(oItem.Tag) Then
            ' The item Id is the type's display name when the ribbon is built, its internal name after a refresh.
            strType = oItem.Id
            Try
                strType = New ConnectionConfig().ConnectionLines.InternalNameByName(oItem.Id)
            Catch
            End Try
        End If
        If strData.Trim.Equals("CustomLine", StringComparison.OrdinalIgnoreCase) Then strData = strData.Trim & " " & strType
        Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ChrW(3) & ChrW(3) & strData.Trim & vbCr, False, False, True)
    End Sub
End Class

''' <summary>
''' The Auto Connect toggle: keeps its checked state in the drawing settings (IsManualConnection 0 = auto connect).
''' </summary>
Public Class AdskCommandHandlerChangeSettings : Implements ICommand

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        Dim oToggle As RibbonToggleButton = TryCast(parameter, RibbonToggleButton)
        If oToggle Is Nothing Then Exit Sub
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oSettings As Settings = CUtility.ReadData(acDoc)
        oSettings.IsManualConnection = If(oToggle.IsChecked, 0, 1)
        CUtility.SaveData(oSettings, acDoc)
    End Sub
End Class
