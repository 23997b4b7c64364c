' Plain stand-in for the product module HyDrawCAD_RemovePrice (purge price data): empties every price or cost
' property of the drawing's symbols and connectors.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_RemovePrice
    Public Class RemovePriceInfo
        Public Sub RemovePriceInfo()
            Dim n = 0, objs = 0
            InDrawing(Function(tr)
                          For Each e In Entities(tr, "SC", OpenMode.ForWrite)
                              Dim hit = False
                              For Each p In Props(e).Where(Function(x) (x(1).IndexOf("Price", StringComparison.OrdinalIgnoreCase) >= 0 OrElse x(1).IndexOf("Cost", StringComparison.OrdinalIgnoreCase) >= 0) AndAlso x(2) <> "")
                                  If SetProp(e, p(1), "") Then n += 1 : hit = True
                              Next
                              If hit Then objs += 1
                          Next
                          Return True
                      End Function)
            Say(String.Format("Purge price: {0} price values removed from {1} objects.", n, objs))
        End Sub
    End Class
End Namespace
