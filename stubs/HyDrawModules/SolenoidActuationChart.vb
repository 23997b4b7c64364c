' Plain stand-in for the product module HyDrawCAD_SolenoidActuationChart: a table, placed where the user picks,
' of the drawing's solenoid symbols and their solenoid/coil properties.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_SolenoidActuationChart
    Public Class ActuationChart
        Public Sub SolenoidActuationChart()
            InDrawing(Function(tr)
                          Dim rows As New List(Of String()) From {New String() {"Item", "Solenoid data"}}
                          For Each e In Entities(tr, "S")
                              Dim coil = Props(e).Where(Function(p) HyDrawCAD_SolenoidInfo.SolenoidInfo.IsCoilProp(p(1)))
                              If coil.Any() OrElse CType(e, BlockReference).Name.ToUpperInvariant().Contains("SOL") Then
                                  rows.Add({Label(e), String.Join("; ", coil.Select(Function(p) p(1) & "=" & p(2)))})
                              End If
                          Next
                          If rows.Count = 1 Then Say("Solenoid actuation chart: the drawing has no solenoid symbols.") : Return False
                          Dim at = AskPoint("Top-left corner of the chart: ")
                          If at Is Nothing Then Return False
                          WriteTable(tr, at.Value, rows)
                          Say(String.Format("Solenoid actuation chart: {0} solenoid symbols.", rows.Count - 1))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
