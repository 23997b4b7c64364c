Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryExplorer))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ModelCodeToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModelFamilyToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageTab = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuListViewMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SearchCompModelCodeToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewModelPropToolStripViewData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewDataSheetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.LblHelp = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabInsert = New System.Windows.Forms.TabPage()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelSearch = New System.Windows.Forms.Panel()
        Me.PanelTopBottom = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.BtnSearch = New System.Windows.Forms.Button()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.PanelInsideAdvanceSearch = New System.Windows.Forms.Panel()
        Me.TextParameterTest = New System.Windows.Forms.ComboBox()
        Me.LblParameterTest = New System.Windows.Forms.Label()
        Me.PanelModelCodeSearch = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.rbLocalComponentData = New System.Windows.Forms.RadioButton()
        Me.rbVESTOnlineData = New System.Windows.Forms.RadioButton()
        Me.CombCompType = New System.Windows.Forms.ComboBox()
        Me.CombCompGroup = New System.Windows.Forms.ComboBox()
        Me.CheckedComboBoxManufacturer = New JalmeLia.VESTCheckComboBox.CheckedComboBox()
        Me.TextModelCode = New System.Windows.Forms.TextBox()
        Me.cmbApplication = New System.Windows.Forms.ComboBox()
        Me.lblManufacturer = New System.Windows.Forms.Label()
        Me.LblCompGroup = New System.Windows.Forms.Label()
        Me.LblCompType = New System.Windows.Forms.Label()
        Me.LblModelCode = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelTopSearch = New System.Windows.Forms.Panel()
        Me.PanelAdvSearch = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.BlbAdvSearch = New System.Windows.Forms.Label()
        Me.PanelEditControls = New LightBorderPanel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Btn_CloseEditMode = New System.Windows.Forms.PictureBox()
        Me.tbSymols = New System.Windows.Forms.ToolStrip()
        Me.Btn_AddNewFolder_Component = New System.Windows.Forms.ToolStripButton()
        Me.Btn_RenameFolder_Component = New System.Windows.Forms.ToolStripButton()
        Me.Btn_DeleteFolder_Component = New System.Windows.Forms.ToolStripButton()
        Me.tsbFolderSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.tsbMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.Btn_EditSymbol_Component = New System.Windows.Forms.ToolStripButton()
        Me.Btn_DeleteSymbol_Component = New System.Windows.Forms.ToolStripButton()
        Me.tsbSymbolSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.Btn_BuildNewSymbol_Component = New System.Windows.Forms.ToolStripButton()
        Me.Btn_AddSymbol = New System.Windows.Forms.ToolStripButton()
        Me.AddNewFolderDrpDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbAddNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbRenameFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbDeleteFolderBut = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelLibrary = New System.Windows.Forms.Panel()
        Me.PanelInsideComponentLibrary = New System.Windows.Forms.Panel()
        Me.SplitContainerInsertComponent = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerLibrary = New System.Windows.Forms.SplitContainer()
        Me.TreeViewComponent = New System.Windows.Forms.TreeView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelInfo = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelLSMenuView = New System.Windows.Forms.Panel()
        Me.LSviewMenuSymbol = New HyDrawSymbolListView()
        Me.PanelReplaceChk = New System.Windows.Forms.Panel()
        Me.ChkReplaceSymbol = New System.Windows.Forms.CheckBox()
        Me.lblResultStatus = New System.Windows.Forms.Label()
        Me.PanelLibraryManage = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.LblSerachColapse = New System.Windows.Forms.Button()
        Me.MetroTextBoxCompSearch = New MetroFramework.Controls.MetroTextBox()
        Me.LblSearch = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.PanelLibraryLabel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComLibrary = New System.Windows.Forms.ComboBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.PictBoxUp = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.LblLibraryColapse = New System.Windows.Forms.Label()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelSearchResult = New System.Windows.Forms.Panel()
        Me.SplitContainerSearch = New System.Windows.Forms.SplitContainer()
        Me.DGVBaseModels = New SafeDataGridView()
        Me.SerchresultMsg = New System.Windows.Forms.Label()
        Me.SplitContainerLinkedSymbol = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LsSearchedSymbol = New HyDrawSymbolListView()
        Me.PanelReplaceSymbolBottm = New System.Windows.Forms.Panel()
        Me.chkReplaceByModel = New System.Windows.Forms.CheckBox()
        Me.DGVLinkedSymbol = New SafeDataGridView()
        Me.PanelAvailableLinkedSymbol = New System.Windows.Forms.Panel()
        Me.LblAvLinkedSymbolColapse = New System.Windows.Forms.Label()
        Me.LblAvLinkedData = New System.Windows.Forms.Label()
        Me.PanelAvlSymbols = New System.Windows.Forms.Panel()
        Me.BtnShowLinkedModel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LblAvlSymbolColapse = New System.Windows.Forms.Label()
        Me.PanelSearchClose = New System.Windows.Forms.Panel()
        Me.PictureBoxClrSymbolSearch = New System.Windows.Forms.PictureBox()
        Me.LabelSearchResult = New System.Windows.Forms.Label()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.BtnSearchModelCode = New System.Windows.Forms.Button()
        Me.BtnViewModelProp = New System.Windows.Forms.Button()
        Me.BtnViewDatatSheet = New System.Windows.Forms.Button()
        Me.LblSearchModel = New System.Windows.Forms.Label()
        Me.PictureBoxClose = New System.Windows.Forms.PictureBox()
        Me.PanelEditControlsInSearch = New LightBorderPanel()
        Me.ToolStripEditInSearch = New System.Windows.Forms.ToolStrip()
        Me.BtnEditSymbolFromSearch = New System.Windows.Forms.ToolStripButton()
        Me.BtnDeleteSymbolFromSearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Btn_CloseEditModeInSearch = New System.Windows.Forms.PictureBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TxtTreePath = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPort = New System.Windows.Forms.TabPage()
        Me.PanelPort = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.ChkClearData = New System.Windows.Forms.CheckBox()
        Me.butPortDataclear = New System.Windows.Forms.Button()
        Me.PanelConfigurePort = New System.Windows.Forms.Panel()
        Me.ComboPortSize = New System.Windows.Forms.ComboBox()
        Me.ComboPortType = New System.Windows.Forms.ComboBox()
        Me.ButtResetPortGrid = New System.Windows.Forms.Button()
        Me.DataGridPort = New System.Windows.Forms.DataGridView()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.RadReturnLine = New System.Windows.Forms.RadioButton()
        Me.RadPressureLine = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBoxCollapse = New System.Windows.Forms.PictureBox()
        Me.PictureBoxExpand = New System.Windows.Forms.PictureBox()
        Me.GrpPreview = New System.Windows.Forms.Panel()
        Me.TxtPortName = New System.Windows.Forms.ComboBox()
        Me.ListViewPort = New HyDrawSymbolListView()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ChkMiddleAligned = New System.Windows.Forms.CheckBox()
        Me.ChkReplacePort = New System.Windows.Forms.CheckBox()
        Me.PanelPortEdit = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Btn_CloseEditorPort = New System.Windows.Forms.PictureBox()
        Me.ToolStripPort = New System.Windows.Forms.ToolStrip()
        Me.Btn_EditPort = New System.Windows.Forms.ToolStripButton()
        Me.Btn_DeletePort = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Btn_BuildNewPort = New System.Windows.Forms.ToolStripButton()
        Me.Btn_AddPort = New System.Windows.Forms.ToolStripButton()
        Me.TabSubstem = New System.Windows.Forms.TabPage()
        Me.SplitContainerSubSystemMain = New System.Windows.Forms.SplitContainer()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.PanelSubSystemSearch = New System.Windows.Forms.Panel()
        Me.PanelSubSysModelCode = New System.Windows.Forms.Panel()
        Me.PanelSubSysSrchBtm = New System.Windows.Forms.Panel()
        Me.BtnSearchSubSystem = New System.Windows.Forms.Button()
        Me.BtnResetSubSystem = New System.Windows.Forms.Button()
        Me.PanelSubsystemSearchCriteria = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.LblStackParameterTest = New System.Windows.Forms.Label()
        Me.PanelSubsystemTop = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LblSubsysType = New System.Windows.Forms.Label()
        Me.CombStackManufacturer = New JalmeLia.VESTCheckComboBox.CheckedComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtSubSystemModelCode = New System.Windows.Forms.TextBox()
        Me.CombStackCategory = New System.Windows.Forms.ComboBox()
        Me.PanelAdvControlSubSystem = New System.Windows.Forms.Panel()
        Me.PanelAdvSearchSubsystem = New System.Windows.Forms.Panel()
        Me.PictureBoxCloseSubsystem = New System.Windows.Forms.PictureBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelEditControlSubsystem = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Btn_CloseEditorSub = New System.Windows.Forms.PictureBox()
        Me.ToolStripSubSystem = New System.Windows.Forms.ToolStrip()
        Me.Btn_AddNewFolder_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.Btn_RenameFolder_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.Btn_DeleteFolder_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.tsbFolderSeperatorSubSystem = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbMoveUpFolderSubsystem = New System.Windows.Forms.ToolStripButton()
        Me.tsbMoveDownFolderSubsystem = New System.Windows.Forms.ToolStripButton()
        Me.Btn_EditSymbol_SubSymbol = New System.Windows.Forms.ToolStripButton()
        Me.Btn_DeleteSymbol_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.tsbsubsystemseperator = New System.Windows.Forms.ToolStripSeparator()
        Me.Btn_BuildnewSymbol_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.Btn_AddSubSymbol_SubSystem = New System.Windows.Forms.ToolStripButton()
        Me.AddNewFolderDrpDownSubSys = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbAddNewFolderSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbRenameFolderSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbDeleteFolderButSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewSubSysDrpDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbAddNewSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbBuildNewSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbAddDWGSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbEditSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbDeleteSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.PanelSubSystemLibrary = New System.Windows.Forms.Panel()
        Me.SplitContainerSubsysMainBottom = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerSubSysLibrary = New System.Windows.Forms.SplitContainer()
        Me.TreeViewSubSystem = New System.Windows.Forms.TreeView()
        Me.ListViewSusSystem = New HyDrawSymbolListView()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ChkBxSubSysExplode = New System.Windows.Forms.CheckBox()
        Me.PanelSubSystemLibManager = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.MetroTextBoxSubsysSearch = New MetroFramework.Controls.MetroTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LblSubSysSearchColapse = New System.Windows.Forms.Button()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.ButtonUpSubsystem = New System.Windows.Forms.Button()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.SplitContainerSubsysSearch = New System.Windows.Forms.SplitContainer()
        Me.LblSubsysNodata = New System.Windows.Forms.Label()
        Me.DGVSubSystem = New System.Windows.Forms.DataGridView()
        Me.HyDrawSubSysListViewSearch = New HyDrawSymbolListView()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.ChkSubSystemSearchExploded = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupLineSubsystem = New HyDrawControls.GroupLine()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LblSubSysSearchResultColapse = New System.Windows.Forms.Label()
        Me.PicCloseSubSysResult = New System.Windows.Forms.PictureBox()
        Me.PanelEditSubsysSearch = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Btn_CloseEditorSubSearch = New System.Windows.Forms.PictureBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.BtnEditSubsysFromSearch = New System.Windows.Forms.ToolStripButton()
        Me.BtnDeleteSubsysFromSearch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnAddSubsysFromSearch = New System.Windows.Forms.ToolStripButton()
        Me.ImageList4 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.EditImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStripFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddNewFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorCompFolder = New System.Windows.Forms.ToolStripSeparator()
        Me.ExpandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripSubSysModelProp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ViewModelPropSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripSubSys = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddNewFolderToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveUpToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseToolStripMenuItemSubSys = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.BtnEditMode = New System.Windows.Forms.ToolStripButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuListViewMenu.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabInsert.SuspendLayout()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelSearch.SuspendLayout()
        Me.PanelTopBottom.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.PanelInsideAdvanceSearch.SuspendLayout()
        Me.PanelModelCodeSearch.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.PanelTopSearch.SuspendLayout()
        Me.PanelAdvSearch.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEditControls.SuspendLayout()
        Me.Panel17.SuspendLayout()
        CType(Me.Btn_CloseEditMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbSymols.SuspendLayout()
        Me.PanelLibrary.SuspendLayout()
        Me.PanelInsideComponentLibrary.SuspendLayout()
        CType(Me.SplitContainerInsertComponent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerInsertComponent.Panel1.SuspendLayout()
        Me.SplitContainerInsertComponent.Panel2.SuspendLayout()
        Me.SplitContainerInsertComponent.SuspendLayout()
        CType(Me.SplitContainerLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerLibrary.Panel1.SuspendLayout()
        Me.SplitContainerLibrary.Panel2.SuspendLayout()
        Me.SplitContainerLibrary.SuspendLayout()
        Me.PanelInfo.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLSMenuView.SuspendLayout()
        Me.PanelReplaceChk.SuspendLayout()
        Me.PanelLibraryManage.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.PanelLibraryLabel.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.PanelSearchResult.SuspendLayout()
        CType(Me.SplitContainerSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSearch.Panel1.SuspendLayout()
        Me.SplitContainerSearch.Panel2.SuspendLayout()
        Me.SplitContainerSearch.SuspendLayout()
        CType(Me.DGVBaseModels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerLinkedSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerLinkedSymbol.Panel1.SuspendLayout()
        Me.SplitContainerLinkedSymbol.Panel2.SuspendLayout()
        Me.SplitContainerLinkedSymbol.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelReplaceSymbolBottm.SuspendLayout()
        CType(Me.DGVLinkedSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAvailableLinkedSymbol.SuspendLayout()
        Me.PanelAvlSymbols.SuspendLayout()
        Me.PanelSearchClose.SuspendLayout()
        CType(Me.PictureBoxClrSymbolSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEditControlsInSearch.SuspendLayout()
        Me.ToolStripEditInSearch.SuspendLayout()
        Me.Panel22.SuspendLayout()
        CType(Me.Btn_CloseEditModeInSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPort.SuspendLayout()
        Me.PanelPort.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.PanelConfigurePort.SuspendLayout()
        CType(Me.DataGridPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBoxCollapse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxExpand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpPreview.SuspendLayout()
        Me.PanelPortEdit.SuspendLayout()
        Me.Panel20.SuspendLayout()
        CType(Me.Btn_CloseEditorPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripPort.SuspendLayout()
        Me.TabSubstem.SuspendLayout()
        CType(Me.SplitContainerSubSystemMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSubSystemMain.Panel1.SuspendLayout()
        Me.SplitContainerSubSystemMain.Panel2.SuspendLayout()
        Me.SplitContainerSubSystemMain.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.PanelSubSystemSearch.SuspendLayout()
        Me.PanelSubSysModelCode.SuspendLayout()
        Me.PanelSubSysSrchBtm.SuspendLayout()
        Me.PanelSubsystemSearchCriteria.SuspendLayout()
        Me.PanelSubsystemTop.SuspendLayout()
        Me.PanelAdvControlSubSystem.SuspendLayout()
        Me.PanelAdvSearchSubsystem.SuspendLayout()
        CType(Me.PictureBoxCloseSubsystem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEditControlSubsystem.SuspendLayout()
        Me.Panel18.SuspendLayout()
        CType(Me.Btn_CloseEditorSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripSubSystem.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.PanelSubSystemLibrary.SuspendLayout()
        CType(Me.SplitContainerSubsysMainBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSubsysMainBottom.Panel1.SuspendLayout()
        Me.SplitContainerSubsysMainBottom.Panel2.SuspendLayout()
        Me.SplitContainerSubsysMainBottom.SuspendLayout()
        CType(Me.SplitContainerSubSysLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSubSysLibrary.Panel1.SuspendLayout()
        Me.SplitContainerSubSysLibrary.Panel2.SuspendLayout()
        Me.SplitContainerSubSysLibrary.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PanelSubSystemLibManager.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel23.SuspendLayout()
        CType(Me.SplitContainerSubsysSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerSubsysSearch.Panel1.SuspendLayout()
        Me.SplitContainerSubsysSearch.Panel2.SuspendLayout()
        Me.SplitContainerSubsysSearch.SuspendLayout()
        CType(Me.DGVSubSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel25.SuspendLayout()
        Me.Panel26.SuspendLayout()
        CType(Me.PicCloseSubSysResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEditSubsysSearch.SuspendLayout()
        Me.Panel24.SuspendLayout()
        CType(Me.Btn_CloseEditorSubSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.ContextMenuStripFolder.SuspendLayout()
        Me.ContextMenuStripSubSysModelProp.SuspendLayout()
        Me.ContextMenuStripSubSys.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.AccessibleName = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModelCodeToolStripMenu, Me.ModelFamilyToolStripMenu})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(203, 48)
        '
        'ModelCodeToolStripMenu
        '
        Me.ModelCodeToolStripMenu.AccessibleName = "ModelCodeToolStripMenu"
        Me.ModelCodeToolStripMenu.CheckOnClick = True
        Me.ModelCodeToolStripMenu.Name = "ModelCodeToolStripMenu"
        Me.ModelCodeToolStripMenu.Size = New System.Drawing.Size(202, 22)
        Me.ModelCodeToolStripMenu.Text = "Search for Model Code"
        '
        'ModelFamilyToolStripMenu
        '
        Me.ModelFamilyToolStripMenu.AccessibleName = "ModelFamilyToolStripMenu"
        Me.ModelFamilyToolStripMenu.CheckOnClick = True
        Me.ModelFamilyToolStripMenu.Name = "ModelFamilyToolStripMenu"
        Me.ModelFamilyToolStripMenu.Size = New System.Drawing.Size(202, 22)
        Me.ModelFamilyToolStripMenu.Text = "Search for Model Family"
        '
        'SplitButtonImages
        '
        Me.SplitButtonImages.ImageStream = CType(resources.GetObject("SplitButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SplitButtonImages.TransparentColor = System.Drawing.Color.Transparent
        Me.SplitButtonImages.Images.SetKeyName(0, "SplitButtonImage.gif")
        Me.SplitButtonImages.Images.SetKeyName(1, "SplitButtonHoverImage.gif")
        Me.SplitButtonImages.Images.SetKeyName(2, "SplitButtonClickedImage.gif")
        Me.SplitButtonImages.Images.SetKeyName(3, "SplitButtonDisabledImage.gif")
        '
        'ImageTab
        '
        Me.ImageTab.ImageStream = CType(resources.GetObject("ImageTab.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageTab.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageTab.Images.SetKeyName(0, "SymbolLibrary.ico")
        Me.ImageTab.Images.SetKeyName(1, "ExternalPortLibrary.ico")
        Me.ImageTab.Images.SetKeyName(2, "sub-system.ico")
        Me.ImageTab.Images.SetKeyName(3, "SearchSymbols.ico")
        Me.ImageTab.Images.SetKeyName(4, "components.ico")
        Me.ImageTab.Images.SetKeyName(5, "external-port.ico")
        Me.ImageTab.Images.SetKeyName(6, "portNew.ico")
        Me.ImageTab.Images.SetKeyName(7, "subsysNew.ico")
        Me.ImageTab.Images.SetKeyName(8, "symbolNew.ico")
        Me.ImageTab.Images.SetKeyName(9, "port.ico")
        Me.ImageTab.Images.SetKeyName(10, "subsys.ico")
        Me.ImageTab.Images.SetKeyName(11, "symbol.ico")
        Me.ImageTab.Images.SetKeyName(12, "Port-v170530.ico")
        Me.ImageTab.Images.SetKeyName(13, "SubSys-v170530.ico")
        Me.ImageTab.Images.SetKeyName(14, "Symbol-v170530.ico")
        Me.ImageTab.Images.SetKeyName(15, "Symbol-v170530_1.bmp")
        Me.ImageTab.Images.SetKeyName(16, "Clear-Search-v170530.ico")
        Me.ImageTab.Images.SetKeyName(17, "Port-v170530_1.bmp")
        Me.ImageTab.Images.SetKeyName(18, "Search-v170530.ico")
        Me.ImageTab.Images.SetKeyName(19, "SubSys-v170530_1.bmp")
        Me.ImageTab.Images.SetKeyName(20, "Port-1.bmp")
        Me.ImageTab.Images.SetKeyName(21, "SubSys-1.bmp")
        Me.ImageTab.Images.SetKeyName(22, "Port-2.bmp")
        Me.ImageTab.Images.SetKeyName(23, "SubSys-2.bmp")
        Me.ImageTab.Images.SetKeyName(24, "Symbol-2.bmp")
        Me.ImageTab.Images.SetKeyName(25, "Port-v170531.ico")
        Me.ImageTab.Images.SetKeyName(26, "SubSys-v170531.ico")
        Me.ImageTab.Images.SetKeyName(27, "Symbol-v170531.ico")
        Me.ImageTab.Images.SetKeyName(28, "Port-v170531.png")
        Me.ImageTab.Images.SetKeyName(29, "SubSys-v170531.png")
        Me.ImageTab.Images.SetKeyName(30, "Symbol-v170531.png")
        Me.ImageTab.Images.SetKeyName(31, "SubSys-v170531.png")
        Me.ImageTab.Images.SetKeyName(32, "Port-v170531.png")
        '
        'ContextMenuListViewMenu
        '
        Me.ContextMenuListViewMenu.AccessibleName = "ContextMenuListViewMenu"
        Me.ContextMenuListViewMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuListViewMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SearchCompModelCodeToolStripMenu, Me.ViewModelPropToolStripViewData, Me.ViewDataSheetToolStripMenuItem})
        Me.ContextMenuListViewMenu.Name = "ContextMenuStrip1"
        Me.ContextMenuListViewMenu.Size = New System.Drawing.Size(196, 70)
        '
        'SearchCompModelCodeToolStripMenu
        '
        Me.SearchCompModelCodeToolStripMenu.AccessibleName = "SearchCompModelCodeToolStripMenu"
        Me.SearchCompModelCodeToolStripMenu.Name = "SearchCompModelCodeToolStripMenu"
        Me.SearchCompModelCodeToolStripMenu.Size = New System.Drawing.Size(195, 22)
        Me.SearchCompModelCodeToolStripMenu.Text = "Search for Model Code"
        '
        'ViewModelPropToolStripViewData
        '
        Me.ViewModelPropToolStripViewData.AccessibleName = "ViewModelPropToolStripViewData"
        Me.ViewModelPropToolStripViewData.Name = "ViewModelPropToolStripViewData"
        Me.ViewModelPropToolStripViewData.Size = New System.Drawing.Size(195, 22)
        Me.ViewModelPropToolStripViewData.Text = "View Model Properties"
        '
        'ViewDataSheetToolStripMenuItem
        '
        Me.ViewDataSheetToolStripMenuItem.AccessibleName = "ViewDataSheetToolStripMenuItem"
        Me.ViewDataSheetToolStripMenuItem.Name = "ViewDataSheetToolStripMenuItem"
        Me.ViewDataSheetToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.ViewDataSheetToolStripMenuItem.Text = "View Data Sheet"
        '
        'Panel7
        '
        Me.Panel7.AccessibleName = "Panel7"
        Me.Panel7.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel7.Controls.Add(Me.LblHelp)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 545)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(356, 30)
        Me.Panel7.TabIndex = 6
        '
        'LblHelp
        '
        Me.LblHelp.AccessibleName = "LblHelp"
        Me.LblHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHelp.Location = New System.Drawing.Point(6, 4)
        Me.LblHelp.Name = "LblHelp"
        Me.LblHelp.Size = New System.Drawing.Size(342, 22)
        Me.LblHelp.TabIndex = 0
        Me.LblHelp.Text = "HELP"
        Me.LblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleName = "TabControl1"
        Me.TabControl1.Controls.Add(Me.TabInsert)
        Me.TabControl1.Controls.Add(Me.TabPort)
        Me.TabControl1.Controls.Add(Me.TabSubstem)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ImageList = Me.ImageList4
        Me.TabControl1.ItemSize = New System.Drawing.Size(32, 21)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(2, 3)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(356, 545)
        Me.TabControl1.TabIndex = 7
        '
        'TabInsert
        '
        Me.TabInsert.AccessibleName = "TabInsert"
        Me.TabInsert.BackColor = System.Drawing.Color.Transparent
        Me.TabInsert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabInsert.Controls.Add(Me.SplitContainerMain)
        Me.TabInsert.Controls.Add(Me.Panel4)
        Me.TabInsert.ImageIndex = 2
        Me.TabInsert.Location = New System.Drawing.Point(4, 25)
        Me.TabInsert.Margin = New System.Windows.Forms.Padding(2)
        Me.TabInsert.Name = "TabInsert"
        Me.TabInsert.Padding = New System.Windows.Forms.Padding(2)
        Me.TabInsert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabInsert.Size = New System.Drawing.Size(348, 516)
        Me.TabInsert.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TabInsert, "Component Library")
        Me.TabInsert.ToolTipText = "Component Library"
        Me.TabInsert.UseVisualStyleBackColor = True
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.AccessibleName = "SplitContainerMain"
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.IsSplitterFixed = True
        Me.SplitContainerMain.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        Me.SplitContainerMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.PanelTop)
        Me.SplitContainerMain.Panel1Collapsed = True
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.Controls.Add(Me.PanelLibrary)
        Me.SplitContainerMain.Size = New System.Drawing.Size(344, 512)
        Me.SplitContainerMain.SplitterDistance = 25
        Me.SplitContainerMain.TabIndex = 161
        '
        'PanelTop
        '
        Me.PanelTop.AccessibleName = "PanelTop"
        Me.PanelTop.Controls.Add(Me.PanelSearch)
        Me.PanelTop.Controls.Add(Me.PanelTopSearch)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(150, 25)
        Me.PanelTop.TabIndex = 22
        '
        'PanelSearch
        '
        Me.PanelSearch.AccessibleName = "PanelSearch"
        Me.PanelSearch.AutoScroll = True
        Me.PanelSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSearch.Controls.Add(Me.PanelTopBottom)
        Me.PanelSearch.Controls.Add(Me.PanelInsideAdvanceSearch)
        Me.PanelSearch.Controls.Add(Me.PanelModelCodeSearch)
        Me.PanelSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSearch.Location = New System.Drawing.Point(0, 84)
        Me.PanelSearch.Name = "PanelSearch"
        Me.PanelSearch.Size = New System.Drawing.Size(150, 0)
        Me.PanelSearch.TabIndex = 170
        '
        'PanelTopBottom
        '
        Me.PanelTopBottom.AccessibleName = "PanelTopBottom"
        Me.PanelTopBottom.Controls.Add(Me.Panel16)
        Me.PanelTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopBottom.Location = New System.Drawing.Point(0, 270)
        Me.PanelTopBottom.Name = "PanelTopBottom"
        Me.PanelTopBottom.Size = New System.Drawing.Size(148, 29)
        Me.PanelTopBottom.TabIndex = 192
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.BtnSearch)
        Me.Panel16.Controls.Add(Me.BtnClear)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(148, 29)
        Me.Panel16.TabIndex = 1
        '
        'BtnSearch
        '
        Me.BtnSearch.AccessibleName = "BtnSearch"
        Me.BtnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSearch.Enabled = False
        Me.BtnSearch.Location = New System.Drawing.Point(67, 2)
        Me.BtnSearch.Name = "BtnSearch"
        Me.BtnSearch.Size = New System.Drawing.Size(75, 25)
        Me.BtnSearch.TabIndex = 0
        Me.BtnSearch.Text = "Search"
        Me.BtnSearch.UseVisualStyleBackColor = True
        '
        'BtnClear
        '
        Me.BtnClear.AccessibleName = "BtnClear"
        Me.BtnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClear.Location = New System.Drawing.Point(-12, 2)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(75, 25)
        Me.BtnClear.TabIndex = 0
        Me.BtnClear.Text = "Reset"
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'PanelInsideAdvanceSearch
        '
        Me.PanelInsideAdvanceSearch.AccessibleName = "PanelInsideAdvanceSearch"
        Me.PanelInsideAdvanceSearch.AutoScroll = True
        Me.PanelInsideAdvanceSearch.AutoSize = True
        Me.PanelInsideAdvanceSearch.Controls.Add(Me.TextParameterTest)
        Me.PanelInsideAdvanceSearch.Controls.Add(Me.LblParameterTest)
        Me.PanelInsideAdvanceSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInsideAdvanceSearch.Location = New System.Drawing.Point(0, 243)
        Me.PanelInsideAdvanceSearch.Name = "PanelInsideAdvanceSearch"
        Me.PanelInsideAdvanceSearch.Size = New System.Drawing.Size(148, 27)
        Me.PanelInsideAdvanceSearch.TabIndex = 215
        '
        'TextParameterTest
        '
        Me.TextParameterTest.AccessibleName = "TextParameterTest"
        Me.TextParameterTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextParameterTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextParameterTest.Enabled = False
        Me.TextParameterTest.Location = New System.Drawing.Point(199, 3)
        Me.TextParameterTest.Name = "TextParameterTest"
        Me.TextParameterTest.Size = New System.Drawing.Size(0, 21)
        Me.TextParameterTest.TabIndex = 0
        Me.TextParameterTest.Visible = False
        '
        'LblParameterTest
        '
        Me.LblParameterTest.AccessibleName = "LblParameterTest"
        Me.LblParameterTest.AutoSize = True
        Me.LblParameterTest.BackColor = System.Drawing.SystemColors.Window
        Me.LblParameterTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblParameterTest.Location = New System.Drawing.Point(5, 6)
        Me.LblParameterTest.Name = "LblParameterTest"
        Me.LblParameterTest.Size = New System.Drawing.Size(33, 13)
        Me.LblParameterTest.TabIndex = 25
        Me.LblParameterTest.Text = "None"
        Me.LblParameterTest.Visible = False
        '
        'PanelModelCodeSearch
        '
        Me.PanelModelCodeSearch.AccessibleName = "PanelModelCodeSearch"
        Me.PanelModelCodeSearch.Controls.Add(Me.Panel14)
        Me.PanelModelCodeSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelModelCodeSearch.Location = New System.Drawing.Point(0, 0)
        Me.PanelModelCodeSearch.Name = "PanelModelCodeSearch"
        Me.PanelModelCodeSearch.Size = New System.Drawing.Size(148, 243)
        Me.PanelModelCodeSearch.TabIndex = 214
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.rbLocalComponentData)
        Me.Panel14.Controls.Add(Me.rbVESTOnlineData)
        Me.Panel14.Controls.Add(Me.CombCompType)
        Me.Panel14.Controls.Add(Me.CombCompGroup)
        Me.Panel14.Controls.Add(Me.CheckedComboBoxManufacturer)
        Me.Panel14.Controls.Add(Me.TextModelCode)
        Me.Panel14.Controls.Add(Me.cmbApplication)
        Me.Panel14.Controls.Add(Me.lblManufacturer)
        Me.Panel14.Controls.Add(Me.LblCompGroup)
        Me.Panel14.Controls.Add(Me.LblCompType)
        Me.Panel14.Controls.Add(Me.LblModelCode)
        Me.Panel14.Controls.Add(Me.Label2)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(148, 243)
        Me.Panel14.TabIndex = 225
        '
        'rbLocalComponentData
        '
        Me.rbLocalComponentData.AccessibleName = "rbLocalComponentData"
        Me.rbLocalComponentData.AutoSize = True
        Me.rbLocalComponentData.Checked = True
        Me.rbLocalComponentData.Location = New System.Drawing.Point(3, 5)
        Me.rbLocalComponentData.Name = "rbLocalComponentData"
        Me.rbLocalComponentData.Size = New System.Drawing.Size(111, 17)
        Me.rbLocalComponentData.TabIndex = 0
        Me.rbLocalComponentData.TabStop = True
        Me.rbLocalComponentData.Text = "My local database"
        Me.rbLocalComponentData.UseVisualStyleBackColor = True
        '
        'rbVESTOnlineData
        '
        Me.rbVESTOnlineData.AccessibleName = "rbVESTOnlineData"
        Me.rbVESTOnlineData.AutoSize = True
        Me.rbVESTOnlineData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbVESTOnlineData.Location = New System.Drawing.Point(182, 5)
        Me.rbVESTOnlineData.Name = "rbVESTOnlineData"
        Me.rbVESTOnlineData.Size = New System.Drawing.Size(132, 18)
        Me.rbVESTOnlineData.TabIndex = 2
        Me.rbVESTOnlineData.Text = "PartsCatalog.example"
        Me.rbVESTOnlineData.UseVisualStyleBackColor = True
        '
        'CombCompType
        '
        Me.CombCompType.AccessibleName = "CombCompType"
        Me.CombCompType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombCompType.BackColor = System.Drawing.SystemColors.Window
        Me.CombCompType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombCompType.FormattingEnabled = True
        Me.CombCompType.Location = New System.Drawing.Point(5, 219)
        Me.CombCompType.Name = "CombCompType"
        Me.CombCompType.Size = New System.Drawing.Size(137, 21)
        Me.CombCompType.TabIndex = 5
        '
        'CombCompGroup
        '
        Me.CombCompGroup.AccessibleName = "CombCompGroup"
        Me.CombCompGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombCompGroup.BackColor = System.Drawing.SystemColors.Window
        Me.CombCompGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombCompGroup.FormattingEnabled = True
        Me.CombCompGroup.Location = New System.Drawing.Point(5, 174)
        Me.CombCompGroup.Name = "CombCompGroup"
        Me.CombCompGroup.Size = New System.Drawing.Size(137, 21)
        Me.CombCompGroup.TabIndex = 4
        '
        'CheckedComboBoxManufacturer
        '
        Me.CheckedComboBoxManufacturer.AccessibleName = "CheckedComboBoxManufacturer"
        Me.CheckedComboBoxManufacturer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckedComboBoxManufacturer.CheckOnClick = True
        Me.CheckedComboBoxManufacturer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CheckedComboBoxManufacturer.DropDownHeight = 1
        Me.CheckedComboBoxManufacturer.FormattingEnabled = True
        Me.CheckedComboBoxManufacturer.IntegralHeight = False
        Me.CheckedComboBoxManufacturer.Location = New System.Drawing.Point(5, 128)
        Me.CheckedComboBoxManufacturer.Name = "CheckedComboBoxManufacturer"
        Me.CheckedComboBoxManufacturer.Size = New System.Drawing.Size(137, 21)
        Me.CheckedComboBoxManufacturer.TabIndex = 3
        Me.CheckedComboBoxManufacturer.ValueSeparator = ";"
        '
        'TextModelCode
        '
        Me.TextModelCode.AccessibleName = "TextModelCode"
        Me.TextModelCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextModelCode.Location = New System.Drawing.Point(5, 86)
        Me.TextModelCode.Name = "TextModelCode"
        Me.TextModelCode.Size = New System.Drawing.Size(137, 20)
        Me.TextModelCode.TabIndex = 2
        '
        'cmbApplication
        '
        Me.cmbApplication.AccessibleName = "cmbApplication"
        Me.cmbApplication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbApplication.DisplayMember = "1"
        Me.cmbApplication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbApplication.FormattingEnabled = True
        Me.cmbApplication.Location = New System.Drawing.Point(5, 44)
        Me.cmbApplication.Name = "cmbApplication"
        Me.cmbApplication.Size = New System.Drawing.Size(137, 21)
        Me.cmbApplication.TabIndex = 1
        Me.cmbApplication.Tag = ""
        Me.cmbApplication.ValueMember = "0"
        '
        'lblManufacturer
        '
        Me.lblManufacturer.AccessibleName = "lblManufacturer"
        Me.lblManufacturer.AutoSize = True
        Me.lblManufacturer.BackColor = System.Drawing.SystemColors.Window
        Me.lblManufacturer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblManufacturer.Location = New System.Drawing.Point(6, 113)
        Me.lblManufacturer.Name = "lblManufacturer"
        Me.lblManufacturer.Size = New System.Drawing.Size(70, 13)
        Me.lblManufacturer.TabIndex = 223
        Me.lblManufacturer.Text = "Manufacturer"
        '
        'LblCompGroup
        '
        Me.LblCompGroup.AccessibleName = "LblCompGroup"
        Me.LblCompGroup.AutoSize = True
        Me.LblCompGroup.BackColor = System.Drawing.SystemColors.Window
        Me.LblCompGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblCompGroup.Location = New System.Drawing.Point(7, 157)
        Me.LblCompGroup.Name = "LblCompGroup"
        Me.LblCompGroup.Size = New System.Drawing.Size(93, 13)
        Me.LblCompGroup.TabIndex = 214
        Me.LblCompGroup.Text = "Component Group"
        '
        'LblCompType
        '
        Me.LblCompType.AccessibleName = "LblCompType"
        Me.LblCompType.AutoSize = True
        Me.LblCompType.BackColor = System.Drawing.SystemColors.Window
        Me.LblCompType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblCompType.Location = New System.Drawing.Point(7, 202)
        Me.LblCompType.Name = "LblCompType"
        Me.LblCompType.Size = New System.Drawing.Size(88, 13)
        Me.LblCompType.TabIndex = 215
        Me.LblCompType.Text = "Component Type"
        '
        'LblModelCode
        '
        Me.LblModelCode.AccessibleName = "LblModelCode"
        Me.LblModelCode.AutoSize = True
        Me.LblModelCode.BackColor = System.Drawing.SystemColors.Window
        Me.LblModelCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblModelCode.Location = New System.Drawing.Point(6, 70)
        Me.LblModelCode.Name = "LblModelCode"
        Me.LblModelCode.Size = New System.Drawing.Size(64, 13)
        Me.LblModelCode.TabIndex = 223
        Me.LblModelCode.Text = "Model Code"
        Me.LblModelCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AccessibleName = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(7, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 224
        Me.Label2.Text = "Application"
        '
        'PanelTopSearch
        '
        Me.PanelTopSearch.AccessibleName = "PanelTopSearch"
        Me.PanelTopSearch.AutoSize = True
        Me.PanelTopSearch.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelTopSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PanelTopSearch.Controls.Add(Me.PanelAdvSearch)
        Me.PanelTopSearch.Controls.Add(Me.PanelEditControls)
        Me.PanelTopSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopSearch.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopSearch.Name = "PanelTopSearch"
        Me.PanelTopSearch.Size = New System.Drawing.Size(150, 84)
        Me.PanelTopSearch.TabIndex = 167
        '
        'PanelAdvSearch
        '
        Me.PanelAdvSearch.AccessibleName = "PanelAdvSearch"
        Me.PanelAdvSearch.Controls.Add(Me.PictureBox2)
        Me.PanelAdvSearch.Controls.Add(Me.BlbAdvSearch)
        Me.PanelAdvSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAdvSearch.Location = New System.Drawing.Point(0, 60)
        Me.PanelAdvSearch.Name = "PanelAdvSearch"
        Me.PanelAdvSearch.Size = New System.Drawing.Size(150, 24)
        Me.PanelAdvSearch.TabIndex = 225
        '
        'PictureBox2
        '
        Me.PictureBox2.AccessibleName = "PictureBoxClose"
        Me.PictureBox2.BackColor = System.Drawing.Color.AliceBlue
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.InitialImage = CType(resources.GetObject("PictureBox2.InitialImage"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(127, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(23, 24)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox2, "Close Advanced search")
        '
        'BlbAdvSearch
        '
        Me.BlbAdvSearch.AccessibleName = "BlbAdvSearch"
        Me.BlbAdvSearch.AutoSize = True
        Me.BlbAdvSearch.Dock = System.Windows.Forms.DockStyle.Left
        Me.BlbAdvSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BlbAdvSearch.Location = New System.Drawing.Point(0, 0)
        Me.BlbAdvSearch.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.BlbAdvSearch.Name = "BlbAdvSearch"
        Me.BlbAdvSearch.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.BlbAdvSearch.Size = New System.Drawing.Size(106, 17)
        Me.BlbAdvSearch.TabIndex = 0
        Me.BlbAdvSearch.Text = "Advanced search"
        '
        'PanelEditControls
        '
        Me.PanelEditControls.AccessibleName = "PanelEditControls"
        Me.PanelEditControls.BorderColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PanelEditControls.Controls.Add(Me.Panel17)
        Me.PanelEditControls.Controls.Add(Me.tbSymols)
        Me.PanelEditControls.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEditControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelEditControls.Name = "PanelEditControls"
        Me.PanelEditControls.Size = New System.Drawing.Size(150, 60)
        Me.PanelEditControls.TabIndex = 226
        '
        'Panel17
        '
        Me.Panel17.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel17.Controls.Add(Me.Btn_CloseEditMode)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel17.Location = New System.Drawing.Point(127, 0)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(23, 60)
        Me.Panel17.TabIndex = 18
        '
        'Btn_CloseEditMode
        '
        Me.Btn_CloseEditMode.AccessibleName = "Btn_CloseEditMode"
        Me.Btn_CloseEditMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Btn_CloseEditMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_CloseEditMode.Image = CType(resources.GetObject("Btn_CloseEditMode.Image"), System.Drawing.Image)
        Me.Btn_CloseEditMode.InitialImage = CType(resources.GetObject("Btn_CloseEditMode.InitialImage"), System.Drawing.Image)
        Me.Btn_CloseEditMode.Location = New System.Drawing.Point(0, 0)
        Me.Btn_CloseEditMode.Name = "Btn_CloseEditMode"
        Me.Btn_CloseEditMode.Size = New System.Drawing.Size(23, 24)
        Me.Btn_CloseEditMode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Btn_CloseEditMode.TabIndex = 3
        Me.Btn_CloseEditMode.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Btn_CloseEditMode, "Close Library Editor")
        '
        'tbSymols
        '
        Me.tbSymols.AccessibleName = "tbSymols"
        Me.tbSymols.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.tbSymols.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSymols.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbSymols.ImageScalingSize = New System.Drawing.Size(20, 20)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
