Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawSystem

Namespace HyDrawCAD_InsertSymbol

    ''' <summary>Reads and writes the HyDraw data of symbols, ports, connectors, envelopes and balloons.</summary>
    Public Class SymbolProperty
        ''' <summary>
        ''' Used for the editor regen, for the database searched for orphan balloons, and by
        ''' InTransaction.
        ''' </summary>
        Private ReadOnly mDoc As Document
        ''' <summary>
        ''' XData on envelope display texts: value 0 is the envelope's handle and value 1 the
        ''' internal name of the property the text shows.
        ''' </summary>
        Private Const EnvTextApp As String = "VESTHyDrawEnvText"

        Public Sub New(ByVal doc As Document)
            mDoc = doc
        End Sub

#Region "Classification"
        Public Function IsValidSymbol(ByVal x As Object) As Boolean
            Dim o As DBObject = AsObject(x)
            ' Terminators and connectors are not counted as symbols here; only the three listed
            ' kinds on a block reference are.
            Return TypeOf o Is BlockReference AndAlso "SYMBOL|PORT|SUBSYSTEM".Split("|"c).Contains(Kind(o))
        End Function
        Public Function IsPortSymbol(ByVal x As Object) As Boolean
            Dim o As DBObject = AsObject(x)
            Return TypeOf o Is BlockReference AndAlso Kind(o) = "PORT"
        End Function
        Public Function IsValidSubSystem(ByVal x As Object) As Boolean
            Dim o As DBObject = AsObject(x)
            Return TypeOf o Is BlockReference AndAlso Kind(o) = "SUBSYSTEM"
        End Function
        Public Function IsHyDrawTerminator(ByVal x As Object) As Boolean
            Dim o As DBObject = AsObject(x)
            Return TypeOf o Is BlockReference AndAlso Kind(o) = "TERMINATOR"
        End Function
        Public Function IsHyDrawConnector(ByVal x As Object) As Boolean
            Return IsConnector(AsObject(x))
        End Function
        Public Function IsEnvelope(ByVal x As Object) As Boolean
            Return IsEnvelopeObj(AsObject(x))
        End Function
        Public Function GetComponentType(ByVal x As Object) As String
            Dim v As List(Of String) = XValues(AsObject(x), AppName)
            ' Index 2 of the HyDraw XData; "" when fewer than three values were written.
            Return If(v IsNot Nothing AndAlso v.Count > 2, v(2), "")
        End Function
        Public Function GetApplicationType(ByVal doc As Document, ByVal x As Object) As String
            Dim v As List(Of String) = XValues(AsObject(x), AppName)
            ' Index 1 of the HyDraw XData. The doc argument does not take part in the lookup.
            Return If(v IsNot Nothing AndAlso v.Count > 1, v(1), "")
        End Function
#End Region

#Region "Property groups (Xrecords of the extension dictionary)"
        ''' <summary>
        ''' Looks up the group's Xrecord in the extension dictionary, through the top transaction.
        ''' With create False, it only reads and returns Nothing at the first missing level. With
        ''' create True, it makes the dictionary and record as needed and opens an existing record
        ''' for write so that its Data can be replaced.
        ''' </summary>
        Private Shared Function GroupRecord(ByVal obj As DBObject, ByVal group As String, ByVal create As Boolean) As Xrecord
            Dim tr As Transaction = obj.Database.TransactionManager.TopTransaction
            If obj.ExtensionDictionary.IsNull Then
                If Not create Then Return Nothing
                Write(obj).CreateExtensionDictionary()
            End If
            Dim dict As DBDictionary = obj.ExtensionDictionary.GetObject(OpenMode.ForRead)
            If dict.Contains(group) Then Return dict.GetAt(group).GetObject(If(create, OpenMode.ForWrite, OpenMode.ForRead))
            If Not create Then Return Nothing
            Dim xr As New Xrecord
            Write(dict).SetAt(group, xr)
            ' New records are registered only when a top transaction exists.
            If tr IsNot Nothing Then tr.AddNewlyCreatedDBObject(xr, True)
            Return xr
        End Function

        ''' <summary>
        ''' Returns an empty list, never Nothing, when the object has no such group.
        ''' </summary>
        Friend Shared Function ReadStrings(ByVal obj As DBObject, ByVal group As String) As List(Of String)
            Dim res As New List(Of String)
            Dim xr As Xrecord = GroupRecord(obj, group, False)
            If xr IsNot Nothing AndAlso xr.Data IsNot Nothing Then
                For Each tv As TypedValue In xr.Data
                    res.Add(Convert.ToString(tv.Value))
                Next
            End If
            Return res
        End Function

        ''' <summary>
        ''' Null strings are stored as "". The whole record is replaced, so writing an empty
        ''' sequence clears the group while keeping the record.
        ''' </summary>
        Friend Shared Sub WriteStrings(ByVal obj As DBObject, ByVal group As String, ByVal values As IEnumerable(Of String))
            Dim rb As New ResultBuffer
            For Each s As String In values
                rb.Add(New TypedValue(1000, If(s, "")))
            Next
            GroupRecord(obj, group, True).Data = rb
        End Sub

        Public Function ReadSymbolProperties(ByVal x As Object, ByVal group As String) As Properties
            Dim props As New Properties
            Dim v As List(Of String) = ReadStrings(AsObject(x), group)
            ' Entries come in groups of four: internal name, display name, value and unit
            ' category. For example, 9 strings give i = 0 and 4, so two properties are read and
            ' the ninth string is ignored. Val turns a non-numeric category into 0.
            For i As Integer = 0 To v.Count - 4 Step 4
                props.AddProperty(New PropertySpec(v(i), v(i + 1)) With {.Value = v(i + 2), .UnitCategory = Val(v(i + 3))})
            Next
            Return props
        End Function

        Public Sub SaveSymbolProperties(ByVal x As Object, ByVal props As Properties, ByVal group As String)
            Dim v As New List(Of String)
            For Each p As PropertySpec In props
                ' Writes the same four-string layout that ReadSymbolProperties reads back.
                v.AddRange({p.InternalName, p.Name, Convert.ToString(p.Value), p.UnitCategory.ToString()})
            Next
            WriteStrings(AsObject(x), group, v)
        End Sub

        Public Function ReadModelProperties(ByVal x As Object) As Properties
            Return ReadSymbolProperties(x, "ModelData")
        End Function

        Public Function GetPropertyValueFromInternalName(ByVal x As Object, ByVal internalName As String, ByVal group As String) As String
            Dim p As PropertySpec = ReadSymbolProperties(x, group).Item(internalName)
            Return If(p Is Nothing, "", Convert.ToString(p.Value))
        End Function

        ''' <summary>
        ''' Rewrites the whole group in a read-modify-write. A property not yet present is added
        ''' with its internal name also used as its display name.
        ''' </summary>
        Private Sub SetGroupValue(ByVal x As Object, ByVal group As String, ByVal internalName As String, ByVal value As String)
            Dim props As Properties = ReadSymbolProperties(x, group)
            Dim p As PropertySpec = props.Item(internalName)
            If p Is Nothing Then
                p = New PropertySpec(internalName, internalName)
                props.AddProperty(p)
            End If
            p.Value = value
            SaveSymbolProperties(x, props, group)
        End Sub

        Public Sub SetIncludeInPartList(ByVal id As ObjectId, ByVal value As String)
            InTransaction(Sub(tr) SetGroupValue(id, "InternalProperties", "IncludedinPartsList", value))
        End Sub

        Public Sub UpadateAssemblyID(ByVal id As ObjectId, ByVal value As String)
            InTransaction(Sub(tr) SetGroupValue(id, "InternalProperties", "AssemblyID", value))
        End Sub

        ''' <summary>Gives the symbols nested in a subsystem the subsystem's ITEM# as their AssemblyID.</summary>
        Public Sub UpadateSubSystemChildAssemblyID(ByVal id As ObjectId)
            ' The child entities belong to the shared block definition, so the AssemblyID written
            ' to them is seen through every reference of that block.
            InTransaction(Sub(tr)
                              Dim blk As BlockReference = tr.GetObject(id, OpenMode.ForRead)
                              Dim item As String = ItemIdOf(blk, tr)
                              Dim btr As BlockTableRecord = tr.GetObject(blk.BlockTableRecord, OpenMode.ForRead)
                              For Each cid As ObjectId In btr
                                  Dim c As DBObject = tr.GetObject(cid, OpenMode.ForRead)
                                  If IsValidSymbol(c) Then SetGroupValue(c, "InternalProperties", "AssemblyID", item)
                              Next
                          End Sub)
        End Sub

        Public Sub SavelinkedData(ByVal x As Object, ByVal data As LinkedData)
            Dim v As New List(Of String)
            If data IsNot Nothing Then
                For Each d As LinkedDocument In data
                    ' Each linked document takes three strings: file name, description, folder
                    ' path. Passing Nothing stores an empty group.
                    v.AddRange({d.FileName, d.Description, d.FolderPath})
                Next
            End If
            WriteStrings(AsObject(x), "LinkedData", v)
        End Sub

        Public Sub ReadData(ByVal x As Object, ByVal comp As Components.Component)
            comp.ModelData = ReadSymbolProperties(x, "ModelData")
            comp.DesignData = ReadSymbolProperties(x, "DesignData")
            comp.InternalProperties = ReadSymbolProperties(x, "InternalProperties")
        End Sub

        Public Function ReadDesignNote(ByVal x As Object) As String
            ' Lines are joined with a line feed; an object without a note gives "".
            Return String.Join(vbLf, ReadStrings(AsObject(x), "DesignNote"))
        End Function

        Public Sub SaveDesignNote(ByVal id As ObjectId, ByVal note As String)
            ' A null or empty note empties the record rather than removing it.
            InTransaction(Sub(tr) WriteStrings(AsObject(id), "DesignNote", If(String.IsNullOrEmpty(note), New String() {}, {note})))
        End Sub

        ''' <summary>Marks an entity with its own handle (XData "HyDrawSelf") so copies can be told from the original.</summary>
        Public Sub AddXDataToChildComponent(ByVal ent As Entity)
            ' Needs a running top transaction, because SetXData opens the RegApp table through it.
            SetXData(ent, ent.Database.TransactionManager.TopTransaction, "HyDrawSelf", HandleText(ent))
        End Sub
#End Region

#Region "Display texts (attributes named by property)"
        Public Sub UpdateEntityDisplayText(ByVal tr As Transaction, ByVal blk As BlockReference, ByVal name As String, ByVal internalName As String, ByVal value As Object)
            For Each a As AttributeReference In Attributes(blk, tr)
                ' Attributes are matched by internal name against the tag, ignoring case, and
                ' every matching attribute gets the value.
                If String.Equals(a.Tag, internalName, StringComparison.OrdinalIgnoreCase) Then Write(a).TextString = Convert.ToString(value)
            Next
        End Sub

        Public Sub UpdateAllDisplayPropertyValue(ByVal id As ObjectId)
            Dim comp As New Components.Component
            ' The data is read in one transaction and written to the attributes in another.
            InTransaction(Sub(tr) ReadData(id, comp))
            UpdateAllDisplayPropertyValue(comp, id)
        End Sub

        Public Sub UpdateAllDisplayPropertyValue(ByVal comp As Components.Component, ByVal id As ObjectId)
            InTransaction(Sub(tr)
                              Dim blk As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                              If blk Is Nothing Then Return
                              ' Only model and design data are shown; internal properties are read
                              ' but not displayed.
                              For Each props As Properties In {comp.ModelData, comp.DesignData}
                                  For Each p As PropertySpec In props
                                      UpdateEntityDisplayText(tr, blk, p.Name, p.InternalName, p.Value)
                                  Next
                              Next
                          End Sub)
        End Sub

        ''' <summary>Rescales the ITEM# texts to the drawing's text size (DIMSCALE-free plain regen).</summary>
        Public Sub UpdateDrawing()
            ' Only regenerates the editor display; no text is changed here.
            mDoc.Editor.Regen()
        End Sub
#End Region

#Region "Balloons"
        ''' <summary>
        ''' Nothing when the block has no ITEM# attribute, which ReDrawSymbolsBalloons uses to
        ''' decide whether to draw a balloon.
        ''' </summary>
        Friend Shared Function ItemIdOf(ByVal blk As BlockReference, ByVal tr As Transaction) As String
            Return Attributes(blk, tr).Where(Function(a) a.Tag = "ITEM#").Select(Function(a) a.TextString).FirstOrDefault()
        End Function

        ''' <summary>The point an object's balloon is drawn around: its ITEM# text, else above its extents.</summary>
        Private Function BalloonAnchor(ByVal tr As Transaction, ByVal ent As Entity, ByRef radius As Double) As Point3d
            ' The radius is 2.5 unless an ITEM# attribute is found. With one, it is max(height,
            ' 0.5) × 1.2; for example, a height of 2 gives 2.4 and a height of 0.3 gives 0.6.
            radius = 2.5
            If TypeOf ent Is BlockReference Then
                Dim a As AttributeReference = Attributes(ent, tr).FirstOrDefault(Function(t) t.Tag = "ITEM#")
                If a IsNot Nothing Then
                    radius = Math.Max(a.Height, 0.5) * 1.2
                    Return a.Position
                End If
            End If
            ' Without an ITEM# attribute, the first envelope text linked to this entity is used.
            ' Failing that, the balloon goes above the extents, centred in X at maxY + 2 × radius.
            Dim t2 As DBText = EnvelopeTexts(tr, ent).FirstOrDefault()
            If t2 IsNot Nothing Then Return t2.Position
            Dim ext As Extents3d = ent.GeometricExtents
            Return New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, ext.MaxPoint.Y + radius * 2, 0)
        End Function

        ''' <summary>
        ''' The point that balloon offsets are measured from: insertion point for blocks, first
        ''' vertex for polylines, otherwise the lower extents corner.
        ''' </summary>
        Private Shared Function RefPoint(ByVal ent As Entity) As Point3d
            If TypeOf ent Is BlockReference Then Return CType(ent, BlockReference).Position
            If TypeOf ent Is Polyline Then Return CType(ent, Polyline).GetPoint3dAt(0)
            Return ent.GeometricExtents.MinPoint
        End Function

        Private Function Balloons(ByVal tr As Transaction, ByVal owner As DBObject, Optional ByVal prop As String = Nothing) As List(Of Entity)
            Dim h As String = HandleText(owner)
            Return FindAll(owner.Database, tr, Function(e)
                                                   Dim v As List(Of String) = XValues(e, BalloonAppName)
                                                   ' A balloon must carry at least the owner handle and
                                                   ' property. Omitting prop matches balloons of every
                                                   ' property.
                                                   Return v IsNot Nothing AndAlso v.Count > 1 AndAlso v(0) = h AndAlso (prop Is Nothing OrElse v(1) = prop)
                                               End Function)
        End Function

        Private Sub DrawBalloonAt(ByVal tr As Transaction, ByVal owner As Entity, ByVal prop As String, ByVal center As Point3d, ByVal radius As Double)
            Dim c As New Circle(center, Vector3d.ZAxis, radius)
            c.SetDatabaseDefaults()
            AddToModelSpace(c, tr, owner.Database)
            ' Stores the centre as an offset from the owner's reference point. For example, owner
            ' at (10,20) with centre (12,25) stores "2" and "5". The "R" format keeps full
            ' precision for the later Val parse.
            Dim off As Vector3d = RefPoint(owner).GetVectorTo(center)
            SetXData(c, tr, BalloonAppName, HandleText(owner), prop, off.X.ToString("R"), off.Y.ToString("R"))
        End Sub

        Public Sub DrawBalloon(ByVal tr As Transaction, ByVal blk As BlockReference, ByVal balloonType As Object)
            Dim r As Double
            Dim p As Point3d = BalloonAnchor(tr, blk, r)
            DrawBalloonAt(tr, blk, "ItemID", p, r)
        End Sub

        Public Sub DeleteAllBalloons(ByVal tr As Transaction, ByVal blk As Entity)
            For Each b As Entity In Balloons(tr, blk)
                Write(b).Erase()
            Next
        End Sub

        Public Sub RelocateBalloons(ByVal blk As Entity, ByVal m As Matrix3d, ByVal tr As Transaction, ByVal b As Boolean)
            For Each bl As Entity In Balloons(tr, blk)
                Write(bl).TransformBy(m)
            Next
        End Sub

        ''' <summary>How far the object moved since its ItemID balloon was drawn (identity when it has none).</summary>
        Public Function GetItemIDBalloonDisplacement(ByVal tr As Transaction, ByVal ent As Entity) As Matrix3d
            ' Uses only the first ItemID balloon found. Its old reference point is the centre
            ' minus the stored offset; for example, centre (12,25) with offset (2,5) gives
            ' (10,20). If the owner now sits at (15,20), the result moves by (5,0).
            For Each bl As Entity In Balloons(tr, ent, "ItemID")
                Dim v As List(Of String) = XValues(bl, BalloonAppName)
                Dim c As Point3d = CType(bl, Circle).Center
                Dim oldRef As New Point3d(c.X - Val(v(2)), c.Y - Val(v(3)), 0)
                Return Matrix3d.Displacement(oldRef.GetVectorTo(RefPoint(ent)))
            Next
            Return Matrix3d.Identity
        End Function

        Public Sub ReLocateSymbolsBalloons(ByVal tr As Transaction, ByVal blk As BlockReference)
            ' Must run after the owner has moved but before its balloons have. Once balloons move,
            ' centre and reference point shift by the same vector, so the stored offset stays
            ' valid.
            RelocateBalloons(blk, GetItemIDBalloonDisplacement(tr, blk), tr, False)
        End Sub

        Public Sub ReLocateEnvelopeBalloons(ByVal tr As Transaction, ByVal pl As Polyline)
            ' The displacement is taken before any text or balloon moves; computing it afterwards
            ' would give no movement.
            Dim m As Matrix3d = GetItemIDBalloonDisplacement(tr, pl)
            For Each t As DBText In EnvelopeTexts(tr, pl)
                Write(t).TransformBy(m)
            Next
            RelocateBalloons(pl, m, tr, False)
        End Sub

        Public Sub ReDrawSymbolsBalloons(ByVal tr As Transaction, ByVal blk As BlockReference, ByVal b As Boolean)
            DeleteAllBalloons(tr, blk)
            ' All balloons are erased, but only an ItemID balloon is redrawn, and only when the
            ' block has an ITEM# attribute.
            If ItemIdOf(blk, tr) IsNot Nothing Then DrawBalloon(tr, blk, Nothing)
        End Sub

        Public Sub ReDrawEnvelopeBalloons(ByVal tr As Transaction, ByVal pl As Polyline, ByVal b As Boolean)
            DeleteAllBalloons(tr, pl)
            For Each t As DBText In EnvelopeTexts(tr, pl)
                Dim v As List(Of String) = XValues(t, EnvTextApp)
                ' Draws one balloon per display text, centred on the text, and tagged with the
                ' property stored in that text's XData.
                DrawBalloonAt(tr, pl, v(1), t.Position, Math.Max(t.Height, 0.5) * 1.2)
            Next
        End Sub

        ''' <summary>Erases balloons whose owner is gone.</summary>
        Public Sub DeleteAllUnUsedBalloons(ByVal tr As Transaction)
            Dim db As Database = mDoc.Database
            For Each bl As Entity In FindAll(db, tr, Function(e) XValues(e, BalloonAppName) IsNot Nothing)
                ' An owner handle that does not parse or resolve also gives a null id, so that
                ' balloon is erased too.
                Dim id As ObjectId = FromHandle(db, XValues(bl, BalloonAppName)(0))
                If id.IsNull OrElse id.IsErased Then Write(bl).Erase()
            Next
        End Sub
#End Region

#Region "Envelopes"
        Private Function EnvelopeTexts(ByVal tr As Transaction, ByVal env As Entity) As List(Of DBText)
            Dim h As String = HandleText(env)
            ' Matches display texts by the envelope handle in their XData, scanning all model
            ' space on every call.
            Return FindAll(env.Database, tr, Function(e) TypeOf e Is DBText AndAlso XValues(e, EnvTextApp) IsNot Nothing AndAlso XValues(e, EnvTextApp)(0) = h).Cast(Of DBText).ToList()
        End Function

        ''' <summary>Adds a display text for an envelope property at the envelope's top left corner; returns its handle.</summary>
        Public Function AddEnvelopeOtherDisplayText(ByVal tr As Transaction, ByVal env As Entity, ByVal prop As PropertySpec, ByVal height As Double) As String
            Dim ext As Extents3d = env.GeometricExtents
            Dim n As Integer = EnvelopeTexts(tr, env).Count
            ' The height falls back to 2.5 when none is positive.
            Dim t As New DBText With {.TextString = Convert.ToString(prop.Value), .Height = If(height > 0, height, 2.5)}
            t.SetDatabaseDefaults()
            ' SetDatabaseDefaults runs after the initialiser and can reset the height, so it is
            ' set again.
            t.Height = If(height > 0, height, 2.5)
            ' Texts stack upward by existing count n. With a height of 2.5, they go to maxY +
            ' 1.25, then + 5.0, then + 8.75.
            t.Position = New Point3d(ext.MinPoint.X, ext.MaxPoint.Y + t.Height * (0.5 + 1.5 * n), 0)
            AddToModelSpace(t, tr, env.Database)
            SetXData(t, tr, EnvTextApp, HandleText(env), prop.InternalName)
            Return HandleText(t)
        End Function

        Public Sub AddEnvelopeDisplayTextHandle(ByVal env As Entity, ByVal internalName As String, ByVal handle As String)
            Dim v As List(Of String) = ReadStrings(env, "DisplayText")
            ' Appends (internal name, handle) pairs; an existing entry for the same name is not
            ' replaced, so repeats add another pair.
            v.AddRange({internalName, handle})
            WriteStrings(env, "DisplayText", v)
        End Sub

        Public Sub DrawEnvelopeBalloon(ByVal tr As Transaction, ByVal env As Entity, ByVal balloonType As Object)
            For Each t As DBText In EnvelopeTexts(tr, env)
                ' Only texts tagged with the ItemID property get a balloon; accessory texts are
                ' left to DrawEnvelopeAccssryBalloon.
                If XValues(t, EnvTextApp)(1) = "ItemID" Then DrawBalloonAt(tr, env, "ItemID", t.Position, Math.Max(t.Height, 0.5) * 1.2)
            Next
        End Sub

        Public Function ReadAccessory(ByVal env As Entity) As Accessories
            Dim res As New Accessories
            Dim v As List(Of String) = ReadStrings(env, "Accessories")
            ' Entries come in pairs: name id, then item id. For example, 5 strings give two
            ' accessories and the last string is ignored.
            For i As Integer = 0 To v.Count - 2 Step 2
                Dim a As New Accessory With {.NameID = v(i)}
                a.ItemID.Value = v(i + 1)
                res.Add(a)
            Next
            Return res
        End Function

        Public Sub DeleteAccssryBalloon(ByVal envId As ObjectId, ByVal nameId As String)
            InTransaction(Sub(tr)
                              ' Accessory balloons are tagged with the accessory's name id as
                              ' their property, so only that accessory's balloons are erased.
                              For Each b As Entity In Balloons(tr, tr.GetObject(envId, OpenMode.ForRead), nameId)
                                  Write(b).Erase()
                              Next
                          End Sub)
        End Sub

        Public Function AddEnvelopeAccessoryItemIDText(ByVal tr As Transaction, ByVal env As Entity, ByVal index As Integer, ByVal itemId As Object, ByVal height As Double, ByVal b As Boolean) As String
            Dim acc As Accessory = ReadAccessory(env)(index)
            ' The text's property is tagged with the accessory's NameID, which is how
            ' DrawEnvelopeAccssryBalloon and DeleteAccssryBalloon find it later.
            Return AddEnvelopeOtherDisplayText(tr, env, New PropertySpec(acc.NameID, acc.NameID) With {.Value = itemId}, height)
        End Function

        Public Sub DrawEnvelopeAccssryBalloon(ByVal tr As Transaction, ByVal env As Entity, ByVal nameId As String, ByVal balloonType As Object)
            For Each t As DBText In EnvelopeTexts(tr, env)
                If XValues(t, EnvTextApp)(1) = nameId Then DrawBalloonAt(tr, env, nameId, t.Position, Math.Max(t.Height, 0.5) * 1.2)
            Next
        End Sub

        ''' <summary>The envelope handle (decimal Handle.Value) a display text belongs to, or "".</summary>
        Public Function GetEnvHandleOfDisplayText(ByVal obj As DBObject) As String
            Dim v As List(Of String) = XValues(obj, EnvTextApp)
            If v Is Nothing OrElse v.Count = 0 Then Return ""
            ' The stored handle is hexadecimal and is returned in decimal; for example, "2A"
            ' becomes "42".
            Return Convert.ToInt64(v(0), 16).ToString()
        End Function

        ''' <summary>The envelope whose outline (widened by a small margin) holds the port's position.</summary>
        Public Function GetEnvelopeFromPort(ByVal x As Object) As ObjectId
            Dim port As BlockReference = TryCast(AsObject(x), BlockReference)
            If port Is Nothing Then Return ObjectId.Null
            Dim res As ObjectId = ObjectId.Null
            InTransaction(Sub(tr)
                              For Each env As Entity In FindAll(port.Database, tr, AddressOf IsEnvelopeObj)
                                  Dim ext As Extents3d = env.GeometricExtents
                                  ' The margin is 2% of the envelope width but at least 1. For
                                  ' example, a width of 200 gives 4 and a width of 30 gives 1.
                                  ' Only X and Y are tested, and the first envelope found in
                                  ' model-space order is returned.
                                  Dim m As Double = Math.Max(1.0, (ext.MaxPoint.X - ext.MinPoint.X) * 0.02)
                                  Dim p As Point3d = port.Position
                                  If p.X >= ext.MinPoint.X - m AndAlso p.X <= ext.MaxPoint.X + m AndAlso p.Y >= ext.MinPoint.Y - m AndAlso p.Y <= ext.MaxPoint.Y + m Then
                                      res = env.ObjectId
                                      Exit For
                                  End If
                              Next
                          End Sub)
            Return res
        End Function
#End Region

        ''' <summary>Runs work in the top transaction, or in a new one that is committed.</summary>
        Friend Sub InTransaction(ByVal work As Action(Of Transaction))
            HyDrawCAD_CommonFunction.CCommand.Run(mDoc, work)
        End Sub
    End Class

End Namespace
