Imports VESTDataConnection

Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents DGVBaseModels As SafeDataGridView
    Friend WithEvents LblLibraryColapse As Label
    Friend WithEvents PanelTopSearch As Panel
    Friend WithEvents LblSearch As Label
    Friend WithEvents PanelSearch As Panel
    Friend WithEvents PanelInsideAdvanceSearch As Panel
    Friend WithEvents LblParameterTest As Label
    Friend WithEvents TextParameterTest As ComboBox
    Friend WithEvents PanelModelCodeSearch As Panel
    Friend WithEvents CombCompType As ComboBox
    Friend WithEvents CombCompGroup As ComboBox
    Friend WithEvents TextModelCode As TextBox
    Friend WithEvents rbLocalComponentData As RadioButton
    Friend WithEvents rbVESTOnlineData As RadioButton
    Friend WithEvents LblCompType As Label
    Friend WithEvents LblCompGroup As Label
    Friend WithEvents PanelTopBottom As Panel
    Friend WithEvents BtnSearch As Button
    Friend WithEvents BtnClear As Button
    Friend WithEvents lblManufacturer As Label
    Friend WithEvents ContextMenuStripSubSysModelProp As ContextMenuStrip
    Friend WithEvents ViewModelPropSubSys As ToolStripMenuItem
    Friend WithEvents ContextMenuStripSubSys As ContextMenuStrip
    Friend WithEvents AddNewFolderToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents ExpandToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents CollapseToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents ButtonUpSubsystem As Button
    Friend WithEvents PanelSubSysModelCode As Panel
    Friend WithEvents Label13 As Label
    Friend WithEvents CombStackCategory As ComboBox
    Friend WithEvents TxtSubSystemModelCode As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents LblSubsysType As Label
    Friend WithEvents ChkReplaceSymbol As CheckBox
    Friend WithEvents TreeViewComponent As TreeView
    Friend WithEvents ImageList3 As ImageList
    Friend WithEvents LblSearchModel As Label
    Friend WithEvents SplitContainerLinkedSymbol As SplitContainer
End Class
