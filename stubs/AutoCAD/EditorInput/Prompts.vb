' Stand-in for the AutoCAD API (not AutoCAD): prompt options/results, keywords, selection sets and filters.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput
    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, text As String)
            Me.Status = status : StringResult = text
        End Sub
    End Class
    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, text As String, p As Point3d)
            MyBase.New(status, text)
            Value = p
        End Sub
    End Class
    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, ss As SelectionSet)
            Me.Status = status : Value = ss
        End Sub
    End Class

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
    End Class
    Public Class KeywordCollection
        Inherits List(Of Keyword)
        Public Property [Default] As String
        Public Overloads Sub Add(globalName As String)
            Add(globalName, globalName, globalName)
        End Sub
        Public Overloads Sub Add(globalName As String, localName As String, displayName As String)
            MyBase.Add(New Keyword With {.GlobalName = globalName, .LocalName = localName, .DisplayName = displayName})
        End Sub
        ''' <summary>The global name of the keyword the answer names (whole name or unique start), else Nothing.</summary>
        Friend Function Match(answer As String) As String
            Dim a = answer.TrimStart("_"c)
            Dim exact = Me.FirstOrDefault(Function(k) String.Equals(k.LocalName, a, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(k.GlobalName, a, StringComparison.OrdinalIgnoreCase))
            If exact IsNot Nothing Then Return exact.GlobalName
            Dim starts = Me.Where(Function(k) k.LocalName.StartsWith(a, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(starts.Count = 1, starts(0).GlobalName, Nothing)
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Public Property Message As String
        Public Property AllowNone As Boolean
        Public Property AppendKeywordsToMessage As Boolean = True
        Public ReadOnly Property Keywords As New KeywordCollection
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Friend Function FullMessage() As String
            If Keywords.Count = 0 OrElse Not AppendKeywordsToMessage Then Return Message
            Dim m = Message.TrimEnd(":"c, " "c)
            Return m & " [" & String.Join("/", Keywords.Select(Function(k) k.DisplayName)) & "]" & If(String.IsNullOrEmpty(Keywords.Default), "", " <" & Keywords.Default & ">") & ": "
        End Function
    End Class
    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String
        Public Property AllowDuplicates As Boolean
        Public Property SingleOnly As Boolean
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class
    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly Items As List(Of ObjectId)
        Friend Sub New(ids As List(Of ObjectId))
            Items = ids
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return New SelectedObject(Items(index))
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return Items.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.Select(Function(i) New SelectedObject(i)).ToList().GetEnumerator()
        End Function
    End Class

    <Flags> Public Enum SelectionFlags
        Normal = 0
        PickPoints = 1
        Duplicates = 2
        NestedEntities = 4
        SubEntities = 8
        SinglePick = 16
        PickfirstSet = 32
        PreviousSet = 64
        SubSelection = 128
        Undo = 256
        FailedPickAuto = 512
    End Enum
    Public Delegate Sub SelectionAddedEventHandler(sender As Object, e As SelectionAddedEventArgs)
    Public Delegate Sub SelectionRemovedEventHandler(sender As Object, e As SelectionRemovedEventArgs)
    Public Class SelectionAddedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Selection As SelectionSet
        Public ReadOnly Property AddedObjects As SelectionSet
        Public ReadOnly Property Flags As SelectionFlags
        Private ReadOnly Removed As New HashSet(Of Integer)
        Friend Sub New(sel As SelectionSet, added As SelectionSet, f As SelectionFlags)
            Selection = sel : AddedObjects = added : Flags = f
        End Sub
        ''' <summary>Takes the added object at the index out of the selection.</summary>
        Public Sub Remove(index As Integer)
            Removed.Add(index)
        End Sub
        Friend Function Kept() As List(Of ObjectId)
            Dim ids = AddedObjects.GetObjectIds()
            Return Enumerable.Range(0, ids.Length).Where(Function(i) Not Removed.Contains(i)).Select(Function(i) ids(i)).ToList()
        End Function
    End Class
    Public Class SelectionRemovedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Selection As SelectionSet
        Public ReadOnly Property RemovedObjects As SelectionSet
        Friend Sub New(sel As SelectionSet, removed As SelectionSet)
            Selection = sel : RemovedObjects = removed
        End Sub
    End Class

    ''' <summary>Filter by DXF codes: 0 entity type, 2 block name, 8 layer (wildcards, comma lists), 1001 XData application.</summary>
    Public Class SelectionFilter
        Private ReadOnly Values As TypedValue()
        Public Sub New(value As TypedValue())
            Values = value
        End Sub
        Friend Function Passes(en As Entity) As Boolean
            For Each tv In Values
                Dim pattern = CStr(tv.Value).ToUpperInvariant()
                Dim actual As String = Nothing
                Select Case tv.TypeCode
                    Case 0 : actual = en.ObjectId.ObjectClass.DxfName
                    Case 2 : actual = If(TryCast(en, BlockReference)?.Name, "")
                    Case 8 : actual = en.Layer
                    Case 1001
                        If en.GetXDataForApplication(CStr(tv.Value)) Is Nothing Then Return False
                        Continue For
                    ' Any other DXF code, the -4 grouping operators included, is ignored and lets
                    ' the entity pass. AutoCAD applies the full filter grammar.
                    Case Else : Continue For
                End Select
                ' Patterns go through VB Like, which shares * ? # with AutoCAD wildcards but not
                ' @, ~ or the backquote escape.
                If Not pattern.Split(","c).Any(Function(p) actual.ToUpperInvariant() Like p) Then Return False
            Next
            Return True
        End Function
    End Class
End Namespace
