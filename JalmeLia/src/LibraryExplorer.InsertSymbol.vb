' Places the symbol selected in the library explorer into the active drawing, either as a new
' insertion or as a replacement for an existing symbol. It checks the license, looks up the
' symbol's code, type and component type in its library database, then sets up a CInsertSymbol and
' inserts inside one transaction, applying color, stacking, orientation and selection. After that
' transaction ends, entities around the new symbol are regenerated through RegenEntity. For
' replacements, the part list table is then remapped from the old symbol's handle to the new one.
' Replacement state comes from class-level values such as TextSymbolReplace,
' IsReplaceIncludedInPartList and ReplaceSymbolObjectId.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD2021_LicenseCheck
Imports HyDrawCAD2021_Utility
Imports VestLocalization

Partial Public Class LibraryExplorer
    Inherits UserControl

#Region "*************************** Insert Symbol Command **************************"

    <CommandMethod("InsertSymbol")>
    Public Sub InsertSymbol()
        ' Declared outside the Try so the part list update after the transaction can still see
        ' whether a replacement happened.
        Dim IsReplacementSymbol As Boolean = False
        Dim oCommand As CCommand
        Dim objIDCol As ObjectIdCollection
        ' These IDs outlive the Try; if an AutoCAD exception is thrown before insertion they
        ' remain default ObjectIds.
        Dim newSymObjID, oldSymObjID As New ObjectId
        Try
            If SelectedSymbolName = String.Empty Then Exit Sub
            Dim sLicense As New CLicenseCheck
            Dim errMsg As String = ""
            ' A failed license check leaves the command silently; errMsg is not shown.
            If Not sLicense.CheckLicenseOnCommandRun(errMsg) Then
                sLicense = Nothing
                Exit Sub
            End If
            sLicense = Nothing

            oUtility = New CUtility

            Dim sDrawingName As String
            Dim isInsertedSuccessfully As Boolean = False
            Dim sCompCode, sCompDesc, SymbolType As String
            sCompDesc = String.Empty
            sCompCode = String.Empty
            SymbolType = String.Empty
            Dim sDataLibrary As String = String.Empty
            Dim DatabaseName As String = String.Empty
            Dim ComponentType As String = String.Empty

            ' Fills sDataLibrary and DatabaseName by reference from the selected library name.
            GetDatabaseNamebyLibraryName(SelectedLibraryName, sDataLibrary, DatabaseName)

            sDrawingName = oUtility.GetFileName(SelectedSymbolName)
            ' Only the part before the first dot is used as the lookup key, e.g. "Valve.dwg" gives
            ' "Valve".
            Dim TempStrSymbolName() As String = sDrawingName.Split("."c)
            DatabaseName = oUtility.SymbolLibraryPath & DatabaseName
            Dim DrawingFolderParentPath As String
            DrawingFolderParentPath = oUtility.SymbolLibraryPath & symbolLibPath
            Dim oNodeData As New CNodeData

            ' Fills the code, type, component type and description; if the symbol is not found the
            ' command stops.
            If Not oNodeData.GetSymbolDetailsByDrawingName(DatabaseName, TempStrSymbolName(0), sCompCode, SymbolType, ComponentType, sCompDesc) Then
                Exit Sub
            End If
            oNodeData = Nothing


            If ComponentType = "" Then
                MsgBox(resManager.GetString("ComponentTypeIsNotSpecifiedForTheSelectedSymbol"),
                       MsgBoxStyle.Exclamation, MsgCaption)
                Exit Sub
            End If


            Dim oSymbol As New CInsertSymbol
            '******************Sub Component Integration*************
            Dim oTr As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
            Try

                ' The folder is built as parent\code\code followed by "dwg" with no dot, e.g. code
                ' "P01" gives ...\P01\P01dwg.
                Dim sCurrentDWGFolder As String = DrawingFolderParentPath & "\" & sCompCode & "\" & sCompCode &
                                                  "dwg"
                oSymbol.DrawingFolderPath = sCurrentDWGFolder
                oSymbol.DrawingName = sDrawingName

                ' A non-empty TextSymbolReplace carries the old item and assembly IDs. Otherwise
                ' the text flag "False" still means replacement, but with an empty item ID.
                If Not TextSymbolReplace = String.Empty Then

                    oSymbol.ItemID = TextSymbolReplace
                    oSymbol.AssemblyID = AcceIDSymbolReplace
                    IsReplacementSymbol = True
                ElseIf IsReplaceIncludedInPartList = "False" Then
                    oSymbol.ItemID = ""
                    IsReplacementSymbol = True
                End If

                oSymbol.DataLibrary = sDataLibrary
                oSymbol.ComponentType = ComponentType
                oSymbol.SymbolType = SymbolType
                oSymbol.AskInsertionPoint = AskForSymbolInsertionPoint
                ' A replacement reuses the old symbol's position, so the new symbol lands exactly
                ' where the old one was.
                If IsReplacementSymbol Then
                    oSymbol.InsertPointX = oldPosition.X
                    oSymbol.InsertPointY = oldPosition.Y
                    oSymbol.InsertPointZ = oldPosition.Z
                Else
                    oSymbol.InsertPointX = SymbolInsertionPoint.X
                    oSymbol.InsertPointY = SymbolInsertionPoint.Y
                    oSymbol.InsertPointZ = SymbolInsertionPoint.Z
                End If
                If IsReplacementSymbol Then
                    ' On failure the replacement flag is cleared, so the stacking, orientation and
                    ' part list steps below are skipped.
                    If Not oSymbol.InsertSymbol(newSymObjID, sCompDesc, IsReplacementSymbol, ReplaceSymbolObjectId) Then
                        IsReplacementSymbol = False
                        If IsReplaceIncludedInPartList = "False" Then IsReplaceIncludedInPartList = "True"
                    End If

                Else

                    Dim part As String = GetLibraryModeInEdit()
                    ' An empty mode or "SUBSYSTEM" in any case takes the normal block insertion;
                    ' any other mode inserts the symbol exploded.
                    If part = "" Or part.ToUpper.Equals("SUBSYSTEM") Then
                        '  Normal Prisim Symbol Insertion
                        If Not oSymbol.InsertSymbol(newSymObjID, sCompDesc, False) Then
                            MsgBox(sCompDesc,, MsgCaption)
                        End If
                    Else
                        '  Exploded Symbol For Part Mode
                        If Not oSymbol.InsertExplodedSymbol(newSymObjID, sCompDesc, True) Then MsgBox(sCompDesc,, MsgCaption)
                        ' In part mode this flag is set whatever the insert returned, so the
                        ' tagging block below, which works on one new symbol ID, is skipped. Color
                        ' is applied through the parameterless call instead.
                        isInsertedSuccessfully = True
                        SetSymbolColorPerSetting()
                    End If

                End If

                ' Kept for the part list remapping that runs after the transaction.
                oldSymObjID = ReplaceSymbolObjectId

                If Not isInsertedSuccessfully Then
                    SetSymbolColorPerSetting(newSymObjID)
                    '************************** Insert Symbol Tag into drawing ************************
                    oSymbolProperty = New SymbolProperty(oActiveDocument)
                    If IsReplacementSymbol Then
                        AdjustStackAfterRelaceSymbol(newSymObjID, oTr)
                        GetDWGOrientationForReplace(oTr, newSymObjID)
                        If IsReplaceIncludedInPartList = "False" Then
                            oSymbolProperty.SetIncludeInPartList(newSymObjID, IsReplaceIncludedInPartList)
                            ' Resetting to "True" keeps the next insertion from inheriting the
                            ' excluded-from-part-list state.
                            IsReplaceIncludedInPartList = "True"
                        End If
                    End If

                    oSymbol = Nothing

                    SelectSymbol(newSymObjID, oTr)
                End If
                ' Committing before UpdateScreen makes the screen show the saved changes.
                oTr.Commit()
                oActiveDocument.Editor.UpdateScreen()
            Finally
                ' If Commit was not reached, disposing the uncommitted transaction rolls back the
                ' insertion.
                If oTr IsNot Nothing Then
                    oTr.Dispose()
                End If
            End Try
            '***************************End of Sub Componenet integration*********************
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' This runs after the transaction closes, including after a caught AutoCAD exception;
        ' other exception types propagate out of the command.
        oCommand = New CCommand(oActiveDocument)
        ' A crossing polygon around the new symbol collects the surrounding entities so they are
        ' redrawn too.
        objIDCol = oCommand.SelectPolygonCrossing(newSymObjID)
        RegenEntity(objIDCol)
        oCommand = Nothing

        If IsReplacementSymbol Then
            ' The handle values are passed as strings so the table can swap the old entry for the
            ' new one.
            HyDrawObjectsManager.UpdatePartListTableForReplace(CStr(oldSymObjID.Handle.Value), CStr(newSymObjID.Handle.Value))

            ' The active system's part list is then refreshed with only the new symbol.
            Dim objectIdCol As New ObjectIdCollection()
            objectIdCol.Add(newSymObjID)
            HyDrawObjectsManager.UpdatePartListTableforActiveSystem(objectIdCol, False)
        End If
    End Sub
#End Region

#Region "Replace Symbol Command "

#End Region

    ''' <summary>
    ''' Forces each given entity to redraw in its own transaction: each one is opened for write,
    ''' flagged as graphics-modified, then downgraded.
    ''' </summary>
    Private Sub RegenEntity(ByVal ObjIDCol As ObjectIdCollection)

        Using objTr As Transaction = oActiveDocument.TransactionManager.StartTransaction()
            Try
                Dim tObjId As ObjectId
                Dim ent As Entity

                For Each tObjId In ObjIDCol
                    ' RecordGraphicsModified needs the entity opened for write.
                    ent = CType(objTr.GetObject(tObjId, OpenMode.ForWrite), Entity)
                    ent.RecordGraphicsModified(True)
                    ent.DowngradeOpen()
                Next

                objTr.Commit()
            Catch ex As System.Exception
                ' Any failure aborts the whole batch, so either all flags are committed or none
                ' are.
                objTr.Abort()
            End Try

        End Using

    End Sub

End Class
