' Plain stand-in for the product module HyDrawCAD_TitleBlock (title block insert and edit): a framed set of
' texts (title, drawing, drawn by, date, symbol count) tagged with XData "HyDrawTitleBlock"; edit re-prompts them.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawStubModules

Namespace HyDrawCAD_TitleBlock
    Public Class ClsHyDrawTitleBlock
        Const App As String = "HyDrawTitleBlock"

        Public Sub ClsInsertTitleBlock()
            Dim corner = AskPoint("Lower-left corner of the title block: ")
            If corner Is Nothing Then Return
            Dim title = AskString("Title", Path.GetFileNameWithoutExtension(Doc().Name))
            If title Is Nothing Then Return
            InDrawing(Function(tr)
                          Dim c = corner.Value
                          Dim frame As New Polyline()
                          For Each p In {New Point2d(c.X, c.Y), New Point2d(c.X + 180, c.Y), New Point2d(c.X + 180, c.Y + 45), New Point2d(c.X, c.Y + 45)}
                              frame.AddVertexAt(frame.NumberOfVertices, p, 0, 0, 0)
                          Next
                          frame.Closed = True
                          ModelSpace(tr, OpenMode.ForWrite).AppendEntity(frame)
                          tr.AddNewlyCreatedDBObject(frame, True)
                          Dim fields = {{"Title", title}, {"Drawing", Path.GetFileName(Doc().Name)}, {"DrawnBy", Environment.UserName},
                                        {"Date", Date.Today.ToString("yyyy-MM-dd")}, {"Symbols", CStr(Entities(tr, "S").Count)}}
                          For i = 0 To fields.GetLength(0) - 1
                              Dim t = AddText(tr, New Point3d(c.X + 5, c.Y + 36 - i * 8, 0), fields(i, 0) & ": " & fields(i, 1), 3)
                              SetXValue(tr, t, App, fields(i, 0))
                              Say("Title block " & t.TextString)
                          Next
                          Return True
                      End Function)
        End Sub

        Public Sub ClsEditTitleBlock()
            InDrawing(Function(tr)
                          Dim n = 0
                          For Each t In Entities(tr, "", OpenMode.ForWrite).OfType(Of DBText)()
                              Dim field = XValue(t, App)
                              If field Is Nothing Then Continue For
                              Dim old = t.TextString.Substring(t.TextString.IndexOf(": ") + 2)
                              Dim v = AskString(field, old)
                              If v Is Nothing Then Return False
                              t.TextString = field & ": " & v
                              n += 1
                          Next
                          Say(If(n = 0, "Edit title block: the drawing has no title block.", "Edit title block: " & n & " fields set."))
                          Return n > 0
                      End Function)
        End Sub
    End Class
End Namespace
