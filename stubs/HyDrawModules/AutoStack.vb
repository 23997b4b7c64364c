' Plain stand-in for the product module HyDrawCAD_AutoStack (stacks valve symbols): the selected symbols are
' lined up above the first one at the spacing the user gives.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_AutoStack
    Public Class AutoStack
        Public Sub StackSymbols()
            InDrawing(Function(tr)
                          Dim syms = Pick(tr, "Select symbols to stack: ", "S").Cast(Of BlockReference)().ToList()
                          If syms.Count < 2 Then Say("Stack: select two symbols or more.") : Return False
                          Dim gap = AskNumber("Spacing between stacked symbols", 20)
                          If gap Is Nothing Then Return False
                          Dim base = syms(0).Position
                          For i = 1 To syms.Count - 1
                              Dim target As New Point3d(base.X, base.Y + i * gap.Value, base.Z)
                              syms(i).TransformBy(Matrix3d.Displacement(syms(i).Position.GetVectorTo(target)))
                          Next
                          Say(String.Format("Stack: {0} symbols stacked above {1}, {2} apart.", syms.Count, Label(syms(0)), Num(gap.Value)))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
