Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports HyDrawCAD_InsertSymbol
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace HyDrawCAD_PropertyManager

    ''' <summary>The Property Manager palette: the model and design data of one symbol.</summary>
    Public Class HyDrawPropertyManager
        ''' <summary>
        ''' Created on the first LoadPropertyManager call and reused afterwards.
        ''' </summary>
        Public Shared Property PropManagerPaletteSet As PaletteSet
        Private Shared mModel, mDesign As HyDrawSystem.Editproperties
        ''' <summary>
        ''' Handle.Value of the symbol whose data the palette shows. DeleteFromHyDrawSystemTab
        ''' compares against it.
        ''' </summary>
        Private Shared mShownHandle As Long

        Public Shared Sub LoadPropertyManager()
            ' The palette and both grids are built once. Later calls only make the palette visible
            ' again.
            If PropManagerPaletteSet Is Nothing Then
                PropManagerPaletteSet = New PaletteSet("HyDraw Property Manager")
                mModel = New HyDrawSystem.Editproperties With {.Caption = "Model Data", .Dock = DockStyle.Fill}
                mDesign = New HyDrawSystem.Editproperties With {.Caption = "Design Data", .Dock = DockStyle.Top, .Height = 150}
                Dim host As New UserControl
                host.Controls.Add(mModel)
                host.Controls.Add(mDesign)
                PropManagerPaletteSet.Add("Properties", host)
            End If
            PropManagerPaletteSet.Visible = True
        End Sub

        ''' <summary>
        ''' Calls LoadPropertyManager first so that mModel and mDesign exist before they are filled.
        ''' </summary>
        Public Shared Sub ShowSymbolProperty(ByVal id As ObjectId)
            LoadPropertyManager()
            Dim doc As Document = AcApp.DocumentManager.MdiActiveDocument
            Dim sp As New SymbolProperty(doc)
            ' Only reads the symbol. The commit just closes the transaction.
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim o As DBObject = tr.GetObject(id, OpenMode.ForRead)
                ' The same symbol is read twice: once for its "ModelData" group and once for its
                ' "DesignData" group.
                mModel.SelectedObject = sp.ReadSymbolProperties(o, "ModelData")
                mDesign.SelectedObject = sp.ReadSymbolProperties(o, "DesignData")
                mShownHandle = o.Handle.Value
                tr.Commit()
            End Using
        End Sub

        ''' <summary>Clears the palette when it shows the object (kind "Envelope", ...) that was erased.</summary>
        Public Shared Sub DeleteFromHyDrawSystemTab(ByVal kind As String, ByVal handle As Long)
            ' Returns when the palette was never built or another symbol is shown. The kind
            ' argument plays no part in the decision.
            If mModel Is Nothing OrElse handle <> mShownHandle Then Return
            mModel.SelectedObject = Nothing
            mDesign.SelectedObject = Nothing
        End Sub
    End Class

End Namespace
