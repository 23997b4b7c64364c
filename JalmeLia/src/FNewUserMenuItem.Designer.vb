Partial Class FNewUserMenuItem
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer = Nothing   ' Required by the Windows Form Designer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxNodeName As System.Windows.Forms.TextBox
    Friend WithEvents LabelNodeName As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxNodeName = New System.Windows.Forms.TextBox
        Me.LabelNodeName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleName = "ButtonCancel"
        Me.ButtonCancel.Location = New System.Drawing.Point(144, 51)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 25)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleName = "ButtonOK"
        Me.ButtonOK.Location = New System.Drawing.Point(64, 51)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 25)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        '
        'TextBoxNodeName
        '
        Me.TextBoxNodeName.AccessibleName = "TextBoxNodeName"
        Me.TextBoxNodeName.Location = New System.Drawing.Point(6, 25)
        Me.TextBoxNodeName.MaxLength = 50
        Me.TextBoxNodeName.Name = "TextBoxNodeName"
        Me.TextBoxNodeName.Size = New System.Drawing.Size(213, 20)
        Me.TextBoxNodeName.TabIndex = 1
        '
        'LabelNodeName
        '
        Me.LabelNodeName.AccessibleName = "LabelNodeName"
        Me.LabelNodeName.AutoSize = True
        Me.LabelNodeName.Location = New System.Drawing.Point(3, 9)
        Me.LabelNodeName.Name = "LabelNodeName"
        Me.LabelNodeName.Size = New System.Drawing.Size(35, 13)
        Me.LabelNodeName.TabIndex = 5
        Me.LabelNodeName.Text = "Name"
        '
        'FNewUserMenuItem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.ClientSize = New System.Drawing.Size(233, 84)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxNodeName)
        Me.Controls.Add(Me.LabelNodeName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FNewUserMenuItem"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Folder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
