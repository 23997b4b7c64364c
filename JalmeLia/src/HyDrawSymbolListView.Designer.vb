<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HyDrawSymbolListView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ListViewExplorer = New System.Windows.Forms.ListView()
        Me.ContextMenuLibrary = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditSymbolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSymbolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BuildNewSymbolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSymbolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuSubSys = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditSubSysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSubSysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BuildNewSubSysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddSubSysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuLinkedSymbol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LinkedSymbolMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuLibrary.SuspendLayout()
        Me.ContextMenuSubSys.SuspendLayout()
        Me.ContextMenuLinkedSymbol.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListViewExplorer
        '
        Me.ListViewExplorer.AccessibleName = "ListViewExplorer"
        Me.ListViewExplorer.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListViewExplorer.AllowDrop = True
        Me.ListViewExplorer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListViewExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewExplorer.HideSelection = False
        Me.ListViewExplorer.Location = New System.Drawing.Point(0, 0)
        Me.ListViewExplorer.Name = "ListViewExplorer"
        Me.ListViewExplorer.Size = New System.Drawing.Size(210, 184)
        Me.ListViewExplorer.TabIndex = 0
        Me.ListViewExplorer.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuLibrary
        '
        Me.ContextMenuLibrary.AccessibleName = "ContextMenuLibrary"
        Me.ContextMenuLibrary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditSymbolToolStripMenuItem, Me.DeleteSymbolToolStripMenuItem, Me.ToolStripSeparator1, Me.BuildNewSymbolToolStripMenuItem, Me.AddSymbolToolStripMenuItem})
        Me.ContextMenuLibrary.Name = "ContextMenuStrip2"
        Me.ContextMenuLibrary.Size = New System.Drawing.Size(129, 98)
        '
        'EditSymbolToolStripMenuItem
        '
        Me.EditSymbolToolStripMenuItem.AccessibleName = "EditSymbolToolStripMenuItem"
        Me.EditSymbolToolStripMenuItem.Image = My.Resources.Resources.Edit_Symbol_16
        Me.EditSymbolToolStripMenuItem.Name = "EditSymbolToolStripMenuItem"
        Me.EditSymbolToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.EditSymbolToolStripMenuItem.Text = "Edit"
        '
        'DeleteSymbolToolStripMenuItem
        '
        Me.DeleteSymbolToolStripMenuItem.AccessibleName = "DeleteSymbolToolStripMenuItem"
        Me.DeleteSymbolToolStripMenuItem.Enabled = False
        Me.DeleteSymbolToolStripMenuItem.Image = My.Resources.Resources.Delete_Symbol_16
        Me.DeleteSymbolToolStripMenuItem.Name = "DeleteSymbolToolStripMenuItem"
        Me.DeleteSymbolToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.DeleteSymbolToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleName = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(125, 6)
        '
        'BuildNewSymbolToolStripMenuItem
        '
        Me.BuildNewSymbolToolStripMenuItem.AccessibleName = "BuildNewSymbolToolStripMenuItem"
        Me.BuildNewSymbolToolStripMenuItem.Image = My.Resources.Resources.Build_Symbol_in_Library_16
        Me.BuildNewSymbolToolStripMenuItem.Name = "BuildNewSymbolToolStripMenuItem"
        Me.BuildNewSymbolToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.BuildNewSymbolToolStripMenuItem.Text = "Build New"
        Me.BuildNewSymbolToolStripMenuItem.Visible = False
        '
        'AddSymbolToolStripMenuItem
        '
        Me.AddSymbolToolStripMenuItem.AccessibleName = "AddSymbolToolStripMenuItem"
        Me.AddSymbolToolStripMenuItem.Image = My.Resources.Resources.Add_Symbol_16
        Me.AddSymbolToolStripMenuItem.Name = "AddSymbolToolStripMenuItem"
        Me.AddSymbolToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.AddSymbolToolStripMenuItem.Text = "Add New"
        '
        'ContextMenuSubSys
        '
        Me.ContextMenuSubSys.AccessibleName = "ContextMenuSubSys"
        Me.ContextMenuSubSys.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditSubSysToolStripMenuItem, Me.DeleteSubSysToolStripMenuItem, Me.ToolStripSeparator2, Me.BuildNewSubSysToolStripMenuItem, Me.AddSubSysToolStripMenuItem})
        Me.ContextMenuSubSys.Name = "ContextMenuSubSys"
        Me.ContextMenuSubSys.Size = New System.Drawing.Size(129, 98)
        '
        'EditSubSysToolStripMenuItem
        '
        Me.EditSubSysToolStripMenuItem.AccessibleName = "EditSubSysToolStripMenuItem"
        Me.EditSubSysToolStripMenuItem.Image = My.Resources.Resources.Edit_SubSystems_16
        Me.EditSubSysToolStripMenuItem.Name = "EditSubSysToolStripMenuItem"
        Me.EditSubSysToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.EditSubSysToolStripMenuItem.Text = "Edit"
        '
        'DeleteSubSysToolStripMenuItem
        '
        Me.DeleteSubSysToolStripMenuItem.AccessibleName = "DeleteSubSysToolStripMenuItem"
        Me.DeleteSubSysToolStripMenuItem.Enabled = False
        Me.DeleteSubSysToolStripMenuItem.Image = My.Resources.Resources.Delete_SubSystems_16
        Me.DeleteSubSysToolStripMenuItem.Name = "DeleteSubSysToolStripMenuItem"
        Me.DeleteSubSysToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.DeleteSubSysToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.AccessibleName = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(125, 6)
        '
        'BuildNewSubSysToolStripMenuItem
        '
        Me.BuildNewSubSysToolStripMenuItem.AccessibleName = "BuildNewSubSysToolStripMenuItem"
        Me.BuildNewSubSysToolStripMenuItem.Image = My.Resources.Resources.Build_Subsystem_in_Library_16
        Me.BuildNewSubSysToolStripMenuItem.Name = "BuildNewSubSysToolStripMenuItem"
        Me.BuildNewSubSysToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.BuildNewSubSysToolStripMenuItem.Text = "Build New"
        Me.BuildNewSubSysToolStripMenuItem.Visible = False
        '
        'AddSubSysToolStripMenuItem
        '
        Me.AddSubSysToolStripMenuItem.AccessibleName = "AddSubSysToolStripMenuItem"
        Me.AddSubSysToolStripMenuItem.Image = My.Resources.Resources.Add_SubSystems_16
        Me.AddSubSysToolStripMenuItem.Name = "AddSubSysToolStripMenuItem"
        Me.AddSubSysToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.AddSubSysToolStripMenuItem.Text = "Add New"
        '
        'ContextMenuLinkedSymbol
        '
        Me.ContextMenuLinkedSymbol.AccessibleName = "ContextMenuLinkedSymbol"
        Me.ContextMenuLinkedSymbol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LinkedSymbolMenuItem, Me.EditToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuLinkedSymbol.Name = "ContextMenuStrip1"
        Me.ContextMenuLinkedSymbol.Size = New System.Drawing.Size(185, 98)
        '
        'LinkedSymbolMenuItem
        '
        Me.LinkedSymbolMenuItem.AccessibleName = "LinkedSymbolMenuItem"
        Me.LinkedSymbolMenuItem.Image = My.Resources.Resources.slm5
        Me.LinkedSymbolMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LinkedSymbolMenuItem.Name = "LinkedSymbolMenuItem"
        Me.LinkedSymbolMenuItem.Size = New System.Drawing.Size(184, 24)
        Me.LinkedSymbolMenuItem.Text = "Show Linked Models"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.AccessibleName = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Image = My.Resources.Resources.Edit_Symbol_16
        Me.EditToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(184, 24)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.Delete_Symbol_16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(184, 24)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'HyDrawSymbolListView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ListViewExplorer)
        Me.Name = "HyDrawSymbolListView"
        Me.Size = New System.Drawing.Size(210, 184)
        Me.ContextMenuLibrary.ResumeLayout(False)
        Me.ContextMenuSubSys.ResumeLayout(False)
        Me.ContextMenuLinkedSymbol.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewExplorer As System.Windows.Forms.ListView
    Friend WithEvents ContextMenuLibrary As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddSymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditSymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildNewSymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuSubSys As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddSubSysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildNewSubSysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditSubSysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSubSysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuLinkedSymbol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LinkedSymbolMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DeleteSymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
