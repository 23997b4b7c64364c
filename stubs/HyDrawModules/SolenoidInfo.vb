' Plain stand-in for the product module HyDrawCAD_SolenoidInfo (coil information dialog): lists a symbol's
' solenoid/coil properties on the command line and lets the user retype each (Enter keeps the value).
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_SolenoidInfo
    Public Class SolenoidInfo
        Public Sub ShowSolenoidInfo()
            InDrawing(Function(tr)
                          Dim syms = Pick(tr, "Select a symbol: ", "S")
                          If syms.Count = 0 Then Say("Solenoid info: no symbol selected.") : Return False
                          Return Edit(syms(0))
                      End Function)
        End Sub

        Public Sub ShowSolenoidInfo(id As ObjectId)
            InDrawing(Function(tr) Edit(CType(tr.GetObject(id, OpenMode.ForWrite), Entity)))
        End Sub

        Friend Shared Function IsCoilProp(name As String) As Boolean
            Return {"SOL", "COIL", "VOLT"}.Any(Function(k) name.ToUpperInvariant().Contains(k))
        End Function

        Private Function Edit(e As Entity) As Boolean
            Dim coil = Props(e).Where(Function(p) IsCoilProp(p(1))).ToList()
            Say("Solenoid info of " & Label(e) & ": " & If(coil.Count = 0, "no solenoid or coil properties.", coil.Count & " properties."))
            Dim changed = 0
            For Each p In coil
                Dim v = AskString(p(1), p(2))
                If v Is Nothing Then Return False
                If v <> p(2) AndAlso SetProp(e, p(1), v) Then changed += 1
            Next
            If coil.Count > 0 Then Say("Solenoid info: " & changed & " values changed.")
            Return changed > 0
        End Function
    End Class
End Namespace
