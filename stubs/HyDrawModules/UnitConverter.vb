' Plain stand-in for the product module HyDraw_UnitConverter (unit converter dialog and unit display names):
' converts a value the user enters to the other units of its kind, on the command line.
Imports HyDrawStubModules

Namespace HyDraw_UnitConverter
    Public Class HyDrawUnit
        ' name, display name, kind, size in SI units
        Private Shared ReadOnly Units As Object(,) = {
            {"Bar", "bar", "Pressure", 100000.0}, {"Psi", "psi", "Pressure", 6894.757}, {"MPa", "MPa", "Pressure", 1000000.0}, {"kPa", "kPa", "Pressure", 1000.0},
            {"Lpm", "l/min", "Flow", 1 / 60000.0}, {"Gpm", "gpm", "Flow", 3.785411784 / 60000.0},
            {"Mm", "mm", "Length", 0.001}, {"Inch", "in", "Length", 0.0254}, {"Ft", "ft", "Length", 0.3048},
            {"Kg", "kg", "Mass", 1.0}, {"Lb", "lb", "Mass", 0.45359237}}

        Public Sub HyDrawUnit()
            Dim names = Enumerable.Range(0, Units.GetLength(0)).Select(Function(i) CStr(Units(i, 0))).ToArray()
            Dim u = AskKeyword("Unit of the value", "Bar", names)
            If u Is Nothing Then Return
            Dim k = Array.FindIndex(names, Function(n) n.Equals(u, StringComparison.OrdinalIgnoreCase))
            Dim v = AskNumber("Value in " & CStr(Units(k, 1)), 1)
            If v Is Nothing Then Return
            For i = 0 To Units.GetLength(0) - 1
                If i <> k AndAlso Units(i, 2).Equals(Units(k, 2)) Then
                    Say(String.Format("{0} {1} = {2} {3}", Num(v.Value), Units(k, 1), Num(v.Value * CDbl(Units(k, 3)) / CDbl(Units(i, 3))), Units(i, 1)))
                End If
            Next
        End Sub

        ' Display label of a unit name (e.g. "Bar" -> "bar"); an unknown name is returned as given.
        Public Function GetUnitDisplayName(unitName As String) As String
            For i = 0 To Units.GetLength(0) - 1
                If String.Equals(CStr(Units(i, 0)), unitName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(CStr(Units(i, 1)), unitName, StringComparison.OrdinalIgnoreCase) Then Return CStr(Units(i, 1))
            Next
            Return unitName
        End Function
    End Class
End Namespace
