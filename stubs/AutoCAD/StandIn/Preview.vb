' Stand-in for the AutoCAD API (not AutoCAD): pictures of a drawing (CapturePreviewImage, COM Export) and the Preferences object.
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace AcadStandIn
    ''' <summary>Late-bound Preferences: Display.GraphicsWinModelBackgrndColor (OLE colour).</summary>
    Public Class Preferences
        Public ReadOnly Property Display As New DisplayPreferences
    End Class
    Public Class DisplayPreferences
        ''' <summary>
        ''' Starts at 0 and only holds what is set. In AutoCAD, setting this recolours the
        ''' model-space background; here it changes nothing, and Draw always paints white.
        ''' </summary>
        Public Property GraphicsWinModelBackgrndColor As UInteger = 0
    End Class

    ''' <summary>Draws model-space geometry (lines, polylines, circles, arcs, texts, block references) in black on white.</summary>
    Public NotInheritable Class Preview
        Private Sub New()
        End Sub
        ''' <summary>Strokes in world coordinates of the given entities (all of model space when ids is Nothing).</summary>
        Private Shared Function Strokes(db As Database, ids As IEnumerable(Of ObjectId)) As List(Of Point3d())
            Dim res As New List(Of Point3d())
            Using tr = db.TransactionManager.StartTransaction()
                If ids Is Nothing Then
                    Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    ids = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).ToList()
                End If
                For Each id In ids
                    Add(tr, TryCast(tr.GetObject(id, OpenMode.ForRead), Entity), Matrix3d.Identity, res, 0)
                Next
                tr.Commit()
            End Using
            Return res
        End Function
        Private Shared Function ArcPts(c As Point3d, r As Double, a0 As Double, a1 As Double) As Point3d()
            If a1 <= a0 Then a1 += 2 * Math.PI
            Dim n = 32
            Return Enumerable.Range(0, n + 1).Select(Function(i) New Point3d(c.X + r * Math.Cos(a0 + (a1 - a0) * i / n), c.Y + r * Math.Sin(a0 + (a1 - a0) * i / n), c.Z)).ToArray()
        End Function
        Private Shared Sub Add(tr As Transaction, en As Entity, m As Matrix3d, res As List(Of Point3d()), depth As Integer)
            ' Nesting deeper than eight block levels is dropped without notice, which AutoCAD's
            ' own display does not do.
            If en Is Nothing OrElse Not en.Visible OrElse depth > 8 Then Return
            Dim pts As Point3d() = Nothing
            Select Case True
                Case TypeOf en Is Line : pts = {DirectCast(en, Line).StartPoint, DirectCast(en, Line).EndPoint}
                Case TypeOf en Is Polyline
                    Dim pl = DirectCast(en, Polyline)
                    ' Only the vertices are joined, so bulged segments come out straight, while
                    ' AutoCAD draws them as arcs.
                    pts = Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetPoint3dAt(i)).Concat(If(pl.Closed AndAlso pl.NumberOfVertices > 0, {pl.GetPoint3dAt(0)}, {})).ToArray()
                Case TypeOf en Is Circle : pts = ArcPts(DirectCast(en, Circle).Center, DirectCast(en, Circle).Radius, 0, 2 * Math.PI)
                Case TypeOf en Is Arc
                    Dim a = DirectCast(en, Arc)
                    pts = ArcPts(a.Center, a.Radius, a.StartAngle, a.EndAngle)
                Case TypeOf en Is DBText
                    Dim t = DirectCast(en, DBText)
                    If TypeOf en Is AttributeDefinition Then Return
                    ' a text is shown as its baseline box: width about 0.8 x height per character
                    Dim w = t.Height * 0.8 * If(t.TextString, "").Length
                    pts = {t.Position, New Point3d(t.Position.X + w, t.Position.Y, 0), New Point3d(t.Position.X + w, t.Position.Y + t.Height, 0), New Point3d(t.Position.X, t.Position.Y + t.Height, 0), t.Position}
                Case TypeOf en Is BlockReference
                    Dim br = DirectCast(en, BlockReference)
                    Dim bm = m * br.BlockTransform
                    For Each id As ObjectId In DirectCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Add(tr, TryCast(tr.GetObject(id, OpenMode.ForRead), Entity), bm, res, depth + 1)
                    Next
                    For Each id As ObjectId In br.AttributeCollection
                        Add(tr, TryCast(tr.GetObject(id, OpenMode.ForRead), Entity), m, res, depth + 1)
                    Next
            End Select
            If pts IsNot Nothing Then res.Add(pts.Select(Function(p) p.TransformBy(m)).ToArray())
        End Sub

        ''' <summary>The extents of model space's geometry (empty when there is none).</summary>
        Public Shared Function Bounds(db As Database) As RectangleF
            Return BoundsOf(Strokes(db, Nothing))
        End Function
        Private Shared Function BoundsOf(s As List(Of Point3d())) As RectangleF
            Dim all = s.SelectMany(Function(a) a).ToList()
            If all.Count = 0 Then Return RectangleF.Empty
            Dim x0 = all.Min(Function(p) p.X), y0 = all.Min(Function(p) p.Y)
            Return New RectangleF(CSng(x0), CSng(y0), CSng(Math.Max(all.Max(Function(p) p.X) - x0, 0.000001)), CSng(Math.Max(all.Max(Function(p) p.Y) - y0, 0.000001)))
        End Function

        ''' <summary>A width x height picture of the entities, fitted to the view (or to their extents when view is Nothing).</summary>
        Public Shared Function Draw(db As Database, width As Integer, height As Integer, ids As IEnumerable(Of ObjectId), Optional view As ViewTableRecord = Nothing) As Bitmap
            ' Unlike AutoCAD's rendered captures, this gives black strokes on white. It ignores
            ' colour, linetype, lineweight, hatches and every entity type that Add does not list.
            Dim bmp As New Bitmap(Math.Max(width, 1), Math.Max(height, 1))
            Dim s = Strokes(db, ids)
            Dim r = If(view Is Nothing, BoundsOf(s), New RectangleF(CSng(view.CenterPoint.X - view.Width / 2), CSng(view.CenterPoint.Y - view.Height / 2), CSng(view.Width), CSng(view.Height)))
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                If r.Width > 0 AndAlso r.Height > 0 Then
                    Dim k = Math.Min((bmp.Width - 4) / r.Width, (bmp.Height - 4) / r.Height)
                    Dim ox = (bmp.Width - r.Width * k) / 2, oy = (bmp.Height - r.Height * k) / 2
                    For Each st In s
                        Dim pf = st.Select(Function(p) New PointF(CSng(ox + (p.X - r.X) * k), CSng(bmp.Height - oy - (p.Y - r.Y) * k))).ToArray()
                        If pf.Length > 1 Then g.DrawLines(Pens.Black, pf)
                    Next
                End If
            End Using
            Return bmp
        End Function
    End Class
End Namespace
