Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryExplorer))
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbSymols.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Btn_AddNewFolder_Component, Me.Btn_RenameFolder_Component, Me.Btn_DeleteFolder_Component, Me.tsbFolderSeperator, Me.tsbMoveUp, Me.tsbMoveDown, Me.Btn_EditSymbol_Component, Me.Btn_DeleteSymbol_Component, Me.tsbSymbolSeperator, Me.Btn_BuildNewSymbol_Component, Me.Btn_AddSymbol, Me.AddNewFolderDrpDown})
        Me.tbSymols.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbSymols.Location = New System.Drawing.Point(0, 0)
        Me.tbSymols.Margin = New System.Windows.Forms.Padding(1)
        Me.tbSymols.Name = "tbSymols"
        Me.tbSymols.Padding = New System.Windows.Forms.Padding(1)
        Me.tbSymols.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tbSymols.Size = New System.Drawing.Size(150, 60)
        Me.tbSymols.TabIndex = 17
        Me.tbSymols.Text = "ToolStrip1"
        '
        'Btn_AddNewFolder_Component
        '
        Me.Btn_AddNewFolder_Component.AccessibleName = "Btn_AddNewFolder_Component"
        Me.Btn_AddNewFolder_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_AddNewFolder_Component.Image = CType(resources.GetObject("Btn_AddNewFolder_Component.Image"), System.Drawing.Image)
        Me.Btn_AddNewFolder_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_AddNewFolder_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_AddNewFolder_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_AddNewFolder_Component.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.Btn_AddNewFolder_Component.Name = "Btn_AddNewFolder_Component"
        Me.Btn_AddNewFolder_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_AddNewFolder_Component.Size = New System.Drawing.Size(36, 55)
        Me.Btn_AddNewFolder_Component.Text = "New"
        Me.Btn_AddNewFolder_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_AddNewFolder_Component.ToolTipText = "Add a new folder"
        '
        'Btn_RenameFolder_Component
        '
        Me.Btn_RenameFolder_Component.AccessibleName = "Btn_RenameFolder_Component"
        Me.Btn_RenameFolder_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_RenameFolder_Component.Image = CType(resources.GetObject("Btn_RenameFolder_Component.Image"), System.Drawing.Image)
        Me.Btn_RenameFolder_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_RenameFolder_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_RenameFolder_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_RenameFolder_Component.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.Btn_RenameFolder_Component.Name = "Btn_RenameFolder_Component"
        Me.Btn_RenameFolder_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_RenameFolder_Component.Size = New System.Drawing.Size(54, 55)
        Me.Btn_RenameFolder_Component.Text = "Rename"
        Me.Btn_RenameFolder_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_RenameFolder_Component.ToolTipText = "Rename the selected folder"
        Me.Btn_RenameFolder_Component.Visible = False
        '
        'Btn_DeleteFolder_Component
        '
        Me.Btn_DeleteFolder_Component.AccessibleName = "Btn_DeleteFolder_Component"
        Me.Btn_DeleteFolder_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_DeleteFolder_Component.Image = CType(resources.GetObject("Btn_DeleteFolder_Component.Image"), System.Drawing.Image)
        Me.Btn_DeleteFolder_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DeleteFolder_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_DeleteFolder_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_DeleteFolder_Component.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.Btn_DeleteFolder_Component.Name = "Btn_DeleteFolder_Component"
        Me.Btn_DeleteFolder_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_DeleteFolder_Component.Size = New System.Drawing.Size(46, 55)
        Me.Btn_DeleteFolder_Component.Text = "Delete"
        Me.Btn_DeleteFolder_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DeleteFolder_Component.ToolTipText = "Delete the selected folder"
        Me.Btn_DeleteFolder_Component.Visible = False
        '
        'tsbFolderSeperator
        '
        Me.tsbFolderSeperator.AutoSize = False
        Me.tsbFolderSeperator.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbFolderSeperator.Name = "tsbFolderSeperator"
        Me.tsbFolderSeperator.Size = New System.Drawing.Size(4, 58)
        '
        'tsbMoveUp
        '
        Me.tsbMoveUp.AccessibleName = "tsbMoveUp"
        Me.tsbMoveUp.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.tsbMoveUp.Image = CType(resources.GetObject("tsbMoveUp.Image"), System.Drawing.Image)
        Me.tsbMoveUp.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tsbMoveUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveUp.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.tsbMoveUp.Name = "tsbMoveUp"
        Me.tsbMoveUp.Padding = New System.Windows.Forms.Padding(1)
        Me.tsbMoveUp.Size = New System.Drawing.Size(30, 55)
        Me.tsbMoveUp.Text = "Up"
        Me.tsbMoveUp.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tsbMoveUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbMoveUp.ToolTipText = "Move the selected folder up"
        Me.tsbMoveUp.Visible = False
        '
        'tsbMoveDown
        '
        Me.tsbMoveDown.AccessibleName = "tsbMoveDown"
        Me.tsbMoveDown.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.tsbMoveDown.Image = CType(resources.GetObject("tsbMoveDown.Image"), System.Drawing.Image)
        Me.tsbMoveDown.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tsbMoveDown.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveDown.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.tsbMoveDown.Name = "tsbMoveDown"
        Me.tsbMoveDown.Padding = New System.Windows.Forms.Padding(1)
        Me.tsbMoveDown.Size = New System.Drawing.Size(44, 55)
        Me.tsbMoveDown.Text = "Down"
        Me.tsbMoveDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbMoveDown.ToolTipText = "Move the selected folder down"
        Me.tsbMoveDown.Visible = False
        '
        'Btn_EditSymbol_Component
        '
        Me.Btn_EditSymbol_Component.AccessibleName = "Btn_EditSymbol_Component"
        Me.Btn_EditSymbol_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_EditSymbol_Component.Image = CType(resources.GetObject("Btn_EditSymbol_Component.Image"), System.Drawing.Image)
        Me.Btn_EditSymbol_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_EditSymbol_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_EditSymbol_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_EditSymbol_Component.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.Btn_EditSymbol_Component.Name = "Btn_EditSymbol_Component"
        Me.Btn_EditSymbol_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_EditSymbol_Component.Size = New System.Drawing.Size(33, 55)
        Me.Btn_EditSymbol_Component.Text = "Edit"
        Me.Btn_EditSymbol_Component.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_EditSymbol_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_EditSymbol_Component.ToolTipText = "Edit the selected symbol"
        Me.Btn_EditSymbol_Component.Visible = False
        '
        'Btn_DeleteSymbol_Component
        '
        Me.Btn_DeleteSymbol_Component.AccessibleName = "Btn_DeleteSymbol_Component"
        Me.Btn_DeleteSymbol_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_DeleteSymbol_Component.Image = CType(resources.GetObject("Btn_DeleteSymbol_Component.Image"), System.Drawing.Image)
        Me.Btn_DeleteSymbol_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DeleteSymbol_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_DeleteSymbol_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_DeleteSymbol_Component.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.Btn_DeleteSymbol_Component.Name = "Btn_DeleteSymbol_Component"
        Me.Btn_DeleteSymbol_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_DeleteSymbol_Component.Size = New System.Drawing.Size(46, 55)
        Me.Btn_DeleteSymbol_Component.Text = "Delete"
        Me.Btn_DeleteSymbol_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DeleteSymbol_Component.ToolTipText = "Permanently delete the selected symbol"
        Me.Btn_DeleteSymbol_Component.Visible = False
        '
        'tsbSymbolSeperator
        '
        Me.tsbSymbolSeperator.AccessibleName = "tsbSymbolSeperator"
        Me.tsbSymbolSeperator.AutoSize = False
        Me.tsbSymbolSeperator.ForeColor = System.Drawing.SystemColors.Control
        Me.tsbSymbolSeperator.Name = "tsbSymbolSeperator"
        Me.tsbSymbolSeperator.Size = New System.Drawing.Size(4, 61)
        Me.tsbSymbolSeperator.Visible = False
        '
        'Btn_BuildNewSymbol_Component
        '
        Me.Btn_BuildNewSymbol_Component.AccessibleName = "Btn_BuildNewSymbol_Component"
        Me.Btn_BuildNewSymbol_Component.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_BuildNewSymbol_Component.Image = CType(resources.GetObject("Btn_BuildNewSymbol_Component.Image"), System.Drawing.Image)
        Me.Btn_BuildNewSymbol_Component.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_BuildNewSymbol_Component.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_BuildNewSymbol_Component.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_BuildNewSymbol_Component.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.Btn_BuildNewSymbol_Component.Name = "Btn_BuildNewSymbol_Component"
        Me.Btn_BuildNewSymbol_Component.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_BuildNewSymbol_Component.Size = New System.Drawing.Size(39, 55)
        Me.Btn_BuildNewSymbol_Component.Text = "Build"
        Me.Btn_BuildNewSymbol_Component.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_BuildNewSymbol_Component.ToolTipText = "Build a new symbol"
        Me.Btn_BuildNewSymbol_Component.Visible = False
        '
        'Btn_AddSymbol
        '
        Me.Btn_AddSymbol.AccessibleName = "Btn_AddSymbol"
        Me.Btn_AddSymbol.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_AddSymbol.Image = CType(resources.GetObject("Btn_AddSymbol.Image"), System.Drawing.Image)
        Me.Btn_AddSymbol.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_AddSymbol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_AddSymbol.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_AddSymbol.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.Btn_AddSymbol.Name = "Btn_AddSymbol"
        Me.Btn_AddSymbol.Size = New System.Drawing.Size(32, 55)
        Me.Btn_AddSymbol.Text = "Add"
        Me.Btn_AddSymbol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_AddSymbol.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_AddSymbol.ToolTipText = "Add a symbol from drawing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "into the" & _
    " Library."
        '
        'AddNewFolderDrpDown
        '
        Me.AddNewFolderDrpDown.AccessibleName = "AddNewFolderDrpDown"
        Me.AddNewFolderDrpDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AddNewFolderDrpDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddNewFolder, Me.tsbRenameFolder, Me.tsbDeleteFolderBut})
        Me.AddNewFolderDrpDown.Image = CType(resources.GetObject("AddNewFolderDrpDown.Image"), System.Drawing.Image)
        Me.AddNewFolderDrpDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddNewFolderDrpDown.Name = "AddNewFolderDrpDown"
        Me.AddNewFolderDrpDown.Size = New System.Drawing.Size(99, 19)
        Me.AddNewFolderDrpDown.Text = "Manage Folder"
        Me.AddNewFolderDrpDown.Visible = False
        '
        'tsbAddNewFolder
        '
        Me.tsbAddNewFolder.AccessibleName = "tsbAddNewFolder"
        Me.tsbAddNewFolder.Image = CType(resources.GetObject("tsbAddNewFolder.Image"), System.Drawing.Image)
        Me.tsbAddNewFolder.Name = "tsbAddNewFolder"
        Me.tsbAddNewFolder.Size = New System.Drawing.Size(123, 22)
        Me.tsbAddNewFolder.Text = "Add New"
        '
        'tsbRenameFolder
        '
        Me.tsbRenameFolder.AccessibleName = "tsbRenameFolder"
        Me.tsbRenameFolder.Image = CType(resources.GetObject("tsbRenameFolder.Image"), System.Drawing.Image)
        Me.tsbRenameFolder.Name = "tsbRenameFolder"
        Me.tsbRenameFolder.Size = New System.Drawing.Size(123, 22)
        Me.tsbRenameFolder.Text = "Rename"
        '
        'tsbDeleteFolderBut
        '
        Me.tsbDeleteFolderBut.AccessibleName = "tsbDeleteFolderBut"
        Me.tsbDeleteFolderBut.Image = CType(resources.GetObject("tsbDeleteFolderBut.Image"), System.Drawing.Image)
        Me.tsbDeleteFolderBut.Name = "tsbDeleteFolderBut"
        Me.tsbDeleteFolderBut.Size = New System.Drawing.Size(123, 22)
        Me.tsbDeleteFolderBut.Text = "Delete"
        '
        'PanelLibrary
        '
        Me.PanelLibrary.AccessibleName = "PanelLibrary"
        Me.PanelLibrary.Controls.Add(Me.PanelInsideComponentLibrary)
        Me.PanelLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLibrary.Location = New System.Drawing.Point(0, 0)
        Me.PanelLibrary.Name = "PanelLibrary"
        Me.PanelLibrary.Size = New System.Drawing.Size(344, 512)
        Me.PanelLibrary.TabIndex = 23
        '
        'PanelInsideComponentLibrary
        '
        Me.PanelInsideComponentLibrary.AccessibleName = "PanelInsideComponentLibrary"
        Me.PanelInsideComponentLibrary.Controls.Add(Me.SplitContainerInsertComponent)
        Me.PanelInsideComponentLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelInsideComponentLibrary.Location = New System.Drawing.Point(0, 0)
        Me.PanelInsideComponentLibrary.Name = "PanelInsideComponentLibrary"
        Me.PanelInsideComponentLibrary.Size = New System.Drawing.Size(344, 512)
        Me.PanelInsideComponentLibrary.TabIndex = 161
        '
        'SplitContainerInsertComponent
        '
        Me.SplitContainerInsertComponent.AccessibleName = "SplitContainerInsertComponent"
        Me.SplitContainerInsertComponent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerInsertComponent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerInsertComponent.IsSplitterFixed = True
        Me.SplitContainerInsertComponent.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerInsertComponent.Name = "SplitContainerInsertComponent"
        Me.SplitContainerInsertComponent.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerInsertComponent.Panel1
        '
        Me.SplitContainerInsertComponent.Panel1.Controls.Add(Me.SplitContainerLibrary)
        Me.SplitContainerInsertComponent.Panel1.Controls.Add(Me.PanelLibraryManage)
        '
        'SplitContainerInsertComponent.Panel2
        '
        Me.SplitContainerInsertComponent.Panel2.Controls.Add(Me.PanelSearchResult)
        Me.SplitContainerInsertComponent.Panel2Collapsed = True
        Me.SplitContainerInsertComponent.Size = New System.Drawing.Size(344, 512)
        Me.SplitContainerInsertComponent.SplitterDistance = 256
        Me.SplitContainerInsertComponent.TabIndex = 161
        '
        'SplitContainerLibrary
        '
        Me.SplitContainerLibrary.AccessibleName = "SplitContainerLibrary"
        Me.SplitContainerLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerLibrary.Location = New System.Drawing.Point(0, 71)
        Me.SplitContainerLibrary.Name = "SplitContainerLibrary"
        Me.SplitContainerLibrary.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerLibrary.Panel1
        '
        Me.SplitContainerLibrary.Panel1.Controls.Add(Me.TreeViewComponent)
        Me.SplitContainerLibrary.Panel1.Controls.Add(Me.PanelInfo)
        '
        'SplitContainerLibrary.Panel2
        '
        Me.SplitContainerLibrary.Panel2.Controls.Add(Me.PanelLSMenuView)
        Me.SplitContainerLibrary.Panel2.Controls.Add(Me.PanelReplaceChk)
        Me.SplitContainerLibrary.Panel2.Controls.Add(Me.lblResultStatus)
        Me.SplitContainerLibrary.Panel2Collapsed = True
        Me.SplitContainerLibrary.Size = New System.Drawing.Size(342, 439)
        Me.SplitContainerLibrary.SplitterDistance = 25
        Me.SplitContainerLibrary.TabIndex = 13
        '
        'TreeViewComponent
        '
        Me.TreeViewComponent.AccessibleName = "TreeViewComponent"
        Me.TreeViewComponent.AllowDrop = True
        Me.TreeViewComponent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewComponent.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TreeViewComponent.FullRowSelect = True
        Me.TreeViewComponent.HideSelection = False
        Me.TreeViewComponent.Location = New System.Drawing.Point(0, 45)
        Me.TreeViewComponent.Name = "TreeViewComponent"
        Me.TreeViewComponent.ShowLines = False
        Me.TreeViewComponent.ShowRootLines = False
        Me.TreeViewComponent.Size = New System.Drawing.Size(342, 394)
        Me.TreeViewComponent.StateImageList = Me.ImageList2
        Me.TreeViewComponent.TabIndex = 15
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Folder.gif")
        Me.ImageList2.Images.SetKeyName(1, "openfolder.gif")
        Me.ImageList2.Images.SetKeyName(2, "SelFolder.gif")
        Me.ImageList2.Images.SetKeyName(3, "Closed-standing-folder-16x16.png")
        Me.ImageList2.Images.SetKeyName(4, "Open-standing-folder-16.png")
        '
        'PanelInfo
        '
        Me.PanelInfo.AccessibleName = "PanelInfo"
        Me.PanelInfo.BackColor = System.Drawing.Color.Beige
        Me.PanelInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelInfo.Controls.Add(Me.PictureBox3)
        Me.PanelInfo.Controls.Add(Me.Label1)
        Me.PanelInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInfo.Location = New System.Drawing.Point(0, 0)
        Me.PanelInfo.Name = "PanelInfo"
        Me.PanelInfo.Size = New System.Drawing.Size(342, 45)
        Me.PanelInfo.TabIndex = 14
        '
        'PictureBox3
        '
        Me.PictureBox3.AccessibleName = "PictureBox3"
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(5, 6)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(42, 30)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox3.TabIndex = 1
        Me.PictureBox3.TabStop = False
        '
        'Label1
        '
        Me.Label1.AccessibleName = "Label1"
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(48, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(315, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "You are using an evaluation library. Switch to 'Demo Symbols' library to insert s" & _
    "ymbols into the drawing."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelLSMenuView
        '
        Me.PanelLSMenuView.Controls.Add(Me.LSviewMenuSymbol)
        Me.PanelLSMenuView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLSMenuView.Location = New System.Drawing.Point(0, 0)
        Me.PanelLSMenuView.Name = "PanelLSMenuView"
        Me.PanelLSMenuView.Size = New System.Drawing.Size(150, 21)
        Me.PanelLSMenuView.TabIndex = 127
        '
        'LSviewMenuSymbol
        '
        Me.LSviewMenuSymbol.AccessibleName = "LSviewMenuSymbol"
        Me.LSviewMenuSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LSviewMenuSymbol.ExplodeSystem = False
        Me.LSviewMenuSymbol.Location = New System.Drawing.Point(0, 0)
        Me.LSviewMenuSymbol.Margin = New System.Windows.Forms.Padding(4)
        Me.LSviewMenuSymbol.Name = "LSviewMenuSymbol"
        Me.LSviewMenuSymbol.Padding = New System.Windows.Forms.Padding(3)
        Me.LSviewMenuSymbol.ReplaceSymbol = False
        Me.LSviewMenuSymbol.Size = New System.Drawing.Size(150, 21)
        Me.LSviewMenuSymbol.TabIndex = 37
        '
        'PanelReplaceChk
        '
        Me.PanelReplaceChk.Controls.Add(Me.ChkReplaceSymbol)
        Me.PanelReplaceChk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelReplaceChk.Location = New System.Drawing.Point(0, 21)
        Me.PanelReplaceChk.Name = "PanelReplaceChk"
        Me.PanelReplaceChk.Size = New System.Drawing.Size(150, 25)
        Me.PanelReplaceChk.TabIndex = 128
        '
        'ChkReplaceSymbol
        '
        Me.ChkReplaceSymbol.AccessibleName = "ChkReplaceSymbol"
        Me.ChkReplaceSymbol.Enabled = False
        Me.ChkReplaceSymbol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkReplaceSymbol.Location = New System.Drawing.Point(8, 0)
        Me.ChkReplaceSymbol.Name = "ChkReplaceSymbol"
        Me.ChkReplaceSymbol.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ChkReplaceSymbol.Size = New System.Drawing.Size(150, 25)
        Me.ChkReplaceSymbol.TabIndex = 38
        Me.ChkReplaceSymbol.Text = "Replace symbol"
        Me.ChkReplaceSymbol.UseVisualStyleBackColor = True
        '
        'lblResultStatus
        '
        Me.lblResultStatus.AccessibleName = "lblResultStatus"
        Me.lblResultStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblResultStatus.BackColor = System.Drawing.SystemColors.Window
        Me.lblResultStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResultStatus.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblResultStatus.Location = New System.Drawing.Point(1782, 2865)
        Me.lblResultStatus.Name = "lblResultStatus"
        Me.lblResultStatus.Size = New System.Drawing.Size(263, 29)
        Me.lblResultStatus.TabIndex = 126
        Me.lblResultStatus.Text = "There is no symbol to display."
        Me.lblResultStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblResultStatus.Visible = False
        '
        'PanelLibraryManage
        '
        Me.PanelLibraryManage.AccessibleName = "PanelLibraryManage"
        Me.PanelLibraryManage.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelLibraryManage.Controls.Add(Me.Panel11)
        Me.PanelLibraryManage.Controls.Add(Me.Panel9)
        Me.PanelLibraryManage.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLibraryManage.Location = New System.Drawing.Point(0, 0)
        Me.PanelLibraryManage.Name = "PanelLibraryManage"
        Me.PanelLibraryManage.Size = New System.Drawing.Size(342, 71)
        Me.PanelLibraryManage.TabIndex = 10
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.LblSerachColapse)
        Me.Panel11.Controls.Add(Me.MetroTextBoxCompSearch)
        Me.Panel11.Controls.Add(Me.LblSearch)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(0, 32)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(342, 39)
        Me.Panel11.TabIndex = 22
        '
        'LblSerachColapse
        '
        Me.LblSerachColapse.AccessibleName = "LblSerachColapse"
        Me.LblSerachColapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSerachColapse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSerachColapse.Image = CType(resources.GetObject("LblSerachColapse.Image"), System.Drawing.Image)
        Me.LblSerachColapse.Location = New System.Drawing.Point(299, 8)
        Me.LblSerachColapse.Name = "LblSerachColapse"
        Me.LblSerachColapse.Size = New System.Drawing.Size(36, 23)
        Me.LblSerachColapse.TabIndex = 170
        Me.LblSerachColapse.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.LblSerachColapse, "More search options")
        Me.LblSerachColapse.UseVisualStyleBackColor = True
        '
        'MetroTextBoxCompSearch
        '
        Me.MetroTextBoxCompSearch.AccessibleName = "MetroTextBoxCompSearch"
        Me.MetroTextBoxCompSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.MetroTextBoxCompSearch.CustomButton.Image = Nothing
        Me.MetroTextBoxCompSearch.CustomButton.Location = New System.Drawing.Point(199, 2)
        Me.MetroTextBoxCompSearch.CustomButton.Name = ""
        Me.MetroTextBoxCompSearch.CustomButton.Size = New System.Drawing.Size(19, 19)
        Me.MetroTextBoxCompSearch.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.MetroTextBoxCompSearch.CustomButton.TabIndex = 1
        Me.MetroTextBoxCompSearch.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.MetroTextBoxCompSearch.CustomButton.UseSelectable = True
        Me.MetroTextBoxCompSearch.CustomButton.Visible = False
        Me.MetroTextBoxCompSearch.DisplayIcon = True
        Me.MetroTextBoxCompSearch.Icon = CType(resources.GetObject("MetroTextBoxCompSearch.Icon"), System.Drawing.Image)
        Me.MetroTextBoxCompSearch.Lines = New String(-1) {}
        Me.MetroTextBoxCompSearch.Location = New System.Drawing.Point(72, 7)
        Me.MetroTextBoxCompSearch.MaxLength = 32767
        Me.MetroTextBoxCompSearch.Name = "MetroTextBoxCompSearch"
        Me.MetroTextBoxCompSearch.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.MetroTextBoxCompSearch.PromptText = "Component Type"
        Me.MetroTextBoxCompSearch.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.MetroTextBoxCompSearch.SelectedText = ""
        Me.MetroTextBoxCompSearch.SelectionLength = 0
        Me.MetroTextBoxCompSearch.SelectionStart = 0
        Me.MetroTextBoxCompSearch.ShortcutsEnabled = True
        Me.MetroTextBoxCompSearch.ShowClearButton = True
        Me.MetroTextBoxCompSearch.Size = New System.Drawing.Size(221, 24)
        Me.MetroTextBoxCompSearch.TabIndex = 169
        Me.MetroTextBoxCompSearch.UseSelectable = True
        Me.MetroTextBoxCompSearch.WaterMark = "Component Type"
        Me.MetroTextBoxCompSearch.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.MetroTextBoxCompSearch.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'LblSearch
        '
        Me.LblSearch.AccessibleName = "LblSearch"
        Me.LblSearch.AutoSize = True
        Me.LblSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSearch.Location = New System.Drawing.Point(27, 13)
        Me.LblSearch.Name = "LblSearch"
        Me.LblSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblSearch.Size = New System.Drawing.Size(41, 13)
        Me.LblSearch.TabIndex = 167
        Me.LblSearch.Text = "Search"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.PanelLibraryLabel)
        Me.Panel9.Controls.Add(Me.Panel12)
        Me.Panel9.Controls.Add(Me.LblLibraryColapse)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(342, 32)
        Me.Panel9.TabIndex = 21
        '
        'PanelLibraryLabel
        '
        Me.PanelLibraryLabel.AccessibleName = "PanelLibraryLabel"
        Me.PanelLibraryLabel.Controls.Add(Me.Label4)
        Me.PanelLibraryLabel.Controls.Add(Me.ComLibrary)
        Me.PanelLibraryLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLibraryLabel.Location = New System.Drawing.Point(24, 0)
        Me.PanelLibraryLabel.Name = "PanelLibraryLabel"
        Me.PanelLibraryLabel.Size = New System.Drawing.Size(294, 32)
        Me.PanelLibraryLabel.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AccessibleName = "Label4"
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(1, 12)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label4.Size = New System.Drawing.Size(40, 17)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Library"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComLibrary
        '
        Me.ComLibrary.AccessibleName = "ComLibrary"
        Me.ComLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComLibrary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComLibrary.FormattingEnabled = True
        Me.ComLibrary.Location = New System.Drawing.Point(49, 8)
        Me.ComLibrary.Name = "ComLibrary"
        Me.ComLibrary.Size = New System.Drawing.Size(220, 21)
        Me.ComLibrary.TabIndex = 1
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.PictBoxUp)
        Me.Panel12.Controls.Add(Me.Panel8)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(24, 32)
        Me.Panel12.TabIndex = 21
        '
        'PictBoxUp
        '
        Me.PictBoxUp.AccessibleName = "PictBoxUp"
        Me.PictBoxUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictBoxUp.Enabled = False
        Me.PictBoxUp.FlatAppearance.BorderSize = 0
        Me.PictBoxUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PictBoxUp.Image = CType(resources.GetObject("PictBoxUp.Image"), System.Drawing.Image)
        Me.PictBoxUp.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PictBoxUp.Location = New System.Drawing.Point(0, 10)
        Me.PictBoxUp.Margin = New System.Windows.Forms.Padding(0)
        Me.PictBoxUp.Name = "PictBoxUp"
        Me.PictBoxUp.Size = New System.Drawing.Size(24, 22)
        Me.PictBoxUp.TabIndex = 3
        Me.PictBoxUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.PictBoxUp, "Back")
        Me.PictBoxUp.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(24, 10)
        Me.Panel8.TabIndex = 16
        '
        'LblLibraryColapse
        '
        Me.LblLibraryColapse.AccessibleName = "LblLibraryColapse"
        Me.LblLibraryColapse.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblLibraryColapse.Enabled = False
        Me.LblLibraryColapse.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblLibraryColapse.ImageList = Me.ImageList3
        Me.LblLibraryColapse.Location = New System.Drawing.Point(318, 0)
        Me.LblLibraryColapse.Name = "LblLibraryColapse"
        Me.LblLibraryColapse.Size = New System.Drawing.Size(24, 32)
        Me.LblLibraryColapse.TabIndex = 19
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "ColapseN.ico")
        Me.ImageList3.Images.SetKeyName(1, "ExpandN.ico")
        '
        'PanelSearchResult
        '
        Me.PanelSearchResult.AccessibleName = "PanelSearchResult"
        Me.PanelSearchResult.Controls.Add(Me.SplitContainerSearch)
        Me.PanelSearchResult.Controls.Add(Me.PanelSearchClose)
        Me.PanelSearchResult.Controls.Add(Me.PanelEditControlsInSearch)
        Me.PanelSearchResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSearchResult.Location = New System.Drawing.Point(0, 0)
        Me.PanelSearchResult.Name = "PanelSearchResult"
        Me.PanelSearchResult.Size = New System.Drawing.Size(148, 44)
        Me.PanelSearchResult.TabIndex = 16
        '
        'SplitContainerSearch
        '
        Me.SplitContainerSearch.AccessibleName = "SplitContainerSearch"
        Me.SplitContainerSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerSearch.IsSplitterFixed = True
        Me.SplitContainerSearch.Location = New System.Drawing.Point(0, 84)
        Me.SplitContainerSearch.Name = "SplitContainerSearch"
        Me.SplitContainerSearch.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSearch.Panel1
        '
        Me.SplitContainerSearch.Panel1.Controls.Add(Me.DGVBaseModels)
        Me.SplitContainerSearch.Panel1.Controls.Add(Me.SerchresultMsg)
        '
        'SplitContainerSearch.Panel2
        '
        Me.SplitContainerSearch.Panel2.Controls.Add(Me.SplitContainerLinkedSymbol)
        Me.SplitContainerSearch.Panel2.Controls.Add(Me.PanelAvlSymbols)
        Me.SplitContainerSearch.Size = New System.Drawing.Size(148, 0)
        Me.SplitContainerSearch.SplitterDistance = 25
        Me.SplitContainerSearch.TabIndex = 20
        '
        'DGVBaseModels
        '
        Me.DGVBaseModels.AccessibleName = "DGVBaseModels"
        Me.DGVBaseModels.AllowUserToAddRows = False
        Me.DGVBaseModels.AllowUserToDeleteRows = False
        Me.DGVBaseModels.AllowUserToResizeRows = False
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Beige
        Me.DGVBaseModels.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.DGVBaseModels.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DGVBaseModels.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGVBaseModels.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVBaseModels.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DGVBaseModels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVBaseModels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVBaseModels.Location = New System.Drawing.Point(0, 0)
        Me.DGVBaseModels.MultiSelect = False
        Me.DGVBaseModels.Name = "DGVBaseModels"
        Me.DGVBaseModels.ReadOnly = True
        Me.DGVBaseModels.RowHeadersVisible = False
        Me.DGVBaseModels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVBaseModels.Size = New System.Drawing.Size(146, 23)
        Me.DGVBaseModels.TabIndex = 162
        '
        'SerchresultMsg
        '
        Me.SerchresultMsg.AccessibleName = "SerchresultMsg"
        Me.SerchresultMsg.BackColor = System.Drawing.SystemColors.Window
        Me.SerchresultMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerchresultMsg.ForeColor = System.Drawing.SystemColors.Highlight
        Me.SerchresultMsg.Location = New System.Drawing.Point(65, 45)
        Me.SerchresultMsg.Name = "SerchresultMsg"
        Me.SerchresultMsg.Size = New System.Drawing.Size(228, 23)
        Me.SerchresultMsg.TabIndex = 163
        Me.SerchresultMsg.Text = "There is no data to display."
        Me.SerchresultMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SerchresultMsg.Visible = False
        '
        'SplitContainerLinkedSymbol
        '
        Me.SplitContainerLinkedSymbol.AccessibleName = "SplitContainerLinkedSymbol"
        Me.SplitContainerLinkedSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerLinkedSymbol.IsSplitterFixed = True
        Me.SplitContainerLinkedSymbol.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainerLinkedSymbol.Name = "SplitContainerLinkedSymbol"
        Me.SplitContainerLinkedSymbol.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerLinkedSymbol.Panel1
        '
        Me.SplitContainerLinkedSymbol.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainerLinkedSymbol.Panel1.Controls.Add(Me.PanelReplaceSymbolBottm)
        '
        'SplitContainerLinkedSymbol.Panel2
        '
        Me.SplitContainerLinkedSymbol.Panel2.Controls.Add(Me.DGVLinkedSymbol)
        Me.SplitContainerLinkedSymbol.Panel2.Controls.Add(Me.PanelAvailableLinkedSymbol)
        Me.SplitContainerLinkedSymbol.Panel2Collapsed = True
        Me.SplitContainerLinkedSymbol.Size = New System.Drawing.Size(146, 50)
        Me.SplitContainerLinkedSymbol.SplitterDistance = 25
        Me.SplitContainerLinkedSymbol.TabIndex = 126
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LsSearchedSymbol)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(146, 25)
        Me.Panel1.TabIndex = 128
        '
        'LsSearchedSymbol
        '
        Me.LsSearchedSymbol.AccessibleName = "LsSearchedSymbol"
        Me.LsSearchedSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LsSearchedSymbol.ExplodeSystem = False
        Me.LsSearchedSymbol.Location = New System.Drawing.Point(0, 0)
        Me.LsSearchedSymbol.Margin = New System.Windows.Forms.Padding(4)
        Me.LsSearchedSymbol.Name = "LsSearchedSymbol"
        Me.LsSearchedSymbol.Padding = New System.Windows.Forms.Padding(3)
        Me.LsSearchedSymbol.ReplaceSymbol = False
        Me.LsSearchedSymbol.Size = New System.Drawing.Size(146, 25)
        Me.LsSearchedSymbol.TabIndex = 36
        '
        'PanelReplaceSymbolBottm
        '
        Me.PanelReplaceSymbolBottm.AccessibleName = "PanelReplaceSymbolBottm"
        Me.PanelReplaceSymbolBottm.Controls.Add(Me.chkReplaceByModel)
        Me.PanelReplaceSymbolBottm.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelReplaceSymbolBottm.Location = New System.Drawing.Point(0, 25)
        Me.PanelReplaceSymbolBottm.Name = "PanelReplaceSymbolBottm"
        Me.PanelReplaceSymbolBottm.Size = New System.Drawing.Size(146, 25)
        Me.PanelReplaceSymbolBottm.TabIndex = 127
        '
        'chkReplaceByModel
        '
        Me.chkReplaceByModel.AccessibleName = "chkReplaceByModel"
        Me.chkReplaceByModel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkReplaceByModel.Enabled = False
        Me.chkReplaceByModel.Location = New System.Drawing.Point(0, 0)
        Me.chkReplaceByModel.Name = "chkReplaceByModel"
        Me.chkReplaceByModel.Padding = New System.Windows.Forms.Padding(8, 2, 0, 0)
        Me.chkReplaceByModel.Size = New System.Drawing.Size(146, 25)
        Me.chkReplaceByModel.TabIndex = 32
        Me.chkReplaceByModel.Text = "Replace symbol"
        Me.chkReplaceByModel.UseVisualStyleBackColor = True
        '
        'DGVLinkedSymbol
        '
        Me.DGVLinkedSymbol.AccessibleName = "DGVLinkedSymbol"
        Me.DGVLinkedSymbol.AllowUserToAddRows = False
        Me.DGVLinkedSymbol.AllowUserToDeleteRows = False
        Me.DGVLinkedSymbol.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.Beige
        Me.DGVLinkedSymbol.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.DGVLinkedSymbol.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DGVLinkedSymbol.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGVLinkedSymbol.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVLinkedSymbol.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DGVLinkedSymbol.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVLinkedSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVLinkedSymbol.Location = New System.Drawing.Point(0, 24)
        Me.DGVLinkedSymbol.MultiSelect = False
        Me.DGVLinkedSymbol.Name = "DGVLinkedSymbol"
        Me.DGVLinkedSymbol.ReadOnly = True
        Me.DGVLinkedSymbol.RowHeadersVisible = False
        Me.DGVLinkedSymbol.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVLinkedSymbol.Size = New System.Drawing.Size(150, 22)
        Me.DGVLinkedSymbol.TabIndex = 169
        '
        'PanelAvailableLinkedSymbol
        '
        Me.PanelAvailableLinkedSymbol.AccessibleName = "PanelAvailableLinkedSymbol"
        Me.PanelAvailableLinkedSymbol.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelAvailableLinkedSymbol.Controls.Add(Me.LblAvLinkedSymbolColapse)
        Me.PanelAvailableLinkedSymbol.Controls.Add(Me.LblAvLinkedData)
        Me.PanelAvailableLinkedSymbol.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAvailableLinkedSymbol.Location = New System.Drawing.Point(0, 0)
        Me.PanelAvailableLinkedSymbol.Name = "PanelAvailableLinkedSymbol"
        Me.PanelAvailableLinkedSymbol.Size = New System.Drawing.Size(150, 24)
        Me.PanelAvailableLinkedSymbol.TabIndex = 170
        '
        'LblAvLinkedSymbolColapse
        '
        Me.LblAvLinkedSymbolColapse.AccessibleName = "LblAvLinkedSymbolColapse"
        Me.LblAvLinkedSymbolColapse.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblAvLinkedSymbolColapse.ImageIndex = 0
        Me.LblAvLinkedSymbolColapse.ImageList = Me.ImageList3
        Me.LblAvLinkedSymbolColapse.Location = New System.Drawing.Point(132, 0)
        Me.LblAvLinkedSymbolColapse.Name = "LblAvLinkedSymbolColapse"
        Me.LblAvLinkedSymbolColapse.Size = New System.Drawing.Size(18, 24)
        Me.LblAvLinkedSymbolColapse.TabIndex = 168
        '
        'LblAvLinkedData
        '
        Me.LblAvLinkedData.AccessibleName = "LblAvLinkedData"
        Me.LblAvLinkedData.AutoSize = True
        Me.LblAvLinkedData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAvLinkedData.Location = New System.Drawing.Point(1, 4)
        Me.LblAvLinkedData.Name = "LblAvLinkedData"
        Me.LblAvLinkedData.Size = New System.Drawing.Size(75, 13)
        Me.LblAvLinkedData.TabIndex = 167
        Me.LblAvLinkedData.Text = "Linked models"
        '
        'PanelAvlSymbols
        '
        Me.PanelAvlSymbols.AccessibleName = "PanelAvlSymbols"
        Me.PanelAvlSymbols.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelAvlSymbols.Controls.Add(Me.BtnShowLinkedModel)
        Me.PanelAvlSymbols.Controls.Add(Me.Label3)
        Me.PanelAvlSymbols.Controls.Add(Me.LblAvlSymbolColapse)
        Me.PanelAvlSymbols.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAvlSymbols.Location = New System.Drawing.Point(0, 0)
        Me.PanelAvlSymbols.Name = "PanelAvlSymbols"
        Me.PanelAvlSymbols.Size = New System.Drawing.Size(146, 24)
        Me.PanelAvlSymbols.TabIndex = 169
        '
        'BtnShowLinkedModel
        '
        Me.BtnShowLinkedModel.AccessibleName = "BtnShowLinkedModel"
        Me.BtnShowLinkedModel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnShowLinkedModel.FlatAppearance.BorderSize = 0
        Me.BtnShowLinkedModel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowLinkedModel.Image = CType(resources.GetObject("BtnShowLinkedModel.Image"), System.Drawing.Image)
        Me.BtnShowLinkedModel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnShowLinkedModel.Location = New System.Drawing.Point(106, 0)
        Me.BtnShowLinkedModel.Name = "BtnShowLinkedModel"
        Me.BtnShowLinkedModel.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.BtnShowLinkedModel.Size = New System.Drawing.Size(22, 24)
        Me.BtnShowLinkedModel.TabIndex = 174
        Me.ToolTip1.SetToolTip(Me.BtnShowLinkedModel, "Show Linked Models")
        Me.BtnShowLinkedModel.UseVisualStyleBackColor = True
        Me.BtnShowLinkedModel.Visible = False
        '
        'Label3
        '
        Me.Label3.AccessibleName = "Label3"
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(159, 24)
        Me.Label3.TabIndex = 167
        Me.Label3.Text = "Linked Symbols"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblAvlSymbolColapse
        '
        Me.LblAvlSymbolColapse.AccessibleName = "LblAvlSymbolColapse"
        Me.LblAvlSymbolColapse.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblAvlSymbolColapse.ImageIndex = 0
        Me.LblAvlSymbolColapse.ImageList = Me.ImageList3
        Me.LblAvlSymbolColapse.Location = New System.Drawing.Point(128, 0)
        Me.LblAvlSymbolColapse.Name = "LblAvlSymbolColapse"
        Me.LblAvlSymbolColapse.Size = New System.Drawing.Size(18, 24)
        Me.LblAvlSymbolColapse.TabIndex = 168
        '
        'PanelSearchClose
        '
        Me.PanelSearchClose.AccessibleName = "PanelSearchClose"
        Me.PanelSearchClose.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelSearchClose.Controls.Add(Me.PictureBoxClrSymbolSearch)
        Me.PanelSearchClose.Controls.Add(Me.LabelSearchResult)
        Me.PanelSearchClose.Controls.Add(Me.BtnBack)
        Me.PanelSearchClose.Controls.Add(Me.BtnSearchModelCode)
        Me.PanelSearchClose.Controls.Add(Me.BtnViewModelProp)
        Me.PanelSearchClose.Controls.Add(Me.BtnViewDatatSheet)
        Me.PanelSearchClose.Controls.Add(Me.LblSearchModel)
        Me.PanelSearchClose.Controls.Add(Me.PictureBoxClose)
        Me.PanelSearchClose.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSearchClose.Location = New System.Drawing.Point(0, 60)
        Me.PanelSearchClose.Name = "PanelSearchClose"
        Me.PanelSearchClose.Size = New System.Drawing.Size(148, 24)
        Me.PanelSearchClose.TabIndex = 19
        '
        'PictureBoxClrSymbolSearch
        '
        Me.PictureBoxClrSymbolSearch.AccessibleName = "PictureBoxClrSymbolSearch"
        Me.PictureBoxClrSymbolSearch.BackColor = System.Drawing.Color.AliceBlue
        Me.PictureBoxClrSymbolSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBoxClrSymbolSearch.Enabled = False
        Me.PictureBoxClrSymbolSearch.Image = CType(resources.GetObject("PictureBoxClrSymbolSearch.Image"), System.Drawing.Image)
        Me.PictureBoxClrSymbolSearch.Location = New System.Drawing.Point(11, 0)
        Me.PictureBoxClrSymbolSearch.Name = "PictureBoxClrSymbolSearch"
        Me.PictureBoxClrSymbolSearch.Size = New System.Drawing.Size(25, 24)
        Me.PictureBoxClrSymbolSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxClrSymbolSearch.TabIndex = 173
        Me.PictureBoxClrSymbolSearch.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBoxClrSymbolSearch, "Clear Selection")
        Me.PictureBoxClrSymbolSearch.Visible = False
        '
        'LabelSearchResult
        '
        Me.LabelSearchResult.AccessibleName = "LabelSearchResult"
        Me.LabelSearchResult.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelSearchResult.Location = New System.Drawing.Point(28, 0)
        Me.LabelSearchResult.Name = "LabelSearchResult"
        Me.LabelSearchResult.Size = New System.Drawing.Size(131, 24)
        Me.LabelSearchResult.TabIndex = 1
        Me.LabelSearchResult.Text = "Search result"
        Me.LabelSearchResult.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnBack
        '
        Me.BtnBack.AccessibleName = "BtnBack"
        Me.BtnBack.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnBack.FlatAppearance.BorderSize = 0
        Me.BtnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBack.Image = CType(resources.GetObject("BtnBack.Image"), System.Drawing.Image)
        Me.BtnBack.Location = New System.Drawing.Point(0, 0)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(28, 24)
        Me.BtnBack.TabIndex = 168
        Me.ToolTip1.SetToolTip(Me.BtnBack, "Back")
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'BtnSearchModelCode
        '
        Me.BtnSearchModelCode.AccessibleName = "BtnSearchModelCode"
        Me.BtnSearchModelCode.Dock = System.Windows.Forms.DockStyle.Right
    End Sub
End Class
