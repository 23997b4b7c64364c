' Plain stand-in for the product module HyDrawCAD_HoseList: a table of the drawing's connectors (hose ID,
' connection type, length) where the user picks.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_HoseList
    Public Class HoseList
        Public Sub CreateHoseList()
            InDrawing(Function(tr)
                          Dim rows As New List(Of String()) From {New String() {"Hose", "Type", "Length"}}
                          For Each c In Entities(tr, "C").Cast(Of Polyline)()
                              rows.Add({If(XValue(c, "HyDrawHoseID"), "#" & c.Handle.ToString()), ConnectionType(c), Num(PathLength(c))})
                          Next
                          If rows.Count = 1 Then Say("Hose list: the drawing has no connections.") : Return False
                          Dim at = AskPoint("Top-left corner of the hose list: ")
                          If at Is Nothing Then Return False
                          WriteTable(tr, at.Value, rows)
                          Say(String.Format("Hose list: {0} hoses, total length {1}.", rows.Count - 1, Num(rows.Skip(1).Sum(Function(r) Double.Parse(r(2), Globalization.CultureInfo.InvariantCulture)))))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
