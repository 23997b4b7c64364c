Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' How HyDraw objects are marked in a drawing (see /notes/api.md): XData "VESTHyDraw" (kind, application,
    ''' component type) on symbols and connectors, "VESTHyDrawEnv" on envelopes, "HyDrawBalloon" (owner handle,
    ''' property) on balloons; property groups as Xrecords of the extension dictionary; ports as nested "PORT"
    ''' block references with a PORT_NAME attribute.
    ''' </summary>
    Public Module DrawingData
        ''' <summary>
        ''' Application name for the XData on symbols, ports, subsystems, terminators and
        ''' connectors. Value 0 is the kind (compared upper-cased), value 1 the application type and
        ''' value 2 the component type.
        ''' </summary>
        Public Const AppName As String = "VESTHyDraw"
        ''' <summary>
        ''' Envelopes are recognised only by having XData under this name on a Polyline; the values
        ''' themselves are not read here.
        ''' </summary>
        Public Const EnvAppName As String = "VESTHyDrawEnv"
        ''' <summary>
        ''' Balloon XData holds the owner handle, the property name, then the X and Y offset from
        ''' the owner's reference point to the balloon centre.
        ''' </summary>
        Public Const BalloonAppName As String = "HyDrawBalloon"
        ''' <summary>
        ''' Per-axis tolerance used by Near; the Z axis is not compared.
        ''' </summary>
        Public Const PointTolerance As Double = 0.01

        ''' <summary>
        ''' Returns Nothing when the object or its XData for this application is missing, so callers
        ''' can tell "not marked" apart from "marked with no values". The 1001 application-name
        ''' entry is skipped, so index 0 is the first value written by SetXData.
        ''' </summary>
        Public Function XValues(ByVal obj As DBObject, ByVal app As String) As List(Of String)
            If obj Is Nothing Then Return Nothing
            Dim res As New List(Of String)
            Dim rb As ResultBuffer = obj.GetXDataForApplication(app)
            If rb Is Nothing Then Return Nothing
            For Each tv As TypedValue In rb
                If tv.TypeCode <> 1001 Then res.Add(Convert.ToString(tv.Value))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The first XData value, upper-cased so that comparisons against "PORT", "SYMBOL" and the
        ''' other kinds ignore case; "" for unmarked or non-HyDraw objects.
        ''' </summary>
        Public Function Kind(ByVal obj As DBObject) As String
            Dim v As List(Of String) = XValues(obj, AppName)
            If v Is Nothing OrElse v.Count = 0 Then Return ""
            Return v(0).ToUpperInvariant()
        End Function

        ''' <summary>
        ''' An application must be in the RegApp table before XData can be attached under its name,
        ''' so SetXData calls this first. The table is upgraded to write only when the name is new.
        ''' </summary>
        Public Sub RegApp(ByVal db As Database, ByVal tr As Transaction, ByVal app As String)
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
            If rat.Has(app) Then Return
            rat.UpgradeOpen()
            Dim r As New RegAppTableRecord With {.Name = app}
            rat.Add(r)
            tr.AddNewlyCreatedDBObject(r, True)
        End Sub

        ''' <summary>
        ''' Replaces this application's XData with one 1000 string entry per value, in order. The
        ''' transaction must be live because RegApp opens the RegApp table through it.
        ''' </summary>
        Public Sub SetXData(ByVal obj As DBObject, ByVal tr As Transaction, ByVal app As String, ByVal ParamArray values As String())
            RegApp(obj.Database, tr, app)
            Dim rb As New ResultBuffer(New TypedValue(1001, app))
            For Each s As String In values
                rb.Add(New TypedValue(1000, s))
            Next
            ' Objects often arrive open for read (for example through AsObject), and assigning
            ' XData needs write access.
            If Not obj.IsWriteEnabled Then obj.UpgradeOpen()
            obj.XData = rb
        End Sub

        ''' <summary>Opens an Entity, an ObjectId or a DBObject for read in the top transaction.</summary>
        Public Function AsObject(ByVal x As Object, Optional ByVal tr As Transaction = Nothing) As DBObject
            ' Accepts the three forms that callers pass as Object. Anything else, including a null
            ' or erased id, gives Nothing.
            If x Is Nothing Then Return Nothing
            If TypeOf x Is DBObject Then Return x
            If TypeOf x Is ObjectId Then
                Dim id As ObjectId = x
                If id.IsNull OrElse id.IsErased Then Return Nothing
                ' Without an explicit transaction, the database's top transaction is used if one
                ' is running; otherwise a short transaction is started and committed.
                If tr Is Nothing Then tr = id.Database.TransactionManager.TopTransaction
                If tr IsNot Nothing Then Return tr.GetObject(id, OpenMode.ForRead)
                Using t As Transaction = id.Database.TransactionManager.StartTransaction()
                    Dim o As DBObject = t.GetObject(id, OpenMode.ForRead)
                    t.Commit()
                    Return o
                End Using
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Opens the block table for read, then opens the model-space record in the requested mode.
        ''' </summary>
        Public Function ModelSpace(ByVal db As Database, ByVal tr As Transaction, Optional ByVal mode As OpenMode = OpenMode.ForRead) As BlockTableRecord
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Return tr.GetObject(bt(BlockTableRecord.ModelSpace), mode)
        End Function

        ''' <summary>
        ''' The entity must be new and not yet in a database. It is appended to model space and then
        ''' registered with the transaction so that it is committed or aborted with it.
        ''' </summary>
        Public Function AddToModelSpace(ByVal ent As Entity, ByVal tr As Transaction, ByVal db As Database) As ObjectId
            Dim ms As BlockTableRecord = ModelSpace(db, tr, OpenMode.ForWrite)
            Dim id As ObjectId = ms.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            Return id
        End Function

        Public Function HandleText(ByVal obj As DBObject) As String
            Return obj.Handle.ToString()
        End Function

        ''' <summary>
        ''' The text is parsed as hexadecimal, matching Handle.ToString. Text that fails to parse,
        ''' or a handle not in the database, gives ObjectId.Null instead of throwing.
        ''' </summary>
        Public Function FromHandle(ByVal db As Database, ByVal text As String) As ObjectId
            Try
                Return db.GetObjectId(False, New Handle(Convert.ToInt64(text, 16)), 0)
            Catch
                Return ObjectId.Null
            End Try
        End Function

        ''' <summary>Attribute references of a block reference, by tag.</summary>
        Public Function Attributes(ByVal blk As BlockReference, ByVal tr As Transaction) As List(Of AttributeReference)
            ' Entries follow the attribute collection's order, each opened for read; callers
            ' search the list by tag themselves.
            Dim res As New List(Of AttributeReference)
            For Each aid As ObjectId In blk.AttributeCollection
                res.Add(tr.GetObject(aid, OpenMode.ForRead))
            Next
            Return res
        End Function

        ''' <summary>The ports of a symbol in world coordinates: nested "PORT" references of its definition,
        ''' or the symbol's own position for an external port. Key = port name, value = (port object id, point).</summary>
        Public Function Ports(ByVal blk As BlockReference, ByVal tr As Transaction) As List(Of KeyValuePair(Of String, KeyValuePair(Of ObjectId, Point3d)))
            Dim res As New List(Of KeyValuePair(Of String, KeyValuePair(Of ObjectId, Point3d)))
            ' A port symbol is its own single port. It is named by its ITEM# attribute, or "PORT"
            ' when it has none, and placed at its own position.
            If Kind(blk) = "PORT" Then
                Dim nm As String = Attributes(blk, tr).Where(Function(a) a.Tag = "ITEM#").Select(Function(a) a.TextString).FirstOrDefault()
                res.Add(New KeyValuePair(Of String, KeyValuePair(Of ObjectId, Point3d))(If(nm, "PORT"), New KeyValuePair(Of ObjectId, Point3d)(blk.ObjectId, blk.Position)))
                Return res
            End If
            ' For other symbols, the nested "PORT" references of the block definition are
            ' collected. The name match ignores case, and a port without a PORT_NAME attribute is
            ' keyed by "".
            Dim btr As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead)
            For Each id As ObjectId In btr
                Dim p As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If p Is Nothing OrElse p.Name.ToUpperInvariant() <> "PORT" Then Continue For
                Dim nm As String = Attributes(p, tr).Where(Function(a) a.Tag = "PORT_NAME").Select(Function(a) a.TextString).FirstOrDefault()
                ' Nested positions are in block-definition coordinates, so the reference's
                ' BlockTransform maps them into world space, applying its insertion point,
                ' rotation and scale.
                res.Add(New KeyValuePair(Of String, KeyValuePair(Of ObjectId, Point3d))(If(nm, ""), New KeyValuePair(Of ObjectId, Point3d)(id, p.Position.TransformBy(blk.BlockTransform))))
            Next
            Return res
        End Function

        ''' <summary>Model-space entities of one kind: a predicate over each entity.</summary>
        Public Function FindAll(ByVal db As Database, ByVal tr As Transaction, ByVal test As Func(Of Entity, Boolean)) As List(Of Entity)
            ' Scans model space only, skipping erased ids and non-entities. Each balloon or
            ' envelope-text lookup built on this walks the whole model space.
            Dim res As New List(Of Entity)
            For Each id As ObjectId In ModelSpace(db, tr)
                If id.IsErased Then Continue For
                Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If e IsNot Nothing AndAlso test(e) Then res.Add(e)
            Next
            Return res
        End Function

        ''' <summary>
        ''' A connector is a Polyline whose HyDraw kind is CONNECTOR; block references with that
        ''' kind do not qualify.
        ''' </summary>
        Public Function IsConnector(ByVal obj As DBObject) As Boolean
            Return TypeOf obj Is Polyline AndAlso Kind(obj) = "CONNECTOR"
        End Function

        Public Function IsEnvelopeObj(ByVal obj As DBObject) As Boolean
            Return TypeOf obj Is Polyline AndAlso XValues(obj, EnvAppName) IsNot Nothing
        End Function

        ''' <summary>
        ''' Compares X and Y within a square box. For example, (0,0) and (0.01,0.005) are near,
        ''' while (0,0) and (0.02,0) are not.
        ''' </summary>
        Public Function Near(ByVal a As Point3d, ByVal b As Point3d) As Boolean
            Return Math.Abs(a.X - b.X) <= PointTolerance AndAlso Math.Abs(a.Y - b.Y) <= PointTolerance
        End Function

        Public Function Extents(ByVal ent As Entity) As Extents3d
            Return ent.GeometricExtents
        End Function

        ''' <summary>
        ''' Upgrades only when needed and returns the same object, so calls can be chained as
        ''' Write(x).Erase().
        ''' </summary>
        Public Function Write(Of T As DBObject)(ByVal obj As T) As T
            If Not obj.IsWriteEnabled Then obj.UpgradeOpen()
            Return obj
        End Function
    End Module

End Namespace
