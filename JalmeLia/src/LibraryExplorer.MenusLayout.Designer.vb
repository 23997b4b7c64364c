Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Geometry

Imports HydrawCAD.Connection
Imports HyDrawCAD.PropertyManager
Imports HydrawCAD.CommonDatamanager
Imports HydrawCAD.Settings
Imports HydrawCAD.CommonFunctions
Imports HyDrawCAD.AddSymbolXRefGeneric
Imports HyDrawCAD.SymbolEditor
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports HyDrawCAD.InsertSymbol

Imports VestLocalization
Imports System.Resources

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryExplorer))
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.AccessibleName = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Image = CType(resources.GetObject("MoveUpToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MoveUpToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Image = CType(resources.GetObject("MoveDownToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MoveDownToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MoveDownToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        '
        'ToolStripSeparatorCompFolder
        '
        Me.ToolStripSeparatorCompFolder.AccessibleName = "ToolStripSeparatorCompFolder"
        Me.ToolStripSeparatorCompFolder.Name = "ToolStripSeparatorCompFolder"
        Me.ToolStripSeparatorCompFolder.Size = New System.Drawing.Size(147, 6)
        '
        'ExpandToolStripMenuItem
        '
        Me.ExpandToolStripMenuItem.AccessibleName = "ExpandToolStripMenuItem"
        Me.ExpandToolStripMenuItem.Name = "ExpandToolStripMenuItem"
        Me.ExpandToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.ExpandToolStripMenuItem.Text = "Expand All"
        '
        'CollapseToolStripMenuItem
        '
        Me.CollapseToolStripMenuItem.AccessibleName = "CollapseToolStripMenuItem"
        Me.CollapseToolStripMenuItem.Name = "CollapseToolStripMenuItem"
        Me.CollapseToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.CollapseToolStripMenuItem.Text = "Collapse All"
        '
        'UpdateToolStripMenuItem
        '
        Me.UpdateToolStripMenuItem.AccessibleName = "UpdateToolStripMenuItem"
        Me.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem"
        Me.UpdateToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.UpdateToolStripMenuItem.Text = "Update Ext/Int"
        Me.UpdateToolStripMenuItem.Visible = False
        '
        'ContextMenuStripSubSysModelProp
        '
        Me.ContextMenuStripSubSysModelProp.AccessibleName = "ContextMenuStripSubSysModelProp"
        Me.ContextMenuStripSubSysModelProp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewModelPropSubSys})
        Me.ContextMenuStripSubSysModelProp.Name = "ContextMenuStripSubSysModelProp"
        Me.ContextMenuStripSubSysModelProp.Size = New System.Drawing.Size(259, 26)
        '
        'ViewModelPropSubSys
        '
        Me.ViewModelPropSubSys.AccessibleName = "ViewModelPropSubSys"
        Me.ViewModelPropSubSys.Name = "ViewModelPropSubSys"
        Me.ViewModelPropSubSys.Size = New System.Drawing.Size(258, 22)
        Me.ViewModelPropSubSys.Text = "View Sub-System Model Properties"
        '
        'ContextMenuStripSubSys
        '
        Me.ContextMenuStripSubSys.AccessibleName = "ContextMenuStripSubSys"
        Me.ContextMenuStripSubSys.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewFolderToolStripMenuItemSubSys, Me.RenameToolStripMenuItemSubSys, Me.DeleteToolStripMenuItemSubSys, Me.MoveUpToolStripMenuItemSubSys, Me.MoveDownToolStripMenuItemSubSys, Me.ExpandToolStripMenuItemSubSys, Me.CollapseToolStripMenuItemSubSys})
        Me.ContextMenuStripSubSys.Name = "ContextMenuStripSubSys"
        Me.ContextMenuStripSubSys.Size = New System.Drawing.Size(137, 158)
        '
        'AddNewFolderToolStripMenuItemSubSys
        '
        Me.AddNewFolderToolStripMenuItemSubSys.AccessibleName = "AddNewFolderToolStripMenuItemSubSys"
        Me.AddNewFolderToolStripMenuItemSubSys.Image = CType(resources.GetObject("AddNewFolderToolStripMenuItemSubSys.Image"), System.Drawing.Image)
        Me.AddNewFolderToolStripMenuItemSubSys.Name = "AddNewFolderToolStripMenuItemSubSys"
        Me.AddNewFolderToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.AddNewFolderToolStripMenuItemSubSys.Text = "Add New "
        '
        'RenameToolStripMenuItemSubSys
        '
        Me.RenameToolStripMenuItemSubSys.AccessibleName = "RenameToolStripMenuItemSubSys"
        Me.RenameToolStripMenuItemSubSys.Image = CType(resources.GetObject("RenameToolStripMenuItemSubSys.Image"), System.Drawing.Image)
        Me.RenameToolStripMenuItemSubSys.Name = "RenameToolStripMenuItemSubSys"
        Me.RenameToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.RenameToolStripMenuItemSubSys.Text = "Rename"
        '
        'DeleteToolStripMenuItemSubSys
        '
        Me.DeleteToolStripMenuItemSubSys.AccessibleName = "DeleteToolStripMenuItemSubSys"
        Me.DeleteToolStripMenuItemSubSys.Image = CType(resources.GetObject("DeleteToolStripMenuItemSubSys.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItemSubSys.Name = "DeleteToolStripMenuItemSubSys"
        Me.DeleteToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.DeleteToolStripMenuItemSubSys.Text = "Delete"
        '
        'MoveUpToolStripMenuItemSubSys
        '
        Me.MoveUpToolStripMenuItemSubSys.AccessibleName = "MoveUpToolStripMenuItemSubSys"
        Me.MoveUpToolStripMenuItemSubSys.Image = CType(resources.GetObject("MoveUpToolStripMenuItemSubSys.Image"), System.Drawing.Image)
        Me.MoveUpToolStripMenuItemSubSys.Name = "MoveUpToolStripMenuItemSubSys"
        Me.MoveUpToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.MoveUpToolStripMenuItemSubSys.Text = "MoveUp"
        '
        'MoveDownToolStripMenuItemSubSys
        '
        Me.MoveDownToolStripMenuItemSubSys.AccessibleName = "MoveDownToolStripMenuItemSubSys"
        Me.MoveDownToolStripMenuItemSubSys.Image = CType(resources.GetObject("MoveDownToolStripMenuItemSubSys.Image"), System.Drawing.Image)
        Me.MoveDownToolStripMenuItemSubSys.Name = "MoveDownToolStripMenuItemSubSys"
        Me.MoveDownToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.MoveDownToolStripMenuItemSubSys.Text = "MoveDown"
        '
        'ExpandToolStripMenuItemSubSys
        '
        Me.ExpandToolStripMenuItemSubSys.AccessibleName = "ExpandToolStripMenuItemSubSys"
        Me.ExpandToolStripMenuItemSubSys.Name = "ExpandToolStripMenuItemSubSys"
        Me.ExpandToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.ExpandToolStripMenuItemSubSys.Text = "Expand All"
        '
        'CollapseToolStripMenuItemSubSys
        '
        Me.CollapseToolStripMenuItemSubSys.AccessibleName = "CollapseToolStripMenuItemSubSys"
        Me.CollapseToolStripMenuItemSubSys.Name = "CollapseToolStripMenuItemSubSys"
        Me.CollapseToolStripMenuItemSubSys.Size = New System.Drawing.Size(136, 22)
        Me.CollapseToolStripMenuItemSubSys.Text = "Collapse All"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnEditMode})
        Me.ToolStrip1.Location = New System.Drawing.Point(322, -2)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(31, 28)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'BtnEditMode
        '
        Me.BtnEditMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnEditMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnEditMode.Image = CType(resources.GetObject("BtnEditMode.Image"), System.Drawing.Image)
        Me.BtnEditMode.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnEditMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnEditMode.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnEditMode.Name = "BtnEditMode"
        Me.BtnEditMode.Size = New System.Drawing.Size(28, 28)
        Me.BtnEditMode.Text = "Edit Mode"
        Me.BtnEditMode.ToolTipText = "Open Library Editor"
        '
        'LibraryExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel7)
        Me.Name = "LibraryExplorer"
        Me.Size = New System.Drawing.Size(356, 575)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuListViewMenu.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabInsert.ResumeLayout(False)
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTop.PerformLayout()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.PanelTopBottom.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.PanelInsideAdvanceSearch.ResumeLayout(False)
        Me.PanelInsideAdvanceSearch.PerformLayout()
        Me.PanelModelCodeSearch.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.PanelTopSearch.ResumeLayout(False)
        Me.PanelAdvSearch.ResumeLayout(False)
        Me.PanelAdvSearch.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEditControls.ResumeLayout(False)
        Me.PanelEditControls.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        CType(Me.Btn_CloseEditMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbSymols.ResumeLayout(False)
        Me.tbSymols.PerformLayout()
        Me.PanelLibrary.ResumeLayout(False)
        Me.PanelInsideComponentLibrary.ResumeLayout(False)
        Me.SplitContainerInsertComponent.Panel1.ResumeLayout(False)
        Me.SplitContainerInsertComponent.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerInsertComponent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerInsertComponent.ResumeLayout(False)
        Me.SplitContainerLibrary.Panel1.ResumeLayout(False)
        Me.SplitContainerLibrary.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLibrary.ResumeLayout(False)
        Me.PanelInfo.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLSMenuView.ResumeLayout(False)
        Me.PanelReplaceChk.ResumeLayout(False)
        Me.PanelLibraryManage.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.PanelLibraryLabel.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.PanelSearchResult.ResumeLayout(False)
        Me.SplitContainerSearch.Panel1.ResumeLayout(False)
        Me.SplitContainerSearch.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSearch.ResumeLayout(False)
        CType(Me.DGVBaseModels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLinkedSymbol.Panel1.ResumeLayout(False)
        Me.SplitContainerLinkedSymbol.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerLinkedSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLinkedSymbol.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PanelReplaceSymbolBottm.ResumeLayout(False)
        CType(Me.DGVLinkedSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAvailableLinkedSymbol.ResumeLayout(False)
        Me.PanelAvailableLinkedSymbol.PerformLayout()
        Me.PanelAvlSymbols.ResumeLayout(False)
        Me.PanelSearchClose.ResumeLayout(False)
        CType(Me.PictureBoxClrSymbolSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEditControlsInSearch.ResumeLayout(False)
        Me.PanelEditControlsInSearch.PerformLayout()
        Me.ToolStripEditInSearch.ResumeLayout(False)
        Me.ToolStripEditInSearch.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        CType(Me.Btn_CloseEditModeInSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPort.ResumeLayout(False)
        Me.PanelPort.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.PanelConfigurePort.ResumeLayout(False)
        CType(Me.DataGridPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBoxCollapse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxExpand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpPreview.ResumeLayout(False)
        Me.GrpPreview.PerformLayout()
        Me.PanelPortEdit.ResumeLayout(False)
        Me.PanelPortEdit.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        CType(Me.Btn_CloseEditorPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripPort.ResumeLayout(False)
        Me.ToolStripPort.PerformLayout()
        Me.TabSubstem.ResumeLayout(False)
        Me.SplitContainerSubSystemMain.Panel1.ResumeLayout(False)
        Me.SplitContainerSubSystemMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerSubSystemMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSubSystemMain.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.PanelSubSystemSearch.ResumeLayout(False)
        Me.PanelSubSysModelCode.ResumeLayout(False)
        Me.PanelSubSysModelCode.PerformLayout()
        Me.PanelSubSysSrchBtm.ResumeLayout(False)
        Me.PanelSubsystemSearchCriteria.ResumeLayout(False)
        Me.PanelSubsystemSearchCriteria.PerformLayout()
        Me.PanelSubsystemTop.ResumeLayout(False)
        Me.PanelSubsystemTop.PerformLayout()
        Me.PanelAdvControlSubSystem.ResumeLayout(False)
        Me.PanelAdvSearchSubsystem.ResumeLayout(False)
        Me.PanelAdvSearchSubsystem.PerformLayout()
        CType(Me.PictureBoxCloseSubsystem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEditControlSubsystem.ResumeLayout(False)
        Me.PanelEditControlSubsystem.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        CType(Me.Btn_CloseEditorSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripSubSystem.ResumeLayout(False)
        Me.ToolStripSubSystem.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.PanelSubSystemLibrary.ResumeLayout(False)
        Me.SplitContainerSubsysMainBottom.Panel1.ResumeLayout(False)
        Me.SplitContainerSubsysMainBottom.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerSubsysMainBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSubsysMainBottom.ResumeLayout(False)
        Me.SplitContainerSubSysLibrary.Panel1.ResumeLayout(False)
        Me.SplitContainerSubSysLibrary.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerSubSysLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSubSysLibrary.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.PanelSubSystemLibManager.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.SplitContainerSubsysSearch.Panel1.ResumeLayout(False)
        Me.SplitContainerSubsysSearch.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerSubsysSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerSubsysSearch.ResumeLayout(False)
        CType(Me.DGVSubSystem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        CType(Me.PicCloseSubSysResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEditSubsysSearch.ResumeLayout(False)
        Me.PanelEditSubsysSearch.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        CType(Me.Btn_CloseEditorSubSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ContextMenuStripFolder.ResumeLayout(False)
        Me.ContextMenuStripSubSysModelProp.ResumeLayout(False)
        Me.ContextMenuStripSubSys.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
