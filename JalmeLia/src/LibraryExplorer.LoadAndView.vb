' Shows the properties and data sheets of the model selected in DGVBaseModels, and handles the
' rest of the explorer's load, port-filter and data-source events. Lookups go to the local
' ComponentData store when rbLocalComponentData is checked and to HyDrawComponentDataService
' otherwise. When the grid's first column header is neither model code nor part number, the first
' cell is treated as a model family. In that case every linked model is fetched and either their
' shared properties are shown or the first data sheet found is opened. State shared across
' handlers includes DrawingSettings, HyDrawLicenceSerialNo, DiskID, IsUserOnlineData and
' IsModelCodeSearch. These are set on load or when the data source changes, and the lookups depend
' on them.
Imports System.IO
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports System.Security.Permissions
Imports HyDrawCAD_FilterDataGridView
Imports System.Windows.Forms
Imports System.ComponentModel
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_Exception
Imports HyDrawCAD_Settings.SearchCriteria
Imports HyDrawControls
Imports HyDrawCAD_DataInterface.HyDrawXmlData
Imports MetroFramework
Imports HyDrawSystem.Utilities
Imports HyDrawCAD2021_Utility
Imports System.Security.Cryptography
Imports System.Text
Imports System.Resources
Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Both the context-menu item and the button route here, so the two entry points behave
    ''' identically for the selected row.
    ''' </summary>
    Private Sub ViewModelPropToolStripViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewModelPropToolStripViewData.Click, BtnViewModelProp.Click


        If DGVBaseModels.SelectedRows.Count < 1 Then
            Exit Sub
        End If
        Dim IsGuestMode As Boolean = False

        If IsGuestMode Then
            Exit Sub
        End If

        LblHelp.Text = resManager.GetString("PopulatingModelProperties")
        ' DrawingSettings is re-read from the active document on every click, so the drawing unit
        ' passed to the lookups below matches the current drawing rather than the one active at
        ' load time.
        DrawingSettings = CUtility.ReadData(oActiveDocument)
        If (IsGuestMode = True) Then
            Dim ModelCode As Integer = DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value
            Dim oDataTable As DataTable = Nothing
            Dim osubsys As New Subsystems
            oDataTable = osubsys.GetSubSystemPropertiesByID(ModelCode, DrawingSettings.DrawingUnit)


            osubsys.Dispose()
            osubsys = Nothing
            If oDataTable IsNot Nothing Then
                DShowData.SetResourceManager(resManager)
                Dim DialogShow As New DShowData(Me.DrawingSettings.DrawingUnit, False)
                DialogShow.PopulateData(oDataTable)
                DialogShow.ShowDialog(Me)
            End If
        Else
            Dim m_ComponentData As New ComponentData
            Dim oDataTable As DataTable = Nothing
            Dim oCompSearchData As New ComponentData
            Dim RowCol As System.Windows.Forms.DataGridViewSelectedRowCollection = DGVBaseModels.SelectedRows
            Dim ModelString As String = DGVBaseModels.SelectedRows(0).Cells(0).Value
            Dim Manufacturer As String = String.Empty
            Dim NoofRows As Integer = 0
            Dim SearchByModelCode = False
            Dim ComponentTypeID() As String = Nothing
            Dim ModelArray() As String = Nothing
            Dim ModelIDString() As String = Nothing
            If RowCol.Count > 0 Then
                ' The arrays declared above are handed to ValidateSearchParameters before the
                ' family lookup that passes them on.
                ValidateSearchParameters("", ComponentTypeID, Manufacturer, ModelArray, ModelIDString, oCompSearchData)

                ' The header is compared case-insensitively with the localized resource text. A
                ' model-code or part-number header means the row names one model, which is read
                ' from its ModelCode cell. Any other header means the first cell is a family name
                ' whose linked models must be fetched.
                If DGVBaseModels.Columns(0).HeaderText.ToUpper = resManager.GetString("ModelCode").ToUpper Then
                    SearchByModelCode = True
                ElseIf DGVBaseModels.Columns(0).HeaderText.ToUpper = resManager.GetString("PartNumber").ToUpper Then
                    SearchByModelCode = True
                Else
                    SearchByModelCode = False
                End If
            End If
            If SearchByModelCode = False Then
                Dim m_HyDrawComponentDataServiceSearch As HyDrawComponentDataService = Nothing
                If rbLocalComponentData.Checked Then
                    ' The local family lookup uses the drawing's unit, while the online call below
                    ' asks for English units; properties are later fetched per model in the
                    ' drawing unit in both cases.
                    oDataTable = m_ComponentData.GetModelsLinkedByModelFamily(CompTypeIDList, ComponentTypeID, ModelString, ModelArray, Applicationid, DrawingSettings.DrawingUnit, ModelIDString)
                Else
                    m_HyDrawComponentDataServiceSearch = New HyDrawComponentDataService
                    Dim ManufacturertArray() As String = m_HyDrawComponentDataServiceSearch.FetchManufacturersFromXml

                    oDataTable = m_HyDrawComponentDataServiceSearch.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, 0, ManufacturertArray, ModelString, ModelArray, Applicationid, EnumUnitType.English, ModelIDString, NoofRows, IsUserOnlineData, DiskID)
                End If
                Dim oCommonProp As Properties = Nothing
                ' Each linked model's properties are fetched one by one from the same source used
                ' for the family list.
                If oDataTable.Rows.Count > 0 Then
                    For Each dr As DataRow In oDataTable.Rows
                        Dim oDRModelCode As String = dr("ModelCode")
                        Dim oProp As Properties
                        If rbLocalComponentData.Checked Then
                            oProp = m_ComponentData.GetModelProperties(oDRModelCode, DrawingSettings.DrawingUnit)
                        Else
                            oProp = m_HyDrawComponentDataServiceSearch.GetModelProperties(HyDrawLicenceSerialNo, oDRModelCode, Me.DrawingSettings.DrawingUnit, IsUserOnlineData)
                        End If

                        ' The first model's properties seed the accumulator and each later model
                        ' narrows it through FindCommonProp. The dialog therefore lists only
                        ' properties every linked model has with an equal value. Example: A has
                        ' Pressure=200 and Flow=40, B has Pressure=200 and Flow=60; after B only
                        ' Pressure remains.
                        If oCommonProp Is Nothing Then
                            oCommonProp = oProp
                        Else
                            FindCommonProp(oCommonProp, oProp)
                        End If
                    Next
                End If
                m_HyDrawComponentDataServiceSearch = Nothing
                If Not oCommonProp Is Nothing Then
                    DShowData.SetResourceManager(resManager)
                    Dim DialogShow As New DShowData(Me.DrawingSettings.DrawingUnit, False)
                    DialogShow.PopulateData(oCommonProp)
                    DialogShow.ShowDialog(Me)
                End If
            Else
                ' The single-model path reads the ModelCode column by name instead of Cells(0), so
                ' it works whether the first column shows model codes or part numbers.
                Dim ModelCode As String = Me.DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value
                Dim oProp As Properties
                If rbLocalComponentData.Checked Then
                    oProp = m_ComponentData.GetModelProperties(ModelCode, DrawingSettings.DrawingUnit)
                    If Not m_ComponentData Is Nothing Then
                        m_ComponentData.Dispose()
                        m_ComponentData = Nothing
                    End If
                Else
                    Dim m_HyDrawComponentDataServiceSearch = New HyDrawComponentDataService
                    oProp = m_HyDrawComponentDataServiceSearch.GetModelProperties(HyDrawLicenceSerialNo, ModelCode, Me.DrawingSettings.DrawingUnit, IsUserOnlineData)
                    m_HyDrawComponentDataServiceSearch = Nothing
                End If
                If Not oProp Is Nothing Then
                    DShowData.SetResourceManager(resManager)
                    Dim DialogShow As New DShowData(Me.DrawingSettings.DrawingUnit, False)
                    DialogShow.PopulateData(oProp)
                    DialogShow.ShowDialog(Me)
                End If
            End If
        End If
        ' The status label is reset to the insert prompt once the dialog closes or no data was
        ' found.
        LblHelp.Text = InsertStatusMsg
    End Sub

    ''' <summary>
    ''' Builds a fresh collection and assigns it back through ByRef, so the caller's accumulator is
    ''' replaced rather than edited. A property from oProps is kept when some entry in commonProp
    ''' has the same InternalName and its Value compares equal under VB's = operator. An empty
    ''' commonProp yields an empty result, so once the intersection is empty it stays empty. Because
    ''' the loops are nested, duplicate internal names on either side can add the same property more
    ''' than once. The kept instance is the one from oProps.
    ''' </summary>
    Private Sub FindCommonProp(ByRef commonProp As Properties, ByVal oProps As Properties)
        Dim NewProp As New Properties
        If commonProp.Count > 0 Then
            For Each oP As PropertySpec In commonProp
                For Each pr As PropertySpec In oProps
                    If pr.InternalName.Equals(oP.InternalName) Then
                        If pr.Value = oP.Value Then
                            NewProp.AddProperty(pr)
                        End If
                    End If
                Next
            Next
        End If
        commonProp = NewProp
    End Sub

#Region " --- METHOD TO GET DRAG AND DROP ITEMS IN COMPONENT TREE --- "

    ''' <summary>
    ''' The replace text is cleared first so a drag never carries info left from an earlier drag.
    ''' Edit and delete port buttons are disabled when the dragged item is a HyDraw port. Replace
    ''' info is captured only when ChkReplacePort is checked.
    ''' </summary>
    Private Sub ListViewPort_StartDrag() Handles ListViewPort.StartDrag
        TextSymbolReplace = String.Empty
        If IsHyDrawPort() Then
            Btn_EditPort.Enabled = False
            Btn_DeletePort.Enabled = False
        End If
        If Not ChkReplacePort.Checked Then
            TextSymbolReplace = String.Empty
            Exit Sub
        End If
        TextSymbolReplace = GetReplaceSymbolInfo()
    End Sub

    ''' <summary>
    ''' Returns from the second panel to the tree view. The tree selection is restored to the node
    ''' that was stored in PictBoxUp.Tag.
    ''' </summary>
    Private Sub PictBoxUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictBoxUp.Click
        SplitContainerLibrary.Panel1Collapsed = False
        SplitContainerLibrary.Panel2Collapsed = True
        LblHelp.Text = resManager.GetString("NavigateThroughSymbolLibrary")
        PictBoxUp.Visible = False
        ShowHideEditButtonsComponent()
        TreeViewComponent.SelectedNode = PictBoxUp.Tag
    End Sub

    ''' <summary>
    ''' Double-clicking the panel header toggles the panel: whichever arrow picture box is visible
    ''' decides whether it collapses or expands. The event args are passed in the sender slot, and
    ''' Nothing is passed as the args.
    ''' </summary>
    Private Sub Panel3_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel3.DoubleClick
        If PictureBoxCollapse.Visible Then
            PictureBoxCollapse_Click(e, Nothing)
        Else
            PictureBoxExpand_Click(e, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Acts only once isInitialize is True. The floating size and type combos are hidden before
    ''' PortDataRefresh so they do not stay over stale cells.
    ''' </summary>
    Private Sub RadPressureLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadPressureLine.CheckedChanged
        If isInitialize = True Then
            If RadPressureLine.Checked Then
                ComboPortSize.Visible = False
                ComboPortType.Visible = False
                PortDataRefresh()
            End If
        End If
    End Sub

    Private Sub RadReturnLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadReturnLine.CheckedChanged
        If isInitialize = True Then
            If RadReturnLine.Checked Then
                ComboPortSize.Visible = False
                ComboPortType.Visible = False
                PortDataRefresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the port list, the searched-symbol list always captures replace info on drag,
    ''' regardless of ChkReplacePort.
    ''' </summary>
    Private Sub LsSearchedSymbol_StartDrag() Handles LsSearchedSymbol.StartDrag
        TextSymbolReplace = GetReplaceSymbolInfo()
    End Sub

    ''' <summary>
    ''' Validation is skipped whenever ComboPortType holds text. Row 0, column 1 holds pressure and
    ''' row 1, column 1 holds flow, judged by the messages shown. A non-numeric, non-empty entry is
    ''' reported and blanked, while an empty cell is accepted. Edits in other rows are not checked
    ''' here.
    ''' </summary>
    Private Sub DataGridPort_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridPort.CellValidated

        If Not ComboPortType.Text = String.Empty Then Exit Sub

        If DataGridPort.CurrentRow.Index = 0 Then
            If Not IsNumeric(DataGridPort.Rows(0).Cells(1).Value) And DataGridPort.Rows(0).Cells(1).Value <> String.Empty Then
                MsgBox(resManager.GetString("PressureShouldBeNumeric"), MsgBoxStyle.OkOnly, MsgCaption)
                DataGridPort.Rows(0).Cells(1).Value = String.Empty
            Else

            End If
        ElseIf DataGridPort.CurrentRow.Index = 1 Then
            If Not IsNumeric(DataGridPort.Rows(1).Cells(1).Value) And DataGridPort.Rows(1).Cells(1).Value <> String.Empty Then
                MsgBox(resManager.GetString("FlowShouldBeNumeric"), MsgBoxStyle.OkOnly, MsgCaption)
                DataGridPort.Rows(1).Cells(1).Value = String.Empty
            Else
            End If
        Else
        End If

    End Sub

    ''' <summary>
    ''' Any value change hides the combos, but only edits to the pressure and flow rows trigger a
    ''' port data refresh.
    ''' </summary>
    Private Sub DataGridPort_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridPort.CellValueChanged
        ComboPortSize.Visible = False
        ComboPortType.Visible = False
        If e.RowIndex = 0 Then
            PortDataRefresh()
        ElseIf e.RowIndex = 1 Then
            PortDataRefresh()
        End If
    End Sub

    ''' <summary>
    ''' The cached port size list is dropped along with the grid values, so the next refresh starts
    ''' without earlier results.
    ''' </summary>
    Private Sub butPortDataclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPortDataclear.Click
        ClearPortSelection()
        oPortSizeList = Nothing
    End Sub

    ''' <summary>
    ''' Clears the value column of the first five rows by index, so the grid must have at least five
    ''' rows when this runs. CurrentCell is set to Nothing so no cell remains in edit focus.
    ''' </summary>
    Private Sub ClearPortSelection()
        DataGridPort.Rows(0).Cells(1).Value = String.Empty
        DataGridPort.Rows(1).Cells(1).Value = String.Empty
        DataGridPort.Rows(2).Cells(1).Value = String.Empty
        DataGridPort.Rows(3).Cells(1).Value = String.Empty
        DataGridPort.Rows(4).Cells(1).Value = String.Empty
        ComboPortSize.Visible = False
        ComboPortSize.Items.Clear()
        ComboPortType.Visible = False
        ComboPortType.SelectedItem = Nothing
        DataGridPort.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Column layout expected: 1 file name, 2 description, 3 document path, 4 root path, 5 online
    ''' flag. Local documents are joined with a backslash and online ones with a forward slash,
    ''' adding the separator only when the path lacks a leading one. Example: root C:\Docs with path
    ''' pumps\a.pdf gives C:\Docs\pumps\a.pdf, and path \pumps\a.pdf gives the same result.
    ''' </summary>
    Private Function PopulateLinkedDoc(ByVal LinkedDocDataRow As System.Data.DataRow) As HyDrawSystem.LinkedDocument
        Dim oLinkedDoc As New HyDrawSystem.LinkedDocument
        oLinkedDoc.FileName = LinkedDocDataRow(1)
        oLinkedDoc.Description = LinkedDocDataRow(2)
        Dim DocPath As String = LinkedDocDataRow(3)
        Dim RootPath As String = LinkedDocDataRow(4)
        Dim IsOnline As Boolean = LinkedDocDataRow(5)
        If IsOnline = False Then
            If Not DocPath.StartsWith("\") Then
                oLinkedDoc.FolderPath = RootPath & "\" & DocPath
            Else
                oLinkedDoc.FolderPath = RootPath & DocPath
            End If
        Else
            If Not DocPath.StartsWith("/") Then
                oLinkedDoc.FolderPath = RootPath & "/" & DocPath
            Else
                oLinkedDoc.FolderPath = RootPath & DocPath
            End If
        End If
        Return oLinkedDoc
    End Function

    ''' <summary>
    ''' The license check comes first; if it fails, loading stops and the explorer is left
    ''' unpopulated. The serial number, trial flag and disk ID are read inside an inner Try whose
    ''' exceptions are ignored, so population continues even if those reads fail and the values keep
    ''' whatever they held.
    ''' </summary>
    Private Sub HyDrawPropManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            oUtility = New HyDrawCAD2021_Utility.CUtility()

            Dim m_LicenceCheck As New HyDrawCAD2021_LicenseCheck.CLicenseCheck
            Dim sExpiredDate As String = String.Empty
            If Not m_LicenceCheck.CheckLicenseOnCommandRun(sExpiredDate) Then
                m_LicenceCheck = Nothing
                Exit Sub
            End If
            Try
                HyDrawLicenceSerialNo = m_LicenceCheck.LicenseSerialNumber
                If m_LicenceCheck.IsTrialLicense Then
                    IsEvalVersion = True
                End If
                DiskID = m_LicenceCheck.GetDiskID
            Catch
            End Try
            m_LicenceCheck = Nothing

            ' The explorer is populated before image scaling, so controls created during
            ' population are included in SetImageScaling.
            PopulateLibraryExplorer()
            SearchUsingLibrary()

            CUtility.SetImageScaling(Me.Controls)

            MetroTextBoxCompSearch.Icon = ScaleImage(MetroTextBoxCompSearch.Icon)
            MetroTextBoxSubsysSearch.Icon = ScaleImage(MetroTextBoxSubsysSearch.Icon)
            ' A maximum width of 0 leaves the width unlimited; only the height is capped at 300
            ' scaled to the current DPI.
            PanelModelCodeSearch.MaximumSize = New Size(0, ChangeDimValueAccordingToDPI(300, PanelModelCodeSearch))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
        End Try
    End Sub
    ''' <summary>
    ''' The scale factor is the screen's horizontal DPI divided by 96. Example: at 144 DPI the
    ''' factor is 1.5, so a 16x16 icon becomes 24x24 using bicubic smoothing. At 192 DPI the factor
    ''' is 2 and the icon becomes 32x32 using nearest neighbour, which keeps pixel edges sharp at
    ''' whole-number scales.
    ''' </summary>
    Private Function ScaleImage(ByVal image As System.Drawing.Image) As System.Drawing.Image
        Try
            Dim tmpImage As Bitmap
            Dim g As Graphics
            Dim CurrentSysDpi As Graphics = CreateGraphics()
            Dim scale As Single = CurrentSysDpi.DpiX / 96
            CurrentSysDpi.Dispose()
            Dim NewSize As Size = ScaleSize(image.Size, scale)
            tmpImage = New Bitmap(NewSize.Width, NewSize.Height)
            g = Graphics.FromImage(tmpImage)
            Try
                Dim mode As System.Drawing.Drawing2D.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                If scale >= 2 Then
                    mode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor
                End If
                g.InterpolationMode = mode
                g.DrawImage(image, New Rectangle(New Point(), NewSize))
            Finally
                If Not g Is Nothing Then
                    g.Dispose()
                End If
            End Try
            Return tmpImage
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
    ''' <summary>
    ''' CInt rounds to the nearest integer, with halves going to even. Example: 15 at scale 1.25
    ''' gives 18.75, which becomes 19, and 16 gives exactly 20.
    ''' </summary>
    Private Function ScaleSize(ByVal size As Size, ByVal scale As Single) As Size
        Return New Size(CInt(size.Width * scale), CInt(size.Height * scale))
    End Function

    ''' <summary>
    ''' Reacts only when the button becomes checked; switching away is handled by the online radio
    ''' button's own handler.
    ''' </summary>
    Private Sub rbLocalComponentData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocalComponentData.CheckedChanged
        If rbLocalComponentData.Checked = True Then
            SetSearchOptions()
        End If
    End Sub

    ''' <summary>
    ''' For local data, groups and types are repopulated and the saved search criteria set the label
    ''' and IsModelCodeSearch. A SearchUsing value other than MODELCODE or PARTNUMBER leaves both
    ''' unchanged. For online data, IsUserOnlineData is cleared. The manufacturer combo is
    ''' repopulated in every case.
    ''' </summary>
    Private Sub SetSearchOptions()
        If rbLocalComponentData.Checked = True Then
            PopulateComponentGroup(True)
            PopulateComponentType(True, False)
            ReadSearchCriteria()
            If Not SearchCriteriaSettings Is Nothing Then
                If SearchCriteriaSettings.SearchUsing = "MODELCODE" Then
                    LblModelCode.Text = resManager.GetString("ModelCode")
                    IsModelCodeSearch = True
                ElseIf SearchCriteriaSettings.SearchUsing = "PARTNUMBER" Then
                    LblModelCode.Text = resManager.GetString("PartNumber")
                    IsModelCodeSearch = False
                End If
            End If
        Else
            If rbVESTOnlineData.Checked Then
                IsUserOnlineData = False
                PopulateComponentGroup(True)
                PopulateComponentType(False, False)
            End If

        End If
        PopulateManufacturerCombo()
    End Sub
#End Region

    ''' <summary>
    ''' A first-column Tag containing Base means the grid lists base models. Symbols are then looked
    ''' up by the selected row's manufacturer, component type ID and first cell, with the constant
    ''' 41 passed as is. Otherwise they are looked up by model code. A Nothing result does nothing.
    ''' An empty table clears the list and reports the empty result unless this is a default
    ''' selection.
    ''' </summary>
    Private Sub ViewSymbolsOfOnlineModels(ByVal DefaultSelection As Boolean)
        LblHelp.Text = resManager.GetString("DownloadingListOfSymbols")
        Dim LinkedSymbolsDT As DataTable
        Dim m_HyDrawComponentDataService As New HyDrawComponentDataService
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If DGVBaseModels.Columns(0).Tag.ToString.Contains("Base") Then
            Dim componentTypeid() As Integer = {0}
            componentTypeid(0) = DGVBaseModels.SelectedRows(0).Cells("componenttypeid").Value
            LinkedSymbolsDT = m_HyDrawComponentDataService.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(HyDrawLicenceSerialNo, DGVBaseModels.SelectedRows(0).Cells("Manufacturer").Value, 41, componentTypeid, DGVBaseModels.SelectedRows(0).Cells(0).Value.ToString, IsUserOnlineData)
        Else
            LinkedSymbolsDT = m_HyDrawComponentDataService.GetSymbolNamesFromModelCodeServices(DGVBaseModels.SelectedRows(0).Cells(0).Value.ToString, HyDrawLicenceSerialNo, IsUserOnlineData, DiskID)
        End If

        Cursor.Current = System.Windows.Forms.Cursors.Default
        m_HyDrawComponentDataService = Nothing
        If LinkedSymbolsDT Is Nothing Then
        ElseIf LinkedSymbolsDT.Rows.Count = 0 Then
            If Not DefaultSelection Then MsgBox(resManager.GetString("ThereIsNoSymbolLinkedToTheModel"), MsgBoxStyle.OkOnly, MsgCaption)
            Dim Filearr(0) As String
            LsSearchedSymbol.ClearDisplayedItems()
        Else
            PopulateSymbols(LinkedSymbolsDT, True, DefaultSelection)
            LinkedSymbolsDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Uses the same header rule as the properties handler. For a family, it walks the linked
    ''' models and opens the first data sheet found. The family lookup is given the selected row's
    ''' second cell as its string array.
    ''' </summary>
    Private Sub ViewDataSheetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewDataSheetToolStripMenuItem.Click, BtnViewDatatSheet.Click
        If DGVBaseModels.SelectedRows.Count = 0 Then Exit Sub
        LblHelp.Text = resManager.GetString("OpeningDataSheet")
        Dim m_ComponentData As New ComponentData
        Dim oDataTable As DataTable = Nothing
        Dim oCompSearchData As New ComponentData
        Dim RowCol As System.Windows.Forms.DataGridViewSelectedRowCollection = DGVBaseModels.SelectedRows
        Dim ModelString As String = DGVBaseModels.SelectedRows(0).Cells(0).Value
        Dim SymbolStringArray() As String = {DGVBaseModels.SelectedRows(0).Cells(1).Value}
        Dim SymbolString As String() = SymbolStringArray
        Dim Manufacturer As String = String.Empty
        Dim ModelArray() As String = Nothing
        Dim ModelIDString() As String = Nothing
        Dim NoofRows As Integer = 0
        Dim SearchByModelCode As Boolean = False
        Dim ModelCode As String = String.Empty
        If RowCol.Count > 0 Then
            If DGVBaseModels.Columns(0).HeaderText.ToUpper = resManager.GetString("ModelCode").ToUpper Then
                SearchByModelCode = True
            ElseIf DGVBaseModels.Columns(0).HeaderText.ToUpper = resManager.GetString("PartNumber").ToUpper Then
                SearchByModelCode = True
            Else
                SearchByModelCode = False
            End If
        End If
        If SearchByModelCode = False Then
            Dim m_HyDrawComponentDataServiceSearch As HyDrawComponentDataService = Nothing
            If rbLocalComponentData.Checked Then
                oDataTable = m_ComponentData.GetModelsLinkedByModelFamily(CompTypeIDList, SymbolString, ModelString, ModelArray, Applicationid, DrawingSettings.DrawingUnit, ModelIDString)
            Else
                m_HyDrawComponentDataServiceSearch = New HyDrawComponentDataService
                oDataTable = m_HyDrawComponentDataServiceSearch.GetModelsLinkedByModelFamilyServices(HyDrawLicenceSerialNo, 0, SymbolString, ModelString, ModelArray, Applicationid, EnumUnitType.English, ModelIDString, NoofRows, IsUserOnlineData, DiskID)
            End If
            For Each dr As DataRow In oDataTable.Rows
                ModelCode = dr("ModelCode")
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                If Not ModelCode = String.Empty Then
                    Dim Filepath As String = String.Empty
                    If rbLocalComponentData.Checked Then
                        Filepath = m_ComponentData.GetDataSheet(ModelCode)
                    Else
                        Filepath = m_HyDrawComponentDataServiceSearch.GetDataSheet(HyDrawLicenceSerialNo, ModelCode, IsUserOnlineData)
                    End If
                    If Not Filepath = String.Empty Then
                        Try
                            ' Web addresses are opened through the shell as absolute URIs, while
                            ' local paths are opened only if the file exists.
                            If isValidWebpath(Filepath) Then
                                Process.Start(GetWebUri(Filepath).AbsoluteUri)
                            Else
                                If System.IO.File.Exists(Filepath) Then
                                    Process.Start(Filepath)
                                Else
                                    MsgBox(Filepath & " " & resManager.GetString("FileDoesnotExist"))
                                End If
                            End If
                            ' Reached after a sheet is opened or reported missing, so later models
                            ' are not tried; if an exception is thrown instead, the loop moves on
                            ' to the next model.
                            Exit For
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
                        End Try
                    Else
                        ' The no-data-sheet message is shown only when the last row is reached
                        ' with an empty path, which is checked by reference against the final row.
                        If dr Is oDataTable.Rows(oDataTable.Rows.Count - 1) Then
                            MsgBox(resManager.GetString("ThereIsNoDataSheetAttachedToTheModel"), MsgBoxStyle.OkOnly, MsgCaption)
                        End If

                    End If
                End If
            Next
            m_HyDrawComponentDataServiceSearch = Nothing
        Else
            ModelCode = DGVBaseModels.SelectedRows(0).Cells("ModelCode").Value
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If Not ModelCode = String.Empty Then
                Dim Filepath As String = String.Empty
                If rbLocalComponentData.Checked Then
                    Filepath = m_ComponentData.GetDataSheet(ModelCode)
                    If Not m_ComponentData Is Nothing Then
                        m_ComponentData.Dispose()
                        m_ComponentData = Nothing
                    End If
                Else
                    Dim m_HyDrawComponentDataServiceSearch = New HyDrawComponentDataService
                    Filepath = m_HyDrawComponentDataServiceSearch.GetDataSheet(HyDrawLicenceSerialNo, ModelCode, IsUserOnlineData)
                    m_HyDrawComponentDataServiceSearch = Nothing
                End If
                If Not Filepath = String.Empty Then
                    Try
                        If isValidWebpath(Filepath) Then
                            Process.Start(GetWebUri(Filepath).AbsoluteUri)
                        Else
                            If System.IO.File.Exists(Filepath) Then
                                Process.Start(Filepath)
                            Else
                                MsgBox(Filepath & " " & resManager.GetString("FileDoesnotExist"))
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
                    End Try
                Else
                    MsgBox(resManager.GetString("ThereIsNoDataSheetAttachedToTheModel"), MsgBoxStyle.OkOnly, MsgCaption)
                End If
            End If
        End If

        Cursor.Current = System.Windows.Forms.Cursors.Default
        LblHelp.Text = InsertStatusMsg
    End Sub

    ''' <summary>
    ''' Any path that GetWebUri accepts counts as web; everything else is treated as a file path.
    ''' </summary>
    Private Function isValidWebpath(ByVal path As String) As Boolean
        Return GetWebUri(path) IsNot Nothing
    End Function

    Private Function GetWebUri(ByVal path As String) As Uri
        Dim oUri As Uri = Nothing
        Dim sPath As String = path.Trim()
        If Not sPath.Contains("://") AndAlso sPath.StartsWith("www.", StringComparison.OrdinalIgnoreCase) Then
            sPath = "http://" & sPath
        End If
        If Uri.TryCreate(sPath, UriKind.Absolute, oUri) AndAlso (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps) Then
            Return oUri
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Choosing online data forces model-code search. Online component groups and types are fetched
    ''' when either cached table is missing or empty. The local-database flag is saved on every
    ''' change, both checking and unchecking, so the chosen source is kept across sessions.
    ''' </summary>
    Private Sub rbVESTOnlineData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVESTOnlineData.CheckedChanged


        If rbVESTOnlineData.Checked Then
            IsModelCodeSearch = True
            LblModelCode.Text = resManager.GetString("ModelCode")
            If FPTComponentType Is Nothing Or FPTComponentGroup Is Nothing Then
                GetOnlineComponents(False)
            ElseIf FPTComponentGroup.Rows.Count = 0 Or FPTComponentType.Rows.Count = 0 Then
                GetOnlineComponents(False)
            End If
            SetSearchOptions()
        End If
        My.Settings.IsSerchUsingLocalDatabase = rbLocalComponentData.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Builds a numbered list of license-use entries: since + binds tighter than &amp;, each line
    ''' reads as the index plus one, a dot and the entry. Example: entries A and B give 1.A and 2.B
    ''' on separate lines. A resource message is shown when no user data is available.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim m_HyDrawComponentDataService = New HyDrawComponentDataService
        Dim UserLicenseExpired As Boolean = False
        If m_HyDrawComponentDataService.ISUserDataAvailable(HyDrawLicenceSerialNo) Then
            Dim Licenseuseddetails As String() = m_HyDrawComponentDataService.UserLicenseUsed(HyDrawLicenceSerialNo, UserLicenseExpired)
            Dim userdetailstring As String = String.Empty
            For i = 0 To Licenseuseddetails.Length - 1
                userdetailstring += i + 1 & "." & Licenseuseddetails(i)
                userdetailstring += vbNewLine
            Next
            UserOnlineMsgBox.SetResourceManager(resManager)
            Dim frm = New UserOnlineMsgBox(userdetailstring)
            frm.ShowDialog()
            frm = Nothing
        Else
            Dim msg As String = resManager.GetString("YouDonotHaveAccessToThisFacilityPleaseContactSupport@CymeroComIfYouHaveBeenProvidedToThisFacililtyAndItIsNotWorking")
            Dim oHyDrawException As New HyDrawException
            oHyDrawException.ShowHyDrawMessage(msg)
            oHyDrawException = Nothing
        End If
        m_HyDrawComponentDataService = Nothing
    End Sub

    ''' <summary>
    ''' Only AutoCAD runtime exceptions are caught here; any other exception from saving reaches the
    ''' caller.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            My.Settings.Save()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

End Class
