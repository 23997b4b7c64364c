' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.Runtime (command attributes, extension loading, errors, RX classes).
Imports System.Reflection

Namespace Autodesk.AutoCAD.Runtime
    <Flags> Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPerspective = 8
        NoMultiple = 16
        NoTileMode = 32
        NoPaperSpace = 64
        NoOem = 256
        Undefined = 512
        InProgress = 1024
        Defun = 2048
        NoNewStack = 65536
        NoInternalLock = 131072
        DocReadLock = 524288
        DocExclusiveLock = 1048576
        Session = 2097152
        Interruptible = 4194304
        NoHistory = 8388608
        NoUndoMarker = 16777216
        NoBlockEditor = 33554432
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName : Me.Flags = flags
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet = 3
        InvalidInput = 5
        KeyNotFound = 52
        DuplicateKey = 53
        InvalidKey = 54
        NullObjectId = 59
        WasErased = 64
        NotOpenForWrite = 71
        DuplicateRecordName = 98
        InvalidIndex = 60
        FileNotFound = 101
        NoActiveTransactions = 326
        NotInDatabase = 19
        WrongObjectType = 18
        BadDxfSequence = 200
        UserBreak = 80
        FilerError = 102
        InvalidExtents = 144
        UnknownHandle = 30
        NotApplicable = 9
    End Enum

    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New(status As ErrorStatus)
            MyBase.New("e" & status.ToString())
            ErrorStatus = status
        End Sub
        Public Sub New(status As ErrorStatus, message As String)
            MyBase.New(message)
            ErrorStatus = status
        End Sub
    End Class

    Public Class RXObject
        Implements IDisposable
        Public Shared Function GetClass(t As Type) As RXClass
            Return RXClass.Of(t)
        End Function
        ''' <summary>
        ''' This body is empty, so disposing releases nothing. In AutoCAD, disposing an RXObject
        ''' frees the native object behind it.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class RXClass
        Private Shared ReadOnly known As New Dictionary(Of Type, RXClass)
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Public ReadOnly Property ClrType As Type
        Private Sub New(t As Type)
            ClrType = t
            ' This gives names such as AcDbDBText and AcDbDBPoint, whereas AutoCAD names those
            ' classes AcDbText and AcDbPoint. A name matches AutoCAD's only when the CLR type name
            ' equals the native class name without its AcDb prefix.
            Name = "AcDb" & t.Name
            Dim known = {"BlockReference:INSERT", "Polyline:LWPOLYLINE", "Polyline2d:POLYLINE", "Polyline3d:POLYLINE", "DBText:TEXT", "AttributeReference:ATTRIB", "AttributeDefinition:ATTDEF", "DBPoint:POINT", "BlockTableRecord:BLOCK_RECORD", "LayerTableRecord:LAYER", "LinetypeTableRecord:LTYPE", "TextStyleTableRecord:STYLE", "RegAppTableRecord:APPID", "DBDictionary:DICTIONARY", "Xrecord:XRECORD"}
            Dim hit = known.FirstOrDefault(Function(k) k.StartsWith(t.Name & ":"))
            DxfName = If(hit IsNot Nothing, hit.Substring(t.Name.Length + 1), t.Name.ToUpperInvariant())
        End Sub
        Public Shared Function [Of](t As Type) As RXClass
            SyncLock known
                Dim c As RXClass = Nothing
                If Not known.TryGetValue(t, c) Then c = New RXClass(t) : known(t) = c
                Return c
            End SyncLock
        End Function
        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other IsNot Nothing AndAlso other.ClrType.IsAssignableFrom(ClrType)
        End Function
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public NotInheritable Class ExtensionLoader
        Private Shared ReadOnly loaded As New Dictionary(Of String, Assembly)(StringComparer.OrdinalIgnoreCase)
        Public Shared Event AssemblyLoaded(asm As Assembly)
        Private Shared Function FullPath(path As String) As String
            Return IO.Path.GetFullPath(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Function
        Public Shared Function IsLoaded(path As String) As Boolean
            Return loaded.ContainsKey(FullPath(path))
        End Function
        ' The types of an assembly that load (those whose dependencies are missing are left out).
        Friend Shared Function LoadableTypes(asm As Assembly) As Type()
            Try
                Return asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Return ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
        End Function
        Public Shared Sub Load(path As String)
            Dim full = FullPath(path)
            If loaded.ContainsKey(full) Then Return
            If Not IO.File.Exists(full) Then Throw New Exception(ErrorStatus.FileNotFound, "eFileNotFound: " & path)
            Dim asm = Assembly.LoadFrom(full)
            loaded(full) = asm
            ' Every concrete type that implements IExtensionApplication is created and
            ' initialized. The ExtensionApplication assembly attribute, which AutoCAD uses to pick
            ' the class when it is present, is not read here.
            Dim appTypes = LoadableTypes(asm).Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(IExtensionApplication).IsAssignableFrom(t)).ToList()
            RaiseEvent AssemblyLoaded(asm)
            For Each t In appTypes
                Dim app = DirectCast(Activator.CreateInstance(t), IExtensionApplication)
                app.Initialize()
            Next
        End Sub
    End Class
End Namespace
