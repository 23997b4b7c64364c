' Places a hydraulic symbol in the active AutoCAD drawing and works out where it goes. The
' insertion point comes from the first model-space DBPoint carrying "InsertionPoint" xdata,
' otherwise from a user pick, and if the pick is cancelled from an automatic point based on the
' selection's extents and port positions. InsertSymbolInDrawing inserts the new block, erases the
' selected objects it replaces, shifts the block so its lower-left extent corner sits on the base
' point, then moves its balloons and selects it. GetInsertionPoint reads four port dictionaries
' after calling the port-position checks, then replaces them with empty ones so the next call
' starts fresh.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports HyDrawCAD_CommonFunction.FileDirectoryPath
Imports HyDrawCAD_CommonFunction.MiscMethods
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections.CheckPositionMethods

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form

    'Component Type

    'Symbol Property

    Private Sub InsertSymbolInDrawing(ByVal objIdColl As ObjectIdCollection, ByVal ValidSymbolCount As Integer)
        Dim acTrans As Transaction
        Dim BasePoint As Point3d
        Dim oInsertSymbol As New CInsertSymbol()
        GetBasePoint(objIdColl)
        Dim strErrorMessage As String
        Dim SymbolId As ObjectId
        SymbolId = Nothing
        oInsertSymbol.DrawingFolderPath = DwgFilepath
        oInsertSymbol.DrawingName = strDwgName & ".dwg"
        oInsertSymbol.DataLibrary = strDataPath
        BasePoint = New Point3d(ConvertToSymbolBasePoint(0), ConvertToSymbolBasePoint(1), 0)
        oInsertSymbol.DataLibrary = "Hydraulic"
        oInsertSymbol.SymbolType = ComboSymbolType.Text.Trim()
        oInsertSymbol.ComponentType = ComponentType
        ' The symbol is inserted at the given coordinates without prompting; its final position is
        ' set later by the displacement below.
        oInsertSymbol.AskInsertionPoint = False
        oInsertSymbol.InsertPointX = ConvertToSymbolBasePoint(0)
        oInsertSymbol.InsertPointY = ConvertToSymbolBasePoint(1)
        oInsertSymbol.InsertPointZ = 0
        oInsertSymbol.IsSubSystem = IsSubsystem
        strErrorMessage = String.Empty
        ' The symbol is inserted before acTrans starts, so aborting acTrans later does not remove
        ' it. If SymbolId is still null, GetObject on it below throws and the catch path runs.
        oInsertSymbol.InsertSymbol(SymbolId, strErrorMessage, False)
        acTrans = oActiveDocument.Database.TransactionManager.StartTransaction()
        Try
            ' A single valid symbol is replaced: its balloons are deleted before it is erased. Any
            ' other selection, such as loose exploded geometry, has each not-yet-erased entity
            ' erased.
            If objIdColl.Count = 1 And ValidSymbolCount = 1 Then
                Dim oOldBlockRef As BlockReference = CType(acTrans.GetObject(objIdColl(0), OpenMode.ForRead), BlockReference)
                oSymbolProperty.DeleteAllBalloons(acTrans, oOldBlockRef)
                oOldBlockRef.UpgradeOpen()
                oOldBlockRef.Erase(True)
            Else
                For Each objId As ObjectId In objIdColl
                    If Not objId.IsErased Then
                        Dim oEntity As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                        oEntity.Erase(True)
                    End If
                Next
            End If
            ' The block's best-fit extents drive the move. For example, a min corner at (10,5) and
            ' a base point at (100,50) give a displacement of (90,45), which puts the block's
            ' lower-left corner on the base point.
            Dim oNewBlockRef As BlockReference = CType(acTrans.GetObject(SymbolId, OpenMode.ForRead), BlockReference)
            Dim oExtents As Extents3d = oNewBlockRef.GeometryExtentsBestFit()
            Dim MinPoint As Point3d = oExtents.MinPoint
            Dim DisplacementMatrix As Matrix3d = Matrix3d.Displacement(MinPoint.GetVectorTo(BasePoint))
            ' The block was opened ForRead, so it must be upgraded before TransformBy and is
            ' downgraded again afterwards.
            oNewBlockRef.UpgradeOpen()
            oNewBlockRef.TransformBy(DisplacementMatrix)
            oNewBlockRef.DowngradeOpen()
            ' The same matrix is passed so that the balloons shift by exactly the distance the
            ' symbol moved.
            oSymbolProperty.RelocateBalloons(oNewBlockRef, DisplacementMatrix, acTrans, False)
            SelectSymbol(SymbolId)
            acTrans.Commit()
        Catch ex As System.Exception
            ' Aborting restores any entities erased above. The inserted symbol lies outside this
            ' transaction, so a separate transaction erases it.
            acTrans.Abort()
            If Not SymbolId.IsNull AndAlso Not SymbolId.IsErased Then
                Using acEraseTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
                    acEraseTrans.GetObject(SymbolId, OpenMode.ForWrite).Erase(True)
                    acEraseTrans.Commit()
                End Using
            End If
            ' The error text from the insertion step takes precedence over the exception message
            ' when it is not empty.
            MessageBox.Show(If(String.IsNullOrEmpty(strErrorMessage), ex.Message, strErrorMessage))
        Finally
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Makes the new symbol the editor's implied (pickfirst) selection and opens its property
    ''' display. A null id does nothing.
    ''' </summary>
    Private Sub SelectSymbol(ByVal SymbolID As ObjectId)
        If Not SymbolID.IsNull Then
            Dim arrSelection() As ObjectId
            arrSelection = New ObjectId() {SymbolID}
            oActiveDocument.Editor.SetImpliedSelection(arrSelection)
            oActiveDocument.Editor.UpdateScreen()
            HyDrawCAD_PropertyManager.HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        End If
    End Sub

    ''' <summary>
    ''' Crops pure-white borders using the four bounds from GetNonWhitePixel. For a 100x80 image
    ''' with content in columns 10..89 and rows 5..74, the bounds are left 9, right 90, top 4 and
    ''' bottom 75, giving the rectangle (9,4,81,71).
    ''' </summary>
    Private Function RemoveWhiteSpaceFromImage(ByVal myImage As System.Drawing.Image) As System.Drawing.Bitmap
        Dim iTop, iLeft, iRight, iBottom As Integer
        Dim oBitmap As New System.Drawing.Bitmap(myImage)
        iBottom = GetNonWhitePixel(oBitmap, 3)
        iLeft = GetNonWhitePixel(oBitmap, 2)
        iTop = GetNonWhitePixel(oBitmap, 1)
        iRight = GetNonWhitePixel(oBitmap, 4)
        Dim oCroppedBitmap As System.Drawing.Bitmap
        Try
            ' An all-white image returns 0 for every bound. The resulting zero-size rectangle
            ' makes Clone throw, and the uncropped copy is returned instead.
            Dim oRectangle As New System.Drawing.Rectangle(iLeft, iTop, iRight - iLeft, iBottom - iTop)
            oCroppedBitmap = oBitmap.Clone(oRectangle, oBitmap.PixelFormat)
            ' The working copy is disposed only when a cropped clone replaces it. On failure, the
            ' copy itself is returned.
            oBitmap.Dispose()
        Catch ex As System.Exception
            oCroppedBitmap = oBitmap
        End Try
        Return oCroppedBitmap
    End Function

    ''' <summary>
    ''' Types 1 to 4 scan for the top, left, bottom and right edge of non-white content. Any other
    ''' type, or an image with no non-white pixel, yields 0.
    ''' </summary>
    Public Function GetNonWhitePixel(ByVal objBmp As System.Drawing.Bitmap, ByVal iPixelType As Integer) As Integer
        Dim oColor As System.Drawing.Color
        Dim x, y As Integer
        Select Case iPixelType
            Case 1
                For y = 0 To objBmp.Height - 1
                    For x = 0 To objBmp.Width - 1
                        oColor = objBmp.GetPixel(x, y)
                        ' Hex never pads, and each channel gives at most two digits, so the joined
                        ' string equals "FFFFFF" only for R=G=B=255. Alpha is ignored.
                        If Not Hex(oColor.R) & Hex(oColor.G) & Hex(oColor.B) = "FFFFFF" Then
                            ' Top and left bounds step back one pixel from the first content row
                            ' or column, but never below 0.
                            If y = 0 Then
                                Return y
                            Else
                                Return y - 1
                            End If
                        End If
                    Next
                Next
            Case 2
                For x = 0 To objBmp.Width - 1
                    For y = 0 To objBmp.Height - 1
                        oColor = objBmp.GetPixel(x, y)
                        If Not Hex(oColor.R) & Hex(oColor.G) & Hex(oColor.B) = "FFFFFF" Then
                            If x = 0 Then
                                Return x
                            Else
                                Return x - 1
                            End If
                        End If
                    Next
                Next
            Case 3
                For y = objBmp.Height - 1 To 0 Step -1
                    For x = 0 To objBmp.Width - 1
                        oColor = objBmp.GetPixel(x, y)
                        If Not Hex(oColor.R) & Hex(oColor.G) & Hex(oColor.B) = "FFFFFF" Then
                            ' Bottom and right bounds step one past the last content row or
                            ' column. When content touches the last row or column, the height or
                            ' width is returned instead.
                            If y = objBmp.Height - 1 Then
                                Return objBmp.Height
                            Else
                                Return y + 1
                            End If
                        End If
                    Next
                Next
            Case 4
                For x = objBmp.Width - 1 To 0 Step -1
                    For y = 0 To objBmp.Height - 1
                        oColor = objBmp.GetPixel(x, y)
                        If Not Hex(oColor.R) & Hex(oColor.G) & Hex(oColor.B) = "FFFFFF" Then
                            If x = objBmp.Width - 1 Then
                                Return objBmp.Width
                            Else
                                Return x + 1
                            End If
                        End If
                    Next
                Next
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Scans model space for the first DBPoint that has xdata under the "InsertionPoint"
    ''' application and returns its position. When no such point exists, it asks the user while the
    ''' document lock and transaction are still open.
    ''' </summary>
    Private Function GetInsertionPointFromDBPoint(ByVal oDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ValidSymbolCount As Integer, ByVal SelectedEntities() As ObjectId) As Point3d
        Dim oDocLock As DocumentLock
        Dim InsertionPoint As Point3d
        Dim IsPointFound As Boolean
        Dim oResultBuffer As New ResultBuffer()
        InsertionPoint = Nothing
        ' The lock is held for the whole scan and fallback prompt, and is released in Finally.
        oDocLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction()
        IsPointFound = False
        Try
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            Dim oEntity As Entity
            Dim oDBPoint As DBPoint
            Dim arrTypedValues() As TypedValue
            acBlkTbl = CType(acTrans.GetObject(oDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            acBlkTblRec = CType(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each objId As ObjectId In acBlkTblRec
                oEntity = CType(acTrans.GetObject(objId, OpenMode.ForRead), Entity)
                If TypeOf oEntity Is DBPoint Then
                    oDBPoint = CType(oEntity, DBPoint)
                    oResultBuffer = oEntity.GetXDataForApplication("InsertionPoint")
                    If Not oResultBuffer Is Nothing Then
                        arrTypedValues = oResultBuffer.AsArray()
                        Try
                            ' Xdata element 0 is the application name, so elements 1 and 2 are
                            ' applied as PDMODE and PDSIZE. A missing or non-numeric value is
                            ' skipped without affecting the point.
                            oDoc.Database.Pdmode = CInt(arrTypedValues(1).Value)
                            oDoc.Database.Pdsize = CDbl(arrTypedValues(2).Value)
                        Catch ex As System.Exception
                        End Try
                        InsertionPoint = oDBPoint.Position
                        IsPointFound = True
                        Exit For
                    End If
                End If
            Next
            If Not IsPointFound Then InsertionPoint = GetInsertionPointFromUser(oDoc, ValidSymbolCount, SelectedEntities)
            acTrans.Commit()
        Catch ex As System.Exception
            ' On any exception, the default Point3d (the origin) is returned.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            oDocLock.Dispose()
        End Try
        Return InsertionPoint
    End Function

    ''' <summary>
    ''' A picked point is returned as is. Any status other than OK or Keyword, such as Escape, falls
    ''' through to the automatic point for the current library type.
    ''' </summary>
    Private Function GetInsertionPointFromUser(ByVal oDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ValidSymbolCount As Integer, ByVal SelectedEntities() As ObjectId) As Point3d
        Dim InsertionPoint As Point3d
        InsertionPoint = Nothing
        Dim acEditor As Editor = oDoc.Editor
        Dim pPtOpts As PromptPointOptions
        Dim pPtRes As PromptPointResult
        Dim oResManager As New VestLocalization.ResManager()
        pPtOpts = New PromptPointOptions(vbLf & oResManager.GetString("SpecifyInsertionPoint") & " or press escape for automatic base point")
        pPtRes = acEditor.GetPoint(pPtOpts)
        If Not pPtRes.Status = PromptStatus.OK And Not pPtRes.Status = PromptStatus.Keyword Then
            ' COMPONENT and SUBSYSTEM have their own calculations; every other library type uses
            ' the port-based one.
            If LibraryType.ToUpperInvariant().Equals("COMPONENT") Then
                Return GetInsertionPoint(ValidSymbolCount, SelectedEntities)
            ElseIf LibraryType.ToUpperInvariant().Equals("SUBSYSTEM") Then
                Return GetSubSystemInsertionPoint(ValidSymbolCount, SelectedEntities)
            Else
                Return GetPortInsertionPoint(SelectedEntities)
            End If
        Else
            acedPostCommandPrompt()
            InsertionPoint = pPtRes.Value
            pPtOpts.BasePoint = InsertionPoint
            pPtOpts.UseBasePoint = True
            Return InsertionPoint
        End If
    End Function

    ''' <summary>
    ''' Builds a centre point and then prefers a port position near it. With one valid symbol, the
    ''' centre comes from that symbol's best-fit extents. With zero, it comes from the box around
    ''' all selected geometry. For any other count, the centre stays at the origin.
    ''' </summary>
    Private Function GetInsertionPoint(ByVal ValidSymbolCount As Integer, ByVal SelectedEntities() As ObjectId) As Point3d
        Dim InsertionPoint As Point3d
        Dim CenterPoint As Point3d
        Dim XCoordinates, YCoordinates As List(Of Double)
        Dim MaxPoint, MinPoint As Point3d
        Dim acTrans As Transaction
        Dim PortIds As New ObjectIdCollection()
        InsertionPoint = Nothing
        CenterPoint = Nothing
        XCoordinates = New List(Of Double)
        YCoordinates = New List(Of Double)
        MaxPoint = Nothing
        MinPoint = Nothing
        acTrans = oActiveDocument.Database.TransactionManager.StartTransaction()
        Try
            Dim oEntity As Entity
            Dim oBlockRef As BlockReference
            Dim oBlockTableRecord As BlockTableRecord
            Dim oDBObject As DBObject
            Dim oPortRef As BlockReference
            Dim MaxX, MaxY, MinX, MinY As Double
            For i As Integer = 0 To SelectedEntities.Length - 1
                oEntity = CType(acTrans.GetObject(SelectedEntities(i), OpenMode.ForRead), Entity)
                ' Attribute references and text are left out of the bounding box, so labels do not
                ' pull the centre off the geometry.
                If Not TypeOf oEntity Is AttributeReference And Not TypeOf oEntity Is DBText Then
                    MaxPoint = oEntity.GeometricExtents.MaxPoint
                    MinPoint = oEntity.GeometricExtents.MinPoint
                    XCoordinates.Add(MaxPoint.X)
                    XCoordinates.Add(MinPoint.X)
                    YCoordinates.Add(MaxPoint.Y)
                    YCoordinates.Add(MinPoint.Y)
                End If
                If TypeOf oEntity Is BlockReference Then
                    oBlockRef = CType(oEntity, BlockReference)
                    ' PORT blocks selected directly are collected, whatever the symbol count.
                    If oBlockRef.Name.ToUpperInvariant() = "PORT" Then
                        PortIds.Add(oBlockRef.ObjectId)
                    Else
                        ' Only the first non-port block is used. Ports nested in its definition
                        ' are added, its port positions are checked, and the loop stops there.
                        If ValidSymbolCount = 1 Then
                            MaxPoint = oBlockRef.GeometryExtentsBestFit().MaxPoint
                            MinPoint = oBlockRef.GeometryExtentsBestFit().MinPoint
                            CenterPoint = New Point3d((MaxPoint.X + MinPoint.X) / 2, (MaxPoint.Y + MinPoint.Y) / 2, 0)
                            oBlockTableRecord = CType(acTrans.GetObject(oBlockRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            For Each objId As ObjectId In oBlockTableRecord
                                oDBObject = acTrans.GetObject(objId, OpenMode.ForRead)
                                If TypeOf oDBObject Is BlockReference Then
                                    oPortRef = CType(oDBObject, BlockReference)
                                    If oPortRef.Name.ToUpperInvariant() = "PORT" Then PortIds.Add(oPortRef.ObjectId)
                                End If
                            Next
                            CheckPortPositionForBlockReference(oBlockRef, PortIds, acTrans)
                            Exit For
                        End If
                    End If
                End If
            Next
            ' The sorted lists give the overall box. For example, extents spanning x 0..40 and
            ' 10..60 give MinX 0, MaxX 60 and a centre X of 30. An empty selection makes the
            ' indexing throw, and the origin is returned.
            If ValidSymbolCount = 0 Then
                XCoordinates.Sort()
                YCoordinates.Sort()
                MaxX = XCoordinates(XCoordinates.Count - 1)
                MaxY = YCoordinates(YCoordinates.Count - 1)
                MinX = XCoordinates(0)
                MinY = YCoordinates(0)
                MaxPoint = New Point3d(MaxX, MaxY, 0)
                MinPoint = New Point3d(MinX, MinY, 0)
                CenterPoint = New Point3d((MaxPoint.X + MinPoint.X) / 2, (MaxPoint.Y + MinPoint.Y) / 2, 0)
                InsertionPoint = CenterPoint
                CheckPortPositionForExplodedBlock(PortIds, acTrans, SelectedEntities)
            End If
            ' Bottom ports take priority, then top, left and right. With no ports in any
            ' dictionary, the centre itself is used.
            If BottomPortsDictionary.Count > 0 Then
                InsertionPoint = FindInsertionPointBottomAndTop(BottomPortsDictionary, CenterPoint)
            ElseIf TopPortsDictionary.Count > 0 Then
                InsertionPoint = FindInsertionPointBottomAndTop(TopPortsDictionary, CenterPoint)
            ElseIf LeftPortsDictionary.Count > 0 Then
                InsertionPoint = FindInsertionPointLeftAndRight(LeftPortsDictionary, CenterPoint)
            ElseIf RightPortsDictionary.Count > 0 Then
                InsertionPoint = FindInsertionPointLeftAndRight(RightPortsDictionary, CenterPoint)
            Else
                InsertionPoint = CenterPoint
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        ' The dictionaries are reset even when an exception occurred, so ports from one call never
        ' affect the next.
        BottomPortsDictionary = New Dictionary(Of Point3d, String)
        TopPortsDictionary = New Dictionary(Of Point3d, String)
        LeftPortsDictionary = New Dictionary(Of Point3d, String)
        RightPortsDictionary = New Dictionary(Of Point3d, String)
        Return InsertionPoint
    End Function

    ''' <summary>
    ''' A port tagged "P" wins outright, taking the first one in enumeration order. Otherwise the
    ''' port horizontally nearest the centre is chosen, and any on the left (X at or below centre)
    ''' beat every one on the right.
    ''' </summary>
    Private Function FindInsertionPointBottomAndTop(ByVal PortDictionary As Dictionary(Of Point3d, String), ByVal CenterPoint As Point3d) As Point3d
        Dim PortPoint As Point3d
        ' 1000 serves as "not found", so ports 1000 or more units from the centre are never
        ' chosen. If nothing qualifies, the function ends without Return and yields the origin.
        Dim LeftDistance As Double = 1000
        Dim RightDistance As Double = 1000
        PortPoint = Nothing
        Dim LeftPoint, RightPoint As Point3d
        If PortDictionary.ContainsValue("P") Then
            For Each oPort As KeyValuePair(Of Point3d, String) In PortDictionary
                If oPort.Value.Equals("P") Then
                    PortPoint = oPort.Key
                    Return PortPoint
                End If
            Next
        Else
            LeftPoint = Nothing
            RightPoint = Nothing
            For Each oPort As KeyValuePair(Of Point3d, String) In PortDictionary
                ' With a centre X of 50 and ports at 30, 45 and 70, the left distances are 20 and
                ' 5, so 45 is returned and 70 is not considered.
                If oPort.Key.X <= CenterPoint.X Then
                    If LeftDistance > CenterPoint.X - oPort.Key.X Then
                        LeftDistance = CenterPoint.X - oPort.Key.X
                        LeftPoint = oPort.Key
                    End If
                Else
                    If RightDistance > oPort.Key.X - CenterPoint.X Then
                        RightDistance = oPort.Key.X - CenterPoint.X
                        RightPoint = oPort.Key
                    End If
                End If
            Next
            If Not LeftDistance = 1000 Then
                Return LeftPoint
            ElseIf Not RightDistance = 1000 Then
                Return RightPoint
            End If
        End If
    End Function

    ''' <summary>
    ''' The vertical counterpart of FindInsertionPointBottomAndTop. A "P" port wins first; otherwise
    ''' the nearest port below the centre is preferred over the nearest above, with the same 1000
    ''' limit and origin result.
    ''' </summary>
    Private Function FindInsertionPointLeftAndRight(ByVal PortDictionary As Dictionary(Of Point3d, String), ByVal CenterPoint As Point3d) As Point3d
        Dim PortPoint As Point3d
        Dim BottomDistance As Double = 1000
        Dim TopDistance As Double = 1000
        PortPoint = Nothing
        Dim BottomPoint, TopPoint As Point3d
        If PortDictionary.ContainsValue("P") Then
            For Each oPort As KeyValuePair(Of Point3d, String) In PortDictionary
                If oPort.Value.Equals("P") Then
                    PortPoint = oPort.Key
                    Return PortPoint
                End If
            Next
        Else
            BottomPoint = Nothing
            TopPoint = Nothing
            For Each oPort As KeyValuePair(Of Point3d, String) In PortDictionary
                ' The comparison is strict, so a port exactly level with the centre falls in the
                ' top group, unlike the left group's inclusive test.
                If oPort.Key.Y < CenterPoint.Y Then
                    If BottomDistance > CenterPoint.Y - oPort.Key.Y Then
                        BottomDistance = CenterPoint.Y - oPort.Key.Y
                        BottomPoint = oPort.Key
                    End If
                Else
                    If TopDistance > oPort.Key.Y - CenterPoint.Y Then
                        TopDistance = oPort.Key.Y - CenterPoint.Y
                        TopPoint = oPort.Key
                    End If
                End If
            Next
            If Not BottomDistance = 1000 Then
                Return BottomPoint
            ElseIf Not TopDistance = 1000 Then
                Return TopPoint
            End If
        End If
    End Function
End Class
