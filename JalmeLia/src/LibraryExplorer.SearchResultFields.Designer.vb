Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents DGVLinkedSymbol As SafeDataGridView
    Friend WithEvents PanelAvailableLinkedSymbol As Panel
    Friend WithEvents LblAvLinkedSymbolColapse As Label
    Friend WithEvents LblAvLinkedData As Label
    Friend WithEvents PanelAvlSymbols As Panel
    Friend WithEvents LblAvlSymbolColapse As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents LsSearchedSymbol As HyDrawSymbolListView
    Friend WithEvents PanelReplaceSymbolBottm As Panel
    Friend WithEvents chkReplaceByModel As CheckBox
    Friend WithEvents ToolStripSeparatorCompFolder As ToolStripSeparator
    Friend WithEvents ImageList4 As ImageList
    Friend WithEvents LblSubSysSearchResultColapse As Label
    Friend WithEvents DGVSubSystem As DataGridView
    Friend WithEvents LblSubsysNodata As Label
    Friend WithEvents cmbApplication As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextParameter1Com As ComboBox
    Friend WithEvents PanelLibraryLabel As Panel
    Friend WithEvents LblModelCode As Label
    Friend WithEvents CheckedComboBoxManufacturer As VESTCheckComboBox.CheckedComboBox
    Friend WithEvents CombStackManufacturer As VESTCheckComboBox.CheckedComboBox
    Friend WithEvents PanelSubsystemTop As Panel
    Friend WithEvents PanelSubsystemSearchCriteria As Panel
    Friend WithEvents LblStackParameterTest As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ToolTip2 As ToolTip
    Private WithEvents MetroTextBoxCompSearch As MetroFramework.Controls.MetroTextBox
End Class
