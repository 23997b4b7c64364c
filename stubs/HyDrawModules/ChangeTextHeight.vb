' Plain stand-in for the product module HyDrawCAD_ChangeTextHeight: sets the height of the texts the user selects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_ChangeTextHeight
    Public Class ChangeTextHeight
        Public Sub ChangeTextHeight()
            InDrawing(Function(tr)
                          Dim texts = Pick(tr, "Select texts: ", "").OfType(Of DBText)().ToList()
                          If texts.Count = 0 Then Say("Change text height: no text selected.") : Return False
                          Dim h = AskNumber("New text height", texts(0).Height)
                          If h Is Nothing OrElse h.Value <= 0 Then Return False
                          For Each t In texts : t.Height = h.Value : Next
                          Say(String.Format("Change text height: {0} texts set to {1}.", texts.Count, Num(h.Value)))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
