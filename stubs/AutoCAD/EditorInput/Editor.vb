' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.EditorInput Editor (prompts answered from the host input queue).
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput
    ''' <summary>The command line of one document: messages go to stdout, answers come from AcadStandIn.Host.</summary>
    Public Class Editor
        Public ReadOnly Property Document As Document
        Private Implied As New List(Of ObjectId)
        Private ViewCenter As New Point2d(0, 0)
        Private ViewHeight As Double = 297, ViewWidth As Double = 420
        Friend Sub New(doc As Document)
            Document = doc
        End Sub

        Public Event SelectionAdded As SelectionAddedEventHandler
        Public Event SelectionRemoved As SelectionRemovedEventHandler

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then message = String.Format(message, parameter)
            Console.Write(message.Replace(vbCr & vbLf, vbLf).Replace(vbCr, vbLf))
        End Sub
        ''' <summary>
        ''' UpdateScreen, Regen and both tiled-viewport updates have empty bodies here. In AutoCAD
        ''' they redraw the display or sync the viewports with the database.
        ''' </summary>
        Public Sub UpdateScreen()
        End Sub
        Public Sub Regen()
        End Sub
        Public Sub UpdateTiledViewportsInDatabase()
        End Sub
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub
        ''' <summary>
        ''' Reports the stored view, which starts at 420 by 297 centred on the origin and changes
        ''' only through SetCurrentView. AutoCAD reads the active viewport instead.
        ''' </summary>
        Public Function GetCurrentView() As ViewTableRecord
            Dim v As New ViewTableRecord
            v.CenterPoint = ViewCenter : v.Height = ViewHeight : v.Width = ViewWidth
            Return v
        End Function
        Public Sub SetCurrentView(value As ViewTableRecord)
            ViewCenter = value.CenterPoint : ViewHeight = value.Height : ViewWidth = value.Width
        End Sub
        ''' <summary>No graphics screen here: screen units are drawing units.</summary>
        Public Function PointToWorld(pt As System.Windows.Point, viewportNumber As Integer) As Point3d
            Return New Point3d(pt.X, pt.Y, 0)
        End Function
        Public Function GetViewportNumber(pt As System.Windows.Point) As Integer
            ' Always 2, whatever the point. AutoCAD returns the number of the viewport under the
            ' point.
            Return 2
        End Function

        ' ---- pickfirst (implied) selection ----
        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            Dim removed = Implied
            Implied = If(selectedObjects Is Nothing, New List(Of ObjectId), selectedObjects.ToList())
            If removed.Count > 0 Then RaiseEvent SelectionRemoved(Me, New SelectionRemovedEventArgs(New SelectionSet(Implied), New SelectionSet(removed)))
            If Implied.Count > 0 Then
                Dim e As New SelectionAddedEventArgs(New SelectionSet(New List(Of ObjectId)), New SelectionSet(Implied.ToList()), SelectionFlags.PickfirstSet) ' Selection = the set before the addition
                RaiseEvent SelectionAdded(Me, e)
                Implied = e.Kept()
            End If
            Document.RaiseImpliedSelectionChanged()
        End Sub
        Public Function SelectImplied() As PromptSelectionResult
            Implied.RemoveAll(Function(i) i.IsErased)
            Return SelResult(Implied.ToList())
        End Function

        ' ---- selections ----
        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return SelResult(SpaceEntities(filter, Function(en) True))
        End Function
        ''' <summary>Entities of the current space whose extents touch the window.</summary>
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Dim x0 = Math.Min(pt1.X, pt2.X), x1 = Math.Max(pt1.X, pt2.X), y0 = Math.Min(pt1.Y, pt2.Y), y1 = Math.Max(pt1.Y, pt2.Y)
            ' Only bounding boxes are tested, so an entity whose extents overlap the window is
            ' picked even if its geometry misses it. AutoCAD tests the drawn geometry.
            Return SelResult(SpaceEntities(filter, Function(en)
                                                       Dim ex As Extents3d = en.GeometricExtents
                                                       Return ex.MinPoint.X <= x1 AndAlso ex.MaxPoint.X >= x0 AndAlso ex.MinPoint.Y <= y1 AndAlso ex.MaxPoint.Y >= y0
                                                   End Function))
        End Function
        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions, Nothing)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function
        ''' <summary>Answer: handles (hex) separated by spaces or commas, or ALL; an empty answer ends with what was picked.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim picked As New List(Of ObjectId)
            Dim all = SpaceEntities(filter, Function(en) True)
            Do
                Dim answer As String = Nothing
                If Not AcadStandIn.Host.ReadAnswer(If(options.MessageForAdding, "Select objects: "), answer) Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                If answer.Trim() = "" Then Exit Do
                Dim found As New List(Of ObjectId)
                If answer.Trim().ToUpperInvariant() = "ALL" Then
                    found.AddRange(all)
                Else
                    For Each part In answer.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim h As Long
                        If Long.TryParse(part, Globalization.NumberStyles.HexNumber, Nothing, h) Then
                            Dim id = all.FirstOrDefault(Function(i) i.Handle.Value = h)
                            If Not id.IsNull Then found.Add(id)
                        End If
                    Next
                End If
                For Each id In found
                    If options.AllowDuplicates OrElse Not picked.Contains(id) Then picked.Add(id)
                Next
                WriteMessage(found.Count & " found" & vbLf)
                ' Indices a handler removes through the event args are not applied here; only
                ' SetImpliedSelection reads Kept. In AutoCAD, Remove takes the object out of the
                ' selection.
                If found.Count > 0 Then RaiseEvent SelectionAdded(Me, New SelectionAddedEventArgs(New SelectionSet(picked), New SelectionSet(found), SelectionFlags.Normal))
                If options.SingleOnly AndAlso picked.Count > 0 Then Exit Do
            Loop
            Return SelResult(picked)
        End Function

        ' ---- point / keyword / string prompts ----
        ''' <summary>Answer: x,y[,z], @dx,dy[,dz] from the base point, or a keyword.</summary>
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim answer As String = Nothing
                If Not AcadStandIn.Host.ReadAnswer(options.Message, answer) Then Return New PromptPointResult(PromptStatus.Cancel, Nothing, New Point3d)
                answer = answer.Trim()
                If answer = "" Then
                    If options.AllowNone Then Return New PromptPointResult(PromptStatus.None, Nothing, New Point3d)
                    Continue Do
                End If
                Dim kw = options.Keywords.Match(answer)
                If kw IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, kw, New Point3d)
                Dim rel = answer.StartsWith("@")
                Dim nums = answer.TrimStart("@"c).Split(","c)
                Dim v(2) As Double, ok = nums.Length >= 2 AndAlso nums.Length <= 3
                For i = 0 To nums.Length - 1
                    If ok Then ok = Double.TryParse(nums(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i))
                Next
                If ok Then
                    Dim p As New Point3d(v(0), v(1), v(2))
                    ' Without UseBasePoint an @ answer is read as absolute coordinates. AutoCAD
                    ' would take it relative to the last point entered.
                    If rel AndAlso options.UseBasePoint Then p = New Point3d(options.BasePoint.X + v(0), options.BasePoint.Y + v(1), options.BasePoint.Z + v(2))
                    Return New PromptPointResult(PromptStatus.OK, Nothing, p)
                End If
                WriteMessage("Invalid point." & vbLf)
            Loop
        End Function
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim answer As String = Nothing
                If Not AcadStandIn.Host.ReadAnswer(options.FullMessage(), answer) Then Return New PromptResult(PromptStatus.Cancel, Nothing)
                answer = answer.Trim()
                If answer = "" Then
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptResult(PromptStatus.None, "")
                    Continue Do
                End If
                Dim kw = options.Keywords.Match(answer)
                If kw IsNot Nothing Then Return New PromptResult(PromptStatus.OK, kw)
                WriteMessage("Invalid option keyword." & vbLf)
            Loop
        End Function
        Public Function GetString(message As String) As PromptResult
            Dim answer As String = Nothing
            If Not AcadStandIn.Host.ReadAnswer(message, answer) Then Return New PromptResult(PromptStatus.Cancel, Nothing)
            ' The whole answer line comes back, spaces included. AutoCAD's GetString without
            ' AllowSpaces ends the input at the first space.
            Return New PromptResult(PromptStatus.OK, answer)
        End Function

        Private Function SelResult(ids As List(Of ObjectId)) As PromptSelectionResult
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        ''' <summary>Entities of the current space (model space; during _-BEDIT the edited block holds that name) passing the filter.</summary>
        Friend Function SpaceEntities(filter As SelectionFilter, test As Func(Of Entity, Boolean)) As List(Of ObjectId)
            Dim res As New List(Of ObjectId)
            Dim db = Document.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim space = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                For Each id As ObjectId In space
                    Dim en = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If en Is Nothing Then Continue For
                    Try
                        If (filter Is Nothing OrElse filter.Passes(en)) AndAlso test(en) Then res.Add(id)
                    Catch ex As System.Exception
                    End Try
                Next
                tr.Commit()
            End Using
            Return res
        End Function
    End Class
End Namespace
