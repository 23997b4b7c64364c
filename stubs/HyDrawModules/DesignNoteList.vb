' Plain stand-in for the product module HyDrawCAD_DesignNoteList: a table of the design notes of the drawing's
' symbols and connectors where the user picks.
Imports HyDrawCAD_InsertSymbol
Imports HyDrawStubModules

Namespace HyDrawCAD_DesignNoteList
    Public Class DesignNoteList
        Public Sub DesignNoteList()
            InDrawing(Function(tr)
                          Dim sp As New SymbolProperty(Doc())
                          Dim rows As New List(Of String()) From {New String() {"Item", "Design note"}}
                          For Each e In Entities(tr, "SC")
                              Dim note As String = sp.ReadDesignNote(e)
                              If Not String.IsNullOrEmpty(note) Then rows.Add({Label(e), note})
                          Next
                          If rows.Count = 1 Then Say("Design note list: the drawing has no design notes.") : Return False
                          Dim at = AskPoint("Top-left corner of the design note list: ")
                          If at Is Nothing Then Return False
                          WriteTable(tr, at.Value, rows)
                          Say(String.Format("Design note list: {0} notes.", rows.Count - 1))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
