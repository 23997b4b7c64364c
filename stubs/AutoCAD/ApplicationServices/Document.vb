' Stand-in for the AutoCAD API (not AutoCAD): Document, DocumentCollection, DocumentLock and their events.
Imports System.Collections
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices
    Public Enum DocumentLockMode
        NotLocked = 0
        Write = 1
        ProtectedAutoWrite = 2
        Read = 4
        ProtectedRead = 8
        ExclusiveWrite = 16
        AutoWrite = 64
    End Enum

    Public Class DocumentLock
        Implements IDisposable
        Private ReadOnly Doc As Document
        Private Done As Boolean
        Friend Sub New(d As Document)
            Doc = d : Doc.LockCount += 1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If Done Then Return
            Done = True : Doc.LockCount -= 1
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Public Sub New(name As String)
            GlobalCommandName = name
        End Sub
    End Class

    ''' <summary>One open drawing: its database, editor, user data, window and command events.</summary>
    Public Class Document
        Implements IDisposable
        Private Shared Counter As Integer
        Friend LockCount As Integer
        Friend DbmodStack As New Stack(Of Integer)
        ''' <summary>Name of the block open in the block editor (_-BEDIT), Nothing when closed.</summary>
        Friend EditedBlock As String
        ''' <summary>The edited block changed since BEDIT/BSAVE.</summary>
        Friend BlockChanged As Boolean
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Property Name As String
        Public ReadOnly Property IsReadOnly As Boolean
        Public ReadOnly Property UserData As New Hashtable
        Public ReadOnly Property Window As New Autodesk.AutoCAD.Windows.Window
        Public ReadOnly Property CommandInProgress As String = ""
        Friend Property IsClosed As Boolean

        Friend Sub New(db As Database, fileName As String, readOnlyDoc As Boolean)
            Database = db : IsReadOnly = readOnlyDoc
            If String.IsNullOrEmpty(fileName) Then
                Counter += 1 : fileName = "Drawing" & Counter & ".dwg"
            End If
            Name = fileName
            Editor = New Editor(Me)
        End Sub

        Public ReadOnly Property IsActive As Boolean
            Get
                Return Core.Application.DocumentManager.MdiActiveDocument Is Me
            End Get
        End Property
        Public ReadOnly Property TransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event ImpliedSelectionChanged As EventHandler

        Friend Sub SetCommand(name As String)
            _CommandInProgress = If(name, "")
        End Sub
        Friend Sub RaiseCommandWillStart(name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub RaiseCommandEnded(name As String, how As Integer)
            ' Any non-zero code raises CommandCancelled, because this stub has no CommandFailed
            ' event, which AutoCAD raises for a command that fails.
            Select Case how
                Case 0 : RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
                Case Else : RaiseEvent CommandCancelled(Me, New CommandEventArgs(name))
            End Select
        End Sub
        Friend Sub RaiseImpliedSelectionChanged()
            RaiseEvent ImpliedSelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock(Me)
        End Function
        ''' <summary>
        ''' All four arguments are ignored and this acts as the plain overload, so no mode is
        ''' applied and it never fails or prompts; AutoCAD applies the requested mode and can prompt
        ''' when the lock cannot be granted.
        ''' </summary>
        Public Function LockDocument(lockMode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            Return New DocumentLock(Me)
        End Function

        ''' <summary>Queues the text into the host input, read before stdin (after the running command ends).</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' The wrapUpInactiveDoc and echoCommand arguments are ignored here, whereas AutoCAD
            ' uses echoCommand to decide whether the sent text is echoed on the command line.
            If activate Then Core.Application.DocumentManager.MdiActiveDocument = Me
            AcadStandIn.Host.SendText(command)
        End Sub

        ''' <summary>Keeps the drawing's modified state across a change (nothing here tracks DBMOD beyond the stack).</summary>
        Public Sub PushDbmod()
            ' A dummy zero is pushed and DBMOD is left untouched, while AutoCAD saves the
            ' drawing's DBMOD here so that PopDbmod restores it.
            DbmodStack.Push(0)
        End Sub
        Public Sub PopDbmod()
            If DbmodStack.Count > 0 Then DbmodStack.Pop()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Shared Operator =(a As Document, b As Document) As Boolean
            Return a Is b
        End Operator
        Public Shared Operator <>(a As Document, b As Document) As Boolean
            Return a IsNot b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj Is Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return RuntimeHelpers.GetHashCode(Me)
        End Function
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Public Sub New(doc As Document)
            Document = doc
        End Sub
    End Class
    Public Delegate Sub DocumentDestroyedEventHandler(sender As Object, e As DocumentDestroyedEventArgs)
    Public Class DocumentDestroyedEventArgs
        Inherits EventArgs
        Public ReadOnly Property FileName As String
        Public Sub New(name As String)
            FileName = name
        End Sub
    End Class

    ''' <summary>The open drawings; Add/Open make the new one active as AutoCAD does.</summary>
    Public Class DocumentCollection
        Implements IEnumerable
        Private ReadOnly Docs As New List(Of Document)
        Private Active As Document
        Friend Sub New()
        End Sub

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentToBeDeactivated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Public Event DocumentDestroyed As DocumentDestroyedEventHandler

        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.ToList().GetEnumerator()
        End Function

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(value As Document)
                If value Is Active OrElse value Is Nothing Then Return
                If Active IsNot Nothing Then RaiseEvent DocumentToBeDeactivated(Me, New DocumentCollectionEventArgs(Active))
                Active = value
                HostApplicationServices.WorkingDatabase = value.Database
                RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property
        Public Property CurrentDocument As Document
            Get
                Return Active
            End Get
            Set(value As Document)
                MdiActiveDocument = value
            End Set
        End Property

        ''' <summary>Opens a document on the database and makes it the active one.</summary>
        Friend Function AddDocument(db As Database, fileName As String, readOnlyDoc As Boolean) As Document
            Dim d As New Document(db, fileName, readOnlyDoc)
            Docs.Add(d)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(d))
            MdiActiveDocument = d
            Return d
        End Function

        ''' <summary>New drawing from a template (path, or a file name searched below the program folder); "" = blank.</summary>
        Public Function Add(templateFileName As String) As Document
            Dim db As Database
            Dim path As String = AcadStandIn.Host.FindFile(templateFileName)
            If path Is Nothing Then
                db = New Database(True, False)
            Else
                db = New Database(False, True)
                db.ReadDwgFile(path, IO.FileShare.ReadWrite, True, "")
            End If
            Return AddDocument(db, Nothing, False)
        End Function

        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Return Open(fileName, forReadOnly, "")
        End Function
        Public Function Open(fileName As String, forReadOnly As Boolean, password As String) As Document
            Dim path As String = AcadStandIn.Host.FindFile(fileName)
            If path Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound)
            Dim db As New Database(False, True)
            db.ReadDwgFile(path, IO.FileShare.ReadWrite, True, password)
            Return AddDocument(db, IO.Path.GetFullPath(path), forReadOnly)
        End Function

        ''' <summary>Closes the document without saving; the last remaining one becomes active.</summary>
        Friend Sub Close(d As Document)
            If Not Docs.Contains(d) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(d))
            Docs.Remove(d) : d.IsClosed = True
            If Active Is d Then
                Active = Nothing
                If Docs.Count > 0 Then MdiActiveDocument = Docs(Docs.Count - 1)
            End If
            RaiseEvent DocumentDestroyed(Me, New DocumentDestroyedEventArgs(d.Name))
            d.Database.Dispose()
        End Sub
    End Class

    Public Module DocumentCollectionExtension
        <Extension>
        Public Function Add(docs As DocumentCollection, templateFileName As String) As Document
            Return docs.Add(templateFileName)
        End Function
    End Module

    Public Module DocumentExtension
        <Extension>
        Public Sub CloseAndDiscard(doc As Document)
            Core.Application.DocumentManager.Close(doc)
        End Sub
        ''' <summary>The COM document of the drawing.</summary>
        <Extension>
        Public Function GetAcadDocument(doc As Document) As Object
            Return New Autodesk.AutoCAD.Interop.AcadDocument(doc)
        End Function
        ''' <summary>A picture of the drawing's model space (lines, arcs, circles, texts) scaled into the size.</summary>
        <Extension>
        Public Function CapturePreviewImage(doc As Document, width As UInteger, height As UInteger) As Drawing.Bitmap
            Return AcadStandIn.Preview.Draw(doc.Database, CInt(width), CInt(height), Nothing)
        End Function
    End Module
End Namespace
