Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawSystem
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace HyDrawCAD_InsertSymbol

    ''' <summary>Inserts a library drawing (or a block of the drawing) as a HyDraw symbol into model space.</summary>
    Public Class CInsertSymbol
        ''' <summary>
        ''' Set by the caller before an insert method: DrawingFolderPath and DrawingName locate the
        ''' source file, and the rest feed the attributes and stored properties in Place.
        ''' </summary>
        Public Property DrawingFolderPath As String = ""
        Public Property DrawingName As String = ""
        Public Property ItemID As String = ""
        Public Property AssemblyID As String = ""
        Public Property ModelCode As String = ""
        Public Property DataLibrary As String = ""
        Public Property ComponentType As String = ""
        Public Property SymbolType As String = ""
        ''' <summary>
        ''' When False, the point comes from InsertPointX/Y/Z without a prompt; when True, the
        ''' picked point is also written back to them.
        ''' </summary>
        Public Property AskInsertionPoint As Boolean
        Public Property IsSubSystem As Boolean
        Public Property IsInsertAfterBuildSymbol As Boolean
        Public Property InsertPointX As Double
        Public Property InsertPointY As Double
        Public Property InsertPointZ As Double
        ''' <summary>
        ''' The flips and angleR (radians) are applied after placement through CAD2021FlipRotate.
        ''' </summary>
        Public Property flipHorz As Boolean
        Public Property flipVert As Boolean
        Public Property angleR As Double

        ''' <summary>
        ''' Read on every use, so each call works on whichever drawing is active at that moment.
        ''' </summary>
        Private ReadOnly Property Doc As Document
            Get
                Return AcApp.DocumentManager.MdiActiveDocument
            End Get
        End Property

        Private Function FilePath() As String
            ' The .dwg extension is added only when missing, case-insensitively: "Valve" and
            ' "Valve.DWG" both resolve to a file in DrawingFolderPath.
            Dim name As String = If(DrawingName.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase), DrawingName, DrawingName & ".dwg")
            Return IO.Path.Combine(DrawingFolderPath, name)
        End Function

        ''' <summary>The block definition of the drawing file, read in once per drawing.</summary>
        Private Function DefinitionFromFile(ByVal tr As Transaction, ByRef msg As String) As ObjectId
            Dim db As Database = Doc.Database
            ' The block name is the file name without extension, so a drawing inserted once is
            ' reused from the block table rather than read again.
            Dim name As String = IO.Path.GetFileNameWithoutExtension(FilePath())
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If bt.Has(name) Then Return bt(name)
            ' A missing file returns ObjectId.Null with msg set, which the insert methods treat as
            ' failure.
            If Not IO.File.Exists(FilePath()) Then
                msg = "Drawing file not found: " & FilePath()
                Return ObjectId.Null
            End If
            ' The file is read into a separate database with no document; db.Insert copies it in
            ' as a block definition under the name, and Using disposes the source afterward.
            Using src As New Database(False, True)
                src.ReadDwgFile(FilePath(), IO.FileShare.Read, True, "")
                Return db.Insert(name, src, True)
            End Using
        End Function

        Private Function GetPoint(ByRef pt As Point3d) As Boolean
            ' The stored coordinates are the default; after a cancelled prompt pt still holds
            ' them, but False is returned.
            pt = New Point3d(InsertPointX, InsertPointY, InsertPointZ)
            If Not AskInsertionPoint Then Return True
            Dim r As PromptPointResult = Doc.Editor.GetPoint(New PromptPointOptions(vbLf & "Specify insertion point: "))
            If r.Status <> PromptStatus.OK Then Return False
            pt = r.Value
            InsertPointX = pt.X : InsertPointY = pt.Y : InsertPointZ = pt.Z
            Return True
        End Function

        Private Sub Run(ByVal work As Action(Of Transaction))
            ' All drawing changes go through CCommand.Run for the active document, and the work
            ' receives its transaction.
            HyDrawCAD_CommonFunction.CCommand.Run(Doc, work)
        End Sub

        ''' <summary>Creates the reference with its attributes (ITEM# = ItemID) and the HyDraw data.</summary>
        Private Function Place(ByVal tr As Transaction, ByVal defId As ObjectId, ByVal pt As Point3d) As BlockReference
            ' The reference is added to model space first, so its attributes can be appended to a
            ' reference already in the database.
            Dim blk As New BlockReference(pt, defId)
            AddToModelSpace(blk, tr, Doc.Database)
            Dim def As BlockTableRecord = tr.GetObject(defId, OpenMode.ForRead)
            For Each id As ObjectId In def
                Dim ad As AttributeDefinition = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                ' Constant attributes are skipped; they show from the definition and take no
                ' reference.
                If ad Is Nothing OrElse ad.Constant Then Continue For
                Dim ar As New AttributeReference
                ar.SetAttributeFromBlock(ad, blk.BlockTransform)
                ' Only the ITEM# tag is overwritten, and only when ItemID is set; the others keep
                ' the definition's default text.
                If ad.Tag = "ITEM#" AndAlso ItemID <> "" Then ar.TextString = ItemID
                blk.AttributeCollection.AppendAttribute(ar)
                tr.AddNewlyCreatedDBObject(ar, True)
            Next
            ' IsSubSystem wins: a PORT component inserted as a subsystem is tagged SUBSYSTEM;
            ' otherwise ComponentType "port" in any case gives PORT, and anything else gives
            ' SYMBOL.
            Dim kind As String = If(IsSubSystem, "SUBSYSTEM", If(ComponentType.ToUpperInvariant() = "PORT", "PORT", "SYMBOL"))
            ' SymbolType is stored when set, otherwise DataLibrary.
            SetXData(blk, tr, AppName, kind, If(SymbolType <> "", SymbolType, DataLibrary), ComponentType)
            Dim props As New Properties
            ' Four fixed internal properties, each with the same name and internal name;
            ' IncludedinPartsList always starts as "True".
            For Each kv In {({"AssemblyID", AssemblyID}), ({"IncludedinPartsList", "True"}), ({"ModelCode", ModelCode}), ({"DrawingName", IO.Path.GetFileNameWithoutExtension(DrawingName)})}
                props.AddProperty(New PropertySpec(kv(0), kv(0)) With {.Value = kv(1)})
            Next
            Dim sp As New SymbolProperty(Doc)
            sp.SaveSymbolProperties(blk, props, "InternalProperties")
            ' The component type's properties (with the model's values) in the drawing's unit; those linked to a model property are design data.
            Dim oSettings As HyDrawCAD900_Utility.Settings = HyDrawCAD900_Utility.CUtility.ReadData(Doc)
            Dim data As New Properties, design As New Properties
            Using comp As New HyDrawCAD_DataInterface.ComponentData, gen As New HyDrawCAD_DataInterface.HyDrawGenData
                For Each spec As PropertySpec In comp.GetPropertiesInsertSymbol(ComponentType, gen.GetApplicationID(oSettings.Application), oSettings.DrawingUnit, ModelCode)
                    ' A property whose linked model property ID is above 0 goes to DesignData; 0
                    ' or less goes to ModelData.
                    If comp.GetDesignPropLinkedModelPropertyID(spec.InternalName) > 0 Then design.AddProperty(spec) Else data.AddProperty(spec)
                Next
            End Using
            sp.SaveSymbolProperties(blk, data, "ModelData")
            sp.SaveSymbolProperties(blk, design, "DesignData")
            ' Applied only when a flip or a non-zero angle is set, after the attributes and data
            ' are attached.
            If flipHorz OrElse flipVert OrElse angleR <> 0 Then CAD2021FlipRotate(flipHorz, flipVert, angleR, tr, blk, blk.ObjectId)
            Return blk
        End Function

        ''' <summary>
        ''' The point is taken before the transaction, so a cancelled prompt returns before anything
        ''' is opened.
        ''' </summary>
        Public Function InsertSymbol(ByRef newId As ObjectId, ByRef msg As String, Optional ByVal replace As Boolean = False, Optional ByVal replaceId As ObjectId = Nothing) As Boolean
            Dim pt As Point3d
            If Not GetPoint(pt) Then
                msg = "Insertion cancelled."
                Return False
            End If
            ' Results are kept in locals because a VB lambda cannot assign ByRef parameters; they
            ' are copied out after Run returns.
            Dim ok As Boolean = False, id As ObjectId = ObjectId.Null, m As String = ""
            Run(Sub(tr)
                    Dim defId As ObjectId = DefinitionFromFile(tr, m)
                    If defId.IsNull Then Return
                    ' On replace, the new symbol takes the old one's position, overriding the
                    ' point just obtained, and the old one is erased with its balloons; a null or
                    ' erased replaceId just inserts a new one.
                    If replace AndAlso Not replaceId.IsNull AndAlso Not replaceId.IsErased Then
                        Dim old As BlockReference = tr.GetObject(replaceId, OpenMode.ForWrite)
                        pt = old.Position
                        Dim sp As New SymbolProperty(Doc)
                        sp.DeleteAllBalloons(tr, old)
                        old.Erase()
                    End If
                    id = Place(tr, defId, pt).ObjectId
                    ok = True
                End Sub)
            newId = id
            msg = m
            Return ok
        End Function

        ''' <summary>Inserts a block already defined in the drawing (a symbol just built) at a point the user gives.</summary>
        Public Function InsertSymbol(ByRef newId As ObjectId, ByVal msg As String, ByVal blockId As ObjectId) As Boolean
            Dim pt As Point3d
            ' Returns False without a message for a null block or a cancelled prompt.
            If blockId.IsNull OrElse Not GetPoint(pt) Then Return False
            Dim id As ObjectId
            ' The given block is placed directly; no file is read.
            Run(Sub(tr) id = Place(tr, blockId, pt).ObjectId)
            newId = id
            Return True
        End Function

        ''' <summary>Inserts the drawing's entities themselves (no block reference); newId is the first of them.</summary>
        Public Function InsertExplodedSymbol(ByRef newId As ObjectId, ByRef msg As String, ByVal b As Boolean) As Boolean
            Dim pt As Point3d
            If Not GetPoint(pt) Then Return False
            Dim ok As Boolean = False, id As ObjectId = ObjectId.Null, m As String = ""
            Run(Sub(tr)
                    Dim defId As ObjectId = DefinitionFromFile(tr, m)
                    If defId.IsNull Then Return
                    Dim blk As New BlockReference(pt, defId)
                    Dim parts As New DBObjectCollection
                    ' The temporary reference is never added to the drawing; Explode yields new
                    ' entities, which are added one by one.
                    blk.Explode(parts)
                    For Each e As Entity In parts
                        Dim eid As ObjectId = AddToModelSpace(e, tr, Doc.Database)
                        ' Only the first added entity's ID is kept for newId.
                        If id.IsNull Then id = eid
                    Next
                    ok = True
                End Sub)
            newId = id
            msg = m
            Return ok
        End Function

        ''' <summary>Applies the stored flips and turn (radians) about the symbol's insertion point.</summary>
        Public Sub CAD2021FlipRotate(ByVal flipH As Boolean, ByVal flipV As Boolean, ByVal angle As Double, ByVal tr As Transaction, ByVal ent As Entity, ByVal id As ObjectId)
            Dim blk As BlockReference = TryCast(ent, BlockReference)
            If blk Is Nothing Then Return
            Dim p As Point3d = blk.Position
            ' UpgradeOpen is needed when the reference was opened read-only, since TransformBy
            ' writes to it.
            If Not blk.IsWriteEnabled Then blk.UpgradeOpen()
            ' Horizontal flip mirrors about the vertical line through the insertion point and
            ' vertical flip about the horizontal one; rotation is about Z at the same point, so
            ' the position stays. Both flips with angle 0 equal a 180-degree turn.
            If flipH Then blk.TransformBy(Matrix3d.Mirroring(New Line3d(p, p + Vector3d.YAxis)))
            If flipV Then blk.TransformBy(Matrix3d.Mirroring(New Line3d(p, p + Vector3d.XAxis)))
            If angle <> 0 Then blk.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, p))
        End Sub
    End Class

    ''' <summary>Asks for the insertion point of a block (the preview of the real product is a plain point prompt).</summary>
    Public Class SymbolPreview
        Private ReadOnly mBlockName As String
        Private ReadOnly mScale As Double
        Public Property IsPortSymnol As Boolean
        Public Property InSertionPoint As Point3d

        Public Sub New(ByVal blockName As String, ByVal scale As Double)
            mBlockName = blockName
            mScale = scale
        End Sub

        Public Function DoGetPoint(ByVal btrId As ObjectId) As Boolean
            ' E.g. a port symbol for block "Valve" prompts "Specify port location for Valve: ".
            Dim msg As String = If(IsPortSymnol, "Specify port location", "Specify insertion point") & " for " & mBlockName & ": "
            Dim r As PromptPointResult = AcApp.DocumentManager.MdiActiveDocument.Editor.GetPoint(New PromptPointOptions(vbLf & msg))
            ' A cancelled or non-point reply returns False and leaves InSertionPoint unchanged.
            If r.Status <> PromptStatus.OK Then Return False
            InSertionPoint = r.Value
            Return True
        End Function
    End Class

End Namespace
