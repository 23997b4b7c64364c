' Plain stand-in for the product module HyDrawCAD_ConvertToHydraw: turns the selected plain lines and polylines
' into HyDraw connectors of a connection type the user chooses.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_ConvertToHydraw
    Public Class ClsConvertToHydraw
        Public Sub ConvertToHydraw()
            InDrawing(Function(tr)
                          Dim objs = Pick(tr, "Select lines and polylines to convert: ", "").Where(Function(e) (TypeOf e Is Line OrElse TypeOf e Is Polyline) AndAlso Not IsKind(e, "SC") AndAlso e.GetXDataForApplication("VESTHyDrawEnv") Is Nothing).ToList()
                          If objs.Count = 0 Then Say("Convert to HyDraw: no plain line selected.") : Return False
                          Dim types = New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.ConnectionTypes.Select(Function(t) t.InternalName).ToArray()
                          Dim type = AskKeyword("Connection type", types(0), types)
                          If type Is Nothing Then Return False
                          For Each e In objs
                              Dim pl = TryCast(e, Polyline)
                              If pl Is Nothing Then
                                  Dim ln = CType(e, Line)
                                  pl = AddPolyline(tr, {ln.StartPoint, ln.EndPoint})
                                  ln.Erase()
                              End If
                              MakeConnector(tr, pl, type)
                          Next
                          Say(String.Format("Convert to HyDraw: {0} objects made {1} connections.", objs.Count, type))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
