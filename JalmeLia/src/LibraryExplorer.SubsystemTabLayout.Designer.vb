Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryExplorer))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'Btn_CloseEditorSub
        '
        Me.Btn_CloseEditorSub.Name = "Btn_CloseEditorSub"
        Me.Btn_CloseEditorSub.Size = New System.Drawing.Size(23, 24)
        Me.Btn_CloseEditorSub.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Btn_CloseEditorSub.TabIndex = 3
        Me.Btn_CloseEditorSub.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Btn_CloseEditorSub, "Close Library Editor")
        '
        'ToolStripSubSystem
        '
        Me.ToolStripSubSystem.AccessibleName = "ToolStripSubSystem"
        Me.ToolStripSubSystem.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ToolStripSubSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripSubSystem.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSubSystem.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripSubSystem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Btn_AddNewFolder_SubSystem, Me.Btn_RenameFolder_SubSystem, Me.Btn_DeleteFolder_SubSystem, Me.tsbFolderSeperatorSubSystem, Me.tsbMoveUpFolderSubsystem, Me.tsbMoveDownFolderSubsystem, Me.Btn_EditSymbol_SubSymbol, Me.Btn_DeleteSymbol_SubSystem, Me.tsbsubsystemseperator, Me.Btn_BuildnewSymbol_SubSystem, Me.Btn_AddSubSymbol_SubSystem, Me.AddNewFolderDrpDownSubSys, Me.AddNewSubSysDrpDown})
        Me.ToolStripSubSystem.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripSubSystem.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripSubSystem.Name = "ToolStripSubSystem"
        Me.ToolStripSubSystem.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripSubSystem.Size = New System.Drawing.Size(150, 60)
        Me.ToolStripSubSystem.TabIndex = 17
        Me.ToolStripSubSystem.Text = "ToolStrip1"
        '
        'Btn_AddNewFolder_SubSystem
        '
        Me.Btn_AddNewFolder_SubSystem.AccessibleName = "Btn_AddNewFolder_SubSystem"
        Me.Btn_AddNewFolder_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_AddNewFolder_SubSystem.Image = CType(resources.GetObject("Btn_AddNewFolder_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_AddNewFolder_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_AddNewFolder_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_AddNewFolder_SubSystem.Name = "Btn_AddNewFolder_SubSystem"
        Me.Btn_AddNewFolder_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_AddNewFolder_SubSystem.Size = New System.Drawing.Size(36, 57)
        Me.Btn_AddNewFolder_SubSystem.Text = "New"
        Me.Btn_AddNewFolder_SubSystem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_AddNewFolder_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_AddNewFolder_SubSystem.ToolTipText = "Add a folder."
        '
        'Btn_RenameFolder_SubSystem
        '
        Me.Btn_RenameFolder_SubSystem.AccessibleName = "Btn_RenameFolder_SubSystem"
        Me.Btn_RenameFolder_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_RenameFolder_SubSystem.Image = CType(resources.GetObject("Btn_RenameFolder_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_RenameFolder_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_RenameFolder_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_RenameFolder_SubSystem.Name = "Btn_RenameFolder_SubSystem"
        Me.Btn_RenameFolder_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_RenameFolder_SubSystem.Size = New System.Drawing.Size(54, 57)
        Me.Btn_RenameFolder_SubSystem.Text = "Rename"
        Me.Btn_RenameFolder_SubSystem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_RenameFolder_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_RenameFolder_SubSystem.ToolTipText = "Rename the selected folder."
        '
        'Btn_DeleteFolder_SubSystem
        '
        Me.Btn_DeleteFolder_SubSystem.AccessibleName = "Btn_DeleteFolder_SubSystem"
        Me.Btn_DeleteFolder_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_DeleteFolder_SubSystem.Image = CType(resources.GetObject("Btn_DeleteFolder_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_DeleteFolder_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_DeleteFolder_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_DeleteFolder_SubSystem.Name = "Btn_DeleteFolder_SubSystem"
        Me.Btn_DeleteFolder_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_DeleteFolder_SubSystem.Size = New System.Drawing.Size(46, 43)
        Me.Btn_DeleteFolder_SubSystem.Text = "Delete"
        Me.Btn_DeleteFolder_SubSystem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DeleteFolder_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DeleteFolder_SubSystem.ToolTipText = "Delete the selected folder."
        '
        'tsbFolderSeperatorSubSystem
        '
        Me.tsbFolderSeperatorSubSystem.AccessibleName = "tsbFolderSeperatorSubSystem"
        Me.tsbFolderSeperatorSubSystem.Name = "tsbFolderSeperatorSubSystem"
        Me.tsbFolderSeperatorSubSystem.Size = New System.Drawing.Size(6, 60)
        '
        'tsbMoveUpFolderSubsystem
        '
        Me.tsbMoveUpFolderSubsystem.AccessibleName = "tsbMoveUpFolderSubsystem"
        Me.tsbMoveUpFolderSubsystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.tsbMoveUpFolderSubsystem.Image = CType(resources.GetObject("tsbMoveUpFolderSubsystem.Image"), System.Drawing.Image)
        Me.tsbMoveUpFolderSubsystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMoveUpFolderSubsystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveUpFolderSubsystem.Name = "tsbMoveUpFolderSubsystem"
        Me.tsbMoveUpFolderSubsystem.Size = New System.Drawing.Size(28, 41)
        Me.tsbMoveUpFolderSubsystem.Text = "Up"
        Me.tsbMoveUpFolderSubsystem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tsbMoveUpFolderSubsystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbMoveUpFolderSubsystem.ToolTipText = "Move the selected folder up"
        '
        'tsbMoveDownFolderSubsystem
        '
        Me.tsbMoveDownFolderSubsystem.AccessibleName = "tsbMoveDownFolderSubsystem"
        Me.tsbMoveDownFolderSubsystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.tsbMoveDownFolderSubsystem.Image = CType(resources.GetObject("tsbMoveDownFolderSubsystem.Image"), System.Drawing.Image)
        Me.tsbMoveDownFolderSubsystem.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tsbMoveDownFolderSubsystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMoveDownFolderSubsystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveDownFolderSubsystem.Name = "tsbMoveDownFolderSubsystem"
        Me.tsbMoveDownFolderSubsystem.Size = New System.Drawing.Size(42, 41)
        Me.tsbMoveDownFolderSubsystem.Text = "Down"
        Me.tsbMoveDownFolderSubsystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbMoveDownFolderSubsystem.ToolTipText = "Move the selected folder down"
        '
        'Btn_EditSymbol_SubSymbol
        '
        Me.Btn_EditSymbol_SubSymbol.AccessibleName = "Btn_EditSymbol_SubSymbol"
        Me.Btn_EditSymbol_SubSymbol.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_EditSymbol_SubSymbol.Image = CType(resources.GetObject("Btn_EditSymbol_SubSymbol.Image"), System.Drawing.Image)
        Me.Btn_EditSymbol_SubSymbol.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_EditSymbol_SubSymbol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_EditSymbol_SubSymbol.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_EditSymbol_SubSymbol.Name = "Btn_EditSymbol_SubSymbol"
        Me.Btn_EditSymbol_SubSymbol.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_EditSymbol_SubSymbol.Size = New System.Drawing.Size(33, 43)
        Me.Btn_EditSymbol_SubSymbol.Text = "Edit"
        Me.Btn_EditSymbol_SubSymbol.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_EditSymbol_SubSymbol.ToolTipText = "Edit the selected subsystem"
        Me.Btn_EditSymbol_SubSymbol.Visible = False
        '
        'Btn_DeleteSymbol_SubSystem
        '
        Me.Btn_DeleteSymbol_SubSystem.AccessibleName = "Btn_DeleteSymbol_SubSystem"
        Me.Btn_DeleteSymbol_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_DeleteSymbol_SubSystem.Image = CType(resources.GetObject("Btn_DeleteSymbol_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_DeleteSymbol_SubSystem.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DeleteSymbol_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_DeleteSymbol_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_DeleteSymbol_SubSystem.Name = "Btn_DeleteSymbol_SubSystem"
        Me.Btn_DeleteSymbol_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_DeleteSymbol_SubSystem.Size = New System.Drawing.Size(46, 43)
        Me.Btn_DeleteSymbol_SubSystem.Text = "Delete"
        Me.Btn_DeleteSymbol_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DeleteSymbol_SubSystem.ToolTipText = "Permanently delete the selected subsystem"
        Me.Btn_DeleteSymbol_SubSystem.Visible = False
        '
        'tsbsubsystemseperator
        '
        Me.tsbsubsystemseperator.Name = "tsbsubsystemseperator"
        Me.tsbsubsystemseperator.Size = New System.Drawing.Size(6, 60)
        '
        'Btn_BuildnewSymbol_SubSystem
        '
        Me.Btn_BuildnewSymbol_SubSystem.AccessibleName = "Btn_BuildnewSymbol_SubSystem"
        Me.Btn_BuildnewSymbol_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_BuildnewSymbol_SubSystem.Image = CType(resources.GetObject("Btn_BuildnewSymbol_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_BuildnewSymbol_SubSystem.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_BuildnewSymbol_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_BuildnewSymbol_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_BuildnewSymbol_SubSystem.Name = "Btn_BuildnewSymbol_SubSystem"
        Me.Btn_BuildnewSymbol_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_BuildnewSymbol_SubSystem.Size = New System.Drawing.Size(39, 43)
        Me.Btn_BuildnewSymbol_SubSystem.Text = "Build"
        Me.Btn_BuildnewSymbol_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_BuildnewSymbol_SubSystem.ToolTipText = "Build a new subsystem and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "add it into the library."
        Me.Btn_BuildnewSymbol_SubSystem.Visible = False
        '
        'Btn_AddSubSymbol_SubSystem
        '
        Me.Btn_AddSubSymbol_SubSystem.AccessibleName = "Btn_AddSubSymbol_SubSystem"
        Me.Btn_AddSubSymbol_SubSystem.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_AddSubSymbol_SubSystem.Image = CType(resources.GetObject("Btn_AddSubSymbol_SubSystem.Image"), System.Drawing.Image)
        Me.Btn_AddSubSymbol_SubSystem.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_AddSubSymbol_SubSystem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_AddSubSymbol_SubSystem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_AddSubSymbol_SubSystem.Name = "Btn_AddSubSymbol_SubSystem"
        Me.Btn_AddSubSymbol_SubSystem.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_AddSubSymbol_SubSystem.Size = New System.Drawing.Size(37, 43)
        Me.Btn_AddSubSymbol_SubSystem.Text = "Add "
        Me.Btn_AddSubSymbol_SubSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_AddSubSymbol_SubSystem.ToolTipText = "Add a subsystem from drawing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "into the Library."
        Me.Btn_AddSubSymbol_SubSystem.Visible = False
        '
        'AddNewFolderDrpDownSubSys
        '
        Me.AddNewFolderDrpDownSubSys.AccessibleName = "AddNewFolderDrpDownSubSys"
        Me.AddNewFolderDrpDownSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AddNewFolderDrpDownSubSys.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddNewFolderSubSys, Me.tsbRenameFolderSubSys, Me.tsbDeleteFolderButSubSys})
        Me.AddNewFolderDrpDownSubSys.Image = CType(resources.GetObject("AddNewFolderDrpDownSubSys.Image"), System.Drawing.Image)
        Me.AddNewFolderDrpDownSubSys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddNewFolderDrpDownSubSys.Name = "AddNewFolderDrpDownSubSys"
        Me.AddNewFolderDrpDownSubSys.Size = New System.Drawing.Size(99, 19)
        Me.AddNewFolderDrpDownSubSys.Text = "Manage Folder"
        Me.AddNewFolderDrpDownSubSys.Visible = False
        '
        'tsbAddNewFolderSubSys
        '
        Me.tsbAddNewFolderSubSys.AccessibleName = "tsbAddNewFolderSubSys"
        Me.tsbAddNewFolderSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAddNewFolderSubSys.Image = CType(resources.GetObject("tsbAddNewFolderSubSys.Image"), System.Drawing.Image)
        Me.tsbAddNewFolderSubSys.Name = "tsbAddNewFolderSubSys"
        Me.tsbAddNewFolderSubSys.Size = New System.Drawing.Size(123, 22)
        Me.tsbAddNewFolderSubSys.Text = "Add New"
        '
        'tsbRenameFolderSubSys
        '
        Me.tsbRenameFolderSubSys.AccessibleName = "tsbRenameFolderSubSys"
        Me.tsbRenameFolderSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbRenameFolderSubSys.Enabled = False
        Me.tsbRenameFolderSubSys.Image = CType(resources.GetObject("tsbRenameFolderSubSys.Image"), System.Drawing.Image)
        Me.tsbRenameFolderSubSys.Name = "tsbRenameFolderSubSys"
        Me.tsbRenameFolderSubSys.Size = New System.Drawing.Size(123, 22)
        Me.tsbRenameFolderSubSys.Text = "Rename"
        '
        'tsbDeleteFolderButSubSys
        '
        Me.tsbDeleteFolderButSubSys.AccessibleName = "tsbDeleteFolderButSubSys"
        Me.tsbDeleteFolderButSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDeleteFolderButSubSys.Enabled = False
        Me.tsbDeleteFolderButSubSys.Image = CType(resources.GetObject("tsbDeleteFolderButSubSys.Image"), System.Drawing.Image)
        Me.tsbDeleteFolderButSubSys.Name = "tsbDeleteFolderButSubSys"
        Me.tsbDeleteFolderButSubSys.Size = New System.Drawing.Size(123, 22)
        Me.tsbDeleteFolderButSubSys.Text = "Delete"
        '
        'AddNewSubSysDrpDown
        '
        Me.AddNewSubSysDrpDown.AccessibleName = "AddNewSubSysDrpDown"
        Me.AddNewSubSysDrpDown.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.AddNewSubSysDrpDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AddNewSubSysDrpDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddNewSubSys, Me.tsbBuildNewSubSys, Me.ToolStripSeparator1, Me.tsbAddDWGSubSys, Me.tsbEditSubSys, Me.tsbDeleteSubSys})
        Me.AddNewSubSysDrpDown.Image = CType(resources.GetObject("AddNewSubSysDrpDown.Image"), System.Drawing.Image)
        Me.AddNewSubSysDrpDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddNewSubSysDrpDown.Name = "AddNewSubSysDrpDown"
        Me.AddNewSubSysDrpDown.Size = New System.Drawing.Size(106, 19)
        Me.AddNewSubSysDrpDown.Text = "Manage Symbol"
        Me.AddNewSubSysDrpDown.ToolTipText = "Manage symbol"
        Me.AddNewSubSysDrpDown.Visible = False
        '
        'tsbAddNewSubSys
        '
        Me.tsbAddNewSubSys.AccessibleName = "tsbAddNewSubSys"
        Me.tsbAddNewSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAddNewSubSys.Name = "tsbAddNewSubSys"
        Me.tsbAddNewSubSys.Size = New System.Drawing.Size(167, 22)
        Me.tsbAddNewSubSys.Text = "Add New"
        '
        'tsbBuildNewSubSys
        '
        Me.tsbBuildNewSubSys.AccessibleName = "tsbBuildNewSubSys"
        Me.tsbBuildNewSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbBuildNewSubSys.Name = "tsbBuildNewSubSys"
        Me.tsbBuildNewSubSys.Size = New System.Drawing.Size(167, 22)
        Me.tsbBuildNewSubSys.Text = "Build New"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleName = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(164, 6)
        '
        'tsbAddDWGSubSys
        '
        Me.tsbAddDWGSubSys.AccessibleName = "tsbAddDWGSubSys"
        Me.tsbAddDWGSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAddDWGSubSys.Name = "tsbAddDWGSubSys"
        Me.tsbAddDWGSubSys.Size = New System.Drawing.Size(167, 22)
        Me.tsbAddDWGSubSys.Text = "Add DWG Version"
        Me.tsbAddDWGSubSys.Visible = False
        '
        'tsbEditSubSys
        '
        Me.tsbEditSubSys.AccessibleName = "tsbEditSubSys"
        Me.tsbEditSubSys.Name = "tsbEditSubSys"
        Me.tsbEditSubSys.Size = New System.Drawing.Size(167, 22)
        Me.tsbEditSubSys.Text = "Edit"
        '
        'tsbDeleteSubSys
        '
        Me.tsbDeleteSubSys.AccessibleName = "tsbDeleteSubSys"
        Me.tsbDeleteSubSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDeleteSubSys.Name = "tsbDeleteSubSys"
        Me.tsbDeleteSubSys.Size = New System.Drawing.Size(167, 22)
        Me.tsbDeleteSubSys.Text = "Delete"
        '
        'Panel19
        '
        Me.Panel19.AccessibleName = "Panel19"
        Me.Panel19.Controls.Add(Me.PanelSubSystemLibrary)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(0, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(344, 512)
        Me.Panel19.TabIndex = 23
        '
        'PanelSubSystemLibrary
        '
        Me.PanelSubSystemLibrary.AccessibleName = "PanelSubSystemLibrary"
        Me.PanelSubSystemLibrary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSubSystemLibrary.Controls.Add(Me.SplitContainerSubsysMainBottom)
        Me.PanelSubSystemLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSubSystemLibrary.Location = New System.Drawing.Point(0, 0)
        Me.PanelSubSystemLibrary.Name = "PanelSubSystemLibrary"
        Me.PanelSubSystemLibrary.Size = New System.Drawing.Size(344, 512)
        Me.PanelSubSystemLibrary.TabIndex = 2
        '
        'SplitContainerSubsysMainBottom
        '
        Me.SplitContainerSubsysMainBottom.AccessibleName = "SplitContainerSubsysMainBottom"
        Me.SplitContainerSubsysMainBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerSubsysMainBottom.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerSubsysMainBottom.Name = "SplitContainerSubsysMainBottom"
        Me.SplitContainerSubsysMainBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSubsysMainBottom.Panel1
        '
        Me.SplitContainerSubsysMainBottom.Panel1.Controls.Add(Me.SplitContainerSubSysLibrary)
        Me.SplitContainerSubsysMainBottom.Panel1.Controls.Add(Me.PanelSubSystemLibManager)
        Me.SplitContainerSubsysMainBottom.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainerSubsysMainBottom.Panel2
        '
        Me.SplitContainerSubsysMainBottom.Panel2.Controls.Add(Me.Panel23)
        Me.SplitContainerSubsysMainBottom.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainerSubsysMainBottom.Panel2Collapsed = True
        Me.SplitContainerSubsysMainBottom.Size = New System.Drawing.Size(342, 510)
        Me.SplitContainerSubsysMainBottom.SplitterDistance = 28
        Me.SplitContainerSubsysMainBottom.TabIndex = 10
        '
        'SplitContainerSubSysLibrary
        '
        Me.SplitContainerSubSysLibrary.AccessibleName = "SplitContainerSubSysLibrary"
        Me.SplitContainerSubSysLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerSubSysLibrary.Location = New System.Drawing.Point(0, 34)
        Me.SplitContainerSubSysLibrary.Name = "SplitContainerSubSysLibrary"
        Me.SplitContainerSubSysLibrary.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSubSysLibrary.Panel1
        '
        Me.SplitContainerSubSysLibrary.Panel1.Controls.Add(Me.TreeViewSubSystem)
        '
        'SplitContainerSubSysLibrary.Panel2
        '
        Me.SplitContainerSubSysLibrary.Panel2.Controls.Add(Me.ListViewSusSystem)
        Me.SplitContainerSubSysLibrary.Panel2.Controls.Add(Me.Panel5)
        Me.SplitContainerSubSysLibrary.Panel2Collapsed = True
        Me.SplitContainerSubSysLibrary.Size = New System.Drawing.Size(342, 476)
        Me.SplitContainerSubSysLibrary.SplitterDistance = 25
        Me.SplitContainerSubSysLibrary.TabIndex = 13
        '
        'TreeViewSubSystem
        '
        Me.TreeViewSubSystem.AccessibleName = "TreeViewSubSystem"
        Me.TreeViewSubSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewSubSystem.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeViewSubSystem.HideSelection = False
        Me.TreeViewSubSystem.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewSubSystem.Name = "TreeViewSubSystem"
        Me.TreeViewSubSystem.ShowLines = False
        Me.TreeViewSubSystem.ShowPlusMinus = False
        Me.TreeViewSubSystem.Size = New System.Drawing.Size(342, 476)
        Me.TreeViewSubSystem.TabIndex = 15
        '
        'ListViewSusSystem
        '
        Me.ListViewSusSystem.AccessibleName = "ListViewSusSystem"
        Me.ListViewSusSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewSusSystem.ExplodeSystem = False
        Me.ListViewSusSystem.Location = New System.Drawing.Point(0, 0)
        Me.ListViewSusSystem.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewSusSystem.Name = "ListViewSusSystem"
        Me.ListViewSusSystem.Padding = New System.Windows.Forms.Padding(3)
        Me.ListViewSusSystem.ReplaceSymbol = False
        Me.ListViewSusSystem.Size = New System.Drawing.Size(150, 21)
        Me.ListViewSusSystem.TabIndex = 37
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ChkBxSubSysExplode)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 21)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(150, 25)
        Me.Panel5.TabIndex = 39
        '
        'ChkBxSubSysExplode
        '
        Me.ChkBxSubSysExplode.AccessibleName = "ChkBxSubSysExplode"
        Me.ChkBxSubSysExplode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkBxSubSysExplode.Location = New System.Drawing.Point(7, 2)
        Me.ChkBxSubSysExplode.Name = "ChkBxSubSysExplode"
        Me.ChkBxSubSysExplode.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ChkBxSubSysExplode.Size = New System.Drawing.Size(208, 22)
        Me.ChkBxSubSysExplode.TabIndex = 38
        Me.ChkBxSubSysExplode.Text = "Explode Sub-System"
        Me.ChkBxSubSysExplode.UseVisualStyleBackColor = True
        '
        'PanelSubSystemLibManager
        '
        Me.PanelSubSystemLibManager.AccessibleName = "PanelSubSystemLibManager"
        Me.PanelSubSystemLibManager.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelSubSystemLibManager.Controls.Add(Me.Panel13)
        Me.PanelSubSystemLibManager.Controls.Add(Me.Panel27)
        Me.PanelSubSystemLibManager.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSubSystemLibManager.Location = New System.Drawing.Point(0, 0)
        Me.PanelSubSystemLibManager.Name = "PanelSubSystemLibManager"
        Me.PanelSubSystemLibManager.Size = New System.Drawing.Size(342, 34)
        Me.PanelSubSystemLibManager.TabIndex = 10
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.MetroTextBoxSubsysSearch)
        Me.Panel13.Controls.Add(Me.Label5)
        Me.Panel13.Controls.Add(Me.LblSubSysSearchColapse)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(27, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(315, 34)
        Me.Panel13.TabIndex = 16
        '
        'MetroTextBoxSubsysSearch
        '
        Me.MetroTextBoxSubsysSearch.AccessibleName = "MetroTextBoxSubsysSearch"
        Me.MetroTextBoxSubsysSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.MetroTextBoxSubsysSearch.CustomButton.Image = Nothing
        Me.MetroTextBoxSubsysSearch.CustomButton.Location = New System.Drawing.Point(185, 2)
        Me.MetroTextBoxSubsysSearch.CustomButton.Name = ""
        Me.MetroTextBoxSubsysSearch.CustomButton.Size = New System.Drawing.Size(19, 19)
        Me.MetroTextBoxSubsysSearch.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.MetroTextBoxSubsysSearch.CustomButton.TabIndex = 1
        Me.MetroTextBoxSubsysSearch.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.MetroTextBoxSubsysSearch.CustomButton.UseSelectable = True
        Me.MetroTextBoxSubsysSearch.CustomButton.Visible = False
        Me.MetroTextBoxSubsysSearch.DisplayIcon = True
        Me.MetroTextBoxSubsysSearch.Icon = CType(resources.GetObject("MetroTextBoxSubsysSearch.Icon"), System.Drawing.Image)
        Me.MetroTextBoxSubsysSearch.Lines = New String(-1) {}
        Me.MetroTextBoxSubsysSearch.Location = New System.Drawing.Point(48, 5)
        Me.MetroTextBoxSubsysSearch.MaxLength = 32767
        Me.MetroTextBoxSubsysSearch.Name = "MetroTextBoxSubsysSearch"
        Me.MetroTextBoxSubsysSearch.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.MetroTextBoxSubsysSearch.PromptText = "Sub-system Type"
        Me.MetroTextBoxSubsysSearch.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.MetroTextBoxSubsysSearch.SelectedText = ""
        Me.MetroTextBoxSubsysSearch.SelectionLength = 0
        Me.MetroTextBoxSubsysSearch.SelectionStart = 0
        Me.MetroTextBoxSubsysSearch.ShortcutsEnabled = True
        Me.MetroTextBoxSubsysSearch.ShowClearButton = True
        Me.MetroTextBoxSubsysSearch.Size = New System.Drawing.Size(207, 24)
        Me.MetroTextBoxSubsysSearch.TabIndex = 174
        Me.MetroTextBoxSubsysSearch.UseSelectable = True
        Me.MetroTextBoxSubsysSearch.WaterMark = "Sub-system Type"
        Me.MetroTextBoxSubsysSearch.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.MetroTextBoxSubsysSearch.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'Label5
        '
        Me.Label5.AccessibleName = "LblSearch"
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 173
        Me.Label5.Text = "Search"
        '
        'LblSubSysSearchColapse
        '
        Me.LblSubSysSearchColapse.AccessibleName = "LblSubSysSearchColapse"
        Me.LblSubSysSearchColapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSubSysSearchColapse.Image = CType(resources.GetObject("LblSubSysSearchColapse.Image"), System.Drawing.Image)
        Me.LblSubSysSearchColapse.Location = New System.Drawing.Point(267, 6)
        Me.LblSubSysSearchColapse.Name = "LblSubSysSearchColapse"
        Me.LblSubSysSearchColapse.Size = New System.Drawing.Size(36, 23)
        Me.LblSubSysSearchColapse.TabIndex = 172
        Me.LblSubSysSearchColapse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblSubSysSearchColapse.UseVisualStyleBackColor = True
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.ButtonUpSubsystem)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel27.Location = New System.Drawing.Point(0, 0)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(27, 34)
        Me.Panel27.TabIndex = 22
        '
        'ButtonUpSubsystem
        '
        Me.ButtonUpSubsystem.AccessibleName = "ButtonUpSubsystem"
        Me.ButtonUpSubsystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonUpSubsystem.Enabled = False
        Me.ButtonUpSubsystem.FlatAppearance.BorderSize = 0
        Me.ButtonUpSubsystem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUpSubsystem.Image = CType(resources.GetObject("ButtonUpSubsystem.Image"), System.Drawing.Image)
        Me.ButtonUpSubsystem.Location = New System.Drawing.Point(0, 0)
        Me.ButtonUpSubsystem.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonUpSubsystem.Name = "ButtonUpSubsystem"
        Me.ButtonUpSubsystem.Size = New System.Drawing.Size(27, 34)
        Me.ButtonUpSubsystem.TabIndex = 21
        Me.ButtonUpSubsystem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.ButtonUpSubsystem, "Back")
        Me.ButtonUpSubsystem.UseVisualStyleBackColor = True
        Me.ButtonUpSubsystem.Visible = False
        '
        'Panel23
        '
        Me.Panel23.AccessibleName = "Panel23"
        Me.Panel23.Controls.Add(Me.SplitContainerSubsysSearch)
        Me.Panel23.Controls.Add(Me.Panel26)
        Me.Panel23.Controls.Add(Me.PanelEditSubsysSearch)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel23.Location = New System.Drawing.Point(0, 0)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(150, 46)
        Me.Panel23.TabIndex = 16
        '
        'SplitContainerSubsysSearch
        '
        Me.SplitContainerSubsysSearch.AccessibleName = "SplitContainerSubsysSearch"
        Me.SplitContainerSubsysSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerSubsysSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerSubsysSearch.IsSplitterFixed = True
        Me.SplitContainerSubsysSearch.Location = New System.Drawing.Point(0, 82)
        Me.SplitContainerSubsysSearch.Name = "SplitContainerSubsysSearch"
        Me.SplitContainerSubsysSearch.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSubsysSearch.Panel1
        '
        Me.SplitContainerSubsysSearch.Panel1.Controls.Add(Me.LblSubsysNodata)
        Me.SplitContainerSubsysSearch.Panel1.Controls.Add(Me.DGVSubSystem)
        '
        'SplitContainerSubsysSearch.Panel2
        '
        Me.SplitContainerSubsysSearch.Panel2.Controls.Add(Me.HyDrawSubSysListViewSearch)
        Me.SplitContainerSubsysSearch.Panel2.Controls.Add(Me.Panel25)
        Me.SplitContainerSubsysSearch.Panel2.Controls.Add(Me.Label21)
        Me.SplitContainerSubsysSearch.Panel2.Controls.Add(Me.GroupLineSubsystem)
        Me.SplitContainerSubsysSearch.Size = New System.Drawing.Size(150, 0)
        Me.SplitContainerSubsysSearch.SplitterDistance = 25
        Me.SplitContainerSubsysSearch.TabIndex = 20
        '
        'LblSubsysNodata
        '
        Me.LblSubsysNodata.AccessibleName = "LblSubsysNodata"
        Me.LblSubsysNodata.BackColor = System.Drawing.SystemColors.Window
        Me.LblSubsysNodata.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSubsysNodata.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LblSubsysNodata.Location = New System.Drawing.Point(106, 51)
        Me.LblSubsysNodata.Name = "LblSubsysNodata"
        Me.LblSubsysNodata.Size = New System.Drawing.Size(211, 30)
        Me.LblSubsysNodata.TabIndex = 171
        Me.LblSubsysNodata.Text = "There is no data to display."
        Me.LblSubsysNodata.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblSubsysNodata.Visible = False
        '
        'DGVSubSystem
        '
        Me.DGVSubSystem.AccessibleName = "DGVSubSystem"
        Me.DGVSubSystem.AllowUserToAddRows = False
        Me.DGVSubSystem.AllowUserToDeleteRows = False
        Me.DGVSubSystem.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DGVSubSystem.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGVSubSystem.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DGVSubSystem.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGVSubSystem.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVSubSystem.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DGVSubSystem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVSubSystem.DefaultCellStyle = DataGridViewCellStyle8
        Me.DGVSubSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVSubSystem.Location = New System.Drawing.Point(0, 0)
        Me.DGVSubSystem.MultiSelect = False
        Me.DGVSubSystem.Name = "DGVSubSystem"
        Me.DGVSubSystem.ReadOnly = True
        Me.DGVSubSystem.RowHeadersVisible = False
        Me.DGVSubSystem.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVSubSystem.Size = New System.Drawing.Size(148, 23)
        Me.DGVSubSystem.TabIndex = 170
        '
        'HyDrawSubSysListViewSearch
        '
        Me.HyDrawSubSysListViewSearch.AccessibleName = "HyDrawSubSysListViewSearch"
        Me.HyDrawSubSysListViewSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyDrawSubSysListViewSearch.ExplodeSystem = False
        Me.HyDrawSubSysListViewSearch.Location = New System.Drawing.Point(0, 19)
        Me.HyDrawSubSysListViewSearch.Margin = New System.Windows.Forms.Padding(4)
        Me.HyDrawSubSysListViewSearch.Name = "HyDrawSubSysListViewSearch"
        Me.HyDrawSubSysListViewSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.HyDrawSubSysListViewSearch.ReplaceSymbol = False
        Me.HyDrawSubSysListViewSearch.Size = New System.Drawing.Size(148, 0)
        Me.HyDrawSubSysListViewSearch.TabIndex = 36
        '
        'Panel25
        '
        Me.Panel25.AccessibleName = "Panel25"
        Me.Panel25.Controls.Add(Me.ChkSubSystemSearchExploded)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel25.Location = New System.Drawing.Point(0, -2)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(148, 25)
        Me.Panel25.TabIndex = 125
        '
        'ChkSubSystemSearchExploded
        '
        Me.ChkSubSystemSearchExploded.AccessibleName = "ChkSubSystemSearchExploded"
        Me.ChkSubSystemSearchExploded.AutoSize = True
        Me.ChkSubSystemSearchExploded.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkSubSystemSearchExploded.Location = New System.Drawing.Point(0, 0)
        Me.ChkSubSystemSearchExploded.Name = "ChkSubSystemSearchExploded"
        Me.ChkSubSystemSearchExploded.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ChkSubSystemSearchExploded.Size = New System.Drawing.Size(123, 25)
        Me.ChkSubSystemSearchExploded.TabIndex = 32
        Me.ChkSubSystemSearchExploded.Text = "Explode Sub-System"
        Me.ChkSubSystemSearchExploded.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AccessibleName = "Label21"
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label21.BackColor = System.Drawing.SystemColors.Window
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label21.Location = New System.Drawing.Point(4693, 3215)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(263, 29)
        Me.Label21.TabIndex = 124
        Me.Label21.Text = "There is no symbol to display."
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label21.Visible = False
        '
        'GroupLineSubsystem
        '
        Me.GroupLineSubsystem.AccessibleName = "GroupLineSubsystem"
        Me.GroupLineSubsystem.BackColor = System.Drawing.SystemColors.Window
        Me.GroupLineSubsystem.Caption = "Sub Systems"
        Me.GroupLineSubsystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupLineSubsystem.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLineSubsystem.Location = New System.Drawing.Point(0, 0)
        Me.GroupLineSubsystem.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLineSubsystem.Name = "GroupLineSubsystem"
        Me.GroupLineSubsystem.Size = New System.Drawing.Size(148, 19)
        Me.GroupLineSubsystem.TabIndex = 35
        Me.GroupLineSubsystem.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'Panel26
        '
        Me.Panel26.AccessibleName = "Panel26"
        Me.Panel26.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel26.Controls.Add(Me.Label23)
        Me.Panel26.Controls.Add(Me.Button1)
        Me.Panel26.Controls.Add(Me.LblSubSysSearchResultColapse)
        Me.Panel26.Controls.Add(Me.PicCloseSubSysResult)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 58)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(150, 24)
        Me.Panel26.TabIndex = 19
        '
        'Label23
        '
        Me.Label23.AccessibleName = "Label23"
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label23.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label23.Location = New System.Drawing.Point(23, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(124, 24)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Search result"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(23, 24)
        Me.Button1.TabIndex = 169
        Me.Button1.UseVisualStyleBackColor = False
        '
        'LblSubSysSearchResultColapse
        '
        Me.LblSubSysSearchResultColapse.AccessibleName = "LblSubSysSearchResultColapse"
        Me.LblSubSysSearchResultColapse.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblSubSysSearchResultColapse.ImageIndex = 1
        Me.LblSubSysSearchResultColapse.ImageList = Me.ImageList3
        Me.LblSubSysSearchResultColapse.Location = New System.Drawing.Point(110, 0)
        Me.LblSubSysSearchResultColapse.Name = "LblSubSysSearchResultColapse"
        Me.LblSubSysSearchResultColapse.Size = New System.Drawing.Size(17, 24)
        Me.LblSubSysSearchResultColapse.TabIndex = 168
        '
        'PicCloseSubSysResult
        '
        Me.PicCloseSubSysResult.AccessibleName = "PicCloseSubSysResult"
        Me.PicCloseSubSysResult.BackColor = System.Drawing.Color.AliceBlue
        Me.PicCloseSubSysResult.Dock = System.Windows.Forms.DockStyle.Right
        Me.PicCloseSubSysResult.Image = CType(resources.GetObject("PicCloseSubSysResult.Image"), System.Drawing.Image)
        Me.PicCloseSubSysResult.Location = New System.Drawing.Point(127, 0)
        Me.PicCloseSubSysResult.Name = "PicCloseSubSysResult"
        Me.PicCloseSubSysResult.Size = New System.Drawing.Size(23, 24)
        Me.PicCloseSubSysResult.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicCloseSubSysResult.TabIndex = 0
        Me.PicCloseSubSysResult.TabStop = False
        '
        'PanelEditSubsysSearch
        '
        Me.PanelEditSubsysSearch.AccessibleName = "PanelEditSubsysSearch"
        Me.PanelEditSubsysSearch.Controls.Add(Me.Panel24)
        Me.PanelEditSubsysSearch.Controls.Add(Me.ToolStrip2)
        Me.PanelEditSubsysSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEditSubsysSearch.Location = New System.Drawing.Point(0, 0)
        Me.PanelEditSubsysSearch.Name = "PanelEditSubsysSearch"
        Me.PanelEditSubsysSearch.Size = New System.Drawing.Size(150, 58)
        Me.PanelEditSubsysSearch.TabIndex = 21
        Me.PanelEditSubsysSearch.Visible = False
        '
        'Panel24
        '
        Me.Panel24.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel24.Controls.Add(Me.Btn_CloseEditorSubSearch)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel24.Location = New System.Drawing.Point(127, 0)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(23, 58)
        Me.Panel24.TabIndex = 19
        '
        'Btn_CloseEditorSubSearch
        '
        Me.Btn_CloseEditorSubSearch.AccessibleName = "Btn_CloseEditorSubSearch"
        Me.Btn_CloseEditorSubSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Btn_CloseEditorSubSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_CloseEditorSubSearch.Image = CType(resources.GetObject("Btn_CloseEditorSubSearch.Image"), System.Drawing.Image)
        Me.Btn_CloseEditorSubSearch.Location = New System.Drawing.Point(0, 0)
        Me.Btn_CloseEditorSubSearch.Name = "Btn_CloseEditorSubSearch"
        Me.Btn_CloseEditorSubSearch.Size = New System.Drawing.Size(23, 24)
        Me.Btn_CloseEditorSubSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Btn_CloseEditorSubSearch.TabIndex = 3
        Me.Btn_CloseEditorSubSearch.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Btn_CloseEditorSubSearch, "Close Library Editor")
        '
        'ToolStrip2
        '
        Me.ToolStrip2.AccessibleName = "ToolStripSubSystem"
        Me.ToolStrip2.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnEditSubsysFromSearch, Me.BtnDeleteSubsysFromSearch, Me.ToolStripSeparator5, Me.BtnAddSubsysFromSearch})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(150, 58)
        Me.ToolStrip2.TabIndex = 18
        Me.ToolStrip2.Text = "ToolStrip1"
        '
        'BtnEditSubsysFromSearch
        '
        Me.BtnEditSubsysFromSearch.AccessibleName = "BtnEditSubsysFromSearch"
        Me.BtnEditSubsysFromSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.BtnEditSubsysFromSearch.Image = CType(resources.GetObject("BtnEditSubsysFromSearch.Image"), System.Drawing.Image)
        Me.BtnEditSubsysFromSearch.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnEditSubsysFromSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnEditSubsysFromSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnEditSubsysFromSearch.Name = "BtnEditSubsysFromSearch"
        Me.BtnEditSubsysFromSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.BtnEditSubsysFromSearch.Size = New System.Drawing.Size(33, 55)
        Me.BtnEditSubsysFromSearch.Text = "Edit"
        Me.BtnEditSubsysFromSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnEditSubsysFromSearch.ToolTipText = "Edit the selected subsystem"
        '
        'BtnDeleteSubsysFromSearch
        '
        Me.BtnDeleteSubsysFromSearch.AccessibleName = "BtnDeleteSubsysFromSearch"
        Me.BtnDeleteSubsysFromSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.BtnDeleteSubsysFromSearch.Image = CType(resources.GetObject("BtnDeleteSubsysFromSearch.Image"), System.Drawing.Image)
        Me.BtnDeleteSubsysFromSearch.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnDeleteSubsysFromSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnDeleteSubsysFromSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDeleteSubsysFromSearch.Name = "BtnDeleteSubsysFromSearch"
        Me.BtnDeleteSubsysFromSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.BtnDeleteSubsysFromSearch.Size = New System.Drawing.Size(46, 55)
        Me.BtnDeleteSubsysFromSearch.Text = "Delete"
        Me.BtnDeleteSubsysFromSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnDeleteSubsysFromSearch.ToolTipText = "Permanently delete the selected subsystem"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 58)
        '
        'BtnAddSubsysFromSearch
        '
        Me.BtnAddSubsysFromSearch.AccessibleName = "BtnAddSubsysFromSearch"
        Me.BtnAddSubsysFromSearch.Enabled = False
        Me.BtnAddSubsysFromSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.BtnAddSubsysFromSearch.Image = CType(resources.GetObject("BtnAddSubsysFromSearch.Image"), System.Drawing.Image)
        Me.BtnAddSubsysFromSearch.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnAddSubsysFromSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnAddSubsysFromSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAddSubsysFromSearch.Name = "BtnAddSubsysFromSearch"
        Me.BtnAddSubsysFromSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.BtnAddSubsysFromSearch.Size = New System.Drawing.Size(37, 55)
        Me.BtnAddSubsysFromSearch.Text = "Add "
        Me.BtnAddSubsysFromSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnAddSubsysFromSearch.ToolTipText = "Add a subsystem from drawing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "into the Library."
        '
        'ImageList4
        '
        Me.ImageList4.ImageStream = CType(resources.GetObject("ImageList4.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList4.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList4.Images.SetKeyName(0, "EditMode.png")
        Me.ImageList4.Images.SetKeyName(1, "SubSys-v170531.png")
        Me.ImageList4.Images.SetKeyName(2, "Symbol-v170531.png")
        Me.ImageList4.Images.SetKeyName(3, "")
        Me.ImageList4.Images.SetKeyName(4, "Port-v170605.ico")
        Me.ImageList4.Images.SetKeyName(5, "EditModeEnabled.png")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "up.ico")
        Me.ImageList1.Images.SetKeyName(1, "down.ico")
        Me.ImageList1.Images.SetKeyName(2, "collapse.ico")
        Me.ImageList1.Images.SetKeyName(3, "expand.ico")
        Me.ImageList1.Images.SetKeyName(4, "CloseButton.png")
        '
        'EditImageList
        '
        Me.EditImageList.ImageStream = CType(resources.GetObject("EditImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.EditImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.EditImageList.Images.SetKeyName(0, "Library-Editor-Mode-24.png")
        Me.EditImageList.Images.SetKeyName(1, "Library-Editor-Mode-24 - Active.png")
        Me.EditImageList.Images.SetKeyName(2, "Library-Editor-Mode-24_Active.png")
        Me.EditImageList.Images.SetKeyName(3, "Library-Editor-Mode-24.png")
        Me.EditImageList.Images.SetKeyName(4, "EditModeEnabled_20x20.png")
        Me.EditImageList.Images.SetKeyName(5, "EditMode.png")
        Me.EditImageList.Images.SetKeyName(6, "")
        Me.EditImageList.Images.SetKeyName(7, "")
        '
        'ContextMenuStripFolder
        '
        Me.ContextMenuStripFolder.AccessibleName = "ContextMenuStripFolder"
        Me.ContextMenuStripFolder.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewFolderToolStripMenuItem, Me.RenameToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.ToolStripSeparatorCompFolder, Me.ExpandToolStripMenuItem, Me.CollapseToolStripMenuItem, Me.UpdateToolStripMenuItem})
        Me.ContextMenuStripFolder.Name = "ContextMenuStripFolder"
        Me.ContextMenuStripFolder.Size = New System.Drawing.Size(151, 186)
        '
        'AddNewFolderToolStripMenuItem
        '
        Me.AddNewFolderToolStripMenuItem.AccessibleName = "AddNewFolderToolStripMenuItem"
        Me.AddNewFolderToolStripMenuItem.Image = CType(resources.GetObject("AddNewFolderToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddNewFolderToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AddNewFolderToolStripMenuItem.Name = "AddNewFolderToolStripMenuItem"
        Me.AddNewFolderToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.AddNewFolderToolStripMenuItem.Text = "Add New"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.AccessibleName = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Image = CType(resources.GetObject("RenameToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RenameToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.AccessibleName = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"

    End Sub

End Class
