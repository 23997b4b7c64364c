' Handles the port tab of the library explorer. It places dropdown editors over rows of a port
' grid, clears the grid, and puts a port symbol into the active drawing. InsertPort can first
' preview the external port drawing to get a point. It then inserts a new port block or replaces
' an existing one, writes model and design properties from the chosen port size and the external
' flow and pressure values, aligns the block to a nearby envelope and draws its balloon. All of
' this runs inside one transaction and document lock, and the transaction is committed only when
' the insertion goes through. Much of its input comes from class fields such as
' SymbolInsertionPoint, TextSymbolReplace, oPortSizeList and the ExternalPort values, which must
' be set before InsertPort runs. GetEnvelopeLineAllignmentPoint walks an envelope polyline's edges
' to find the coordinate of a named side.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawCAD2021_Utility
Imports System.Runtime.InteropServices.ComTypes
Imports System.Math
Imports System.IO
Imports HyDrawSystem
Imports System.Xml.Serialization
Imports HyDrawCAD_ObjectsManager
Imports VestLocalization
Imports HyDrawCAD_SymbolEditor.ConnectionReCreation
Imports VestDataGridViewAutoFilter
Imports MetroFramework
Imports MetroFramework.Forms
Imports HyDrawCAD_AddSymbol
Imports System.ComponentModel
Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

#Region "Variables"
#End Region

#Region "Functions/Subs/Events"

    ''' <summary>
    ''' Only rows 2 and 3 get a dropdown laid over their value cell. Both dropdowns are hidden
    ''' first, so entering any other row leaves neither showing.
    ''' </summary>
    Private Sub DataGridPort_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridPort.CellEnter
        ComboPortSize.Visible = False
        ComboPortType.Visible = False
        If e.RowIndex = 2 Then
            Dim LeftCellEdit As Integer = DataGridPort.Left
            Dim colsize As Size = DataGridPort.Rows(2).Cells(0).Size
            Dim colSizeField As Size = DataGridPort.Rows(2).Cells(1).Size
            ' Example: grid Left 10, column 0 width 100 and column 1 width 150 give CellLeft 260.
            ' The dropdown Left is then 260 - 150 + 2 = 112 and its width is 148, just inside the
            ' value cell.
            Dim CellLeft As Integer = LeftCellEdit + colsize.Width + colSizeField.Width
            ' Top is cell 0's height times the row index, measured from the grid's top. With
            ' 22-pixel rows, row 2 starts 44 pixels down. This lines up only while every row above
            ' has that same height.
            Dim CellTop As Integer = colsize.Height * DataGridPort.CurrentCell.RowIndex + DataGridPort.Top

            ComboPortType.Left = CellLeft - colSizeField.Width + 2
            ComboPortType.Top = CellTop
            ComboPortType.Width = colSizeField.Width - 2
            ComboPortType.Visible = True
            ' Select and then Focus, so typing goes straight into the dropdown rather than the
            ' grid cell under it.
            ComboPortType.Select()
            ComboPortType.Focus()
        ElseIf e.RowIndex = 3 Then
            Dim LeftCellEdit As Integer = DataGridPort.Left
            Dim colsize As Size = DataGridPort.Rows(3).Cells(0).Size
            Dim colSizeField As Size = DataGridPort.Rows(3).Cells(1).Size
            Dim CellLeft As Integer = LeftCellEdit + colsize.Width + colSizeField.Width
            Dim CellTop As Integer = colsize.Height * DataGridPort.CurrentCell.RowIndex + DataGridPort.Top

            ' Same placement arithmetic as the row 2 dropdown, applied to row 3.
            ComboPortSize.Left = CellLeft - colSizeField.Width + 2
            ComboPortSize.Top = CellTop
            ComboPortSize.Width = colSizeField.Width - 2
            ComboPortSize.Visible = True
            ComboPortSize.Select()
            ComboPortSize.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Highlights the whole text so the next keystroke replaces it. Empty text gives a length of 0,
    ''' so nothing is highlighted.
    ''' </summary>
    Private Sub SelectText(ByRef oComBox As ComboBox)
        oComBox.SelectionStart = 0
        oComBox.SelectionLength = Len(oComBox.Text)
        oComBox.Select()
        oComBox.Focus()
    End Sub
    ''' <summary>
    ''' Clears the value column of the first five rows. The grid must have at least five rows, or
    ''' Rows(4) throws.
    ''' </summary>
    Private Sub ButtResetPortGrid_Click(sender As Object, e As EventArgs) Handles ButtResetPortGrid.Click
        DataGridPort.Rows(0).Cells(1).Value = String.Empty
        DataGridPort.Rows(1).Cells(1).Value = String.Empty
        DataGridPort.Rows(2).Cells(1).Value = String.Empty
        DataGridPort.Rows(3).Cells(1).Value = String.Empty
        DataGridPort.Rows(4).Cells(1).Value = String.Empty
    End Sub
    ''' <summary>
    ''' Returns the new port's ObjectId. If the point pick is cancelled, or the replace insert fails
    ''' before an id is set, it returns the default ObjectId.
    ''' </summary>
    Private Function InsertPort() As ObjectId
        Dim currentVar As Short
        Try
            ' The object snap mode is saved here and restored after both Try blocks. Failures to
            ' read or set it are ignored, and the insertion goes on with the current snap.
            currentVar = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE")
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", 673)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Dim SymbolObjectId As ObjectId = Nothing
        ' The settings are read again on every call, so the unit checks below follow the active
        ' drawing.
        DrawingSettings = CUtility.ReadData(oActiveDocument)
        Dim oTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
        ' The lock is held for the whole method. It is released in Finally, just before the
        ' transaction is disposed.
        Dim thelock As DocumentLock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "HyDrawInsertPort", "HyDrawInsertPort", False)
        Dim ItemFound As Boolean = False
        Dim DoInsert As Boolean = True
        Try

            oUtility = New CUtility

            If AskForSymbolInsertionPoint = True Then
                DoInsert = False
                Dim ScaleValue As Double = 1.0
                If DrawingSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                    ' 1 / 25.4 rounded to six places is 0.03937, so the preview is scaled to
                    ' inches for imperial drawings.
                    ScaleValue = Math.Round((1 / 25.4), 6)
                End If

                'if choose prompt insertion point will be asked before insert the symbol (external file)
                Dim TempSymbolName As String = System.Guid.NewGuid.ToString()
                Dim oBlkTable As BlockTable = oTrans.GetObject(oActiveDocument.Database.BlockTableId, OpenMode.ForWrite)
                Dim oBlkTblRecord As BlockTableRecord = oTrans.GetObject(oBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim idBtr As ObjectId
                ' A new GUID name normally is not in the table, so the external drawing is
                ' inserted as a definition and renamed to it. The Else branch reuses a definition
                ' that already has that name.
                If Not oBlkTable.Has(TempSymbolName) Then
                    Dim blocksdef As Database = New Database(False, True)
                    Try
                        ' The temporary database is disposed in Finally even if reading the file
                        ' throws.
                        blocksdef.ReadDwgFile(ExternalPortSymbolName, FileShare.Read, True, "")
                        idBtr = oActiveDocument.Database.Insert(String.Empty, blocksdef, True)
                    Finally
                        blocksdef.Dispose()
                    End Try

                    Dim bt1 As BlockTableRecord = oTrans.GetObject(idBtr, OpenMode.ForWrite)
                    bt1.Name = TempSymbolName
                    bt1.Dispose()
                Else
                    Dim bt1 As BlockTableRecord = oTrans.GetObject(oBlkTable(TempSymbolName), OpenMode.ForRead)
                    idBtr = bt1.Id
                    bt1.Dispose()
                End If
                Dim oSymbolPerview As New HyDrawCAD_InsertSymbol.SymbolPreview(TempSymbolName, ScaleValue)
                oSymbolPerview.IsPortSymnol = True
                ' DoGetPoint returns False when no point is picked. DoInsert then stays False, and
                ' the transaction is aborted further down.
                DoInsert = oSymbolPerview.DoGetPoint(idBtr)
                If DoInsert Then
                    SymbolInsertionPoint = oSymbolPerview.InSertionPoint
                    DoInsert = True
                End If
            End If

            If DoInsert Then
                ' Half-width of the square searched for an envelope around the point. For a metric
                ' point (50,30) the window runs from (49.9,29.9) to (50.1,30.1); imperial uses 2.0
                ' instead.
                Dim defaultModify As Double = 0.1
                If DrawingSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                    defaultModify = 2.0
                End If


                Dim CornerMin As New Point3d(SymbolInsertionPoint.X - defaultModify, SymbolInsertionPoint.Y - defaultModify, 0)
                Dim CornerMax As New Point3d(SymbolInsertionPoint.X + defaultModify, SymbolInsertionPoint.Y + defaultModify, 0)

                Dim optFilter(0) As TypedValue
                ' Group code 1001 is the xdata application name, so only entities carrying xdata
                ' under that registered name are selected.
                optFilter.SetValue(New TypedValue(1001, "VESTHyDrawEnv"), 0)
                Dim oFilter = New SelectionFilter(optFilter)
                Dim selectionResult As PromptSelectionResult = oActiveDocument.Editor.SelectCrossingWindow(CornerMin, CornerMax, oFilter)
                Dim UseSymbolObjectId As ObjectId = ObjectId.Null
                If selectionResult.Status = PromptStatus.OK Then
                    ' Only the first entity in the crossing selection is used as the envelope. The
                    ' id stays null when nothing is found.
                    UseSymbolObjectId = selectionResult.Value.Item(0).ObjectId
                End If

                Dim ProceedInsert As Boolean = True
                Dim SymbolForReplace As Boolean = False
                Dim EnvelopeGap As Double = 0.0
                Dim _ScaleFactor As Boolean = False
                Dim oInsertSymbol As New HyDrawCAD_InsertSymbol.CInsertSymbol
                Dim InsertSuccess As Boolean
                Dim ErrorMessage As String = String.Empty
                Dim oReplaceObjectID As ObjectId
                Dim IsDelete As Boolean = False
                Dim SelectedSymbol As Boolean = False

                SymbolForReplace = False
                ' A non-empty TextSymbolReplace switches to replace mode. In that mode the new
                ' symbol goes to oldPosition instead of the picked point.
                If TextSymbolReplace <> String.Empty Then
                    oInsertSymbol.ItemID = TextSymbolReplace
                    SymbolForReplace = True
                End If

                If SymbolForReplace Then
                    oInsertSymbol.InsertPointX = oldPosition.X
                    oInsertSymbol.InsertPointY = oldPosition.Y
                    oInsertSymbol.InsertPointZ = oldPosition.Z
                Else
                    oInsertSymbol.InsertPointX = SymbolInsertionPoint.X
                    oInsertSymbol.InsertPointY = SymbolInsertionPoint.Y
                    oInsertSymbol.InsertPointZ = SymbolInsertionPoint.Z
                End If
                oInsertSymbol.AskInsertionPoint = False
                oInsertSymbol.DataLibrary = "Generic"
                oInsertSymbol.SymbolType = "Hydraulics"
                oInsertSymbol.ComponentType = "Port"

                oInsertSymbol.DrawingName = oUtility.GetFileName(ExternalPortSymbolName)
                oInsertSymbol.DrawingFolderPath = oUtility.GetFolderPath(ExternalPortSymbolName)
                ' ItemID precedence: empty or "?" with replace text "X" gives X, and "P1" gives
                ' P1. "?" with no replace text gives "?". Empty with no replace text leaves ItemID
                ' unset.
                If ((ExternalPortItemID = String.Empty) Or (ExternalPortItemID = "?")) And (TextSymbolReplace <> String.Empty) Then
                    oInsertSymbol.ItemID = TextSymbolReplace
                ElseIf ExternalPortItemID <> String.Empty Then
                    oInsertSymbol.ItemID = ExternalPortItemID
                End If

                IsDelete = IsOpenINBE()

                oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oActiveDocument)
                If SymbolForReplace Then
                    ' If this fails, the early exit leaves the transaction uncommitted, so
                    ' disposing it in Finally rolls it back.
                    If Not oInsertSymbol.InsertSymbol(SymbolObjectId, ErrorMessage, SymbolForReplace, ReplaceSymbolObjectId) Then

                        MsgBox(ErrorMessage, MsgBoxStyle.OkOnly, MsgCaption)
                        Exit Try
                    End If
                    ' Opened for read and then upgraded so it can be erased. If the crossing
                    ' window found no envelope, the envelope is taken from this old port before it
                    ' goes.
                    Dim oReplaceSymbolEntity As BlockReference = oTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)
                    oReplaceSymbolEntity.UpgradeOpen()

                    If UseSymbolObjectId.IsNull Then
                        UseSymbolObjectId = oSymbolProperty.GetEnvelopeFromPort(oReplaceSymbolEntity)
                    End If
                    ' Balloons are deleted before the reference is erased, so none are left behind
                    ' without their symbol.
                    oSymbolProperty.DeleteAllBalloons(oTrans, oReplaceSymbolEntity)
                    oReplaceSymbolEntity.Erase()
                Else
                    Dim LibraryMode As String = PublicModule.GetLibraryModeInEdit()
                    ' An empty mode or "SUBSYSTEM" (any case) inserts a block reference. Any other
                    ' mode inserts the symbol exploded.
                    If LibraryMode = "" Or LibraryMode.ToUpper.Equals("SUBSYSTEM") Then
                        If Not oInsertSymbol.InsertSymbol(SymbolObjectId, ErrorMessage) Then
                            MsgBox(ErrorMessage, MsgBoxStyle.OkOnly, MsgCaption)
                        End If
                    Else
                        If Not oInsertSymbol.InsertExplodedSymbol(SymbolObjectId, ErrorMessage, True) Then
                            MsgBox(ErrorMessage, MsgBoxStyle.OkOnly, MsgCaption)
                        End If
                        ' Setting this flag skips the property block below, which opens the result
                        ' as a BlockReference.
                        SelectedSymbol = True
                        SetSymbolColorPerSetting()
                    End If
                End If

                ' Assigning the function name sets the return value. The final Return gives the
                ' same id.
                InsertPort = SymbolObjectId
                oInsertSymbol = Nothing
                If Not SelectedSymbol Then
                    Dim oSymbolEntity As BlockReference = oTrans.GetObject(SymbolObjectId, OpenMode.ForRead)

                    'update data for replaced symbol balloon property
                    Dim Color As String = String.Empty
                    Dim SymbolProperties As Properties
                    oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oActiveDocument)
                    SymbolProperties = oSymbolProperty.ReadSymbolProperties(oSymbolEntity, "ModelData")
                    Try
                        ' Internal names are compared in lower case using the resManager culture,
                        ' so "portsize" and "PortSize" both match.
                        For y As Integer = 0 To SymbolProperties.PropertyCount - 1
                            If SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "Description".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.Description
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "RatedPressure".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.MaxPressurePSI
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "PressureLineMaxFlow".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.PressureMaxFlowGPM
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "ReturnLineMaxFlow".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.ReturnMaxFlowGPM
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "cavityName".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.CavityFootprintName
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "PortSize".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.PortSize
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "PortType".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.PortType
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "Mounting".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.Mounting
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "NominalID".ToLower(resManager.GetEnCurrentCulture) Then
                                SymbolProperties.Item(y).Value = oPortSizeList.NominalID
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "WithOring".ToLower(resManager.GetEnCurrentCulture) Then
                                ' Boolean options are stored as the strings "Yes" and "No".
                                If oPortSizeList.WithOring = True Then
                                    SymbolProperties.Item(y).Value = "Yes"
                                Else
                                    SymbolProperties.Item(y).Value = "No"
                                End If
                            ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "WithThroughBoltHoles".ToLower(resManager.GetEnCurrentCulture) Then
                                If oPortSizeList.WithThroughBoltHoles = True Then
                                    SymbolProperties.Item(y).Value = "Yes"
                                Else
                                    SymbolProperties.Item(y).Value = "No"
                                End If
                            End If
                        Next
                    Catch ex As NullReferenceException
                        ' This leaves only the inner Try. A NullReferenceException stops the loop,
                        ' the remaining properties keep the values read, and saving still goes
                        ' ahead.
                        Exit Try
                    End Try
                    'save property 
                    oSymbolProperty.SaveSymbolProperties(oSymbolEntity, SymbolProperties, "ModelData")
                    'update to DB for displaying purpose
                    For y As Integer = 0 To SymbolProperties.PropertyCount - 1
                        ' Only displayable properties have their drawing text refreshed.
                        If SymbolProperties.Item(y).Displayable Then
                            oSymbolProperty.UpdateEntityDisplayText(oTrans, oSymbolEntity, SymbolProperties.Item(y).Name, SymbolProperties.Item(y).InternalName, SymbolProperties.Item(y).Value)
                        End If
                    Next

                    ' The design set is read separately. Its flow and pressure come from
                    ' ExternalPortFlow and ExternalPortOpPressure rather than the port size list.
                    SymbolProperties = oSymbolProperty.ReadSymbolProperties(oSymbolEntity, "DesignData")
                    For y As Integer = 0 To SymbolProperties.PropertyCount - 1
                        If SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "DesignFlow".ToLower(resManager.GetEnCurrentCulture) Then
                            SymbolProperties.Item(y).Value = ExternalPortFlow
                        ElseIf SymbolProperties.Item(y).InternalName.ToLower(resManager.GetEnCurrentCulture) = "DesignPressure".ToLower(resManager.GetEnCurrentCulture) Then
                            SymbolProperties.Item(y).Value = ExternalPortOpPressure
                        End If
                    Next
                    'update to DB for displaying purpose
                    For y As Integer = 0 To SymbolProperties.PropertyCount - 1
                        If SymbolProperties.Item(y).Displayable Then
                            oSymbolProperty.UpdateEntityDisplayText(oTrans, oSymbolEntity, SymbolProperties.Item(y).Name, SymbolProperties.Item(y).InternalName, SymbolProperties.Item(y).Value)
                        End If
                    Next
                    'save property 
                    oSymbolProperty.SaveSymbolProperties(oSymbolEntity, SymbolProperties, "DesignData")

                    ' Runs after both property sets are saved, so the display reflects the final
                    ' values.
                    oSymbolProperty.UpdateAllDisplayPropertyValue(oSymbolEntity.ObjectId)

                    ' Opened for write so the alignment can move the block. It goes back to read
                    ' at the DowngradeOpen before the balloon is drawn.
                    oSymbolEntity.UpgradeOpen()
                    If Not UseSymbolObjectId.IsNull Then
                        ' Alignment uses the envelope's handle and the middle option. With no
                        ' envelope the block stays where it was inserted.
                        AlignPortWithEnvelope(isMiddlechecked, UseSymbolObjectId.Handle, oSymbolEntity)
                        'only replace symbol
                        If SymbolForReplace Then
                            ' Connections are rebuilt only in replace mode and only when
                            ' polyLineList holds lines. oReplacedSymbol is set first.
                            If polyLineList.Count > 0 Then
                                oReplacedSymbol = True
                                ConnectionReCreation(oTrans, SymbolObjectId)
                            End If
                        End If
                    Else

                    End If
                    oSymbolEntity.DowngradeOpen()

                    ' The balloon style comes from the settings read at the start of the method.
                    oSymbolProperty.DrawBalloon(oTrans, oSymbolEntity, DrawingSettings.BalloonType)


                    SymbolProperties = Nothing
                    oSymbolProperty = Nothing

                    SetSymbolColorPerSetting(oSymbolEntity.ObjectId)
                    SelectSymbol(SymbolObjectId, oTrans)

                End If


                ' This is the only commit. Every other path leaves the transaction uncommitted, so
                ' disposing it discards the changes.
                oTrans.Commit()
            Else
                oTrans.Abort()
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime errors are caught here. Other exception types propagate after
            ' Finally has run.
            oTrans.Abort()
        Finally
            thelock.Dispose()
            oTrans.Dispose()
            oActiveDocument.Editor.UpdateScreen()
            ' Screen refresh and the command prompt run on every path, including cancel and error.
            MiscMethods.acedPostCommandPrompt()
        End Try
        Try
            ' The snap mode is restored after Finally, whether the insertion succeeded, was
            ' cancelled or hit a caught error.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", currentVar)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return SymbolObjectId
    End Function
    ''' <summary>
    ''' Returns the X or Y of the envelope side named by TextAlignment ("TOP", "BOTTOM", "LEFT" or
    ''' "RIGHT"). Example, clockwise rectangle (0,0),(0,10),(20,10),(20,0): LEFT gives 0, TOP gives
    ''' 10, RIGHT gives 20 and BOTTOM gives 0.
    ''' </summary>
    Private Function GetEnvelopeLineAllignmentPoint(ByVal EnvelopeLine As Polyline, TextAlignment As String) As Double
        Dim AligmentPoint As Double
        ' The transaction opens no objects. It is committed only when the loop ends with no
        ' matching side.
        Dim Trans = oActiveDocument.Database.TransactionManager.StartTransaction
        Dim EnvelopeLines As Line = Nothing
        Try

            ' Each pass builds a temporary Line for one edge, after disposing the previous one.
            For i As Integer = 0 To EnvelopeLine.NumberOfVertices - 1
                If EnvelopeLines IsNot Nothing Then
                    EnvelopeLines.Dispose()
                    EnvelopeLines = Nothing
                End If
                ' The last vertex is paired with vertex 0, so the closing edge is always checked
                ' whether or not the polyline is flagged closed.
                If EnvelopeLine.NumberOfVertices > i + 1 Then
                    EnvelopeLines = New Line(EnvelopeLine.GetPoint3dAt(i), EnvelopeLine.GetPoint3dAt(i + 1))
                Else
                    EnvelopeLines = New Line(EnvelopeLine.GetPoint3dAt(i), EnvelopeLine.GetPoint3dAt(0))
                End If


                ' An edge counts as horizontal when its ends differ by at most 0.1 in Y, and as
                ' vertical within 0.1 in X. The horizontal test is made first.
                If Abs(EnvelopeLines.StartPoint.Y - EnvelopeLines.EndPoint.Y) <= 0.1 Then
                    ' A left-to-right horizontal edge answers TOP and a right-to-left one answers
                    ' BOTTOM. These are the top and bottom edges of a clockwise outline.
                    If EnvelopeLines.StartPoint.X < EnvelopeLines.EndPoint.X Then
                        If TextAlignment.ToUpper = "TOP" Then
                            ' Returning from inside Try still runs Finally, which disposes the
                            ' line and the uncommitted transaction.
                            Return EnvelopeLines.StartPoint.Y
                        End If
                    ElseIf EnvelopeLines.StartPoint.X > EnvelopeLines.EndPoint.X Then
                        If TextAlignment.ToUpper = "BOTTOM" Then
                            Return EnvelopeLines.StartPoint.Y
                        End If
                    End If
                ElseIf Abs(EnvelopeLines.StartPoint.X - EnvelopeLines.EndPoint.X) <= 0.1 Then
                    ' A bottom-to-top vertical edge answers LEFT and a top-to-bottom one answers
                    ' RIGHT, again following clockwise winding.
                    If EnvelopeLines.StartPoint.Y < EnvelopeLines.EndPoint.Y Then
                        If TextAlignment.ToUpper = "LEFT" Then
                            Return EnvelopeLines.StartPoint.X
                        End If
                    ElseIf EnvelopeLines.StartPoint.Y > EnvelopeLines.EndPoint.Y Then
                        If TextAlignment.ToUpper = "RIGHT" Then
                            Return EnvelopeLines.StartPoint.X
                        End If
                    End If
                End If

            Next
            ' When no side matches, the function ends without a Return and yields 0.0.
            Trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            ' Disposes the last temporary line, whether the loop returned early, finished or
            ' threw.
            If EnvelopeLines IsNot Nothing Then
                EnvelopeLines.Dispose()
            End If
            Trans.Dispose()
        End Try
    End Function


#End Region

End Class
