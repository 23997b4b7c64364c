' Builds and maintains an AutoCAD-hosted library explorer panel, a partial WinForms UserControl.
' The constructor localizes its controls and subscribes to document-manager, editor-selection and
' command events. UpdateLibraryExplorer refreshes the port grid's unit labels and the symbol and
' subsystem views, and reapplies search criteria when they have changed. The selection handlers
' pass one selected ObjectId to UpdateReplaceCheckBoxes, which enables or disables the replace
' check boxes according to the entity's kind. Most state lives in Shared fields, so it is shared
' by every instance and persists across documents.
Imports System.Data.OleDb
Imports VestLocalization
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Geometry
Imports LT = HyDrawCAD_DataInterface.LibraryTables
Imports Pt = HyDrawCAD_DataInterface.PartListTables
Imports HyDrawCAD_DataInterface
Imports System.Drawing.Printing
Imports ComponentTypes = HyDrawCAD_DataInterface.CompTypeTables.ComponentTypes
Imports GroupTypes = HyDrawCAD_DataInterface.CompTypeTables.GroupTypes
Imports KeyWordTypes = HyDrawCAD_DataInterface.CompTypeTables.KeyWordTypes
Imports HyDrawCAD_InsertSymbol.HyDraw_InsertSymbol
Imports HyDrawCAD_SymbolEditor
Imports HyDrawCAD_PropertyManager
Imports HyDrawCAD_Settings
Imports HyDrawCAD.Forms.Clientops
Imports HyDrawCAD_InsertSymbol
Imports System.Text
Imports HyDrawCAD.Forms
Imports HyDrawCAD.HYDrawCADGlobalSettings
Imports HyDrawCAD_Connection
Imports GP = HyDrawCAD_DataInterface.GroupTypes
Imports CT = HyDrawCAD_DataInterface.CompTypeTables
Imports Autodesk.AutoCAD.Internal
Imports System.Xml.XPath
Imports Autodesk.AutoCAD
Imports HyDrawCAD_LibraryManager
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.Settings

Partial Public Class LibraryExplorer
    Inherits UserControl

    Private Shared IsSelectionAddedHandler As Boolean = False
    'This Flag to tell if Event handle is set or not
    Private Shared IsUserOnlineData As Boolean = False
    'This flag represends Online Data user/Local Data User
    'True -Online Data user
    'False - Local Data User
    Private Shared TextSymbolReplace As String = String.Empty
    Private Shared TextSubSystemReplace As String = String.Empty
    Private Shared AcceIDSymbolReplace As String = String.Empty
    ''' <summary>
    ''' Set only when a non-jumping symbol block reference is selected, so it keeps the last such id
    ''' after later selections of other entities.
    ''' </summary>
    Private Shared ReplaceSymbolObjectId As ObjectId
    Private Shared ReplaceSubSystemObjectId As ObjectId
    Private Shared IsSubSystem As Boolean = False
    Private Shared IsLocalComponentData As Boolean = False
    Private Shared ExternalPortItemID As String = "?"
    Private Shared ClearPortData As Boolean = False
    Public Shared oLibraryID As Integer = 0
    ''' <summary>
    ''' Set by the constructor. It is False when InitializeComponent throws an AutoCAD runtime
    ''' exception or ErrorinConnection is set, and True only once handlers are attached. Being
    ''' Shared, it reflects the most recently constructed instance.
    ''' </summary>
    Public Shared isInitialize As Boolean = False 'Flag to check form is initialized or not

    ''' <summary>
    ''' Builds the extended-style mask from DoubleBuffered alone. The wParam mask limits the change
    ''' to the double-buffer bit, and when the mask is zero no message is sent, so the tree views
    ''' keep their current styles.
    ''' </summary>
    Private Sub UpdateExtendedStyles()
        Dim exstyle As Integer = 0
        If Me.DoubleBuffered Then exstyle = exstyle Or TVS_EX_DOUBLEBUFFER
        If exstyle <> 0 Then
            ' Both tree views must already have window handles, which is why this runs from
            ' OnHandleCreated.
            SendMessageA(TreeViewComponent.Handle, TVM_SETEXTENDEDSTYLE, CType(TVS_EX_DOUBLEBUFFER, IntPtr), CType(exstyle, IntPtr))
            SendMessageA(TreeViewSubSystem.Handle, TVM_SETEXTENDEDSTYLE, CType(TVS_EX_DOUBLEBUFFER, IntPtr), CType(exstyle, IntPtr))
        End If
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        ' The base call comes first so the control's handle exists before native tree-view
        ' messages are sent.
        MyBase.OnHandleCreated(e)
        UpdateExtendedStyles()
    End Sub

    ''' <summary>
    ''' resManager is Shared and is read throughout the constructor, so it must be set before an
    ''' instance is created.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    Private Shared PortPosDict As New Dictionary(Of String, Point3d)
    Private Shared PortText As String = String.Empty
    Private Shared Pos As String = String.Empty
    Private Shared PosTopBottom As String = String.Empty
    Private Shared PortAlignment As String = String.Empty
    Private Shared Alignment As String = String.Empty
    Public Shared SymFlipVert As Boolean = False
    Public Shared SymFlipHorz As Boolean = False
    Public Shared SymRot As Boolean = False
    Private Shared IsReplaceIncludedInPartList As String = Nothing
    Public Shared ComponentTypeSymbol As String = ""
    Public Shared ComponentTypeSubSystem As String = ""
    Public Shared ImagePopulated As Boolean = False
    ''' <summary>
    ''' Computed in UpdateLibraryExplorer from the selected library's text. ChangeEditButtonState
    ''' reads it to block adding folders and deleting symbols in such libraries.
    ''' </summary>
    Public Shared ChildLibrary As Boolean = False

    Public Sub New()
        ' Only AutoCAD runtime exceptions are caught here; any other exception from
        ' InitializeComponent propagates out of the constructor.
        Try
            InitializeComponent()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            isInitialize = False
            Exit Sub
        End Try
        ' When ErrorinConnection is set, no events are subscribed and nothing is localized,
        ' leaving the control inert.
        If ErrorinConnection Then
            isInitialize = False
        Else
            isInitialize = True
            oActiveDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            oDocsManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            ' Document-manager events fire for every document. The selection and command events
            ' below are attached only to the document that is active at construction time.
            AddHandler oDocsManager.DocumentToBeDestroyed, AddressOf oDocsManager_DocumentToBeDestroyed
            AddHandler oDocsManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
            AddHandler oDocsManager.DocumentToBeDeactivated, AddressOf oDocsManager_DocumentToBeDeactivated
            AddHandler oActiveDocument.Editor.SelectionAdded, AddressOf SelectionAddedHandler
            AddHandler oActiveDocument.Editor.SelectionRemoved, AddressOf SelectionRemovedHandler
            AddHandler oActiveDocument.ImpliedSelectionChanged, AddressOf oDocsManager_ImpliedSelectionChanged
            ' After a command ends, ChangePortSymbolImage reloads port images if that command is
            ' one of OptionCommands.
            AddHandler oActiveDocument.CommandEnded, AddressOf ChangePortSymbolImage
            resManager.UpdateFromResourceFile(Me.Controls, Text)
            resManager.UpdateContexControls(ContextMenuStripFolder)
            resManager.UpdateContexControls(ContextMenuStrip1)
            resManager.UpdateContexControls(ContextMenuListViewMenu)
            InsertStatusMsg = resManager.GetString("DoubleClickOrDragAndDropSymbolToInsert")
            InsertSelectedStatusMsg = resManager.GetString("SelectModelDoubleClickOrDragAndDropSymbolToInsert")
            MsgCaption = resManager.GetString("HyDrawLibraryExplorer")
            FPtMsgCaption = resManager.GetString("FluidpowertoolsComDataService")
            resManager.UpdateContexControls(ContextMenuStripSubSys)
            resManager.UpdateContexControls(ContextMenuStripSubSysModelProp)
            ToolTip1.SetToolTip(PictureBoxClrSymbolSearch, resManager.GetString("ClearSelection"))
            ToolTip1.SetToolTip(LblSerachColapse, resManager.GetString("MoreSearchOptions"))
            ToolTip1.SetToolTip(LblSubSysSearchColapse, resManager.GetString("MoreSearchOptions"))
            ToolTip1.SetToolTip(BtnShowLinkedModel, resManager.GetString("ShowLinkedModels"))
            ToolTip1.SetToolTip(BtnViewModelProp, resManager.GetString("ViewModelProperties"))
            ToolTip1.SetToolTip(BtnViewDatatSheet, resManager.GetString("ViewDataSheet"))
            ToolTip1.SetToolTip(PictureBoxClose, resManager.GetString("CloseAdvancedSearch"))
            ToolTip1.SetToolTip(PictureBox2, resManager.GetString("CloseAdvancedSearch"))
            ToolTip1.SetToolTip(PictureBoxCloseSubsystem, resManager.GetString("CloseAdvancedSearch"))
            ToolTip1.SetToolTip(BtnBack, resManager.GetString("Back"))
            ToolTip1.SetToolTip(PictBoxUp, resManager.GetString("Back"))
            ToolTip1.SetToolTip(ButtonUpSubsystem, resManager.GetString("Back"))
            BtnEditMode.ToolTipText = resManager.GetString("OpenLibraryEditor")
            ToolTip1.SetToolTip(Btn_CloseEditorPort, resManager.GetString("CloseLibraryEditor"))
            ToolTip1.SetToolTip(Btn_CloseEditorSub, resManager.GetString("CloseLibraryEditor"))
            ToolTip1.SetToolTip(Btn_CloseEditorSubSearch, resManager.GetString("CloseLibraryEditor"))
            ToolTip1.SetToolTip(Btn_CloseEditModeInSearch, resManager.GetString("CloseLibraryEditor"))
            ToolTip1.SetToolTip(Btn_CloseEditMode, resManager.GetString("CloseLibraryEditor"))
            Btn_AddNewFolder_Component.Text = resManager.GetString("NewString")
            Btn_AddNewFolder_SubSystem.Text = resManager.GetString("NewString")
            ' Setting OptimizedDoubleBuffer makes DoubleBuffered True. When the handle is created
            ' after this, UpdateExtendedStyles therefore turns on tree-view double buffering.
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the active document and its settings, relabels the port grid in that drawing's
    ''' units, and reloads images and library views. It re-evaluates child-library status,
    ''' repopulates type and manufacturer lists, and reapplies the saved search criteria.
    ''' </summary>
    Public Sub UpdateLibraryExplorer(ByVal FromOPtion As Boolean)
        Dim oComponent As New ComponentData
        Dim oSubsystem As New Subsystems
        Dim PressUnitString As String
        Dim PressUnit As HyDraw_UnitConverter.HyDrawUnit
        Dim SerachCriterias As SearchCriteria
        Dim FlowUnitString As String
        Dim HyDrawGenericData As New HyDrawGenData
        ' Re-read here because this method can run for a document other than the one that was
        ' active when the control was constructed.
        oActiveDocument = Core.Application.DocumentManager.MdiActiveDocument
        Dim sPressUnit As String
        Dim sFlowUnit As String
        Dim oHyDrawUnit As New HyDrawUnits(oActiveDocument, False)
        DrawingSettings = CUtility.ReadData(oActiveDocument)

        ' The drawing's unit system selects the primary unit. For example, a US drawing uses
        ' PrimaryUnitImperial for both Pressure and Flow, and any other setting uses
        ' PrimaryUnitMetric.
        If DrawingSettings.DrawingUnit = EnumUnitType.US Then
            sPressUnit = oHyDrawUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
            sFlowUnit = oHyDrawUnit.Categories.UnitByInternalName("Flow").PrimaryUnitImperial
        Else
            sPressUnit = oHyDrawUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
            sFlowUnit = oHyDrawUnit.Categories.UnitByInternalName("Flow").PrimaryUnitMetric
        End If

        oHyDrawUnit = Nothing
        PressUnit = New HyDraw_UnitConverter.HyDrawUnit
        ' A single converter instance maps both internal unit names to their display names.
        PressUnitString = PressUnit.GetUnitDisplayName(sPressUnit)
        FlowUnitString = PressUnit.GetUnitDisplayName(sFlowUnit)

        PressUnit = Nothing
        ' Rows 0 to 4 are addressed by position, so the grid must already have at least five rows
        ' in this order. The first two rows read as the localized label followed by the unit in
        ' braces, for example Pressure {display name}.
        DataGridPort.Rows(0).Cells(0).Value = resManager.GetString("Pressure") & " {" & PressUnitString & "}"
        DataGridPort.Rows(1).Cells(0).Value = resManager.GetString("Flow") & " {" & FlowUnitString & "}"
        DataGridPort.Rows(2).Cells(0).Value = resManager.GetString("PortType") '<Port Type>
        DataGridPort.Rows(3).Cells(0).Value = resManager.GetString("PortSize") '<Port Size>
        DataGridPort.Rows(4).Cells(0).Value = resManager.GetString("Description") '<Description>
        PopulatePortImages(False, "")
        SearchUsingLibrary()
        Dim CU As New CUtility

        ' Runs only when edit mode is checked and CU.IsLocalDataPermission is False. The button is
        ' made visible, and PerformClick runs its click handling.
        If Me.BtnEditMode.Checked Then
            If Not (CU.IsLocalDataPermission) Then
                Me.BtnEditMode.Visible = True
                Me.BtnEditMode.PerformClick()
            End If
        End If
        ' When called from options, the views are rebuilt only if the library path stored in
        ' ComLibrary.Tag differs from CU.SymbolLibraryPath, ignoring case. Otherwise they are
        ' always rebuilt. ComLibrary.Tag must not be Nothing because ToString is called on it.
        If FromOPtion = True Then
            If Not (ComLibrary.Tag.ToString().ToUpper = CU.SymbolLibraryPath.ToUpper()) Then
                ' Subsystem menu data is cleared before the explorer and subsystem tree are
                ' repopulated.
                libSubsystemMenuData = Nothing
                ShowInsertExplorer()
                PopulateSubSystemTreeView("Subsystems")
            End If
        Else
            libSubsystemMenuData = Nothing
            ShowInsertExplorer()
            PopulateSubSystemTreeView("Subsystems")
        End If


        If (ComLibrary.Tag.ToString().ToUpper <> CU.SymbolLibraryPath.ToUpper()) Then
            libSubsystemMenuData = Nothing
            ShowInsertExplorer()
            PopulateSubSystemTreeView("Subsystems")
        End If

        ' Evaluated after any reload, so it reflects the library currently shown in ComLibrary.
        ChildLibrary = isChildLibrary(ComLibrary.Text)
        CU = Nothing

        PopulateComponentType(True, True)
        PopulateManufacturerCombo()

        SerachCriterias = New SearchCriteria()
        ReadSearchCriteriaXmlFile(SerachCriterias)
        If Not SerachCriterias Is Nothing Then
            ' MODELCODE always searches by model code. PARTNUMBER searches by part number only
            ' when online data is not selected; with rbVESTOnlineData checked it falls back to
            ' model code.
            If SerachCriterias.SearchUsing = "MODELCODE" Then
                LblModelCode.Text = resManager.GetString("ModelCode")
                IsModelCodeSearch = True
            ElseIf SerachCriterias.SearchUsing = "PARTNUMBER" Then
                If rbVESTOnlineData.Checked = False Then
                    LblModelCode.Text = resManager.GetString("PartNumber")
                    IsModelCodeSearch = False
                Else
                    LblModelCode.Text = resManager.GetString("ModelCode")
                    IsModelCodeSearch = True
                End If
            End If
        End If
        ' Any Nothing on either side makes the comparison False. The first call, before
        ' SearchCriteriaSettings is set, therefore always stores the criteria and resets the
        ' component controls.
        If Not CompareSearchCriteria(SerachCriterias, SearchCriteriaSettings) Then
            SearchCriteriaSettings = SerachCriterias
            ResetComponentControls()
            UpdateDesignSearchCriteria()
        End If
        If oComponent IsNot Nothing Then
            oComponent.Dispose()
            oComponent = Nothing
        End If
        If oSubsystem IsNot Nothing Then
            oSubsystem.Dispose()
            oSubsystem = Nothing
        End If
        If HyDrawGenericData IsNot Nothing Then
            HyDrawGenericData.Dispose()
            HyDrawGenericData = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when both criteria and both DisplayProperty arrays exist, SearchUsing
    ''' matches, and the arrays have equal length. Each new property must also be found in the old
    ''' criteria by InternalName with equal Condition and Range. Order is ignored: old {A,B} and new
    ''' {B,A} with matching conditions compare equal.
    ''' </summary>
    Private Function CompareSearchCriteria(NewSearchCriteria As SearchCriteria, OldSearchCriteria As SearchCriteria) As Boolean
        If NewSearchCriteria Is Nothing Then
            Return False
        ElseIf OldSearchCriteria Is Nothing Then
            Return False
        ElseIf NewSearchCriteria.DisplayProperty Is Nothing Then
            Return False
        ElseIf OldSearchCriteria.DisplayProperty Is Nothing Then
            Return False
        ElseIf Not NewSearchCriteria.SearchUsing = OldSearchCriteria.SearchUsing Then
            Return False
        ElseIf NewSearchCriteria.DisplayProperty.Length = OldSearchCriteria.DisplayProperty.Length Then
            For Each item As oPropertyy In NewSearchCriteria.DisplayProperty
                If OldSearchCriteria.IsContains(item.InternalName) Then
                    If Not OldSearchCriteria.GetPropertyy(item.InternalName).Condition = item.Condition Then
                        Return False
                    End If
                    If Not OldSearchCriteria.GetPropertyy(item.InternalName).Range = item.Range Then
                        Return False
                    End If
                Else
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function
    Private Sub ChangePortSymbolImage(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        ' The command's global name is upper-cased before the lookup, so OptionCommands must hold
        ' upper-case names.
        If OptionCommands.Contains(e.GlobalCommandName.ToUpper) Then
            PopulatePortImages(False, "")
        End If

    End Sub
    ''' <summary>
    ''' e.Selection still contains the removed object. With exactly two objects selected, the id
    ''' that differs from the first removed id is kept, so for selection {A,B} with A removed, B
    ''' refreshes the check boxes. Any other count disables all three replace boxes.
    ''' </summary>
    Private Sub SelectionRemovedHandler(ByVal sender As Object, ByVal e As SelectionRemovedEventArgs)

        If e.Selection.Count = 2 Then
            If Not (e.RemovedObjects.GetObjectIds()(0) = e.Selection.GetObjectIds()(0)) Then
                UpdateReplaceCheckBoxes(e.Selection.GetObjectIds()(0))
            Else
                UpdateReplaceCheckBoxes(e.Selection.GetObjectIds()(1))
            End If
        Else
            ChkReplaceSymbol.Enabled = False
            ChkReplaceSymbol.Checked = False

            chkReplaceByModel.Enabled = False
            chkReplaceByModel.Checked = False

            ChkReplacePort.Enabled = False
            ChkReplacePort.Checked = False
        End If

    End Sub

    Private Sub oDocsManager_ImpliedSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SelectImplied reads the pickfirst set. An empty set disables only the model and port
        ' replace boxes; an Error status disables all three. A non-empty set changes nothing here,
        ' because enabling is done by SelectionAddedHandler.
        Dim results As PromptSelectionResult = oActiveDocument.Editor.SelectImplied
        If results.Status = PromptStatus.OK Then
            If results Is Nothing Then Exit Sub
            If results.Value Is Nothing Then
                chkReplaceByModel.Enabled = False
                chkReplaceByModel.Checked = False
                ChkReplacePort.Enabled = False
                ChkReplacePort.Checked = False
            End If
            If results.Value.Count = 0 Then
                chkReplaceByModel.Enabled = False
                chkReplaceByModel.Checked = False
                ChkReplacePort.Enabled = False
                ChkReplacePort.Checked = False
            End If
        ElseIf results.Status = PromptStatus.Error Then
            chkReplaceByModel.Enabled = False
            chkReplaceByModel.Checked = False

            ChkReplacePort.Enabled = False
            ChkReplacePort.Checked = False

            ChkReplaceSymbol.Enabled = False
            ChkReplaceSymbol.Checked = False
        End If

    End Sub
    Private Sub SelectionAddedHandler(ByVal sender As Object, ByVal e As SelectionAddedEventArgs)
        ' During an editing session, the first added POINT object is dropped from the selection by
        ' its index in AddedObjects. The handler then returns, so the check boxes are not updated
        ' for that event.
        If PublicModule.IsOpenINBE() = True Then
            If PublicModule.IsOpenForEditing() = True Then
                Dim objIds() As ObjectId = e.AddedObjects.GetObjectIds
                If objIds Is Nothing Then Exit Sub
                For i As Integer = 0 To objIds.Length - 1
                    Dim oObjId As ObjectId = objIds(i)
                    If oObjId.ObjectClass.DxfName.ToUpper.Equals("POINT") Then
                        e.Remove(i)
                        Exit Sub
                    End If
                Next
            End If
        End If
        ' Flags must equal PickfirstSet exactly. Check boxes are refreshed only when exactly one
        ' object is added to an empty pickfirst set, such as clicking a single block with nothing
        ' selected. Any other non-matching case disables all replace boxes.
        If e.Selection.Count = 0 And e.Flags = SelectionFlags.PickfirstSet Then
            ' When several objects are added to an empty pickfirst set, the check boxes keep their
            ' previous state.
            If e.AddedObjects.Count = 1 Then
                UpdateReplaceCheckBoxes(e.AddedObjects.GetObjectIds()(0))
            End If
        Else
            chkReplaceByModel.Enabled = False
            chkReplaceByModel.Checked = False

            ChkReplacePort.Enabled = False
            ChkReplacePort.Checked = False
            ChkReplaceSymbol.Enabled = False
            ChkReplaceSymbol.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Opens the entity read-only and classifies it, testing subsystem before symbol. Subsystems
    ''' and unrecognized entities disable model and symbol replace. Symbols enable them unless the
    ''' symbol is a jumping reference, and port symbols allow only port replace. The port box is
    ''' left unchanged for non-symbols.
    ''' </summary>
    Private Sub UpdateReplaceCheckBoxes(ByVal SelectedObj As ObjectId)
        Dim oEntity As Entity
        ' The transaction is committed on success and aborted on an AutoCAD runtime exception; the
        ' Finally block always disposes it. Other exception types propagate after the dispose.
        Dim trans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction

        Try
            oEntity = CType(trans.GetObject(SelectedObj, OpenMode.ForRead), Entity)
            ' Created on first use with the document that is active at that moment, then reused by
            ' later calls.
            If oSymbolProperty Is Nothing Then oSymbolProperty = New SymbolProperty(oActiveDocument)
            If oSymbolProperty Is Nothing Then oSymbolProperty = New SymbolProperty(oActiveDocument)
            If oSymbolProperty.IsValidSubSystem(oEntity) = True Then
                If TypeOf oEntity Is BlockReference Then
                    chkReplaceByModel.Enabled = False
                    ChkReplaceSymbol.Enabled = False
                    chkReplaceByModel.Checked = False
                    ChkReplaceSymbol.Checked = False
                End If
            ElseIf oSymbolProperty.IsValidSymbol(oEntity) = True Then
                If TypeOf oEntity Is BlockReference Then
                    ' A jumping reference cannot be replaced, so ReplaceSymbolObjectId keeps its
                    ' previous value.
                    If IsJumpingReference(oEntity) = True Then
                        chkReplaceByModel.Enabled = False
                        ChkReplaceSymbol.Enabled = False
                    Else
                        chkReplaceByModel.Enabled = True
                        ChkReplaceSymbol.Enabled = True
                        ReplaceSymbolObjectId = oEntity.ObjectId
                    End If
                    ' Port detection uses the culture from resManager.GetEnCurrentCulture. For a
                    ' port, the entity becomes GaugePortParentSelected and only port replace stays
                    ' enabled, overriding the symbol and model enabling above. For example, a
                    ' non-jumping port block first enables those boxes and then disables them
                    ' here.
                    If oSymbolProperty.GetComponentType(oEntity).ToUpper(resManager.GetEnCurrentCulture) = "PORT" Then
                        GaugePortParentSelected = oEntity
                        ChkReplacePort.Enabled = True
                        chkReplaceByModel.Enabled = False
                        chkReplaceByModel.Checked = False
                        ChkReplaceSymbol.Enabled = False
                        ChkReplaceSymbol.Checked = False
                    Else
                        ChkReplacePort.Enabled = False
                        ChkReplacePort.Checked = False
                    End If
                End If
            Else
                chkReplaceByModel.Enabled = False
                chkReplaceByModel.Checked = False

                ChkReplaceSymbol.Enabled = False
                ChkReplaceSymbol.Checked = False
            End If
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub
    Private Function IsJumpingReference(ByVal BlkRef As BlockReference) As Boolean
        ' Any xdata registered under the application name JumpingReference counts; its contents
        ' are not inspected.
        Dim ResBuff As ResultBuffer = BlkRef.GetXDataForApplication("JumpingReference")
        If Not ResBuff Is Nothing Then
            Return True
        End If
        Return False

    End Function

    'Change the Edit Button-Checked state according to Editor session
    Public Sub ChangeEditButtonState()
        ' While PublicModule.IsOpenINBE reports True, editing is disabled and every edit panel is
        ' hidden. Where a main split container's lower panel is showing, its top panel is
        ' collapsed and the splitter is set to 25 pixels, scaled for DPI.
        If PublicModule.IsOpenINBE() = True Then
            BtnEditMode.Enabled = False
            PanelEditControls.Visible = False
            If Not SplitContainerMain.Panel2Collapsed = True Then
                SplitContainerMain.Panel1Collapsed = True
                SplitContainerMain.FixedPanel = FixedPanel.Panel1
                SplitContainerMain.SplitterDistance = ChangeDimValueAccordingToDPI(25, Me)
            End If
            PanelEditControlsInSearch.Visible = False
            PanelPortEdit.Visible = False
            PanelEditSubsysSearch.Visible = False
            If Not SplitContainerSubSystemMain.Panel2Collapsed = True Then
                SplitContainerSubSystemMain.Panel1Collapsed = True
                SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                SplitContainerSubSystemMain.SplitterDistance = ChangeDimValueAccordingToDPI(25, Me)
            End If
        Else
            BtnEditMode.Enabled = True
            Dim IsFromEdit As Boolean = False
            ' In edit mode, edit controls sit in a 60-pixel DPI-scaled top panel when the search
            ' panel is collapsed, or inside the search panel otherwise. If the main lower panel is
            ' collapsed, IsFromEdit is set and the symbol buttons are disabled further down.
            If BtnEditMode.Checked = True Then
                PanelEditControls.Visible = True
                If Not SplitContainerMain.Panel2Collapsed = True Then
                    If SplitContainerInsertComponent.Panel2Collapsed = True Then
                        PanelAdvSearch.Visible = False
                        SplitContainerMain.Panel1Collapsed = False
                        SplitContainerMain.FixedPanel = FixedPanel.Panel1
                        SplitContainerMain.SplitterDistance = ChangeDimValueAccordingToDPI(60, Me)
                    Else
                        PanelEditControlsInSearch.Visible = True
                    End If
                Else
                    IsFromEdit = True
                End If
                PanelPortEdit.Visible = True

                If Not SplitContainerSubSystemMain.Panel2Collapsed = True Then
                    If SplitContainerSubsysMainBottom.Panel2Collapsed = True Then
                        PanelEditControlSubsystem.Visible = True
                        SplitContainerSubSystemMain.Panel1Collapsed = False
                        SplitContainerSubSystemMain.FixedPanel = FixedPanel.Panel1
                        SplitContainerSubSystemMain.SplitterDistance = ChangeDimValueAccordingToDPI(60, Me)
                    Else
                        PanelEditSubsysSearch.Visible = True
                    End If
                End If
            End If
            ' Runs whether or not edit mode is checked. Port edit and delete are enabled only when
            ' a port is selected and IsHyDrawPort is False.
            If Me.ListViewPort.ListViewExplorer.SelectedItems.Count > 0 Then
                If Me.IsHyDrawPort Then
                    Btn_EditPort.Enabled = False
                    Btn_DeletePort.Enabled = False
                Else
                    Btn_EditPort.Enabled = True
                    Btn_DeletePort.Enabled = True
                End If
            Else
                Btn_EditPort.Enabled = False
                Btn_DeletePort.Enabled = False
            End If
            If IsFromEdit = True Then
                Btn_AddSymbol.Enabled = False
                Btn_DeleteSymbol_Component.Enabled = False
                Btn_EditSymbol_Component.Enabled = False
            Else
                ' In a child library, new folder and delete are always disabled, and edit follows
                ' the symbol list selection. Btn_AddSymbol is not changed in this branch.
                If ChildLibrary = True Then
                    Btn_AddNewFolder_Component.Enabled = False
                    Btn_DeleteSymbol_Component.Enabled = False
                    If Me.LSviewMenuSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
                        Btn_EditSymbol_Component.Enabled = True
                    Else
                        Btn_EditSymbol_Component.Enabled = False
                    End If
                Else
                    If Me.LSviewMenuSymbol.ListViewExplorer.SelectedItems.Count > 0 Then
                        Btn_EditSymbol_Component.Enabled = True
                        Btn_DeleteSymbol_Component.Enabled = True

                    Else
                        Btn_EditSymbol_Component.Enabled = False
                        Btn_DeleteSymbol_Component.Enabled = False
                    End If
                End If
            End If
            ' Subsystem edit and delete depend only on whether the subsystem list has a selection.
            If Me.ListViewSusSystem.ListViewExplorer.SelectedItems.Count > 0 Then
                Btn_EditSymbol_SubSymbol.Enabled = True
                Btn_DeleteSymbol_SubSystem.Enabled = True
            Else
                Btn_EditSymbol_SubSymbol.Enabled = False
                Btn_DeleteSymbol_SubSystem.Enabled = False
            End If

        End If
    End Sub

End Class
