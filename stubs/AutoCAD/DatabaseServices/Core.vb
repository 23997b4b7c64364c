' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.DatabaseServices value types, ids, buffers, collections and enums.
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum
    Public Enum DuplicateRecordCloning
        NotApplicable = 0
        Ignore = 1
        Replace = 2
        XrefMangleName = 3
        MangleName = 4
    End Enum
    Public Enum DwgVersion
        Current = 0
        AC1015 = 23
        AC1800 = 25
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        Newest = 33
    End Enum
    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum
    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum
    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum
    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum
    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Enum DxfCode
        Invalid = -9999
        [Operator] = -4
        Start = 0
        Text = 1
        XRefPath = 1
        ShapeName = 2
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        AttributePrompt = 3
        TextFontFile = 3
        CLShapeText = 3
        Handle = 5
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        Angle = 50
        Visibility = 60
        Color = 62
        Int16 = 70
        Int32 = 90
        SoftPointerId = 330
        HardPointerId = 340
        HardOwnershipId = 360
        LineWeight = 370
        Subclass = 100
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Handle AndAlso DirectCast(obj, Handle).Value = Value
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Value.GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Structure ObjectId
        Implements IComparable(Of ObjectId)
        Friend ReadOnly Obj As DBObject
        Friend Sub New(o As DBObject)
            Obj = o
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.ErasedFlag
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Obj Is Nothing, New Handle(0), New Handle(Obj.H))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Obj?.Db
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return If(Obj Is Nothing, Nothing, RXClass.Of(Obj.GetType()))
            End Get
        End Property
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        ''' <summary>
        ''' The forceOpenOnLockedLayer argument is ignored, and with no top transaction the object
        ''' itself is handed back whatever the mode, whereas AutoCAD's ObjectId.GetObject needs an
        ''' active transaction and throws without one.
        ''' </summary>
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If Obj Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim tr = Obj.Db?.TransactionManager.TopTransaction
            If tr IsNot Nothing Then Return tr.GetObject(Me, mode, openErased)
            If Obj.ErasedFlag AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            Return Obj
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso DirectCast(obj, ObjectId).Obj Is Me.Obj
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Obj Is Nothing, 0, Global.System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Obj))
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return Handle.Value.CompareTo(other.Handle.Value)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits RXObject
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly items As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            If ids IsNot Nothing Then items.AddRange(ids)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Default Public Property Item(i As Integer) As ObjectId
            Get
                Return items(i)
            End Get
            Set(value As ObjectId)
                items(i) = value
            End Set
        End Property
        Public Function Add(id As ObjectId) As Integer
            items.Add(id)
            Return items.Count - 1
        End Function
        Public Function Contains(id As ObjectId) As Boolean
            Return items.Contains(id)
        End Function
        Public Sub Remove(id As ObjectId)
            items.Remove(id)
        End Sub
        Public Sub RemoveAt(i As Integer)
            items.RemoveAt(i)
        End Sub
        Public Sub CopyTo(array As ObjectId(), index As Integer)
            items.CopyTo(array, index)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Enumerate().GetEnumerator()
        End Function
        Private Iterator Function Enumerate() As IEnumerable(Of ObjectId)
            Dim i = 0
            While i < items.Count
                Yield items(i)
                i += 1
            End While
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits RXObject
        Implements IEnumerable(Of DBObject)
        Private ReadOnly items As New List(Of DBObject)
        Public Function Add(o As DBObject) As Integer
            items.Add(o)
            Return items.Count - 1
        End Function
        Public Function GetEnumerator() As IEnumerator(Of DBObject) Implements IEnumerable(Of DBObject).GetEnumerator
            Return items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & Convert.ToString(Value, CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Inherits RXObject
        Implements IEnumerable(Of TypedValue)
        Private ReadOnly items As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then items.AddRange(values)
        End Sub
        Public Sub Add(v As TypedValue)
            items.Add(v)
        End Sub
        Public Function AsArray() As TypedValue()
            Return items.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join("", items.Select(Function(v) v.ToString())) & ")"
        End Function
    End Class

    Public Structure Extents3d
        Private _MinPoint, _MaxPoint As Point3d
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return _MinPoint
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return _MaxPoint
            End Get
        End Property
        Public Sub New(min As Point3d, max As Point3d)
            _MinPoint = min : _MaxPoint = max
        End Sub
        Public Sub AddPoint(p As Point3d)
            _MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
            _MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint) : AddPoint(e.MaxPoint)
        End Sub
        Public Sub TransformBy(m As Matrix3d)
            Dim a = MinPoint, b = MaxPoint, first = True
            For Each x In {a.X, b.X}
                For Each y In {a.Y, b.Y}
                    For Each z In {a.Z, b.Z}
                        Dim p = New Point3d(x, y, z).TransformBy(m)
                        If first Then _MinPoint = p : _MaxPoint = p : first = False Else AddPoint(p)
                    Next
                Next
            Next
        End Sub
        Friend Shared Function FromPoints(pts As IEnumerable(Of Point3d)) As Extents3d
            Dim e As Extents3d, first = True
            For Each p In pts
                If first Then e = New Extents3d(p, p) : first = False Else e.AddPoint(p)
            Next
            If first Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
            Return e
        End Function
        Public Overrides Function ToString() As String
            Return "(" & MinPoint.ToString() & "," & MaxPoint.ToString() & ")"
        End Function
    End Structure

    Public Class IdPair
        Public ReadOnly Property Key As ObjectId
        Public ReadOnly Property Value As ObjectId
        Public ReadOnly Property IsCloned As Boolean
        Public ReadOnly Property IsPrimary As Boolean
        Public Sub New(key As ObjectId, value As ObjectId, isCloned As Boolean, isPrimary As Boolean)
            Me.Key = key : Me.Value = value : Me.IsCloned = isCloned : Me.IsPrimary = isPrimary
        End Sub
    End Class

    Public Class IdMapping
        Inherits RXObject
        Implements IEnumerable(Of IdPair)
        Friend ReadOnly Map As New Dictionary(Of ObjectId, IdPair)
        Public Property DestinationDatabase As Database
        Public Function Contains(key As ObjectId) As Boolean
            Return Map.ContainsKey(key)
        End Function
        Public Sub Add(pair As IdPair)
            Map(pair.Key) = pair
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of IdPair) Implements IEnumerable(Of IdPair).GetEnumerator
            Return Map.Values.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The body is empty in this stub, while AutoCAD's class carries the password and encryption
    ''' settings used when saving a drawing.
    ''' </summary>
    Public Class SecurityParameters
    End Class

    Public Class ObjectEventArgs
        Inherits EventArgs
        Public ReadOnly Property DBObject As DBObject
        Public Sub New(o As DBObject)
            DBObject = o
        End Sub
    End Class
    Public Class ObjectErasedEventArgs
        Inherits ObjectEventArgs
        Public ReadOnly Property Erased As Boolean
        Public Sub New(o As DBObject, erased As Boolean)
            MyBase.New(o)
            Me.Erased = erased
        End Sub
    End Class
    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)
    Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)
End Namespace
