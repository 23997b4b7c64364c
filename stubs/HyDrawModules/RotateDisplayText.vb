' Plain stand-in for the product module HyDrawCAD_RotateDisplayText: turns the selected property texts to the
' angle the user gives.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_RotateDisplayText
    Public Class clsRotateDisplayText
        Public Sub RotateDisplayText()
            InDrawing(Function(tr)
                          Dim texts = Pick(tr, "Select property texts: ", "").OfType(Of DBText)().ToList()
                          If texts.Count = 0 Then Say("Rotate property text: no text selected.") : Return False
                          Dim a = AskNumber("Angle in degrees", If(Math.Abs(texts(0).Rotation) < 0.001, 90, 0))
                          If a Is Nothing Then Return False
                          For Each t In texts : t.Rotation = a.Value * Math.PI / 180 : Next
                          Say(String.Format("Rotate property text: {0} texts turned to {1} degrees.", texts.Count, Num(a.Value)))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
