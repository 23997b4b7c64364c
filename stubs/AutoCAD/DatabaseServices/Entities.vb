' Stand-in for the AutoCAD API (not AutoCAD): entities (lines, arcs, circles, polylines, texts, attributes, block references) with plain geometry.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Public MustInherit Class Entity
        Inherits DBObject
        Friend LayerName As String = "0"
        Friend LtName As String = "ByLayer"
        Friend EntColor As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
        Friend Lw As LineWeight = LineWeight.ByLayer
        Friend LtScale As Double = 1
        Friend Invisible As Boolean
        <Transient> Friend Highlighted As Boolean

        Public Property Layer As String
            Get
                Return LayerName
            End Get
            Set(value As String)
                WillModify() : LayerName = value
            End Set
        End Property
        Public Property Linetype As String
            Get
                Return LtName
            End Get
            Set(value As String)
                WillModify() : LtName = value
            End Set
        End Property
        Public Property Color As Color
            Get
                Return EntColor
            End Get
            Set(value As Color)
                WillModify() : EntColor = value
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return EntColor.ColorIndex
            End Get
            Set(value As Integer)
                Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(value))
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return Not Invisible
            End Get
            Set(value As Boolean)
                WillModify() : Invisible = Not value
            End Set
        End Property
        Public ReadOnly Property BlockId As ObjectId
            Get
                Return Owner
            End Get
        End Property
        Public ReadOnly Property BlockName As String
            Get
                Dim b = TryCast(Owner.Obj, BlockTableRecord)
                Return If(b Is Nothing, "", b.Name)
            End Get
        End Property
        ''' <summary>
        ''' This only sets a flag in this stub. In AutoCAD the entity is also shown highlighted on
        ''' screen.
        ''' </summary>
        Public Sub Highlight()
            Highlighted = True
        End Sub
        Public Sub Unhighlight()
            Highlighted = False
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, so setModified has no effect. In AutoCAD this call marks
        ''' the entity's graphics for update.
        ''' </summary>
        Public Sub RecordGraphicsModified(setModified As Boolean)
        End Sub
        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(HostApplicationServices.WorkingDatabase)
        End Sub
        ''' <summary>
        ''' Only the current layer is copied here. AutoCAD's SetDatabaseDefaults also applies the
        ''' database's current color, linetype, linetype scale, lineweight and other defaults.
        ''' </summary>
        Public Sub SetDatabaseDefaults(db As Database)
            If db Is Nothing Then Return
            LayerName = db.ClayerName
        End Sub
        Public Sub SetPropertiesFrom(other As Entity)
            WillModify()
            LayerName = other.LayerName : LtName = other.LtName : EntColor = other.EntColor : Lw = other.Lw : LtScale = other.LtScale : Invisible = other.Invisible
        End Sub

        Public Sub TransformBy(m As Matrix3d)
            WillModify()
            DoTransform(m)
        End Sub
        Friend MustOverride Sub DoTransform(m As Matrix3d)
        Public Function GetTransformedCopy(m As Matrix3d) As Entity
            Dim c = DirectCast(Clone(), Entity)
            c.DoTransform(m)
            Return c
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return Extents3d.FromPoints(ExtentPoints())
            End Get
        End Property
        Public Function GeometryExtentsBestFit() As Extents3d
            Return GeometricExtents
        End Function
        Friend MustOverride Function ExtentPoints() As IEnumerable(Of Point3d)

        ''' <summary>
        ''' Every entity except BlockReference throws eNotApplicable here. In AutoCAD a polyline,
        ''' for example, explodes into lines and arcs.
        ''' </summary>
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        Friend Overridable Function Segments() As IEnumerable(Of Point3d())
            Return New Point3d()() {}
        End Function
        ''' <summary>
        ''' Only Line and Polyline override Segments, so circles, arcs, ellipses, texts and the
        ''' other entities never produce intersections in this stub. Bulged polyline segments are
        ''' approximated by 16 chords, the test runs in the XY plane only, and each point takes this
        ''' entity's Z. AutoCAD computes exact curve intersections.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            Dim extThis = intersectType = Intersect.ExtendThis OrElse intersectType = Intersect.ExtendBoth
            Dim extOther = intersectType = Intersect.ExtendArgument OrElse intersectType = Intersect.ExtendBoth
            For Each a In Segments()
                For Each b In entityPointer.Segments()
                    Dim d = (a(1).X - a(0).X) * (b(1).Y - b(0).Y) - (a(1).Y - a(0).Y) * (b(1).X - b(0).X)
                    If Math.Abs(d) < 0.000000001 Then Continue For
                    Dim t = ((b(0).X - a(0).X) * (b(1).Y - b(0).Y) - (b(0).Y - a(0).Y) * (b(1).X - b(0).X)) / d
                    Dim u = ((b(0).X - a(0).X) * (a(1).Y - a(0).Y) - (b(0).Y - a(0).Y) * (a(1).X - a(0).X)) / d
                    Const eps = 0.000000001
                    If (extThis OrElse (t >= -eps AndAlso t <= 1 + eps)) AndAlso (extOther OrElse (u >= -eps AndAlso u <= 1 + eps)) Then
                        Dim p = New Point3d(a(0).X + t * (a(1).X - a(0).X), a(0).Y + t * (a(1).Y - a(0).Y), a(0).Z)
                        If Not points.Any(Function(q) q.IsEqualTo(p)) Then points.Add(p)
                    End If
                Next
            Next
        End Sub

        Friend Shared Function Angle(v As Vector3d) As Double
            Dim a = Math.Atan2(v.Y, v.X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function
        Friend Shared Function ScaleOf(m As Matrix3d) As Double
            Return New Vector3d(1, 0, 0).TransformBy(m).Length
        End Function
    End Class

    Public MustInherit Class Curve
        Inherits Entity
        Public MustOverride Property StartPoint As Point3d
        Public MustOverride Property EndPoint As Point3d
    End Class

    Public Class Line
        Inherits Curve
        Friend P1, P2 As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            P1 = pointer1 : P2 = pointer2
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return P1
            End Get
            Set(value As Point3d)
                WillModify() : P1 = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return P2
            End Get
            Set(value As Point3d)
                WillModify() : P2 = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return P1.DistanceTo(P2)
            End Get
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            P1 = P1.TransformBy(m) : P2 = P2.TransformBy(m)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {P1, P2}
        End Function
        Friend Overrides Function Segments() As IEnumerable(Of Point3d())
            Return {New Point3d() {P1, P2}}
        End Function
    End Class

    ' What Circle and Arc share: a centre and a radius.
    Public MustInherit Class CircularCurve
        Inherits Curve
        Friend C As Point3d
        Friend R As Double
        Public Property Center As Point3d
            Get
                Return C
            End Get
            Set(value As Point3d)
                WillModify() : C = value
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return R
            End Get
            Set(value As Double)
                WillModify() : R = value
            End Set
        End Property
    End Class

    Public Class Circle
        Inherits CircularCurve
        Friend N As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            C = center : N = normal : R = radius
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return New Point3d(C.X + R, C.Y, C.Z)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return StartPoint
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            C = C.TransformBy(m) : R *= ScaleOf(m) : N = N.TransformBy(m).GetNormal()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(C.X - R, C.Y - R, C.Z), New Point3d(C.X + R, C.Y + R, C.Z)}
        End Function
    End Class

    Public Class Arc
        Inherits CircularCurve
        Friend A1, A2 As Double
        Public Sub New()
        End Sub
        Public Property StartAngle As Double
            Get
                Return A1
            End Get
            Set(value As Double)
                WillModify() : A1 = value
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return A2
            End Get
            Set(value As Double)
                WillModify() : A2 = value
            End Set
        End Property
        Private Function PointAt(a As Double) As Point3d
            Return New Point3d(C.X + R * Math.Cos(a), C.Y + R * Math.Sin(a), C.Z)
        End Function
        Public Overrides Property StartPoint As Point3d
            Get
                Return PointAt(A1)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return PointAt(A2)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim s = A2 - A1
                While s <= 0 : s += 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            Dim s = StartPoint.TransformBy(m), e = EndPoint.TransformBy(m)
            C = C.TransformBy(m) : R *= ScaleOf(m)
            If m.Determinant3 < 0 Then
                A1 = Angle(C.GetVectorTo(e)) : A2 = Angle(C.GetVectorTo(s))
            Else
                A1 = Angle(C.GetVectorTo(s)) : A2 = Angle(C.GetVectorTo(e))
            End If
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d) From {StartPoint, EndPoint}
            Dim tot = TotalAngle
            For k = 0 To 3
                Dim a = k * Math.PI / 2, d = a - A1
                While d < 0 : d += 2 * Math.PI : End While
                While d >= 2 * Math.PI : d -= 2 * Math.PI : End While
                If d <= tot Then pts.Add(PointAt(a))
            Next
            Return pts
        End Function
    End Class

    Public Class Ellipse
        Inherits Curve
        Friend C As Point3d
        Friend Major As Vector3d = Vector3d.XAxis
        Friend Ratio As Double = 1
        Friend N As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return C + Major
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return C + Major
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            C = C.TransformBy(m) : Major = Major.TransformBy(m)
        End Sub
        ''' <summary>
        ''' Extents here come from 36 sampled points around a full ellipse. When the axes are not
        ''' aligned with X and Y, they can fall slightly inside the exact extents AutoCAD reports.
        ''' </summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim minor = N.CrossProduct(Major) * Ratio
            Return Enumerable.Range(0, 36).Select(Function(i) C + Major * Math.Cos(i * Math.PI / 18) + minor * Math.Sin(i * Math.PI / 18))
        End Function
    End Class

    Public Class Polyline
        Inherits Curve
        Friend Pts As New List(Of Point2d)
        Friend Bulges As New List(Of Double)
        Friend SWidths As New List(Of Double)
        Friend EWidths As New List(Of Double)
        Friend IsClosed As Boolean
        Friend Elev As Double
        Public Sub New()
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Pts.Count
            End Get
        End Property
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            WillModify()
            Pts.Insert(index, pt) : Bulges.Insert(index, bulge) : SWidths.Insert(index, startWidth) : EWidths.Insert(index, endWidth)
        End Sub
        Public Function GetPoint2dAt(i As Integer) As Point2d
            Return Pts(i)
        End Function
        Public Function GetPoint3dAt(i As Integer) As Point3d
            Return New Point3d(Pts(i).X, Pts(i).Y, Elev)
        End Function
        Public Sub SetPointAt(i As Integer, pt As Point2d)
            WillModify() : Pts(i) = pt
        End Sub
        Public Shadows Property Closed As Boolean
            Get
                Return IsClosed
            End Get
            Set(value As Boolean)
                WillModify() : IsClosed = value
            End Set
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                Return If(Pts.Count = 0, Point3d.Origin, GetPoint3dAt(0))
            End Get
            Set(value As Point3d)
                If Pts.Count > 0 Then SetPointAt(0, New Point2d(value.X, value.Y))
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                If Pts.Count = 0 Then Return Point3d.Origin
                Return If(IsClosed, GetPoint3dAt(0), GetPoint3dAt(Pts.Count - 1))
            End Get
            Set(value As Point3d)
                If Pts.Count > 0 Then SetPointAt(Pts.Count - 1, New Point2d(value.X, value.Y))
            End Set
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            Dim f = ScaleOf(m)
            For i = 0 To Pts.Count - 1
                Dim p = New Point3d(Pts(i).X, Pts(i).Y, Elev).TransformBy(m)
                Pts(i) = New Point2d(p.X, p.Y)
                SWidths(i) *= f : EWidths(i) *= f
                If m.Determinant3 < 0 Then Bulges(i) = -Bulges(i)
            Next
            If Pts.Count > 0 Then Elev = New Point3d(0, 0, Elev).TransformBy(m).Z
        End Sub
        Private Function SegmentPoints(i As Integer) As IEnumerable(Of Point3d)
            Dim a = GetPoint3dAt(i), b = GetPoint3dAt((i + 1) Mod Pts.Count), bu = Bulges(i)
            If bu = 0 Then Return {a, b}
            Dim th = 4 * Math.Atan(bu), chord = a.DistanceTo(b)
            If chord = 0 Then Return {a, b}
            Dim r = chord / (2 * Math.Sin(th / 2))
            Dim mid = New Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, Elev)
            Dim d = a.GetVectorTo(b) / chord, h = r * Math.Cos(th / 2)
            Dim ctr = mid + New Vector3d(-d.Y, d.X, 0) * h
            Dim a0 = Math.Atan2(a.Y - ctr.Y, a.X - ctr.X), rr = Math.Abs(r)
            Return Enumerable.Range(0, 17).Select(Function(k) New Point3d(ctr.X + rr * Math.Cos(a0 + th * k / 16), ctr.Y + rr * Math.Sin(a0 + th * k / 16), Elev))
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim res As New List(Of Point3d)
            For i = 0 To Pts.Count - 1
                If i < Pts.Count - 1 OrElse IsClosed Then res.AddRange(SegmentPoints(i)) Else res.Add(GetPoint3dAt(i))
            Next
            Return res
        End Function
        Friend Overrides Function Segments() As IEnumerable(Of Point3d())
            Dim res As New List(Of Point3d())
            Dim last = If(IsClosed, Pts.Count - 1, Pts.Count - 2)
            For i = 0 To last
                Dim sp = SegmentPoints(i).ToList()
                For k = 0 To sp.Count - 2 : res.Add({sp(k), sp(k + 1)}) : Next
            Next
            Return res
        End Function
    End Class

    ''' <summary>
    ''' In AutoCAD, Polyline2d is a separate curve with its own vertex objects. This stub makes it a
    ''' Polyline that shares the same lightweight vertex lists.
    ''' </summary>
    Public Class Polyline2d
        Inherits Polyline
    End Class

    Public Class DBPoint
        Inherits Entity
        Friend P As Point3d
        Public Sub New()
        End Sub
        Public Property Position As Point3d
            Get
                Return P
            End Get
            Set(value As Point3d)
                WillModify() : P = value
            End Set
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            P = P.TransformBy(m)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {P}
        End Function
    End Class

    Public Class DBText
        Inherits Entity
        Friend Pos, AlignPt As Point3d
        Friend H As Double = 0.2
        Friend Rot As Double
        Friend WFactor As Double = 1
        Friend Txt As String = ""
        Friend HMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Friend VMode As TextVerticalMode = TextVerticalMode.TextBase
        Friend MirX, MirY As Boolean
        Friend StyleId As ObjectId
        Public Property Position As Point3d
            Get
                Return Pos
            End Get
            Set(value As Point3d)
                WillModify() : Pos = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
            Get
                Return AlignPt
            End Get
            Set(value As Point3d)
                WillModify() : AlignPt = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return H
            End Get
            Set(value As Double)
                WillModify() : H = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return Rot
            End Get
            Set(value As Double)
                WillModify() : Rot = value
            End Set
        End Property
        Public Property TextString As String
            Get
                Return Txt
            End Get
            Set(value As String)
                WillModify() : Txt = If(value, "")
            End Set
        End Property
        Public Property IsMirroredInX As Boolean
            Get
                Return MirX
            End Get
            Set(value As Boolean)
                WillModify() : MirX = value
            End Set
        End Property
        Public Property IsMirroredInY As Boolean
            Get
                Return MirY
            End Get
            Set(value As Boolean)
                WillModify() : MirY = value
            End Set
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            Dim xv = New Vector3d(Math.Cos(Rot), Math.Sin(Rot), 0).TransformBy(m)
            Dim yv = New Vector3d(-Math.Sin(Rot), Math.Cos(Rot), 0).TransformBy(m)
            Pos = Pos.TransformBy(m) : AlignPt = AlignPt.TransformBy(m)
            H *= ScaleOf(m)
            Rot = Angle(xv)
            If yv.DotProduct(New Vector3d(-xv.Y, xv.X, 0)) < 0 Then MirY = Not MirY
        End Sub
        ''' <summary>
        ''' Width is estimated at 0.8 of the height per character, so "ab" at height 0.2 and width
        ''' factor 1 gives 2 × 0.2 × 0.8 = 0.32. AutoCAD measures text extents from the font's
        ''' glyphs.
        ''' </summary>
        Friend Function TextWidth() As Double
            Return Math.Max(Txt.Length, 1) * H * WFactor * 0.8
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim w = TextWidth(), baseP = Pos
            If HMode <> TextHorizontalMode.TextLeft OrElse VMode <> TextVerticalMode.TextBase Then
                Dim dx = If(HMode = TextHorizontalMode.TextRight, -w, If(HMode = TextHorizontalMode.TextLeft, 0, -w / 2))
                Dim dy = If(VMode = TextVerticalMode.TextTop, -H, If(VMode = TextVerticalMode.TextVerticalMid, -H / 2, 0))
                baseP = AlignPt + New Vector3d(dx * Math.Cos(Rot) - dy * Math.Sin(Rot), dx * Math.Sin(Rot) + dy * Math.Cos(Rot), 0)
            End If
            Dim sx = If(MirX, -1, 1), sy = If(MirY, -1, 1)
            Return {New Point3d(0, 0, 0), New Point3d(w * sx, 0, 0), New Point3d(w * sx, H * sy, 0), New Point3d(0, H * sy, 0)}.Select(
                Function(p) New Point3d(baseP.X + p.X * Math.Cos(Rot) - p.Y * Math.Sin(Rot), baseP.Y + p.X * Math.Sin(Rot) + p.Y * Math.Cos(Rot), baseP.Z))
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Friend TagName As String = ""
        Friend PromptText As String = ""
        Friend IsInvisible, IsConstant As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            Pos = position : Txt = text : TagName = tag : PromptText = prompt : StyleId = style
        End Sub
        Public Property Tag As String
            Get
                Return TagName
            End Get
            Set(value As String)
                WillModify() : TagName = value
            End Set
        End Property
        Public Property Constant As Boolean
            Get
                Return IsConstant
            End Get
            Set(value As Boolean)
                WillModify() : IsConstant = value
            End Set
        End Property
    End Class

    Public Class AttributeReference
        Inherits DBText
        Friend TagName As String = ""
        Friend IsInvisible, IsConst As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            Pos = position : Txt = text : TagName = tag : StyleId = style
        End Sub
        Public Property Tag As String
            Get
                Return TagName
            End Get
            Set(value As String)
                WillModify() : TagName = value
            End Set
        End Property
        Public Property Invisible As Boolean
            Get
                Return IsInvisible
            End Get
            Set(value As Boolean)
                WillModify() : IsInvisible = value
            End Set
        End Property
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            WillModify()
            SetPropertiesFrom(attDef)
            Pos = attDef.Pos : AlignPt = attDef.AlignPt : H = attDef.H : Rot = attDef.Rot : WFactor = attDef.WFactor
            HMode = attDef.HMode : VMode = attDef.VMode : MirX = attDef.MirX : MirY = attDef.MirY : StyleId = attDef.StyleId
            TagName = attDef.TagName : Txt = attDef.Txt : IsInvisible = attDef.IsInvisible : IsConst = attDef.IsConstant
            DoTransform(blockTransform)
        End Sub
    End Class

    Public Class MText
        Inherits Entity
        Friend Loc As Point3d
        Friend Cont As String = ""
        Friend H As Double = 0.2
        Friend W, Rot As Double
        Friend Attach As AttachmentPoint = AttachmentPoint.TopLeft
        Public Property Contents As String
            Get
                Return Cont
            End Get
            Set(value As String)
                WillModify() : Cont = If(value, "")
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return Text_RegexStrip(Cont)
            End Get
        End Property
        Private Shared Function Text_RegexStrip(s As String) As String
            Dim r = Global.System.Text.RegularExpressions.Regex.Replace(s, "\\[A-Za-z][^;\\{}]*;|[{}]", "")
            Return r.Replace("\P", vbCrLf)
        End Function
        Friend Overrides Sub DoTransform(m As Matrix3d)
            Dim xv = New Vector3d(Math.Cos(Rot), Math.Sin(Rot), 0).TransformBy(m)
            Dim f = ScaleOf(m)
            Loc = Loc.TransformBy(m) : H *= f : W *= f : Rot = Angle(xv)
        End Sub
        ''' <summary>
        ''' Width and height are estimated from character counts, the text height and a 1.66
        ''' line-spacing factor. AutoCAD measures them from the fonts, so the extents here can
        ''' differ.
        ''' </summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim lines = Text.Split({vbCrLf}, StringSplitOptions.None)
            Dim wd = If(W > 0, W, lines.Max(Function(l) l.Length) * H * 0.8), ht = lines.Length * H * 1.66
            Dim k = (CInt(Attach) - 1) Mod 9
            Dim dx = -(k Mod 3) * wd / 2, dy = ((k \ 3) * ht / 2) - ht
            Return {New Point3d(dx, dy, 0), New Point3d(dx + wd, dy, 0), New Point3d(dx + wd, dy + ht, 0), New Point3d(dx, dy + ht, 0)}.Select(
                Function(p) New Point3d(Loc.X + p.X * Math.Cos(Rot) - p.Y * Math.Sin(Rot), Loc.Y + p.X * Math.Sin(Rot) + p.Y * Math.Cos(Rot), Loc.Z))
        End Function
    End Class

    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly br As BlockReference
        Friend Sub New(br As BlockReference)
            Me.br = br
        End Sub
        Private ReadOnly Property Live As List(Of ObjectId)
            Get
                Return br.Atts.Where(Function(i) Not i.IsErased).ToList()
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Live.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As ObjectId
            Get
                Return Live(i)
            End Get
        End Property
        Public Function AppendAttribute(att As AttributeReference) As ObjectId
            If br.Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            br.WillModify()
            Dim id = br.Db.AddObject(att, br.ObjectId)
            br.Atts.Add(id)
            Return id
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity
        Friend Pos As Point3d
        Friend Rot As Double
        Friend Scl As Scale3d = New Scale3d(1)
        Friend BtrId As ObjectId
        Friend Atts As New List(Of ObjectId)
        <Transient> Friend ExplodedFrom As Tuple(Of BlockReference, Matrix3d)
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Pos = position : BtrId = blockTableRecord
        End Sub
        Public Property Position As Point3d
            Get
                Return Pos
            End Get
            Set(value As Point3d)
                WillModify() : Pos = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return Rot
            End Get
            Set(value As Double)
                WillModify() : Rot = value
            End Set
        End Property
        Public Property ScaleFactors As Scale3d
            Get
                Return Scl
            End Get
            Set(value As Scale3d)
                WillModify() : Scl = value
            End Set
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return BtrId
            End Get
            Set(value As ObjectId)
                WillModify() : BtrId = value
            End Set
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim b = TryCast(BtrId.Obj, BlockTableRecord)
                Return If(b Is Nothing, "", b.Name)
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        Private ReadOnly Property BtrOrigin As Point3d
            Get
                Dim b = TryCast(BtrId.Obj, BlockTableRecord)
                Return If(b Is Nothing, Point3d.Origin, b.OriginPt)
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim s = New Matrix3d({Scl.X, 0, 0, 0, 0, Scl.Y, 0, 0, 0, 0, Scl.Z, 0, 0, 0, 0, 1})
                Return Matrix3d.Displacement(Pos.GetAsVector()) * Matrix3d.Rotation(Rot, Vector3d.ZAxis, Point3d.Origin) * s * Matrix3d.Displacement(-BtrOrigin.GetAsVector())
            End Get
        End Property
        Friend Overrides Sub DoTransform(m As Matrix3d)
            Dim full = m * BlockTransform * Matrix3d.Displacement(BtrOrigin.GetAsVector())
            Dim xv = New Vector3d(1, 0, 0).TransformBy(full), yv = New Vector3d(0, 1, 0).TransformBy(full), zv = New Vector3d(0, 0, 1).TransformBy(full)
            Pos = Pos.TransformBy(m)
            If full.Determinant3 < 0 Then
                Scl = New Scale3d(-xv.Length, yv.Length, zv.Length) : Rot = Angle(-xv)
            Else
                Scl = New Scale3d(xv.Length, yv.Length, zv.Length) : Rot = Angle(xv)
            End If
            For Each id As ObjectId In Atts
                If id.Obj IsNot Nothing Then DirectCast(id.Obj, Entity).TransformBy(m)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)
            Dim b = TryCast(BtrId.Obj, BlockTableRecord)
            If b IsNot Nothing Then
                Dim bt = BlockTransform
                For Each id As ObjectId In b.LiveIds
                    Dim e = TryCast(id.Obj, Entity)
                    If e Is Nothing OrElse (TypeOf e Is AttributeDefinition AndAlso Not DirectCast(e, AttributeDefinition).IsConstant) Then Continue For
                    Try
                        pts.AddRange(e.GetTransformedCopy(bt).ExtentPoints())
                    Catch ex As Runtime.Exception
                    End Try
                Next
            End If
            For Each id As ObjectId In Atts
                Dim a = TryCast(id.Obj, AttributeReference)
                If a IsNot Nothing AndAlso Not a.ErasedFlag AndAlso Not a.IsInvisible AndAlso a.Txt <> "" Then pts.AddRange(a.ExtentPoints())
            Next
            Return pts
        End Function
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim b = TryCast(BtrId.Obj, BlockTableRecord)
            If b Is Nothing Then Return
            Dim bt = BlockTransform
            For Each id As ObjectId In b.LiveIds
                Dim e = TryCast(id.Obj, Entity)
                If e Is Nothing Then Continue For
                Dim c = e.GetTransformedCopy(bt)
                If TypeOf c Is BlockReference Then DirectCast(c, BlockReference).ExplodedFrom = Tuple.Create(DirectCast(e, BlockReference), bt)
                If c.LayerName = "0" Then c.LayerName = LayerName
                If c.EntColor.IsByBlock Then c.EntColor = EntColor
                entitySet.Add(c)
            Next
        End Sub
        Public Sub ExplodeToOwnerSpace()
            Dim ownerBtr = TryCast(Owner.Obj, BlockTableRecord)
            Dim col As New DBObjectCollection()
            Explode(col)
            For Each e As Entity In col
                ownerBtr.AppendEntity(e)
                Dim nested = TryCast(e, BlockReference)
                If nested?.ExplodedFrom Is Nothing Then Continue For
                For Each aid In nested.ExplodedFrom.Item1.Atts
                    If aid.IsErased Then Continue For
                    Dim a = DirectCast(DirectCast(aid.Obj, AttributeReference).Clone(), AttributeReference)
                    a.DoTransform(nested.ExplodedFrom.Item2)
                    nested.AttributeCollection.AppendAttribute(a)
                Next
                nested.ExplodedFrom = Nothing
            Next
        End Sub
        Friend Overrides Function OwnedIds() As IEnumerable(Of ObjectId)
            Return MyBase.OwnedIds().Concat(Atts)
        End Function
        Friend Overrides Sub ClearOwned()
            Atts = New List(Of ObjectId)
        End Sub
    End Class

    Public Class Hatch
        Inherits Entity
        ''' <summary>
        ''' In this stub a hatch ignores transforms and has no extent points. An AutoCAD hatch moves
        ''' its boundary loops and reports real extents.
        ''' </summary>
        Friend Overrides Sub DoTransform(m As Matrix3d)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {}
        End Function
    End Class

    Public Class Solid
        Inherits Entity
        Friend Corners As New List(Of Point3d) From {Point3d.Origin, Point3d.Origin, Point3d.Origin, Point3d.Origin}
        Public Sub New()
        End Sub
        Friend Overrides Sub DoTransform(m As Matrix3d)
            For i = 0 To 3 : Corners(i) = Corners(i).TransformBy(m) : Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Corners
        End Function
    End Class
End Namespace
