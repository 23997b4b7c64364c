' Stand-in for the AutoCAD API (not AutoCAD): symbol tables and records, dictionaries and Xrecords.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class SymbolTableEnumerator
        Implements IEnumerator(Of ObjectId)
        Private ReadOnly ids As List(Of ObjectId)
        Private pos As Integer = -1
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            Me.ids = ids.ToList()
        End Sub
        Public ReadOnly Property Current As ObjectId Implements IEnumerator(Of ObjectId).Current
            Get
                Return ids(pos)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            pos += 1
            Return pos < ids.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            pos = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BlockTableRecordEnumerator
        Inherits SymbolTableEnumerator
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)
        Friend Records As New List(Of ObjectId)
        ''' <summary>
        ''' Unlike AutoCAD, where IncludingErased is a read-only property returning a table view to
        ''' enumerate, this stub makes it a settable Boolean flag stored on the table itself; while
        ''' it is True, enumeration through LiveIds also yields erased records, and this affects
        ''' every later enumeration of the same table.
        ''' </summary>
        Public Property IncludingErased As Boolean
        Friend Function Find(name As String) As ObjectId
            For Each id As ObjectId In Records
                If Not id.IsErased AndAlso String.Equals(DirectCast(id.Obj, SymbolTableRecord).Name, name, StringComparison.OrdinalIgnoreCase) Then Return id
            Next
            Return ObjectId.Null
        End Function
        Public Function Has(name As String) As Boolean
            Return Not Find(name).IsNull
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return Records.Contains(id) AndAlso Not id.IsErased
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Find(name)
                If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
                Return id
            End Get
        End Property
        Public Function Add(record As SymbolTableRecord) As ObjectId
            If Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If Has(record.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName)
            WillModify()
            Dim id = Db.AddObject(record, ObjectId)
            Records.Add(id)
            Return id
        End Function
        Friend Sub Adopt(id As ObjectId)
            WillModify()
            Records.Add(id)
        End Sub
        Friend ReadOnly Property LiveIds As IEnumerable(Of ObjectId)
            Get
                Return Records.Where(Function(i) IncludingErased OrElse Not i.IsErased)
            End Get
        End Property
        Public Function GetEnumerator() As SymbolTableEnumerator
            Return New SymbolTableEnumerator(LiveIds)
        End Function
        Private Function GetEnumerator1() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function OwnedIds() As IEnumerable(Of ObjectId)
            Return MyBase.OwnedIds().Concat(Records)
        End Function
        Friend Overrides Sub ClearOwned()
            Records = New List(Of ObjectId)
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class
    Public Class LayerTable
        Inherits SymbolTable
    End Class
    Public Class LinetypeTable
        Inherits SymbolTable
    End Class
    Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class
    Public Class DimStyleTable
        Inherits SymbolTable
    End Class
    Public Class ViewportTable
        Inherits SymbolTable
    End Class
    Public Class ViewTable
        Inherits SymbolTable
    End Class
    Public Class UcsTable
        Inherits SymbolTable
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Friend RecName As String = ""
        Public Property Name As String
            Get
                Return RecName
            End Get
            Set(value As String)
                WillModify()
                RecName = value
            End Set
        End Property
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend Entities As New List(Of ObjectId)
        Friend OriginPt As Point3d
        Public Property Origin As Point3d
            Get
                Return OriginPt
            End Get
            Set(value As Point3d)
                WillModify()
                OriginPt = value
            End Set
        End Property
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return RecName.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse RecName.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public Function AppendEntity(ent As Entity) As ObjectId
            If Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            WillModify()
            Dim id = Db.AddObject(ent, ObjectId)
            Entities.Add(id)
            Return id
        End Function
        Friend Sub Adopt(id As ObjectId)
            WillModify()
            Entities.Add(id)
        End Sub
        Friend ReadOnly Property LiveIds As IEnumerable(Of ObjectId)
            Get
                Return Entities.Where(Function(i) Not i.IsErased)
            End Get
        End Property
        Public Function GetEnumerator() As BlockTableRecordEnumerator
            Return New BlockTableRecordEnumerator(LiveIds)
        End Function
        Private Function GetEnumerator1() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator2() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function OwnedIds() As IEnumerable(Of ObjectId)
            Return MyBase.OwnedIds().Concat(Entities)
        End Function
        Friend Overrides Sub ClearOwned()
            Entities = New List(Of ObjectId)
        End Sub
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Friend LayerColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Friend LtId As ObjectId
        Friend Lw As LineWeight = LineWeight.ByLineWeightDefault
        Friend Off As Boolean
        Public Property Color As Color
            Get
                Return LayerColor
            End Get
            Set(value As Color)
                WillModify() : LayerColor = value
            End Set
        End Property
        Public Property LinetypeObjectId As ObjectId
            Get
                If LtId.IsNull AndAlso Db IsNot Nothing Then Return Db.LinetypeId("Continuous")
                Return LtId
            End Get
            Set(value As ObjectId)
                WillModify() : LtId = value
            End Set
        End Property
        Public Property LineWeight As LineWeight
            Get
                Return Lw
            End Get
            Set(value As LineWeight)
                WillModify() : Lw = value
            End Set
        End Property
        Public Property IsOff As Boolean
            Get
                Return Off
            End Get
            Set(value As Boolean)
                WillModify() : Off = value
            End Set
        End Property
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Friend Dashes As Double() = {}
        Friend Ascii As String = ""
        Public Function DashLengthAt(i As Integer) As Double
            Return Dashes(i)
        End Function
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class
    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
    End Class

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord
        ''' <summary>
        ''' These view properties are plain auto-properties with no WillModify call, so setting them
        ''' works without the write check the other setters in this file make; in AutoCAD, setting a
        ''' property on a record opened only for read throws instead.
        ''' </summary>
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 9
        Public Property Width As Double = 12
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property Target As Point3d
        Public Property ViewTwist As Double
    End Class
    Public Class ViewportTableRecord
        Inherits AbstractViewTableRecord
    End Class
    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
    End Class

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
    End Structure

    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)
        Friend Keys As New List(Of String)
        Friend Ids As New List(Of ObjectId)
        Private Function IndexOf(key As String) As Integer
            For i = 0 To Keys.Count - 1
                If String.Equals(Keys(i), key, StringComparison.OrdinalIgnoreCase) AndAlso Not Ids(i).IsErased Then Return i
            Next
            Return -1
        End Function
        Public Function Contains(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public Function GetAt(key As String) As ObjectId
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
            Return Ids(i)
        End Function
        Public Function SetAt(key As String, value As DBObject) As ObjectId
            If Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            WillModify()
            Dim i = IndexOf(key)
            If i >= 0 AndAlso Ids(i).Obj IsNot value Then Ids(i).Obj.Erase() : Keys.RemoveAt(i) : Ids.RemoveAt(i)
            If i >= 0 AndAlso Ids(i).Obj Is value Then Return Ids(i)
            Dim id = If(value.Db Is Nothing, Db.AddObject(value, ObjectId), value.ObjectId)
            value.Owner = ObjectId
            Keys.Add(key) : Ids.Add(id)
            Return id
        End Function
        Public Sub Remove(id As ObjectId)
            Dim i = Ids.IndexOf(id)
            If i < 0 Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
            WillModify()
            Keys.RemoveAt(i) : Ids.RemoveAt(i)
        End Sub
        Friend Sub Adopt(key As String, id As ObjectId)
            WillModify()
            Keys.Add(key) : Ids.Add(id)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Dim res As New List(Of DBDictionaryEntry)
            For i = 0 To Keys.Count - 1
                If Not Ids(i).IsErased Then res.Add(New DBDictionaryEntry(Keys(i), Ids(i)))
            Next
            Return res.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function OwnedIds() As IEnumerable(Of ObjectId)
            Return MyBase.OwnedIds().Concat(Ids.Where(Function(i) i.Obj IsNot Nothing AndAlso i.Obj.Owner.Obj Is Me))
        End Function
        Friend Overrides Sub ClearOwned()
            Keys = New List(Of String) : Ids = New List(Of ObjectId)
        End Sub
    End Class

    Public Class Xrecord
        Inherits DBObject
        Friend Values As TypedValue()
        Public Property Data As ResultBuffer
            Get
                Return If(Values Is Nothing, Nothing, New ResultBuffer(Values))
            End Get
            Set(value As ResultBuffer)
                WillModify()
                Values = If(value Is Nothing, Nothing, value.AsArray())
            End Set
        End Property
    End Class
End Namespace
