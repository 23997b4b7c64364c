<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FQMSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents ButtCancel As System.Windows.Forms.Button
    Friend WithEvents ButtOK As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtCancel = New System.Windows.Forms.Button()
        Me.ButtOK = New System.Windows.Forms.Button()
        Me.optQMLibrary = New System.Windows.Forms.RadioButton()
        Me.optMyMDToolsLibrary = New System.Windows.Forms.RadioButton()
        Me.txtQMPassword = New System.Windows.Forms.TextBox()
        Me.txtQmUsername = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.lblMDToolsLibraryPath = New System.Windows.Forms.Label()
        Me.txtMDToolsLibrary = New System.Windows.Forms.TextBox()
        Me.butBrowseMDToolsLibrary = New System.Windows.Forms.Button()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.GroupLine16 = New HyDrawControls.GroupLine()
        Me.GroupLine1 = New HyDrawControls.GroupLine()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'ButtCancel
        '
        Me.ButtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtCancel.CausesValidation = False
        Me.ButtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtCancel.Location = New System.Drawing.Point(422, 243)
        Me.ButtCancel.Name = "ButtCancel"
        Me.ButtCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtCancel.TabIndex = 53
        Me.ButtCancel.Text = "Cancel"
        Me.ButtCancel.UseVisualStyleBackColor = True
        '
        'ButtOK
        '
        Me.ButtOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtOK.Location = New System.Drawing.Point(342, 243)
        Me.ButtOK.Name = "ButtOK"
        Me.ButtOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtOK.TabIndex = 52
        Me.ButtOK.Text = "OK"
        Me.ButtOK.UseVisualStyleBackColor = True
        '
        'optQMLibrary
        '
        Me.optQMLibrary.AutoSize = True
        Me.optQMLibrary.Checked = True
        Me.optQMLibrary.Enabled = False
        Me.optQMLibrary.Location = New System.Drawing.Point(26, 131)
        Me.optQMLibrary.Name = "optQMLibrary"
        Me.optQMLibrary.Size = New System.Drawing.Size(128, 17)
        Me.optQMLibrary.TabIndex = 136
        Me.optQMLibrary.TabStop = True
        Me.optQMLibrary.Text = "QuickManifolds library"
        Me.optQMLibrary.UseVisualStyleBackColor = True
        '
        'optMyMDToolsLibrary
        '
        Me.optMyMDToolsLibrary.AutoSize = True
        Me.optMyMDToolsLibrary.Enabled = False
        Me.optMyMDToolsLibrary.Location = New System.Drawing.Point(26, 159)
        Me.optMyMDToolsLibrary.Name = "optMyMDToolsLibrary"
        Me.optMyMDToolsLibrary.Size = New System.Drawing.Size(115, 17)
        Me.optMyMDToolsLibrary.TabIndex = 137
        Me.optMyMDToolsLibrary.Text = "My MDTools library"
        Me.optMyMDToolsLibrary.UseVisualStyleBackColor = True
        '
        'txtQMPassword
        '
        Me.txtQMPassword.Location = New System.Drawing.Point(302, 57)
        Me.txtQMPassword.Name = "txtQMPassword"
        Me.txtQMPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtQMPassword.Size = New System.Drawing.Size(197, 20)
        Me.txtQMPassword.TabIndex = 135
        '
        'txtQmUsername
        '
        Me.txtQmUsername.Location = New System.Drawing.Point(26, 57)
        Me.txtQmUsername.Name = "txtQmUsername"
        Me.txtQmUsername.Size = New System.Drawing.Size(197, 20)
        Me.txtQmUsername.TabIndex = 133
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(299, 39)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(53, 13)
        Me.PasswordLabel.TabIndex = 134
        Me.PasswordLabel.Text = "Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMDToolsLibraryPath
        '
        Me.lblMDToolsLibraryPath.AutoSize = True
        Me.lblMDToolsLibraryPath.Enabled = False
        Me.lblMDToolsLibraryPath.Location = New System.Drawing.Point(61, 184)
        Me.lblMDToolsLibraryPath.Name = "lblMDToolsLibraryPath"
        Me.lblMDToolsLibraryPath.Size = New System.Drawing.Size(29, 13)
        Me.lblMDToolsLibraryPath.TabIndex = 132
        Me.lblMDToolsLibraryPath.Text = "Path"
        '
        'txtMDToolsLibrary
        '
        Me.txtMDToolsLibrary.AcceptsReturn = True
        Me.txtMDToolsLibrary.BackColor = System.Drawing.SystemColors.Window
        Me.txtMDToolsLibrary.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMDToolsLibrary.Enabled = False
        Me.txtMDToolsLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMDToolsLibrary.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMDToolsLibrary.Location = New System.Drawing.Point(64, 202)
        Me.txtMDToolsLibrary.MaxLength = 0
        Me.txtMDToolsLibrary.Name = "txtMDToolsLibrary"
        Me.txtMDToolsLibrary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMDToolsLibrary.Size = New System.Drawing.Size(354, 20)
        Me.txtMDToolsLibrary.TabIndex = 130
        '
        'butBrowseMDToolsLibrary
        '
        Me.butBrowseMDToolsLibrary.BackColor = System.Drawing.SystemColors.Control
        Me.butBrowseMDToolsLibrary.Cursor = System.Windows.Forms.Cursors.Default
        Me.butBrowseMDToolsLibrary.Enabled = False
        Me.butBrowseMDToolsLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butBrowseMDToolsLibrary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butBrowseMDToolsLibrary.Location = New System.Drawing.Point(424, 198)
        Me.butBrowseMDToolsLibrary.Name = "butBrowseMDToolsLibrary"
        Me.butBrowseMDToolsLibrary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.butBrowseMDToolsLibrary.Size = New System.Drawing.Size(75, 25)
        Me.butBrowseMDToolsLibrary.TabIndex = 131
        Me.butBrowseMDToolsLibrary.Text = "Browse..."
        Me.butBrowseMDToolsLibrary.UseVisualStyleBackColor = True
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Location = New System.Drawing.Point(26, 39)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(60, 13)
        Me.UsernameLabel.TabIndex = 138
        Me.UsernameLabel.Text = "User Name"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupLine16
        '
        Me.GroupLine16.Caption = "Design data"
        Me.GroupLine16.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine16.Location = New System.Drawing.Point(0, 109)
        Me.GroupLine16.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine16.Name = "GroupLine16"
        Me.GroupLine16.Size = New System.Drawing.Size(499, 19)
        Me.GroupLine16.TabIndex = 232
        Me.GroupLine16.TabStop = False
        Me.GroupLine16.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'GroupLine1
        '
        Me.GroupLine1.Caption = "Logon information"
        Me.GroupLine1.LineColor = System.Drawing.Color.DarkGray
        Me.GroupLine1.Location = New System.Drawing.Point(0, 9)
        Me.GroupLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(499, 19)
        Me.GroupLine1.TabIndex = 233
        Me.GroupLine1.TabStop = False
        Me.GroupLine1.TextColor = System.Drawing.SystemColors.ActiveCaption
        '
        'FQMSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 280)
        Me.Controls.Add(Me.GroupLine1)
        Me.Controls.Add(Me.GroupLine16)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.optQMLibrary)
        Me.Controls.Add(Me.optMyMDToolsLibrary)
        Me.Controls.Add(Me.txtQMPassword)
        Me.Controls.Add(Me.txtQmUsername)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.lblMDToolsLibraryPath)
        Me.Controls.Add(Me.txtMDToolsLibrary)
        Me.Controls.Add(Me.butBrowseMDToolsLibrary)
        Me.Controls.Add(Me.ButtCancel)
        Me.Controls.Add(Me.ButtOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FQMSettings"
        Me.Text = "QuickManifolds Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optQMLibrary As System.Windows.Forms.RadioButton
    Friend WithEvents optMyMDToolsLibrary As System.Windows.Forms.RadioButton
    Friend WithEvents txtQMPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtQmUsername As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents lblMDToolsLibraryPath As System.Windows.Forms.Label
    Public WithEvents txtMDToolsLibrary As System.Windows.Forms.TextBox
    Public WithEvents butBrowseMDToolsLibrary As System.Windows.Forms.Button
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents GroupLine16 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
