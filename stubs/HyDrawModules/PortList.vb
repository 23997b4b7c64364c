' Plain stand-in for the product module HyDrawCAD_PortList: a table of the drawing's external port symbols (name,
' position, model data) where the user picks.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_PortList
    Public Class PortList
        Public Sub CreatePortList()
            InDrawing(Function(tr)
                          Dim rows As New List(Of String()) From {New String() {"Port", "Position", "Data"}}
                          For Each p In Entities(tr, "P").Cast(Of BlockReference)().OrderBy(Function(b) ItemID(b))
                              Dim data = Props(p).Where(Function(x) x(0) <> "InternalProperties" AndAlso x(2) <> "").Select(Function(x) x(1) & "=" & x(2))
                              rows.Add({ItemID(p), Num(p.Position.X) & "," & Num(p.Position.Y), String.Join("; ", data)})
                          Next
                          If rows.Count = 1 Then Say("Port list: the drawing has no external ports.") : Return False
                          Dim at = AskPoint("Top-left corner of the port list: ")
                          If at Is Nothing Then Return False
                          WriteTable(tr, at.Value, rows)
                          Say(String.Format("Port list: {0} ports.", rows.Count - 1))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
