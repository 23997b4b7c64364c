' Stand-in for the AutoCAD API (not AutoCAD): the in-memory drawing database, its header variables, events, cloning and Insert/Wblock.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class Database
        Inherits RXObject
        Friend ReadOnly Objects As New Dictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Friend ReadOnly Header As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Loading As Boolean
        Private ReadOnly tm As TransactionManager
        Friend BtId, LtId, LaId, TsId, RaId, DsId, VpId, VwId, UcsId, NodId As ObjectId

        Public Event ObjectAppended As ObjectEventHandler
        Public Event ObjectModified As ObjectEventHandler
        Public Event ObjectReappended As ObjectEventHandler
        Public Event ObjectErased As ObjectErasedEventHandler

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            tm = New TransactionManager(Me)
            Header("Ltscale") = 1.0 : Header("Pdmode") = 0 : Header("Pdsize") = 0.0 : Header("Insbase") = Point3d.Origin
            Header("Limmin") = Point2d.Origin : Header("Limmax") = New Point2d(12, 9) : Header("Orthomode") = False
            Header("Extmin") = New Point3d(1.0E+20, 1.0E+20, 1.0E+20) : Header("Extmax") = New Point3d(-1.0E+20, -1.0E+20, -1.0E+20)
            Header("Clayer") = "0" : Header("Textsize") = 0.2 : Header("Insunits") = 0
            If buildDefaultDrawing Then BuildDefault()
            If HostApplicationServices.WorkingDatabase Is Nothing AndAlso Not noDocument Then HostApplicationServices.WorkingDatabase = Me
        End Sub
        Private Sub BuildDefault()
            Loading = True
            BtId = AddObject(New BlockTable(), ObjectId.Null)
            LaId = AddObject(New LayerTable(), ObjectId.Null)
            LtId = AddObject(New LinetypeTable(), ObjectId.Null)
            TsId = AddObject(New TextStyleTable(), ObjectId.Null)
            RaId = AddObject(New RegAppTable(), ObjectId.Null)
            DsId = AddObject(New DimStyleTable(), ObjectId.Null)
            VpId = AddObject(New ViewportTable(), ObjectId.Null)
            VwId = AddObject(New ViewTable(), ObjectId.Null)
            UcsId = AddObject(New UcsTable(), ObjectId.Null)
            NodId = AddObject(New DBDictionary(), ObjectId.Null)
            For Each n In {"ByBlock", "ByLayer", "Continuous"}
                Table(LtId).Add(New LinetypeTableRecord With {.RecName = n, .Ascii = If(n = "Continuous", "Solid line", "")})
            Next
            Table(LaId).Add(New LayerTableRecord With {.RecName = "0"})
            Table(TsId).Add(New TextStyleTableRecord With {.RecName = "Standard"})
            Table(RaId).Add(New RegAppTableRecord With {.RecName = "ACAD"})
            Table(DsId).Add(New DimStyleTableRecord With {.RecName = "Standard"})
            Table(VpId).Add(New ViewportTableRecord With {.RecName = "*Active"})
            Table(BtId).Add(New BlockTableRecord With {.RecName = BlockTableRecord.ModelSpace})
            Table(BtId).Add(New BlockTableRecord With {.RecName = BlockTableRecord.PaperSpace})
            DirectCast(NodId.Obj, DBDictionary).SetAt("ACAD_GROUP", New DBDictionary())
            Loading = False
        End Sub
        Private Shared Function Table(id As ObjectId) As SymbolTable
            Return DirectCast(id.Obj, SymbolTable)
        End Function

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return tm
            End Get
        End Property
        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return BtId
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return LaId
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return LtId
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return RaId
            End Get
        End Property
        Public ReadOnly Property ViewportTableId As ObjectId
            Get
                Return VpId
            End Get
        End Property
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return NodId
            End Get
        End Property
        ''' <summary>
        ''' This always returns the model-space block. AutoCAD returns the paper-space block record
        ''' when a layout is the current space.
        ''' </summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return Table(BtId)(BlockTableRecord.ModelSpace)
            End Get
        End Property
        Friend ReadOnly Property ModelSpaceId As ObjectId
            Get
                Return Table(BtId).Find(BlockTableRecord.ModelSpace)
            End Get
        End Property
        Friend Function SymbolId(Of T As SymbolTable)(name As String) As ObjectId
            Dim tid = {BtId, LaId, LtId, TsId, RaId, DsId, VpId, VwId, UcsId}.FirstOrDefault(Function(i) TypeOf i.Obj Is T)
            If tid.IsNull OrElse Not Table(tid).Has(name) Then Return ObjectId.Null
            Return Table(tid)(name)
        End Function
        Friend Function LinetypeId(name As String) As ObjectId
            Return SymbolId(Of LinetypeTable)(name)
        End Function

        Private Function HeaderValue(Of T)(name As String) As T
            Return CType(Header(name), T)
        End Function
        Public Property Ltscale As Double
            Get
                Return HeaderValue(Of Double)("Ltscale")
            End Get
            Set(value As Double)
                Header("Ltscale") = value
            End Set
        End Property
        Public Property Pdmode As Integer
            Get
                Return HeaderValue(Of Integer)("Pdmode")
            End Get
            Set(value As Integer)
                Header("Pdmode") = value
            End Set
        End Property
        Public Property Pdsize As Double
            Get
                Return HeaderValue(Of Double)("Pdsize")
            End Get
            Set(value As Double)
                Header("Pdsize") = value
            End Set
        End Property
        Public Property Insbase As Point3d
            Get
                Return HeaderValue(Of Point3d)("Insbase")
            End Get
            Set(value As Point3d)
                Header("Insbase") = value
            End Set
        End Property
        Public Property Limmin As Point2d
            Get
                Return HeaderValue(Of Point2d)("Limmin")
            End Get
            Set(value As Point2d)
                Header("Limmin") = value
            End Set
        End Property
        Public Property Limmax As Point2d
            Get
                Return HeaderValue(Of Point2d)("Limmax")
            End Get
            Set(value As Point2d)
                Header("Limmax") = value
            End Set
        End Property
        Public Property Extmin As Point3d
            Get
                Return HeaderValue(Of Point3d)("Extmin")
            End Get
            Set(value As Point3d)
                Header("Extmin") = value
            End Set
        End Property
        Public Property Extmax As Point3d
            Get
                Return HeaderValue(Of Point3d)("Extmax")
            End Get
            Set(value As Point3d)
                Header("Extmax") = value
            End Set
        End Property
        Public Property Orthomode As Boolean
            Get
                Return HeaderValue(Of Boolean)("Orthomode")
            End Get
            Set(value As Boolean)
                Header("Orthomode") = value
            End Set
        End Property
        Friend ReadOnly Property ClayerName As String
            Get
                Return CStr(Header("Clayer"))
            End Get
        End Property
        ''' <summary>
        ''' The getter always gives the "Standard" style, and the setter ignores its value. In
        ''' AutoCAD, this property reads and sets the current text style, so assigning another style
        ''' here has no effect.
        ''' </summary>
        Public Property Textstyle As ObjectId
            Get
                Return SymbolId(Of TextStyleTable)("Standard")
            End Get
            Set(value As ObjectId)
            End Set
        End Property
        Public Property SecurityParameters As SecurityParameters

        ''' <summary>
        ''' doBestFit is ignored. The extents come only from visible model-space entities, and they
        ''' are left unchanged when there are none.
        ''' </summary>
        Public Sub UpdateExt(doBestFit As Boolean)
            Dim ms = DirectCast(ModelSpaceId.Obj, BlockTableRecord)
            Dim pts As New List(Of Point3d)
            For Each id In ms.LiveIds
                Try
                    Dim e = DirectCast(id.Obj, Entity)
                    If e.Visible Then pts.AddRange(e.ExtentPoints())
                Catch ex As Runtime.Exception
                End Try
            Next
            If pts.Count = 0 Then Return
            Dim ext = Extents3d.FromPoints(pts)
            Extmin = ext.MinPoint : Extmax = ext.MaxPoint
        End Sub

        ''' <summary>
        ''' The file is searched at the given path and then in the application's base directory. If
        ''' neither the file nor the linetype entry is found, this stub still adds a record with an
        ''' empty description and no dashes. AutoCAD does not silently create an empty linetype in
        ''' that case.
        ''' </summary>
        Public Sub LoadLineTypeFile(ltName As String, fileName As String)
            Dim tbl = Table(LtId)
            If tbl.Has(ltName) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName)
            Dim rec As New LinetypeTableRecord With {.RecName = ltName}
            Dim path = fileName
            If Not IO.File.Exists(path) Then path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(fileName))
            If IO.File.Exists(path) Then
                Dim lines = IO.File.ReadAllLines(path)
                For i = 0 To lines.Length - 2
                    If lines(i).StartsWith("*" & ltName & ",", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(lines(i).Trim(), "*" & ltName, StringComparison.OrdinalIgnoreCase) Then
                        Dim c = lines(i).IndexOf(","c)
                        rec.Ascii = If(c < 0, "", lines(i).Substring(c + 1))
                        rec.Dashes = lines(i + 1).Split(","c).Skip(1).Select(Function(s) Double.Parse(s.Trim(), Globalization.CultureInfo.InvariantCulture)).ToArray()
                        Exit For
                    End If
                Next
            End If
            tbl.Add(rec)
        End Sub

        ''' <summary>
        ''' createIfNotFound and identifier are ignored, so an unknown handle always throws. In
        ''' AutoCAD, passing createIfNotFound as True yields an id instead of failing.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim o As DBObject = Nothing
            If Objects.TryGetValue(objHandle.Value, o) Then Return o.ObjectId
            Throw New Runtime.Exception(ErrorStatus.UnknownHandle)
        End Function

        Friend Function AddObject(o As DBObject, owner As ObjectId, Optional raise As Boolean = True) As ObjectId
            o.Db = Me : o.H = NextHandle : NextHandle += 1
            Objects(o.H) = o
            o.Owner = owner : o.Mode = OpenMode.ForWrite
            Dim t = tm.TopTransaction
            If t IsNot Nothing Then t.Created.Add(o)
            If raise AndAlso Not Loading Then RaiseEvent ObjectAppended(Me, New ObjectEventArgs(o))
            Return o.ObjectId
        End Function
        Friend Sub RaiseAppended(o As DBObject)
            If Not Loading Then RaiseEvent ObjectAppended(Me, New ObjectEventArgs(o))
        End Sub
        Friend Sub RemoveObject(o As DBObject)
            Objects.Remove(o.H)
            o.Db = Nothing
        End Sub
        Friend Sub RaiseErased(o As DBObject, erased As Boolean)
            If Not Loading Then RaiseEvent ObjectErased(Me, New ObjectErasedEventArgs(o, erased))
        End Sub
        Friend Sub RaiseModified(o As DBObject)
            If Not Loading Then RaiseEvent ObjectModified(Me, New ObjectEventArgs(o))
        End Sub

        ''' <summary>
        ''' deferXlation is ignored, and duplicate records are always handled as
        ''' DuplicateRecordCloning.Ignore. The stub also does not require the source objects to
        ''' share one owner, as AutoCAD does.
        ''' </summary>
        Public Sub DeepCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, deferXlation As Boolean)
            CloneInto(identifiers, id, mapping, DuplicateRecordCloning.Ignore)
        End Sub
        Private Shared Sub CloneInto(ids As ObjectIdCollection, ownerId As ObjectId, map As IdMapping, drc As DuplicateRecordCloning)
            Dim target = ownerId.Database
            map.DestinationDatabase = target
            For Each id In ids
                If id.IsNull OrElse map.Contains(id) Then Continue For
                Dim src = id.Obj
                Dim tbl = TryCast(ownerId.Obj, SymbolTable)
                Dim rec = TryCast(src, SymbolTableRecord)
                If tbl IsNot Nothing AndAlso rec IsNot Nothing AndAlso tbl.Has(rec.Name) AndAlso Not rec.Name.StartsWith("*") Then
                    Dim existing = tbl(rec.Name)
                    If drc = DuplicateRecordCloning.Replace AndAlso TypeOf rec Is BlockTableRecord AndAlso existing.Obj IsNot src Then
                        Cloner.Refill(DirectCast(existing.Obj, BlockTableRecord), DirectCast(rec, BlockTableRecord), map, drc)
                    End If
                    map.Add(New IdPair(id, existing, False, True))
                    Continue For
                End If
                Dim c = Cloner.CloneObject(src, target, map, ownerId, drc, True)
                Cloner.Place(ownerId.Obj, c)
            Next
        End Sub

        Public Sub Wblock(outputDatabase As Database, outObjIds As ObjectIdCollection, basePoint As Point3d, cloning As DuplicateRecordCloning)
            CloneInto(outObjIds, outputDatabase.ModelSpaceId, New IdMapping(), cloning)
            outputDatabase.Insbase = basePoint
        End Sub

        ''' <summary>
        ''' preserveSourceDatabase is ignored, and the source database is never altered. An empty
        ''' block name gets the first free "*U" name. An existing block of the same name has its
        ''' contents erased and is refilled from the source model space.
        ''' </summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim bt = Table(BtId)
            Dim name = blockName
            If String.IsNullOrEmpty(name) Then
                Dim n = 0
                Do : n += 1 : name = "*U" & n : Loop While bt.Has(name)
            End If
            Dim btr As BlockTableRecord
            If bt.Has(name) Then
                btr = DirectCast(bt(name).Obj, BlockTableRecord)
                btr.WillModify()
                For Each id In btr.LiveIds.ToList() : id.Obj.Erase() : Next
            Else
                btr = New BlockTableRecord With {.RecName = name}
                bt.Add(btr)
            End If
            btr.Origin = dataBase.Insbase
            Cloner.Refill(btr, DirectCast(dataBase.ModelSpaceId.Obj, BlockTableRecord), New IdMapping(), DuplicateRecordCloning.Ignore)
            Return btr.ObjectId
        End Function

        Public Overrides Sub Dispose()
            If HostApplicationServices.WorkingDatabase Is Me Then HostApplicationServices.WorkingDatabase = Nothing
        End Sub
    End Class

    Friend Module Cloner
        Friend Sub Place(owner As DBObject, c As DBObject)
            If TypeOf owner Is BlockTableRecord Then
                DirectCast(owner, BlockTableRecord).Adopt(c.ObjectId)
            ElseIf TypeOf owner Is SymbolTable Then
                DirectCast(owner, SymbolTable).Adopt(c.ObjectId)
            ElseIf TypeOf owner Is DBDictionary Then
                DirectCast(owner, DBDictionary).Adopt(c.H.ToString("X"), c.ObjectId)
            End If
        End Sub

        Friend Sub Refill(dest As BlockTableRecord, src As BlockTableRecord, map As IdMapping, drc As DuplicateRecordCloning)
            dest.WillModify()
            For Each id In dest.LiveIds.ToList() : id.Obj.Erase() : Next
            map.Add(New IdPair(src.ObjectId, dest.ObjectId, False, False))
            For Each id In src.LiveIds.ToList()
                Dim c = CloneObject(id.Obj, dest.Db, map, dest.ObjectId, drc, True)
                dest.Adopt(c.ObjectId)
            Next
        End Sub

        Friend Function CloneObject(src As DBObject, target As Database, map As IdMapping, ownerId As ObjectId, drc As DuplicateRecordCloning, Optional primary As Boolean = False) As DBObject
            Dim pair As IdPair = Nothing
            If src.Db IsNot Nothing AndAlso map.Map.TryGetValue(src.ObjectId, pair) Then Return pair.Value.Obj
            Dim c = DirectCast(src.Clone(), DBObject)
            c.RestoreState(src.CaptureState())
            target.AddObject(c, ownerId, False)
            If src.Db IsNot Nothing Then map.Add(New IdPair(src.ObjectId, c.ObjectId, True, primary))
            For Each f In DBObject.StateFields(c.GetType())
                If f.Name = "Owner" Then Continue For
                If f.FieldType Is GetType(ObjectId) Then
                    f.SetValue(c, Xlate(DirectCast(f.GetValue(c), ObjectId), src, c, target, map, drc))
                ElseIf f.FieldType Is GetType(List(Of ObjectId)) Then
                    Dim l = DirectCast(f.GetValue(c), List(Of ObjectId))
                    f.SetValue(c, l.Select(Function(i) Xlate(i, src, c, target, map, drc)).Where(Function(i) Not i.IsNull).ToList())
                End If
            Next
            If src.Db IsNot target Then EnsureNames(c, src, target, map, drc)
            target.RaiseAppended(c)
            Return c
        End Function

        Private Function Xlate(id As ObjectId, src As DBObject, clone As DBObject, target As Database, map As IdMapping, drc As DuplicateRecordCloning) As ObjectId
            If id.IsNull Then Return id
            Dim pair As IdPair = Nothing
            If map.Map.TryGetValue(id, pair) Then Return pair.Value
            Dim o = id.Obj
            If o.Owner.Obj Is src AndAlso src IsNot Nothing Then Return CloneObject(o, target, map, clone.ObjectId, drc).ObjectId
            If o.Db Is target Then Return id
            Return MapForeign(o, target, map, drc)
        End Function

        Friend Function MapForeign(o As DBObject, target As Database, map As IdMapping, drc As DuplicateRecordCloning) As ObjectId
            Dim srcDb = o.Db
            If srcDb Is Nothing Then Return ObjectId.Null
            If o Is srcDb.NodId.Obj Then Return target.NodId
            Dim pairs = {srcDb.BtId, srcDb.LaId, srcDb.LtId, srcDb.TsId, srcDb.RaId, srcDb.DsId, srcDb.VpId, srcDb.VwId, srcDb.UcsId}
            Dim targets = {target.BtId, target.LaId, target.LtId, target.TsId, target.RaId, target.DsId, target.VpId, target.VwId, target.UcsId}
            For i = 0 To pairs.Length - 1
                If o Is pairs(i).Obj Then Return targets(i)
                If o.Owner = pairs(i) AndAlso TypeOf o Is SymbolTableRecord Then
                    Dim tbl = DirectCast(targets(i).Obj, SymbolTable), rec = DirectCast(o, SymbolTableRecord)
                    Dim anon = rec.Name.StartsWith("*") AndAlso Not (TypeOf rec Is BlockTableRecord AndAlso DirectCast(rec, BlockTableRecord).IsLayout)
                    If Not anon AndAlso tbl.Has(rec.Name) Then
                        Dim ex = tbl(rec.Name)
                        map.Add(New IdPair(o.ObjectId, ex, False, False))
                        Return ex
                    End If
                    Dim c = DirectCast(CloneObject(o, target, map, targets(i), drc), SymbolTableRecord)
                    If anon Then
                        Dim n = 0, baseName = rec.Name.Substring(0, Math.Min(2, rec.Name.Length))
                        Do : n += 1 : c.RecName = baseName & n : Loop While tbl.Records.Any(Function(r) r.Obj IsNot c AndAlso String.Equals(DirectCast(r.Obj, SymbolTableRecord).Name, c.RecName, StringComparison.OrdinalIgnoreCase))
                    End If
                    tbl.Adopt(c.ObjectId)
                    Return c.ObjectId
                End If
            Next
            Return ObjectId.Null
        End Function

        Private Sub EnsureNames(c As DBObject, src As DBObject, target As Database, map As IdMapping, drc As DuplicateRecordCloning)
            Dim e = TryCast(src, Entity)
            If e IsNot Nothing Then
                Dim lay = src.Db.SymbolId(Of LayerTable)(e.LayerName)
                If Not lay.IsNull Then MapForeign(lay.Obj, target, map, drc)
                Dim lt = src.Db.LinetypeId(e.LtName)
                If Not lt.IsNull Then MapForeign(lt.Obj, target, map, drc)
            End If
            For Each app In src.XDataApps
                If target.SymbolId(Of RegAppTable)(app).IsNull Then DirectCast(target.RaId.Obj, SymbolTable).Add(New RegAppTableRecord With {.RecName = app})
            Next
        End Sub
    End Module
End Namespace
