Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace HyDrawCAD_ObjectsManager

    ''' <summary>Item numbering of symbols, the active HyDraw system and the handles of its parts list.</summary>
    Public Class HyDrawObjectsManager
        ''' <summary>
        ''' Set only through UpdateActiveHyDrawSystem; nothing here reads it back.
        ''' </summary>
        Public Shared Property ActiveSystemId As ObjectId
        ''' <summary>Handles (decimal Handle.Value) of the symbols in the active system's parts list.</summary>
        Public Shared ReadOnly Property PartListHandles As New List(Of String)

        Public Shared Sub UpdateActiveHyDrawSystem(ByVal id As ObjectId)
            ActiveSystemId = id
        End Sub

        ''' <summary>
        ''' Keys are the decimal text of Handle.Value, the same form that AssignItemID passes to
        ''' UpdatePartListTableForReplace.
        ''' </summary>
        Public Shared Sub UpdatePartListTableforActiveSystem(ByVal ids As ObjectIdCollection, ByVal remove As Boolean)
            For Each id As ObjectId In ids
                Dim h As String = id.Handle.Value.ToString()
                ' Adding skips a handle that is already listed. Removing drops only the first
                ' match and does nothing when the handle is absent.
                If remove Then PartListHandles.Remove(h) Else If Not PartListHandles.Contains(h) Then PartListHandles.Add(h)
            Next
        End Sub

        ''' <summary>
        ''' The new handle takes the old one's position, so the list keeps its order. When the old
        ''' handle is not listed, the new one is appended instead, with no duplicate check.
        ''' </summary>
        Public Shared Sub UpdatePartListTableForReplace(ByVal oldHandle As String, ByVal newHandle As String)
            Dim i As Integer = PartListHandles.IndexOf(oldHandle)
            If i >= 0 Then PartListHandles(i) = newHandle Else PartListHandles.Add(newHandle)
        End Sub

        ''' <summary>Gives a symbol its item id (the next free one when itemId is empty) and redraws its balloon.</summary>
        Public Shared Sub AssignItemID(ByVal id As ObjectId, ByVal itemId As String, ByVal oldHandle As String)
            Dim doc As Document = AcApp.DocumentManager.MdiActiveDocument
            Dim newId As Boolean = String.IsNullOrEmpty(itemId)
            If newId Then itemId = HyDrawCAD900_Utility.CUtility.GetNewItemID(doc)
            Dim work = Sub(tr As Transaction)
                           Dim blk As BlockReference = tr.GetObject(id, OpenMode.ForRead)
                           ' Every attribute tagged "ITEM#" gets the id, so a block holding
                           ' several such attributes shows the same number in each.
                           For Each a As AttributeReference In Attributes(blk, tr).Where(Function(x) x.Tag = "ITEM#")
                               Write(a).TextString = itemId
                           Next
                           Call New SymbolProperty(doc).ReDrawSymbolsBalloons(tr, blk, False)
                       End Sub
            ' Inside a caller's open transaction the work joins it and that caller commits.
            ' Otherwise the document is locked and a transaction of its own is started and
            ' committed here.
            If doc.Database.TransactionManager.TopTransaction IsNot Nothing Then
                work(doc.Database.TransactionManager.TopTransaction)
            Else
                Using lk As DocumentLock = doc.LockDocument(), tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                    work(tr)
                    tr.Commit()
                End Using
            End If
            If newId Then HyDrawCAD900_Utility.CUtility.SaveLastItemIDUsed(itemId, doc)
            ' In VB, Nothing compares equal to "", so both an empty and a Nothing oldHandle skip
            ' the parts-list update.
            If oldHandle <> "" Then UpdatePartListTableForReplace(oldHandle, id.Handle.Value.ToString())
        End Sub
    End Class

End Namespace
