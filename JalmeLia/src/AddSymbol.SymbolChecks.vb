' Checks and adjusts the AutoCAD entities picked for a new symbol. Each routine opens its own
' transaction and document lock, reads block references, nested PORT blocks with their PORT_NAME
' attributes, or DBText xdata, and aborts on any exception. IsSolenoidPresent filters the
' selection in place and reports whether the user cancelled. CheckConnectionPoint reports whether
' a port name exists. HidePortText blanks the port names inside a block's definition.
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Imports System.Net.Mime.MediaTypeNames
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSharedControls
Imports HyDrawSharedCreateLayers
Imports HyDrawSharedGlobalVariables
Imports HyDrawSharedInsertToModelDoc
Imports HyDrawSharedModifySymbol
Imports HyDrawSharedRemovePortInBMP
Imports HyDrawSharedUpdateProperty
Imports HyDrawSharedUtility
Imports System.Runtime.InteropServices
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_PropertyManager
Imports HyDraw_UnitConverter
Imports Autodesk.AutoCAD.Windows
Imports HyDraw_AddSymbolManager

Partial Public Class AddSymbol
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Scans the selected ids for texts whose xdata mentions SOLENOID or FUNCTION. A warning is
    ''' shown once. On OK, each such text is removed from the caller's collection and the rest stay.
    ''' On Cancel, the scan stops and True is returned so the caller can cancel the command. Returns
    ''' False when nothing matched or OK was chosen.
    ''' </summary>
    Private Function IsSolenoidPresent(ByRef objidcol As ObjectIdCollection) As Boolean
        Dim bChanged As Boolean = False
        Dim Result As Integer
        Dim bIDBoxShown As Integer = 0
        ' Once OK has been chosen this stays True, so later matches are removed without asking
        ' again.
        Dim bDeleteAll As Boolean = 0
        Dim oEnt As Entity
        Dim oDBText As DBText
        Dim oRes As ResultBuffer
        Dim oTv As TypedValue
        Dim j As Integer
        Dim oTr As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
        ' The lock lets the form open objects in the active drawing. It and the transaction are
        ' disposed in Finally on every path.
        Dim oDocLock As DocumentLock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            'Loop from backwards to delete the object
            For j = objidcol.Count - 1 To 0 Step -1
                ' Walking from the end means RemoveAt(j) only shifts entries already visited, so
                ' no id is skipped.
                oEnt = CType(oTr.GetObject(objidcol(j), OpenMode.ForRead), Entity)
                If TypeOf oEnt Is DBText Then
                    oDBText = CType(oEnt, DBText)
                    oRes = oDBText.XData

                    If Not oRes Is Nothing Then
                        For Each oTv In oRes
                            ' Any single xdata value is enough to match. The test ignores case
                            ' because the value is upper-cased before comparing.
                            If oTv.Value.ToString.ToUpperInvariant.Contains("SOLENOID") Or oTv.Value.ToString.ToUpperInvariant.Contains("FUNCTION") Then
                                If bIDBoxShown = 0 Then
                                    Result = MessageBox.Show(resManager.GetString("SolenoidCanOnlyBeAddedToAComponent") & vbCrLf & resManager.GetString("ClickOKToContinueTheCommandSolenoidIDWillNotBeAdded") & vbCrLf & resManager.GetString("ClickCancelToCancelTheCommand"), resManager.GetString("ManagePorts"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                                    bIDBoxShown = 1
                                End If
                                ' Result 1 is DialogResult.OK. Example: with three matching texts
                                ' and OK chosen at the first, all three are removed and bChanged
                                ' stays False. With Cancel at the first, the collection is
                                ' untouched and True is returned.
                                If Result = 1 Or bDeleteAll Then
                                    bDeleteAll = True
                                    objidcol.RemoveAt(j)
                                Else
                                    bChanged = True
                                End If
                                ' Leaving the xdata loop after the first match means a text is
                                ' removed at most once.
                                Exit For
                            End If
                        Next
                        ' Cancel ends the outer scan as well.
                        If bChanged Then
                            Exit For
                        End If
                    End If
                End If
            Next

            'Commit the changes and dispose the transaction
            oTr.Commit()

        Catch ex As Exception
            ' The exception is not rethrown, so the result reflects only the texts checked before
            ' it.
            oTr.Abort()
        Finally
            oTr.Dispose()
            oDocLock.Dispose()
        End Try
        Return bChanged

    End Function


    'This function checks if connection point is defined or not
    Private Function CheckConnectionPoint(ByVal SymbolsObjID As ObjectIdCollection) As Boolean
        ' With one selected id, the block's definition is searched for a nested PORT block. With
        ' several ids, each selected PORT block that IsValidSymbol rejects is checked directly.
        ' Either way the answer is True once a PORT_NAME attribute is found, and False for an
        ' empty collection or a failed read.
        Dim bConnnectionDefined As Boolean = False
        Dim oTr As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction()
        Dim oDocLock As DocumentLock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim oEnt As Entity
            ' oSymbolProperty belongs to the form and is created here on first use, because the
            ' multi-selection branch calls it.
            If oSymbolProperty Is Nothing Then
                oSymbolProperty = New SymbolProperty(oActiveDocument)
            End If

            If SymbolsObjID.Count = 1 Then
                oEnt = CType(oTr.GetObject(SymbolsObjID.Item(0), OpenMode.ForRead), Entity)
                If TypeOf oEnt Is BlockReference Then
                    Dim oBlockRef As BlockReference = CType(oEnt, BlockReference)
                    Dim oBlockRec As BlockTableRecord = CType(oTr.GetObject(oBlockRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim oBlockRefEnum As BlockTableRecordEnumerator = oBlockRec.GetEnumerator
                    While oBlockRefEnum.MoveNext
                        Dim oObject As DBObject = oTr.GetObject(oBlockRefEnum.Current, OpenMode.ForRead)
                        If TypeOf oObject Is BlockReference Then
                            Dim oInsertRef As BlockReference = CType(oObject, BlockReference)
                            If oInsertRef.Name.ToUpperInvariant = "PORT" Then
                                Dim oAttCol As AttributeCollection
                                Dim ocolAtt As New Collection
                                oAttCol = oInsertRef.AttributeCollection
                                For Each oAttRefID As ObjectId In oAttCol
                                    '::----------------------------------------------------------------
                                    Dim oAttRef As AttributeReference = CType(oTr.GetObject(oAttRefID, OpenMode.ForRead), AttributeReference)
                                    If oAttRef.Tag.ToUpperInvariant = "PORT_NAME" Then
                                        bConnnectionDefined = True
                                        ' Exit While ends the whole definition scan at the first
                                        ' port name found.
                                        Exit While
                                    End If

                                Next
                            End If
                        End If
                    End While
                End If
            Else
                For Each SymEntID As ObjectId In SymbolsObjID
                    Dim oSymEnt As Entity = CType(oTr.GetObject(SymEntID, OpenMode.ForRead), Entity)
                    If TypeOf oSymEnt Is BlockReference Then
                        Dim oBlkRef As BlockReference = CType(oSymEnt, BlockReference)
                        ' And evaluates both sides, so IsValidSymbol is called for every selected
                        ' block reference, not only PORT blocks.
                        If oBlkRef.Name.ToUpperInvariant = "PORT" And oSymbolProperty.IsValidSymbol(oSymEnt) = False Then
                            Dim oAttCol As AttributeCollection
                            Dim ocolAtt As New Collection
                            oAttCol = oBlkRef.AttributeCollection
                            For Each oAttRefID As ObjectId In oAttCol
                                '::----------------------------------------------------------------
                                Dim oAttRef As AttributeReference = CType(oTr.GetObject(oAttRefID, OpenMode.ForRead), AttributeReference)
                                If oAttRef.Tag.ToUpperInvariant = "PORT_NAME" Then
                                    ' There is no early exit here; later ports only set the same
                                    ' flag again.
                                    bConnnectionDefined = True
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' Every object here was opened for read, so the commit writes no changes.
            oTr.Commit()
        Catch ex As Exception
            oTr.Abort()
        Finally
            oDocLock.Dispose()
            oTr.Dispose()
        End Try


        Return bConnnectionDefined
    End Function


    ''' <summary>
    ''' Clears the PORT_NAME text of every PORT block nested in the definition of the given block
    ''' reference. Because the attributes belong to objects inside the block table record, the
    ''' change shows in every insert of that block. Entities that are not block references are left
    ''' alone.
    ''' </summary>
    Private Sub HidePortText(ByVal oSymObjectID As ObjectId, ByVal acDoc As Document)
        Dim otrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim oEnt As Entity = CType(otrans.GetObject(oSymObjectID, OpenMode.ForRead), Entity)
            If TypeOf oEnt Is BlockReference Then
                Dim oBlkRef As BlockReference = CType(oEnt, BlockReference)
                Dim oBlkTbl As BlockTableRecord = CType(otrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                For Each oBlk As ObjectId In oBlkTbl
                    Dim oInsertRef As DBObject = otrans.GetObject(oBlk, OpenMode.ForRead)
                    If TypeOf oInsertRef Is BlockReference Then
                        Dim oPortBlkRef As BlockReference = CType(oInsertRef, BlockReference)
                        If oPortBlkRef.Name.ToUpperInvariant = "PORT" Then

                            Dim oAttCol As AttributeCollection
                            Dim ocolAtt As New Collection
                            oAttCol = oPortBlkRef.AttributeCollection
                            For Each oAttRefID As ObjectId In oAttCol
                                Dim oAttRef As AttributeReference = CType(otrans.GetObject(oAttRefID, OpenMode.ForRead), AttributeReference)
                                If oAttRef.Tag.ToUpperInvariant = "PORT_NAME" Then
                                    ' The attribute is upgraded to write only when it is changed,
                                    ' then downgraded before the loop continues.
                                    oAttRef.UpgradeOpen()
                                    oAttRef.TextString = ""
                                    oAttRef.DowngradeOpen()
                                End If

                            Next

                        End If
                    End If
                Next
            End If
            ' Commit keeps the blanked texts. The Abort in Catch discards any already cleared if a
            ' later step throws.
            otrans.Commit()
        Catch ex As Exception
            otrans.Abort()
        Finally
            oDocLock.Dispose()
            otrans.Dispose()
        End Try
    End Sub

End Class
