' Plain stand-in for the product module HyDrawCAD_CalneVelInterface (log in, submit the design): no web
' service; the submission is kept in the drawing, in the
' "CalneVelProperties" Xrecord of the named objects dictionary's extension dictionary and the symbols' XData
' "QMProperties" (what QMPurgeData clears); CheckDesignStatus reads it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawStubModules

Namespace HyDrawCAD_CalneVelInterface
    Public Class LoginFormInterface
        Friend Const Entry As String = "CalneVelProperties"

        ' The submission record, Nothing when none; create makes the dictionaries and the record.
        Friend Shared Function Record(tr As Transaction, create As Boolean) As Xrecord
            Dim nod = tr.GetObject(Doc().Database.NamedObjectsDictionaryId, OpenMode.ForRead)
            If nod.ExtensionDictionary.IsNull Then
                If Not create Then Return Nothing
                nod.UpgradeOpen() : nod.CreateExtensionDictionary()
            End If
            Dim ext = CType(tr.GetObject(nod.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            If ext.Contains(Entry) Then Return CType(tr.GetObject(ext.GetAt(Entry), OpenMode.ForWrite), Xrecord)
            If Not create Then Return Nothing
            Dim x As New Xrecord()
            ext.UpgradeOpen() : ext.SetAt(Entry, x)
            tr.AddNewlyCreatedDBObject(x, True)
            Return x
        End Function

        Public Sub ShowLoginForm()
            Dim user = AskString("QuickManifolds user name", Environment.UserName)
            If String.IsNullOrEmpty(user) Then Return
            InDrawing(Function(tr)
                          Dim syms = Entities(tr, "S", OpenMode.ForWrite)
                          If syms.Count = 0 Then Say("Submit design: the drawing has no symbols.") : Return False
                          Dim stamp = Date.Now.ToString("yyyy-MM-dd HH:mm")
                          Record(tr, True).Data = New ResultBuffer(New TypedValue(1000, user), New TypedValue(1000, stamp), New TypedValue(1070, CShort(syms.Count)), New TypedValue(1070, CShort(Entities(tr, "C").Count)))
                          For Each s In syms : SetXValue(tr, s, "QMProperties", stamp) : Next
                          Say(String.Format("Submit design: {0} symbols and {1} connections submitted by {2} on {3}.", syms.Count, Entities(tr, "C").Count, user, stamp))
                          Return True
                      End Function)
        End Sub
    End Class
End Namespace
