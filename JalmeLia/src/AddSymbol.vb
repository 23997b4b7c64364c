' Fills the form's two linked dropdowns from the data interface and restores its checkbox states
' from user settings. On load, the applications are listed and the first one is selected, which
' raises the selection-changed handler; that handler looks up the application's ID and fills the
' component type list. IsSubsystem decides, in both handlers, which saved settings, captions and
' component type query are used. The component type shown comes from LibraryExplorer's current
' filter, then from the saved setting, and finally from the None entry.
Imports System.Windows.Forms
Imports System.SystemException
Imports VestLocalization
Imports System.Data
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.EditorInput

Imports HyDrawCAD_AddSymbol.DwgDocMethods
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_SymbolEditor.EditorPanels
Imports HyDrawCAD_SymbolEditor.DbOperations
Imports HyDrawControls.ListViewControls
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class AddSymbol


    Private resManager As ResManager
    Private oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document ' object reference to active document
    Private oDocsManager As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
    Dim oSymbolProperty As SymbolProperty

    Public Shared Event UpdateImageinLE As UpdateImageinLEEventHandler

    Public Shared IsProcessing As Boolean = False

    Friend Shared myInstance As AddSymbol
    Dim SelectedEntities() As ObjectId

    Private Sub AddSymbol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialize Appication Dropdown
        Dim oHyGenData As New HyDrawCAD_DataInterface.HyDrawGenData
        Dim dt As DataTable
        Dim i As Integer

        ' The table is read before the data object is disposed. Column 0 holds the application
        ' name, and that text is later passed back to GetApplicationID.
        dt = oHyGenData.GetApplications
        oHyGenData.Dispose()
        oHyGenData = Nothing

        ComboSymbolType.Items.Clear()

        For i = 0 To dt.Rows.Count - 1
            ComboSymbolType.Items.Add(dt.Rows(i).Item(0))
        Next
        'Selecting 1st item in the dropdown to populate all the component types in the listview and set the Component Type Combo
        ComboSymbolType.SelectedIndex = 0

        Visible = True

        ' Subsystem mode and symbol mode keep separate saved checkbox values and show different
        ' captions.
        If (IsSubsystem) Then
            chkSelectAll.Checked = My.Settings.SelectAllSubsystem
            ChkInsertionPoint.Checked = My.Settings.InsertionPointSubsystem
            ChkConvert.Checked = My.Settings.ConvertToSubsystem
            Text = resManager.GetString("AddSubsystemSymbol")
            LabelCompType.Text = resManager.GetString("SubSystemType")
        Else
            chkSelectAll.Checked = My.Settings.SelectAllSymbol
            ChkInsertionPoint.Checked = My.Settings.InsertionPointSymbol
            ChkConvert.Checked = My.Settings.ConvertToSymbol
            Text = resManager.GetString("AddSymbol")
            LabelCompType.Text = resManager.GetString("ComponentType")
        End If

        ' Make drawing window active, so user can start clicking on symbol.
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

    End Sub

    Private Sub ComboSymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSymbolType.SelectedIndexChanged

        Dim oData As New HyDrawCAD_DataInterface.ComponentData    ' defining a component data info object.  
        Dim dt As DataTable
        Dim i As Integer
        Dim AppID As Integer

        ' The list is cleared each time the application changes, so types from the previous
        ' application do not remain.
        ComboCompType.Items.Clear()

        Dim oHyGenData As New HyDrawCAD_DataInterface.HyDrawGenData
        ' The selected application's display name is mapped back to its numeric ID for the
        ' component type queries.
        AppID = oHyGenData.GetApplicationID(ComboSymbolType.SelectedItem.ToString)
        oHyGenData.Dispose()
        oHyGenData = Nothing

        If IsSubsystem Then
            dt = oData.GetComponentTypes(AppID, True)
        Else
            dt = oData.GetComponentTypesWithSymbol(AppID, False)
        End If

        oData.Dispose()
        oData = Nothing

        ' None is added first, so it is always at index 0, which is the fallback used at the end
        ' of this handler.
        ComboCompType.Items.Add(resManager.GetString("None"))
        For i = 0 To dt.Rows.Count - 1
            ' Column 1 of the component type table supplies the display text for each entry.
            ComboCompType.Items.Add(dt.Rows(i).Item(1))
        Next

        'Settings on setting the combo Component Type
        If IsSubsystem Then
            ' If LibraryExplorer is filtered to all component types, it implies no single type. In
            ' that case the saved setting is used, and an empty setting selects None.
            If LibraryExplorer.ComponentTypeSubSystem.Trim = resManager.GetString("AllComponentTypes") Then
                If My.Settings.SubsystemType = "" Then
                    ComboCompType.Text = resManager.GetString("None")
                Else
                    ComboCompType.Text = My.Settings.SubsystemType
                End If
            Else
                ComboCompType.Text = LibraryExplorer.ComponentTypeSubSystem
            End If
        Else
            If LibraryExplorer.ComponentTypeSymbol.Trim = resManager.GetString("AllComponentTypes") Then
                If My.Settings.ComponentType = "" Then
                    ComboCompType.Text = resManager.GetString("None")
                Else
                    ComboCompType.Text = My.Settings.ComponentType
                End If
            Else
                ComboCompType.Text = LibraryExplorer.ComponentTypeSymbol
            End If
        End If

        ' If no text was set by the steps above, the first item, None, is shown.
        If ComboCompType.Text = "" Then
            ComboCompType.Text = CStr(ComboCompType.Items(0))
        End If

    End Sub

End Class
