' Stand-in for the AutoCAD API (not AutoCAD): DBObject (XData, extension dictionary, open/erase) and its state copying.
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class DBObject
        Inherits RXObject
        <Transient> Friend Db As Database
        <Transient> Friend H As Long
        <Transient> Friend Mode As OpenMode
        Friend Owner As ObjectId
        Friend ErasedFlag As Boolean
        Friend XDataBuf As TypedValue()
        Friend ExtDict As ObjectId

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(H)
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return Owner
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return ErasedFlag
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return Mode = OpenMode.ForWrite
            End Get
        End Property
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                Return ExtDict
            End Get
        End Property

        Public Sub UpgradeOpen()
            WillModify()
            Mode = OpenMode.ForWrite
        End Sub
        Public Sub DowngradeOpen()
            Mode = OpenMode.ForRead
        End Sub
        Friend Sub WillModify()
            Db?.TransactionManager.TopTransaction?.Track(Me)
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        ''' <summary>
        ''' Neither overload checks the open mode. AutoCAD refuses to erase an object that is not
        ''' open for write, while this stub erases it and its owned extension dictionary whatever
        ''' Mode holds.
        ''' </summary>
        Public Overridable Sub [Erase](erasing As Boolean)
            If ErasedFlag = erasing Then Return
            WillModify()
            ErasedFlag = erasing
            For Each child In OwnedIds()
                If child.Obj IsNot Nothing AndAlso child.Obj.ErasedFlag <> erasing Then child.Obj.Erase(erasing)
            Next
            Db?.RaiseErased(Me, erasing)
        End Sub

        Public Property XData As ResultBuffer
            Get
                If XDataBuf Is Nothing OrElse XDataBuf.Length = 0 Then Return Nothing
                Return New ResultBuffer(XDataBuf)
            End Get
            Set(value As ResultBuffer)
                ' As in AutoCAD, a value whose type does not fit its group code is refused.
                If value IsNot Nothing AndAlso Not value.AsArray().All(AddressOf XDataTypeFits) Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
                ' Unlike AutoCAD, this setter checks neither that the object is open for write nor
                ' that each application name is registered in the RegAppTable. AutoCAD rejects
                ' XData for an unregistered application, while this stub stores it.
                WillModify()
                Dim groups = SplitXData(XDataBuf)
                For Each g In SplitXData(If(value Is Nothing, Nothing, value.AsArray()))
                    Dim app = CStr(g(0).Value)
                    Dim i = groups.FindIndex(Function(x) String.Equals(CStr(x(0).Value), app, StringComparison.OrdinalIgnoreCase))
                    If g.Count = 1 Then
                        If i >= 0 Then groups.RemoveAt(i)
                    ElseIf i >= 0 Then
                        groups(i) = g
                    Else
                        groups.Add(g)
                    End If
                Next
                XDataBuf = groups.SelectMany(Function(g) g).ToArray()
            End Set
        End Property
        ''' <summary>Text for 1000-1003, a Double for 1040-1042, an Integer for 1071; other codes are not checked.</summary>
        Private Shared Function XDataTypeFits(tv As TypedValue) As Boolean
            Select Case tv.TypeCode
                Case 1000 To 1003 : Return TypeOf tv.Value Is String
                Case 1040 To 1042 : Return TypeOf tv.Value Is Double
                Case 1071 : Return TypeOf tv.Value Is Integer
            End Select
            Return True
        End Function

        Private Shared Function SplitXData(buf As TypedValue()) As List(Of List(Of TypedValue))
            Dim res As New List(Of List(Of TypedValue))
            If buf Is Nothing Then Return res
            For Each tv In buf
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    res.Add(New List(Of TypedValue) From {tv})
                ElseIf res.Count > 0 Then
                    res(res.Count - 1).Add(tv)
                End If
            Next
            Return res
        End Function
        Public Function GetXDataForApplication(app As String) As ResultBuffer
            Dim g = SplitXData(XDataBuf).FirstOrDefault(Function(x) String.Equals(CStr(x(0).Value), app, StringComparison.OrdinalIgnoreCase))
            Return If(g Is Nothing, Nothing, New ResultBuffer(g.ToArray()))
        End Function
        Friend ReadOnly Property XDataApps As IEnumerable(Of String)
            Get
                Return SplitXData(XDataBuf).Select(Function(g) CStr(g(0).Value))
            End Get
        End Property

        Public Sub CreateExtensionDictionary()
            If Not ExtDict.IsNull AndAlso Not ExtDict.IsErased Then Return
            If Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            WillModify()
            Dim d As New DBDictionary()
            ExtDict = Db.AddObject(d, ObjectId)
        End Sub

        Friend Overridable Function OwnedIds() As IEnumerable(Of ObjectId)
            Return If(ExtDict.IsNull, New ObjectId() {}, {ExtDict})
        End Function

        Public Overridable Function Clone() As Object
            Dim c = DirectCast(MemberwiseClone(), DBObject)
            c.RestoreState(CaptureState())
            c.Db = Nothing : c.H = 0 : c.Owner = ObjectId.Null : c.ExtDict = ObjectId.Null : c.Mode = OpenMode.ForWrite
            c.ClearOwned()
            Return c
        End Function
        Friend Overridable Sub ClearOwned()
        End Sub

        ''' <summary>
        ''' Dispose does nothing in this stub. In AutoCAD, it closes an object that was opened with
        ''' Open, and it frees an object that was never added to a database.
        ''' </summary>
        Public Overrides Sub Dispose()
        End Sub

        Private Shared ReadOnly fieldCache As New Dictionary(Of Type, FieldInfo())
        Friend Shared Function StateFields(t As Type) As FieldInfo()
            SyncLock fieldCache
                Dim res As FieldInfo() = Nothing
                If fieldCache.TryGetValue(t, res) Then Return res
                Dim list As New List(Of FieldInfo), cur = t
                While cur IsNot Nothing AndAlso cur IsNot GetType(RXObject)
                    list.AddRange(cur.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly).Where(Function(f) Not f.IsDefined(GetType(TransientAttribute), False) AndAlso Not GetType([Delegate]).IsAssignableFrom(f.FieldType)))
                    cur = cur.BaseType
                End While
                res = list.ToArray()
                fieldCache(t) = res
                Return res
            End SyncLock
        End Function
        Friend Shared Function CopyValue(v As Object) As Object
            If TypeOf v Is Array Then Return DirectCast(v, Array).Clone()
            If TypeOf v Is IList Then
                Dim l = DirectCast(Activator.CreateInstance(v.GetType()), IList)
                For Each x In DirectCast(v, IList) : l.Add(x) : Next
                Return l
            End If
            Return v
        End Function
        Friend Function CaptureState() As Object()
            Return StateFields(Me.GetType()).Select(Function(f) CopyValue(f.GetValue(Me))).ToArray()
        End Function
        Friend Sub RestoreState(state As Object())
            Dim fs = StateFields(Me.GetType())
            For i = 0 To fs.Length - 1 : fs(i).SetValue(Me, CopyValue(state(i))) : Next
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    <AttributeUsage(AttributeTargets.Field)> Friend Class TransientAttribute
        Inherits Attribute
    End Class
End Namespace
