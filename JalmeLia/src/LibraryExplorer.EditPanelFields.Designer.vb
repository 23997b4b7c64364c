Imports HydrawCAD_Settings
Imports MetroFramework.Controls
Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PanelEditControlSubsystem As System.Windows.Forms.Panel
    Friend WithEvents LblSubSysSearchColapse As Button
    Friend WithEvents tsbFolderSeperatorSubSystem As ToolStripSeparator
    Friend WithEvents tsbMoveUpFolderSubsystem As ToolStripButton
    Friend WithEvents tsbMoveDownFolderSubsystem As ToolStripButton
    Friend WithEvents Button1 As Button
    Friend WithEvents MoveUpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveUpToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItemSubSys As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsbsubsystemseperator As ToolStripSeparator
    Private WithEvents MetroTextBoxSubsysSearch As MetroTextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Panel5 As Panel
    Friend WithEvents GrpPreview As Panel
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel13 As Panel
    Friend WithEvents Panel16 As Panel
    Friend WithEvents Panel14 As Panel
    Friend WithEvents Panel17 As Panel
    Friend WithEvents Btn_CloseEditMode As PictureBox
    Friend WithEvents Panel18 As Panel
    Friend WithEvents Btn_CloseEditorSub As PictureBox
    Friend WithEvents Panel20 As Panel
    Friend WithEvents Btn_CloseEditorPort As PictureBox
    Friend WithEvents Panel21 As Panel
    Friend WithEvents PanelEditControlsInSearch As LightBorderPanel
    Friend WithEvents Panel22 As Panel
    Friend WithEvents Btn_CloseEditModeInSearch As PictureBox
    Friend WithEvents ToolStripEditInSearch As ToolStrip
    Friend WithEvents BtnEditSymbolFromSearch As ToolStripButton
    Friend WithEvents BtnDeleteSymbolFromSearch As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents PanelEditSubsysSearch As Panel
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents BtnEditSubsysFromSearch As ToolStripButton
    Friend WithEvents BtnDeleteSubsysFromSearch As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents BtnAddSubsysFromSearch As ToolStripButton
    Friend WithEvents Panel24 As Panel
    Friend WithEvents Btn_CloseEditorSubSearch As PictureBox
    Friend WithEvents Panel27 As Panel
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
