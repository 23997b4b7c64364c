' Stand-in for the AutoCAD API (not AutoCAD): transactions that nest, commit, or abort by restoring the objects they changed.
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Class TransactionManager
        Inherits RXObject
        Friend ReadOnly Db As Database
        Friend ReadOnly Stack As New List(Of Transaction)
        Public Sub New(db As Database)
            Me.Db = db
        End Sub
        Public Overridable Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            Stack.Add(t)
            Return t
        End Function
        Public Overridable Function StartOpenCloseTransaction() As OpenCloseTransaction
            Return New OpenCloseTransaction(Me)
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        Friend Sub Pop(t As Transaction)
            Stack.Remove(t)
        End Sub
    End Class

    Public Class Transaction
        Inherits RXObject
        Private ReadOnly tm As TransactionManager
        Friend ReadOnly Snaps As New Dictionary(Of DBObject, Object())
        Friend ReadOnly Created As New HashSet(Of DBObject)
        Friend Done As Boolean
        Friend Sub New(tm As TransactionManager)
            Me.tm = tm
        End Sub
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        ''' <summary>
        ''' forceOpenOnLockedLayer is never read, so layer locks are not checked here. AutoCAD
        ''' refuses to open an entity on a locked layer for write unless this flag is True.
        ''' </summary>
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim o = id.Obj
            If o.Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If o.ErasedFlag AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then
                Track(o)
                o.Mode = OpenMode.ForWrite
            ElseIf o.Mode <> OpenMode.ForWrite OrElse Not (Snaps.ContainsKey(o) OrElse Created.Contains(o)) Then
                o.Mode = mode
            End If
            Return o
        End Function
        Friend Sub Track(o As DBObject)
            If Done OrElse Created.Contains(o) OrElse Snaps.ContainsKey(o) Then Return
            Snaps(o) = o.CaptureState()
        End Sub
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then Created.Add(obj)
        End Sub
        Public Overridable Sub Commit()
            If Done Then Return
            Done = True
            tm.Pop(Me)
            Dim parent = If(TypeOf Me Is OpenCloseTransaction, Nothing, tm.TopTransaction)
            If parent IsNot Nothing Then
                For Each kv In Snaps
                    If Not parent.Snaps.ContainsKey(kv.Key) AndAlso Not parent.Created.Contains(kv.Key) Then parent.Snaps(kv.Key) = kv.Value
                Next
                parent.Created.UnionWith(Created)
            Else
                For Each o In Snaps.Keys.Concat(Created).ToList()
                    o.Mode = OpenMode.ForRead
                Next
                For Each o In Snaps.Keys.ToList()
                    If Not o.ErasedFlag AndAlso o.Db IsNot Nothing Then o.Db.RaiseModified(o)
                Next
            End If
        End Sub
        Public Overridable Sub Abort()
            If Done Then Return
            Done = True
            tm.Pop(Me)
            For Each kv In Snaps
                kv.Key.RestoreState(kv.Value)
                kv.Key.Mode = OpenMode.ForRead
            Next
            For Each o In Created
                o.Db?.RemoveObject(o)
            Next
        End Sub
        Public Overrides Sub Dispose()
            If Not Done Then Abort()
        End Sub
    End Class

    Public Class OpenCloseTransaction
        Inherits Transaction
        Friend Sub New(tm As TransactionManager)
            MyBase.New(tm)
        End Sub
    End Class

    Public NotInheritable Class HostApplicationServices
        Private Shared _working As Database
        Public Shared Property WorkingDatabase As Database
            Get
                Return _working
            End Get
            Set(value As Database)
                _working = value
            End Set
        End Property
    End Class

End Namespace
