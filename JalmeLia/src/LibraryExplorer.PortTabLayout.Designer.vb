Partial Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryExplorer))
        Me.BtnSearchModelCode.FlatAppearance.BorderSize = 0
        Me.BtnSearchModelCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSearchModelCode.Image = CType(resources.GetObject("BtnSearchModelCode.Image"), System.Drawing.Image)
        Me.BtnSearchModelCode.Location = New System.Drawing.Point(36, 0)
        Me.BtnSearchModelCode.Name = "BtnSearchModelCode"
        Me.BtnSearchModelCode.Size = New System.Drawing.Size(22, 24)
        Me.BtnSearchModelCode.TabIndex = 169
        Me.ToolTip1.SetToolTip(Me.BtnSearchModelCode, "Search for Model Code")
        Me.BtnSearchModelCode.UseVisualStyleBackColor = True
        Me.BtnSearchModelCode.Visible = False
        '
        'BtnViewModelProp
        '
        Me.BtnViewModelProp.AccessibleName = "BtnViewModelProp"
        Me.BtnViewModelProp.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnViewModelProp.FlatAppearance.BorderSize = 0
        Me.BtnViewModelProp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnViewModelProp.Image = CType(resources.GetObject("BtnViewModelProp.Image"), System.Drawing.Image)
        Me.BtnViewModelProp.Location = New System.Drawing.Point(58, 0)
        Me.BtnViewModelProp.Name = "BtnViewModelProp"
        Me.BtnViewModelProp.Size = New System.Drawing.Size(22, 24)
        Me.BtnViewModelProp.TabIndex = 170
        Me.ToolTip1.SetToolTip(Me.BtnViewModelProp, "View model properties")
        Me.BtnViewModelProp.UseVisualStyleBackColor = True
        Me.BtnViewModelProp.Visible = False
        '
        'BtnViewDatatSheet
        '
        Me.BtnViewDatatSheet.AccessibleName = "BtnViewDatatSheet"
        Me.BtnViewDatatSheet.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnViewDatatSheet.FlatAppearance.BorderSize = 0
        Me.BtnViewDatatSheet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnViewDatatSheet.Image = CType(resources.GetObject("BtnViewDatatSheet.Image"), System.Drawing.Image)
        Me.BtnViewDatatSheet.Location = New System.Drawing.Point(80, 0)
        Me.BtnViewDatatSheet.Name = "BtnViewDatatSheet"
        Me.BtnViewDatatSheet.Size = New System.Drawing.Size(28, 24)
        Me.BtnViewDatatSheet.TabIndex = 171
        Me.ToolTip1.SetToolTip(Me.BtnViewDatatSheet, "View Data Sheet")
        Me.BtnViewDatatSheet.UseVisualStyleBackColor = True
        Me.BtnViewDatatSheet.Visible = False
        '
        'LblSearchModel
        '
        Me.LblSearchModel.AccessibleName = "LblSearchModel"
        Me.LblSearchModel.Dock = System.Windows.Forms.DockStyle.Right
        Me.LblSearchModel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblSearchModel.ImageIndex = 1
        Me.LblSearchModel.ImageList = Me.ImageList3
        Me.LblSearchModel.Location = New System.Drawing.Point(108, 0)
        Me.LblSearchModel.Name = "LblSearchModel"
        Me.LblSearchModel.Size = New System.Drawing.Size(17, 24)
        Me.LblSearchModel.TabIndex = 168
        Me.LblSearchModel.Visible = False
        '
        'PictureBoxClose
        '
        Me.PictureBoxClose.AccessibleName = "PictureBoxClose"
        Me.PictureBoxClose.BackColor = System.Drawing.Color.AliceBlue
        Me.PictureBoxClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBoxClose.Image = CType(resources.GetObject("PictureBoxClose.Image"), System.Drawing.Image)
        Me.PictureBoxClose.InitialImage = CType(resources.GetObject("PictureBoxClose.InitialImage"), System.Drawing.Image)
        Me.PictureBoxClose.Location = New System.Drawing.Point(125, 0)
        Me.PictureBoxClose.Name = "PictureBoxClose"
        Me.PictureBoxClose.Size = New System.Drawing.Size(23, 24)
        Me.PictureBoxClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxClose.TabIndex = 0
        Me.PictureBoxClose.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBoxClose, "Close Advanced search")
        '
        'PanelEditControlsInSearch
        '
        Me.PanelEditControlsInSearch.AccessibleName = "PanelEditControlsInSearch"
        Me.PanelEditControlsInSearch.BorderColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PanelEditControlsInSearch.Controls.Add(Me.ToolStripEditInSearch)
        Me.PanelEditControlsInSearch.Controls.Add(Me.Panel22)
        Me.PanelEditControlsInSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEditControlsInSearch.Location = New System.Drawing.Point(0, 0)
        Me.PanelEditControlsInSearch.Name = "PanelEditControlsInSearch"
        Me.PanelEditControlsInSearch.Size = New System.Drawing.Size(148, 60)
        Me.PanelEditControlsInSearch.TabIndex = 227
        Me.PanelEditControlsInSearch.Visible = False
        '
        'ToolStripEditInSearch
        '
        Me.ToolStripEditInSearch.AccessibleName = "tbSymols"
        Me.ToolStripEditInSearch.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ToolStripEditInSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripEditInSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripEditInSearch.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripEditInSearch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnEditSymbolFromSearch, Me.BtnDeleteSymbolFromSearch, Me.ToolStripSeparator4, Me.ToolStripButton9})
        Me.ToolStripEditInSearch.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripEditInSearch.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripEditInSearch.Margin = New System.Windows.Forms.Padding(1)
        Me.ToolStripEditInSearch.Name = "ToolStripEditInSearch"
        Me.ToolStripEditInSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.ToolStripEditInSearch.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripEditInSearch.Size = New System.Drawing.Size(125, 60)
        Me.ToolStripEditInSearch.TabIndex = 17
        Me.ToolStripEditInSearch.Text = "ToolStrip1"
        '
        'BtnEditSymbolFromSearch
        '
        Me.BtnEditSymbolFromSearch.AccessibleName = "BtnEditSymbolFromSearch"
        Me.BtnEditSymbolFromSearch.Enabled = False
        Me.BtnEditSymbolFromSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.BtnEditSymbolFromSearch.Image = CType(resources.GetObject("BtnEditSymbolFromSearch.Image"), System.Drawing.Image)
        Me.BtnEditSymbolFromSearch.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnEditSymbolFromSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnEditSymbolFromSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnEditSymbolFromSearch.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.BtnEditSymbolFromSearch.Name = "BtnEditSymbolFromSearch"
        Me.BtnEditSymbolFromSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.BtnEditSymbolFromSearch.Size = New System.Drawing.Size(33, 55)
        Me.BtnEditSymbolFromSearch.Text = "Edit"
        Me.BtnEditSymbolFromSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEditSymbolFromSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnEditSymbolFromSearch.ToolTipText = "Edit the selected symbol"
        '
        'BtnDeleteSymbolFromSearch
        '
        Me.BtnDeleteSymbolFromSearch.AccessibleName = "BtnDeleteSymbolFromSearch"
        Me.BtnDeleteSymbolFromSearch.Enabled = False
        Me.BtnDeleteSymbolFromSearch.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.BtnDeleteSymbolFromSearch.Image = CType(resources.GetObject("BtnDeleteSymbolFromSearch.Image"), System.Drawing.Image)
        Me.BtnDeleteSymbolFromSearch.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnDeleteSymbolFromSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnDeleteSymbolFromSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDeleteSymbolFromSearch.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.BtnDeleteSymbolFromSearch.Name = "BtnDeleteSymbolFromSearch"
        Me.BtnDeleteSymbolFromSearch.Padding = New System.Windows.Forms.Padding(1)
        Me.BtnDeleteSymbolFromSearch.Size = New System.Drawing.Size(46, 55)
        Me.BtnDeleteSymbolFromSearch.Text = "Delete"
        Me.BtnDeleteSymbolFromSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnDeleteSymbolFromSearch.ToolTipText = "Permanently delete the selected symbol"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.AccessibleName = "tsbSymbolSeperator"
        Me.ToolStripSeparator4.AutoSize = False
        Me.ToolStripSeparator4.ForeColor = System.Drawing.SystemColors.Control
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(4, 61)
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.AccessibleName = "Btn_AddSymbol"
        Me.ToolStripButton9.Enabled = False
        Me.ToolStripButton9.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Margin = New System.Windows.Forms.Padding(1, 1, 0, 2)
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(32, 55)
        Me.ToolStripButton9.Text = "Add"
        Me.ToolStripButton9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButton9.ToolTipText = "Add a symbol from drawing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "into the Library."
        '
        'Panel22
        '
        Me.Panel22.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel22.Controls.Add(Me.Btn_CloseEditModeInSearch)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel22.Location = New System.Drawing.Point(125, 0)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(23, 60)
        Me.Panel22.TabIndex = 18
        '
        'Btn_CloseEditModeInSearch
        '
        Me.Btn_CloseEditModeInSearch.AccessibleName = "Btn_CloseEditModeInSearch"
        Me.Btn_CloseEditModeInSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Btn_CloseEditModeInSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_CloseEditModeInSearch.Image = CType(resources.GetObject("Btn_CloseEditModeInSearch.Image"), System.Drawing.Image)
        Me.Btn_CloseEditModeInSearch.InitialImage = CType(resources.GetObject("Btn_CloseEditModeInSearch.InitialImage"), System.Drawing.Image)
        Me.Btn_CloseEditModeInSearch.Location = New System.Drawing.Point(0, 0)
        Me.Btn_CloseEditModeInSearch.Name = "Btn_CloseEditModeInSearch"
        Me.Btn_CloseEditModeInSearch.Size = New System.Drawing.Size(23, 24)
        Me.Btn_CloseEditModeInSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Btn_CloseEditModeInSearch.TabIndex = 3
        Me.Btn_CloseEditModeInSearch.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Btn_CloseEditModeInSearch, "Close Library Editor")
        '
        'Panel4
        '
        Me.Panel4.AccessibleName = "Panel4"
        Me.Panel4.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel4.Controls.Add(Me.TxtTreePath)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Location = New System.Drawing.Point(813, 496)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(49, 26)
        Me.Panel4.TabIndex = 0
        '
        'TxtTreePath
        '
        Me.TxtTreePath.AccessibleName = "TxtTreePath"
        Me.TxtTreePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTreePath.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.TxtTreePath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtTreePath.Location = New System.Drawing.Point(33, 6)
        Me.TxtTreePath.Name = "TxtTreePath"
        Me.TxtTreePath.ReadOnly = True
        Me.TxtTreePath.Size = New System.Drawing.Size(13, 13)
        Me.TxtTreePath.TabIndex = 1
        Me.TxtTreePath.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleName = "PictureBox1"
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(7, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TabPort
        '
        Me.TabPort.AccessibleName = "TabPort"
        Me.TabPort.AutoScroll = True
        Me.TabPort.BackColor = System.Drawing.Color.Transparent
        Me.TabPort.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TabPort.Controls.Add(Me.PanelPort)
        Me.TabPort.Controls.Add(Me.PanelPortEdit)
        Me.TabPort.ImageIndex = 4
        Me.TabPort.Location = New System.Drawing.Point(4, 25)
        Me.TabPort.Name = "TabPort"
        Me.TabPort.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPort.Size = New System.Drawing.Size(348, 516)
        Me.TabPort.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TabPort, "External Port Library")
        Me.TabPort.ToolTipText = "External Port Library"
        Me.TabPort.UseVisualStyleBackColor = True
        '
        'PanelPort
        '
        Me.PanelPort.AccessibleName = "PanelPort"
        Me.PanelPort.AutoScroll = True
        Me.PanelPort.Controls.Add(Me.Panel15)
        Me.PanelPort.Controls.Add(Me.PanelConfigurePort)
        Me.PanelPort.Controls.Add(Me.Panel2)
        Me.PanelPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPort.Location = New System.Drawing.Point(3, 63)
        Me.PanelPort.Name = "PanelPort"
        Me.PanelPort.Size = New System.Drawing.Size(342, 450)
        Me.PanelPort.TabIndex = 0
        '
        'Panel15
        '
        Me.Panel15.AccessibleName = "Panel15"
        Me.Panel15.Controls.Add(Me.butPortDataclear)
        Me.Panel15.Controls.Add(Me.ChkClearData)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 435)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(325, 25)
        Me.Panel15.TabIndex = 22
        '
        'ChkClearData
        '
        Me.ChkClearData.AccessibleName = "ChkClearData"
        Me.ChkClearData.AutoSize = True
        Me.ChkClearData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkClearData.Location = New System.Drawing.Point(8, 3)
        Me.ChkClearData.MaximumSize = New System.Drawing.Size(180, 0)
        Me.ChkClearData.Name = "ChkClearData"
        Me.ChkClearData.Size = New System.Drawing.Size(137, 18)
        Me.ChkClearData.TabIndex = 19
        Me.ChkClearData.Text = "Clear data on insertion"
        Me.ChkClearData.UseVisualStyleBackColor = True
        '
        'butPortDataclear
        '
        Me.butPortDataclear.AccessibleName = "butPortDataclear"
        Me.butPortDataclear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butPortDataclear.Location = New System.Drawing.Point(249, 1)
        Me.butPortDataclear.Name = "butPortDataclear"
        Me.butPortDataclear.Size = New System.Drawing.Size(75, 24)
        Me.butPortDataclear.TabIndex = 21
        Me.butPortDataclear.Text = "Clear"
        Me.butPortDataclear.UseVisualStyleBackColor = True
        '
        'PanelConfigurePort
        '
        Me.PanelConfigurePort.AccessibleName = "PanelConfigurePort"
        Me.PanelConfigurePort.Controls.Add(Me.ComboPortSize)
        Me.PanelConfigurePort.Controls.Add(Me.ComboPortType)
        Me.PanelConfigurePort.Controls.Add(Me.ButtResetPortGrid)
        Me.PanelConfigurePort.Controls.Add(Me.DataGridPort)
        Me.PanelConfigurePort.Controls.Add(Me.Panel6)
        Me.PanelConfigurePort.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelConfigurePort.Location = New System.Drawing.Point(0, 282)
        Me.PanelConfigurePort.Name = "PanelConfigurePort"
        Me.PanelConfigurePort.Size = New System.Drawing.Size(325, 153)
        Me.PanelConfigurePort.TabIndex = 18
        '
        'ComboPortSize
        '
        Me.ComboPortSize.AccessibleName = "ComboPortSize"
        Me.ComboPortSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPortSize.FormattingEnabled = True
        Me.ComboPortSize.Location = New System.Drawing.Point(181, 82)
        Me.ComboPortSize.Name = "ComboPortSize"
        Me.ComboPortSize.Size = New System.Drawing.Size(121, 21)
        Me.ComboPortSize.TabIndex = 9
        Me.ComboPortSize.Visible = False
        '
        'ComboPortType
        '
        Me.ComboPortType.AccessibleName = "ComboPortType"
        Me.ComboPortType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPortType.FormattingEnabled = True
        Me.ComboPortType.Location = New System.Drawing.Point(43, 82)
        Me.ComboPortType.Name = "ComboPortType"
        Me.ComboPortType.Size = New System.Drawing.Size(121, 21)
        Me.ComboPortType.TabIndex = 9
        Me.ComboPortType.Visible = False
        '
        'ButtResetPortGrid
        '
        Me.ButtResetPortGrid.AccessibleName = "ButtResetPortGrid"
        Me.ButtResetPortGrid.Location = New System.Drawing.Point(645, 156)
        Me.ButtResetPortGrid.Name = "ButtResetPortGrid"
        Me.ButtResetPortGrid.Size = New System.Drawing.Size(75, 23)
        Me.ButtResetPortGrid.TabIndex = 13
        Me.ButtResetPortGrid.Text = "Reset"
        Me.ButtResetPortGrid.UseVisualStyleBackColor = True
        '
        'DataGridPort
        '
        Me.DataGridPort.AccessibleName = "DataGridPort"
        Me.DataGridPort.AllowUserToAddRows = False
        Me.DataGridPort.AllowUserToDeleteRows = False
        Me.DataGridPort.AllowUserToResizeRows = False
        Me.DataGridPort.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.DataGridPort.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridPort.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridPort.ColumnHeadersVisible = False
        Me.DataGridPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridPort.Location = New System.Drawing.Point(0, 27)
        Me.DataGridPort.MultiSelect = False
        Me.DataGridPort.Name = "DataGridPort"
        Me.DataGridPort.RowHeadersVisible = False
        Me.DataGridPort.RowHeadersWidth = 42
        Me.DataGridPort.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridPort.Size = New System.Drawing.Size(325, 126)
        Me.DataGridPort.TabIndex = 17
        Me.DataGridPort.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.AccessibleName = "Panel6"
        Me.Panel6.Controls.Add(Me.RadReturnLine)
        Me.Panel6.Controls.Add(Me.RadPressureLine)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(325, 27)
        Me.Panel6.TabIndex = 11
        '
        'RadReturnLine
        '
        Me.RadReturnLine.AccessibleName = "RadReturnLine"
        Me.RadReturnLine.AutoSize = True
        Me.RadReturnLine.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadReturnLine.Location = New System.Drawing.Point(165, 5)
        Me.RadReturnLine.Name = "RadReturnLine"
        Me.RadReturnLine.Size = New System.Drawing.Size(103, 18)
        Me.RadReturnLine.TabIndex = 2
        Me.RadReturnLine.Text = "Return line port"
        Me.RadReturnLine.UseVisualStyleBackColor = True
        '
        'RadPressureLine
        '
        Me.RadPressureLine.AccessibleName = "RadPressureLine"
        Me.RadPressureLine.AutoSize = True
        Me.RadPressureLine.Checked = True
        Me.RadPressureLine.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadPressureLine.Location = New System.Drawing.Point(4, 5)
        Me.RadPressureLine.Name = "RadPressureLine"
        Me.RadPressureLine.Size = New System.Drawing.Size(112, 18)
        Me.RadPressureLine.TabIndex = 1
        Me.RadPressureLine.TabStop = True
        Me.RadPressureLine.Text = "Pressure line port"
        Me.RadPressureLine.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AccessibleName = "Panel2"
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.GrpPreview)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(325, 282)
        Me.Panel2.TabIndex = 17
        '
        'Panel3
        '
        Me.Panel3.AccessibleName = "Panel3"
        Me.Panel3.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.PictureBoxCollapse)
        Me.Panel3.Controls.Add(Me.PictureBoxExpand)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 257)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(325, 24)
        Me.Panel3.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AccessibleName = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Configure External Port"
        '
        'PictureBoxCollapse
        '
        Me.PictureBoxCollapse.AccessibleName = "PictureBoxCollapse"
        Me.PictureBoxCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxCollapse.Image = CType(resources.GetObject("PictureBoxCollapse.Image"), System.Drawing.Image)
        Me.PictureBoxCollapse.Location = New System.Drawing.Point(304, 6)
        Me.PictureBoxCollapse.Name = "PictureBoxCollapse"
        Me.PictureBoxCollapse.Size = New System.Drawing.Size(15, 14)
        Me.PictureBoxCollapse.TabIndex = 1
        Me.PictureBoxCollapse.TabStop = False
        '
        'PictureBoxExpand
        '
        Me.PictureBoxExpand.AccessibleName = "PictureBoxExpand"
        Me.PictureBoxExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxExpand.Image = CType(resources.GetObject("PictureBoxExpand.Image"), System.Drawing.Image)
        Me.PictureBoxExpand.Location = New System.Drawing.Point(304, 5)
        Me.PictureBoxExpand.Name = "PictureBoxExpand"
        Me.PictureBoxExpand.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxExpand.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxExpand.TabIndex = 0
        Me.PictureBoxExpand.TabStop = False
        Me.PictureBoxExpand.Visible = False
        '
        'GrpPreview
        '
        Me.GrpPreview.AccessibleName = "GrpPreview"
        Me.GrpPreview.Controls.Add(Me.TxtPortName)
        Me.GrpPreview.Controls.Add(Me.ListViewPort)
        Me.GrpPreview.Controls.Add(Me.Label11)
        Me.GrpPreview.Controls.Add(Me.ChkMiddleAligned)
        Me.GrpPreview.Controls.Add(Me.ChkReplacePort)
        Me.GrpPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpPreview.Location = New System.Drawing.Point(0, 0)
        Me.GrpPreview.Name = "GrpPreview"
        Me.GrpPreview.Size = New System.Drawing.Size(325, 257)
        Me.GrpPreview.TabIndex = 11
        '
        'TxtPortName
        '
        Me.TxtPortName.AccessibleName = "TxtPortName"
        Me.TxtPortName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TxtPortName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TxtPortName.FormattingEnabled = True
        Me.TxtPortName.Location = New System.Drawing.Point(78, 8)
        Me.TxtPortName.Name = "TxtPortName"
        Me.TxtPortName.Size = New System.Drawing.Size(75, 24)
        Me.TxtPortName.TabIndex = 3
        Me.TxtPortName.Text = "?"
        '
        'ListViewPort
        '
        Me.ListViewPort.AccessibleName = "ListViewPort"
        Me.ListViewPort.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewPort.ExplodeSystem = False
        Me.ListViewPort.Location = New System.Drawing.Point(7, 40)
        Me.ListViewPort.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewPort.Name = "ListViewPort"
        Me.ListViewPort.Padding = New System.Windows.Forms.Padding(3)
        Me.ListViewPort.ReplaceSymbol = False
        Me.ListViewPort.Size = New System.Drawing.Size(312, 189)
        Me.ListViewPort.TabIndex = 33
        '
        'Label11
        '
        Me.Label11.AccessibleName = "Label11"
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Window
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(8, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Port Name"
        '
        'ChkMiddleAligned
        '
        Me.ChkMiddleAligned.AccessibleName = "ChkMiddleAligned"
        Me.ChkMiddleAligned.AutoSize = True
        Me.ChkMiddleAligned.Checked = True
        Me.ChkMiddleAligned.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkMiddleAligned.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkMiddleAligned.Location = New System.Drawing.Point(11, 235)
        Me.ChkMiddleAligned.Name = "ChkMiddleAligned"
        Me.ChkMiddleAligned.Size = New System.Drawing.Size(89, 18)
        Me.ChkMiddleAligned.TabIndex = 37
        Me.ChkMiddleAligned.Text = "Middle Align"
        Me.ChkMiddleAligned.UseVisualStyleBackColor = True
        '
        'ChkReplacePort
        '
        Me.ChkReplacePort.AccessibleName = "ChkReplacePort"
        Me.ChkReplacePort.AutoSize = True
        Me.ChkReplacePort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChkReplacePort.Location = New System.Drawing.Point(143, 235)
        Me.ChkReplacePort.Name = "ChkReplacePort"
        Me.ChkReplacePort.Size = New System.Drawing.Size(107, 18)
        Me.ChkReplacePort.TabIndex = 37
        Me.ChkReplacePort.Text = "Replace symbol"
        Me.ChkReplacePort.UseVisualStyleBackColor = True
        '
        'PanelPortEdit
        '
        Me.PanelPortEdit.AccessibleName = "PanelPortEdit"
        Me.PanelPortEdit.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelPortEdit.Controls.Add(Me.Panel20)
        Me.PanelPortEdit.Controls.Add(Me.ToolStripPort)
        Me.PanelPortEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPortEdit.Location = New System.Drawing.Point(3, 3)
        Me.PanelPortEdit.Name = "PanelPortEdit"
        Me.PanelPortEdit.Size = New System.Drawing.Size(342, 60)
        Me.PanelPortEdit.TabIndex = 16
        Me.PanelPortEdit.Visible = False
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel20.Controls.Add(Me.Btn_CloseEditorPort)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel20.Location = New System.Drawing.Point(319, 0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(23, 60)
        Me.Panel20.TabIndex = 38
        '
        'Btn_CloseEditorPort
        '
        Me.Btn_CloseEditorPort.AccessibleName = "Btn_CloseEditorPort"
        Me.Btn_CloseEditorPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Btn_CloseEditorPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_CloseEditorPort.Image = CType(resources.GetObject("Btn_CloseEditorPort.Image"), System.Drawing.Image)
        Me.Btn_CloseEditorPort.InitialImage = CType(resources.GetObject("Btn_CloseEditorPort.InitialImage"), System.Drawing.Image)
        Me.Btn_CloseEditorPort.Location = New System.Drawing.Point(0, 0)
        Me.Btn_CloseEditorPort.Name = "Btn_CloseEditorPort"
        Me.Btn_CloseEditorPort.Size = New System.Drawing.Size(23, 24)
        Me.Btn_CloseEditorPort.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Btn_CloseEditorPort.TabIndex = 37
        Me.Btn_CloseEditorPort.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Btn_CloseEditorPort, "Close Library Editor")
        '
        'ToolStripPort
        '
        Me.ToolStripPort.AccessibleName = "ToolStripPort"
        Me.ToolStripPort.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ToolStripPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPort.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPort.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPort.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Btn_EditPort, Me.Btn_DeletePort, Me.ToolStripSeparator2, Me.Btn_BuildNewPort, Me.Btn_AddPort})
        Me.ToolStripPort.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripPort.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPort.Name = "ToolStripPort"
        Me.ToolStripPort.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPort.Size = New System.Drawing.Size(342, 60)
        Me.ToolStripPort.TabIndex = 36
        Me.ToolStripPort.Text = "ToolStrip1"
        '
        'Btn_EditPort
        '
        Me.Btn_EditPort.AccessibleName = "Btn_EditPort"
        Me.Btn_EditPort.BackColor = System.Drawing.Color.Transparent
        Me.Btn_EditPort.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_EditPort.Image = CType(resources.GetObject("Btn_EditPort.Image"), System.Drawing.Image)
        Me.Btn_EditPort.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_EditPort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_EditPort.Name = "Btn_EditPort"
        Me.Btn_EditPort.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_EditPort.Size = New System.Drawing.Size(33, 57)
        Me.Btn_EditPort.Text = "Edit"
        Me.Btn_EditPort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Btn_EditPort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_EditPort.ToolTipText = "Edit the selected port"
        '
        'Btn_DeletePort
        '
        Me.Btn_DeletePort.AccessibleName = "Btn_DeletePort"
        Me.Btn_DeletePort.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_DeletePort.Image = CType(resources.GetObject("Btn_DeletePort.Image"), System.Drawing.Image)
        Me.Btn_DeletePort.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_DeletePort.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_DeletePort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_DeletePort.Name = "Btn_DeletePort"
        Me.Btn_DeletePort.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_DeletePort.Size = New System.Drawing.Size(46, 57)
        Me.Btn_DeletePort.Text = "Delete"
        Me.Btn_DeletePort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_DeletePort.ToolTipText = "Permanently delete the selected port"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 60)
        '
        'Btn_BuildNewPort
        '
        Me.Btn_BuildNewPort.AccessibleName = "Btn_BuildNewPort"
        Me.Btn_BuildNewPort.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_BuildNewPort.Image = CType(resources.GetObject("Btn_BuildNewPort.Image"), System.Drawing.Image)
        Me.Btn_BuildNewPort.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_BuildNewPort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_BuildNewPort.Name = "Btn_BuildNewPort"
        Me.Btn_BuildNewPort.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_BuildNewPort.Size = New System.Drawing.Size(39, 57)
        Me.Btn_BuildNewPort.Text = "Build"
        Me.Btn_BuildNewPort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Btn_BuildNewPort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_BuildNewPort.ToolTipText = "Build a new port and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "add it into the library."
        Me.Btn_BuildNewPort.Visible = False
        '
        'Btn_AddPort
        '
        Me.Btn_AddPort.AccessibleName = "Btn_AddPort"
        Me.Btn_AddPort.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Btn_AddPort.Image = CType(resources.GetObject("Btn_AddPort.Image"), System.Drawing.Image)
        Me.Btn_AddPort.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Btn_AddPort.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_AddPort.Name = "Btn_AddPort"
        Me.Btn_AddPort.Padding = New System.Windows.Forms.Padding(1)
        Me.Btn_AddPort.Size = New System.Drawing.Size(34, 57)
        Me.Btn_AddPort.Text = "Add"
        Me.Btn_AddPort.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Btn_AddPort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Btn_AddPort.ToolTipText = "Add a port from drawing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "into the Library."
        '
        'TabSubstem
        '
        Me.TabSubstem.AccessibleName = "TabSubstem"
        Me.TabSubstem.BackColor = System.Drawing.Color.Transparent
        Me.TabSubstem.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TabSubstem.Controls.Add(Me.SplitContainerSubSystemMain)
        Me.TabSubstem.ImageIndex = 1
        Me.TabSubstem.Location = New System.Drawing.Point(4, 25)
        Me.TabSubstem.Margin = New System.Windows.Forms.Padding(2)
        Me.TabSubstem.Name = "TabSubstem"
        Me.TabSubstem.Padding = New System.Windows.Forms.Padding(2)
        Me.TabSubstem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabSubstem.Size = New System.Drawing.Size(348, 516)
        Me.TabSubstem.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.TabSubstem, "Subsytem library")
        Me.TabSubstem.ToolTipText = "Subsytem library"
        Me.TabSubstem.UseVisualStyleBackColor = True
        '
        'SplitContainerSubSystemMain
        '
        Me.SplitContainerSubSystemMain.AccessibleName = "SplitContainerSubSystemMain"
        Me.SplitContainerSubSystemMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerSubSystemMain.IsSplitterFixed = True
        Me.SplitContainerSubSystemMain.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainerSubSystemMain.Name = "SplitContainerSubSystemMain"
        Me.SplitContainerSubSystemMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerSubSystemMain.Panel1
        '
        Me.SplitContainerSubSystemMain.Panel1.Controls.Add(Me.Panel10)
        Me.SplitContainerSubSystemMain.Panel1Collapsed = True
        '
        'SplitContainerSubSystemMain.Panel2
        '
        Me.SplitContainerSubSystemMain.Panel2.Controls.Add(Me.Panel19)
        Me.SplitContainerSubSystemMain.Size = New System.Drawing.Size(344, 512)
        Me.SplitContainerSubSystemMain.SplitterDistance = 60
        Me.SplitContainerSubSystemMain.TabIndex = 24
        '
        'Panel10
        '
        Me.Panel10.AccessibleName = "Panel10"
        Me.Panel10.Controls.Add(Me.PanelSubSystemSearch)
        Me.Panel10.Controls.Add(Me.PanelAdvControlSubSystem)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(150, 60)
        Me.Panel10.TabIndex = 22
        '
        'PanelSubSystemSearch
        '
        Me.PanelSubSystemSearch.AccessibleName = "PanelSubSystemSearch"
        Me.PanelSubSystemSearch.AutoScroll = True
        Me.PanelSubSystemSearch.Controls.Add(Me.PanelSubSysModelCode)
        Me.PanelSubSystemSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSubSystemSearch.Location = New System.Drawing.Point(0, 84)
        Me.PanelSubSystemSearch.Name = "PanelSubSystemSearch"
        Me.PanelSubSystemSearch.Size = New System.Drawing.Size(150, 0)
        Me.PanelSubSystemSearch.TabIndex = 162
        '
        'PanelSubSysModelCode
        '
        Me.PanelSubSysModelCode.AccessibleName = "PanelSubSysModelCode"
        Me.PanelSubSysModelCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSubSysModelCode.Controls.Add(Me.PanelSubSysSrchBtm)
        Me.PanelSubSysModelCode.Controls.Add(Me.PanelSubsystemSearchCriteria)
        Me.PanelSubSysModelCode.Controls.Add(Me.PanelSubsystemTop)
        Me.PanelSubSysModelCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSubSysModelCode.Location = New System.Drawing.Point(0, 0)
        Me.PanelSubSysModelCode.Name = "PanelSubSysModelCode"
        Me.PanelSubSysModelCode.Size = New System.Drawing.Size(150, 0)
        Me.PanelSubSysModelCode.TabIndex = 173
        '
        'PanelSubSysSrchBtm
        '
        Me.PanelSubSysSrchBtm.AccessibleName = "PanelSubSysSrchBtm"
        Me.PanelSubSysSrchBtm.Controls.Add(Me.BtnSearchSubSystem)
        Me.PanelSubSysSrchBtm.Controls.Add(Me.BtnResetSubSystem)
        Me.PanelSubSysSrchBtm.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSubSysSrchBtm.Location = New System.Drawing.Point(0, 181)
        Me.PanelSubSysSrchBtm.Name = "PanelSubSysSrchBtm"
        Me.PanelSubSysSrchBtm.Size = New System.Drawing.Size(148, 31)
        Me.PanelSubSysSrchBtm.TabIndex = 161
        '
        'BtnSearchSubSystem
        '
        Me.BtnSearchSubSystem.AccessibleName = "BtnSearchSubSystem"
        Me.BtnSearchSubSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSearchSubSystem.Enabled = False
        Me.BtnSearchSubSystem.Location = New System.Drawing.Point(65, 3)
        Me.BtnSearchSubSystem.Name = "BtnSearchSubSystem"
        Me.BtnSearchSubSystem.Size = New System.Drawing.Size(75, 24)
        Me.BtnSearchSubSystem.TabIndex = 0
        Me.BtnSearchSubSystem.Text = "Search"
        Me.BtnSearchSubSystem.UseVisualStyleBackColor = True
        '
        'BtnResetSubSystem
        '
        Me.BtnResetSubSystem.AccessibleName = "BtnResetSubSystem"
        Me.BtnResetSubSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnResetSubSystem.Location = New System.Drawing.Point(-14, 3)
        Me.BtnResetSubSystem.Name = "BtnResetSubSystem"
        Me.BtnResetSubSystem.Size = New System.Drawing.Size(75, 24)
        Me.BtnResetSubSystem.TabIndex = 145
        Me.BtnResetSubSystem.Text = "Reset"
        Me.BtnResetSubSystem.UseVisualStyleBackColor = True
        '
        'PanelSubsystemSearchCriteria
        '
        Me.PanelSubsystemSearchCriteria.AccessibleName = "PanelSubsystemSearchCriteria"
        Me.PanelSubsystemSearchCriteria.AutoScroll = True
        Me.PanelSubsystemSearchCriteria.AutoSize = True
        Me.PanelSubsystemSearchCriteria.Controls.Add(Me.ComboBox1)
        Me.PanelSubsystemSearchCriteria.Controls.Add(Me.LblStackParameterTest)
        Me.PanelSubsystemSearchCriteria.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSubsystemSearchCriteria.Location = New System.Drawing.Point(0, 153)
        Me.PanelSubsystemSearchCriteria.Name = "PanelSubsystemSearchCriteria"
        Me.PanelSubsystemSearchCriteria.Size = New System.Drawing.Size(148, 28)
        Me.PanelSubsystemSearchCriteria.TabIndex = 179
        '
        'ComboBox1
        '
        Me.ComboBox1.AccessibleName = "ComboBox1"
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(194, 4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(0, 21)
        Me.ComboBox1.TabIndex = 1
        Me.ComboBox1.Visible = False
        '
        'LblStackParameterTest
        '
        Me.LblStackParameterTest.AccessibleName = "LblStackParameterTest"
        Me.LblStackParameterTest.AutoSize = True
        Me.LblStackParameterTest.Location = New System.Drawing.Point(5, 7)
        Me.LblStackParameterTest.Name = "LblStackParameterTest"
        Me.LblStackParameterTest.Size = New System.Drawing.Size(33, 13)
        Me.LblStackParameterTest.TabIndex = 0
        Me.LblStackParameterTest.Text = "None"
        Me.LblStackParameterTest.Visible = False
        '
        'PanelSubsystemTop
        '
        Me.PanelSubsystemTop.AccessibleName = "PanelSubsystemTop"
        Me.PanelSubsystemTop.Controls.Add(Me.Label13)
        Me.PanelSubsystemTop.Controls.Add(Me.LblSubsysType)
        Me.PanelSubsystemTop.Controls.Add(Me.CombStackManufacturer)
        Me.PanelSubsystemTop.Controls.Add(Me.Label17)
        Me.PanelSubsystemTop.Controls.Add(Me.TxtSubSystemModelCode)
        Me.PanelSubsystemTop.Controls.Add(Me.CombStackCategory)
        Me.PanelSubsystemTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSubsystemTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelSubsystemTop.Name = "PanelSubsystemTop"
        Me.PanelSubsystemTop.Size = New System.Drawing.Size(148, 153)
        Me.PanelSubsystemTop.TabIndex = 178
        '
        'Label13
        '
        Me.Label13.AccessibleName = "Label13"
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Window
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 13)
        Me.Label13.TabIndex = 169
        Me.Label13.Text = "Model Code"
        '
        'LblSubsysType
        '
        Me.LblSubsysType.AccessibleName = "LblSubsysType"
        Me.LblSubsysType.AutoSize = True
        Me.LblSubsysType.BackColor = System.Drawing.SystemColors.Window
        Me.LblSubsysType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSubsysType.Location = New System.Drawing.Point(8, 105)
        Me.LblSubsysType.Name = "LblSubsysType"
        Me.LblSubsysType.Size = New System.Drawing.Size(90, 13)
        Me.LblSubsysType.TabIndex = 174
        Me.LblSubsysType.Text = "Sub-System Type"
        '
        'CombStackManufacturer
        '
        Me.CombStackManufacturer.AccessibleName = "CombStackManufacturer"
        Me.CombStackManufacturer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombStackManufacturer.CheckOnClick = True
        Me.CombStackManufacturer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CombStackManufacturer.DropDownHeight = 1
        Me.CombStackManufacturer.FormattingEnabled = True
        Me.CombStackManufacturer.IntegralHeight = False
        Me.CombStackManufacturer.Location = New System.Drawing.Point(8, 76)
        Me.CombStackManufacturer.Name = "CombStackManufacturer"
        Me.CombStackManufacturer.Size = New System.Drawing.Size(132, 21)
        Me.CombStackManufacturer.TabIndex = 1
        Me.CombStackManufacturer.ValueSeparator = ";"
        '
        'Label17
        '
        Me.Label17.AccessibleName = "Label17"
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Window
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Location = New System.Drawing.Point(8, 56)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 13)
        Me.Label17.TabIndex = 175
        Me.Label17.Text = "Manufacturer"
        '
        'TxtSubSystemModelCode
        '
        Me.TxtSubSystemModelCode.AccessibleName = "TxtSubSystemModelCode"
        Me.TxtSubSystemModelCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSubSystemModelCode.Location = New System.Drawing.Point(8, 28)
        Me.TxtSubSystemModelCode.Name = "TxtSubSystemModelCode"
        Me.TxtSubSystemModelCode.Size = New System.Drawing.Size(132, 20)
        Me.TxtSubSystemModelCode.TabIndex = 0
        '
        'CombStackCategory
        '
        Me.CombStackCategory.AccessibleName = "CombStackCategory"
        Me.CombStackCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CombStackCategory.BackColor = System.Drawing.SystemColors.Window
        Me.CombStackCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CombStackCategory.FormattingEnabled = True
        Me.CombStackCategory.Location = New System.Drawing.Point(8, 125)
        Me.CombStackCategory.Name = "CombStackCategory"
        Me.CombStackCategory.Size = New System.Drawing.Size(132, 21)
        Me.CombStackCategory.TabIndex = 2
        '
        'PanelAdvControlSubSystem
        '
        Me.PanelAdvControlSubSystem.AccessibleName = "PanelAdvControlSubSystem"
        Me.PanelAdvControlSubSystem.AutoSize = True
        Me.PanelAdvControlSubSystem.Controls.Add(Me.PanelAdvSearchSubsystem)
        Me.PanelAdvControlSubSystem.Controls.Add(Me.PanelEditControlSubsystem)
        Me.PanelAdvControlSubSystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAdvControlSubSystem.Location = New System.Drawing.Point(0, 0)
        Me.PanelAdvControlSubSystem.Name = "PanelAdvControlSubSystem"
        Me.PanelAdvControlSubSystem.Size = New System.Drawing.Size(150, 84)
        Me.PanelAdvControlSubSystem.TabIndex = 180
        '
        'PanelAdvSearchSubsystem
        '
        Me.PanelAdvSearchSubsystem.AccessibleName = "PanelAdvSearchSubsystem"
        Me.PanelAdvSearchSubsystem.BackColor = System.Drawing.Color.AliceBlue
        Me.PanelAdvSearchSubsystem.Controls.Add(Me.PictureBoxCloseSubsystem)
        Me.PanelAdvSearchSubsystem.Controls.Add(Me.Label6)
        Me.PanelAdvSearchSubsystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAdvSearchSubsystem.Location = New System.Drawing.Point(0, 60)
        Me.PanelAdvSearchSubsystem.Name = "PanelAdvSearchSubsystem"
        Me.PanelAdvSearchSubsystem.Size = New System.Drawing.Size(150, 24)
        Me.PanelAdvSearchSubsystem.TabIndex = 227
        '
        'PictureBoxCloseSubsystem
        '
        Me.PictureBoxCloseSubsystem.AccessibleName = "PictureBoxCloseSubsystem"
        Me.PictureBoxCloseSubsystem.BackColor = System.Drawing.Color.AliceBlue
        Me.PictureBoxCloseSubsystem.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBoxCloseSubsystem.Image = CType(resources.GetObject("PictureBoxCloseSubsystem.Image"), System.Drawing.Image)
        Me.PictureBoxCloseSubsystem.Location = New System.Drawing.Point(127, 0)
        Me.PictureBoxCloseSubsystem.Name = "PictureBoxCloseSubsystem"
        Me.PictureBoxCloseSubsystem.Size = New System.Drawing.Size(23, 24)
        Me.PictureBoxCloseSubsystem.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxCloseSubsystem.TabIndex = 2
        Me.PictureBoxCloseSubsystem.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBoxCloseSubsystem, "Close Advanced Search")
        '
        'Label6
        '
        Me.Label6.AccessibleName = "BlbAdvSearch"
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label6.Size = New System.Drawing.Size(106, 17)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Advanced search"
        '
        'PanelEditControlSubsystem
        '
        Me.PanelEditControlSubsystem.AccessibleName = "PanelEditControlSubsystem"
        Me.PanelEditControlSubsystem.Controls.Add(Me.Panel18)
        Me.PanelEditControlSubsystem.Controls.Add(Me.ToolStripSubSystem)
        Me.PanelEditControlSubsystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEditControlSubsystem.Location = New System.Drawing.Point(0, 0)
        Me.PanelEditControlSubsystem.Name = "PanelEditControlSubsystem"
        Me.PanelEditControlSubsystem.Size = New System.Drawing.Size(150, 60)
        Me.PanelEditControlSubsystem.TabIndex = 18
        '
        'Panel18
        '
        Me.Panel18.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.Panel18.Controls.Add(Me.Btn_CloseEditorSub)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel18.Location = New System.Drawing.Point(127, 0)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(23, 60)
        Me.Panel18.TabIndex = 18
        '
        'Btn_CloseEditorSub
        '
        Me.Btn_CloseEditorSub.AccessibleName = "Btn_CloseEditorSub"
        Me.Btn_CloseEditorSub.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Btn_CloseEditorSub.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btn_CloseEditorSub.Image = CType(resources.GetObject("Btn_CloseEditorSub.Image"), System.Drawing.Image)
        Me.Btn_CloseEditorSub.Location = New System.Drawing.Point(0, 0)
    End Sub
End Class
