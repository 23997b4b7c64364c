' Plain stand-in for the product module HyDraw_AddNewDisplayFormat: writes a display text built from a format the
' user gives ({property} placeholders, e.g. "{ItemID} {ModelCode}") under each selected symbol and connector.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDraw_AddNewDisplayFormat
    Public Class ClsAddProperty
        Public Sub AddNewDisplayFormat()
            InDrawing(Function(tr)
                          Dim objs = Pick(tr, "Select symbols and connections: ", "SC", OpenMode.ForRead)
                          If objs.Count = 0 Then Say("Add display format: nothing selected.") : Return False
                          Dim fmt = AskString("Display format", "{ItemID}")
                          If fmt Is Nothing Then Return False
                          For Each e In objs
                              Dim text = Regex.Replace(fmt, "\{(\w+)\}", Function(m) Value(e, m.Groups(1).Value))
                              Dim br = TryCast(e, BlockReference)
                              Dim at = If(br IsNot Nothing, br.Position, Vertices(CType(e, Polyline))(0))
                              AddText(tr, at + New Vector3d(0, -5, 0), text)
                              Say(Label(e) & ": " & text)
                          Next
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
