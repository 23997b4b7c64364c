' Stand-in for the AutoCAD API (not AutoCAD): the COM objects the code reaches (AcadApplication, AcadDocument, selection sets), no COM.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum
    ''' <summary>An entity of model space as the COM API hands it out.</summary>
    Public Class AcadEntity
        Public ReadOnly Property ObjectID As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectID = id
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop
    Public Class AcadApplication
        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim d = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Return If(d Is Nothing, Nothing, New AcadDocument(d))
            End Get
        End Property
        ''' <summary>Sets the active document's view to the window given by two corner points (arrays x, y, z).</summary>
        Public Sub ZoomWindow(lowerLeft As Object, upperRight As Object)
            Dim ed = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim v = ed.GetCurrentView()
            v.CenterPoint = New Geometry.Point2d((lowerLeft(0) + upperRight(0)) / 2, (lowerLeft(1) + upperRight(1)) / 2)
            v.Width = Math.Abs(upperRight(0) - lowerLeft(0)) : v.Height = Math.Abs(upperRight(1) - lowerLeft(1))
            ed.SetCurrentView(v)
        End Sub
    End Class

    Public Class AcadDocument
        Friend ReadOnly Doc As Document
        Friend Sub New(d As Document)
            Doc = d
        End Sub
        Public ReadOnly Property Application As New AcadApplication
        ''' <summary>Size of the drawing window in pixels (the size Export draws).</summary>
        Public Property Height As Integer
            Get
                Return CInt(Doc.Window.DeviceIndependentSize.Height)
            End Get
            Set(value As Integer)
                Doc.Window.DeviceIndependentSize = New System.Windows.Size(Doc.Window.DeviceIndependentSize.Width, value)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return CInt(Doc.Window.DeviceIndependentSize.Width)
            End Get
            Set(value As Integer)
                Doc.Window.DeviceIndependentSize = New System.Windows.Size(value, Doc.Window.DeviceIndependentSize.Height)
            End Set
        End Property
        Public Sub SendCommand(command As String)
            AcadStandIn.Host.RunNow(command)
        End Sub
        ''' <summary>
        ''' This method has an empty body here, so nothing is redrawn. AutoCAD's Regen regenerates
        ''' the drawing for the active viewport or for all viewports, as the argument asks.
        ''' </summary>
        Public Sub Regen(which As Common.AcRegenType)
        End Sub
        Public ReadOnly Property SelectionSets As AcadSelectionSets
            Get
                Return AcadSelectionSets.Of(Doc)
            End Get
        End Property
        Public ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Return New AcadModelSpace(Doc.Editor.SelectAll())
            End Get
        End Property
        ''' <summary>Writes the selection set's entities, drawn in the current view at the window size, to file & "." & extension.</summary>
        Public Sub Export(fileName As String, extension As String, selectionSet As AcadSelectionSet)
            Dim ids = selectionSet.Items.Select(Function(e) e.ObjectID).ToList()
            ' through a FileStream, so MONO_IOMAP maps a path written with "\" (GDI+ file names are not mapped)
            Using bmp = AcadStandIn.Preview.Draw(Doc.Database, Width, Height, ids, Doc.Editor.GetCurrentView()), fs As New IO.FileStream(fileName & "." & extension.ToLowerInvariant(), IO.FileMode.Create)
                ' The file is always written as a BMP bitmap, whatever the extension says. In
                ' AutoCAD's Export, the extension chooses the output format, such as WMF, DXF or
                ' SAT.
                bmp.Save(fs, Drawing.Imaging.ImageFormat.Bmp)
            End Using
        End Sub
    End Class

    Public Class AcadModelSpace
        Private ReadOnly Ids As ObjectId()
        Friend Sub New(r As EditorInput.PromptSelectionResult)
            Ids = If(r.Status = EditorInput.PromptStatus.OK, r.Value.GetObjectIds(), New ObjectId() {})
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Length
            End Get
        End Property
        Public Function Item(index As Object) As Common.AcadEntity
            Return New Common.AcadEntity(Ids(CInt(index)))
        End Function
    End Class

    ''' <summary>Named selection sets of a document.</summary>
    Public Class AcadSelectionSets
        Implements IEnumerable
        Private Shared ReadOnly PerDoc As New Dictionary(Of Document, AcadSelectionSets)
        Friend ReadOnly Sets As New List(Of AcadSelectionSet)
        Friend Shared Function [Of](d As Document) As AcadSelectionSets
            If Not PerDoc.ContainsKey(d) Then PerDoc(d) = New AcadSelectionSets
            Return PerDoc(d)
        End Function
        Public Function Add(name As String) As AcadSelectionSet
            If Sets.Any(Function(x) x.Name = name) Then Throw New ArgumentException("Duplicate selection set name: " & name)
            Dim s As New AcadSelectionSet(Me, name)
            Sets.Add(s)
            Return s
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Sets.ToList().GetEnumerator()
        End Function
    End Class
    Public Class AcadSelectionSet
        Private ReadOnly Owner As AcadSelectionSets
        Public ReadOnly Property Name As String
        Friend ReadOnly Items As New List(Of Common.AcadEntity)
        Friend Sub New(o As AcadSelectionSets, n As String)
            Owner = o : Name = n
        End Sub
        Public Sub AddItems(entities As Object)
            For Each e As Common.AcadEntity In entities
                If e IsNot Nothing Then Items.Add(e)
            Next
        End Sub
        Public Sub Delete()
            Owner.Sets.Remove(Me)
        End Sub
    End Class
End Namespace
