<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLicenseInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FLicenseInfo))
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.LblBuild = New System.Windows.Forms.Label()
        Me.LblCopyrightDt = New System.Windows.Forms.Label()
        Me.TxtVersionNo = New System.Windows.Forms.TextBox()
        Me.TxtBuild = New System.Windows.Forms.TextBox()
        Me.TxtLineType = New System.Windows.Forms.TextBox()
        Me.LblLicenseType = New System.Windows.Forms.Label()
        Me.TxtSerialNumber = New System.Windows.Forms.TextBox()
        Me.LblSerialNumber = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblSerName = New System.Windows.Forms.Label()
        Me.TxtHostName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblVersion
        '
        Me.LblVersion.AutoSize = True
        Me.LblVersion.BackColor = System.Drawing.SystemColors.Window
        Me.LblVersion.Location = New System.Drawing.Point(243, 11)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(80, 13)
        Me.LblVersion.TabIndex = 2
        Me.LblVersion.Text = "Version number"
        Me.LblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblBuild
        '
        Me.LblBuild.AutoSize = True
        Me.LblBuild.BackColor = System.Drawing.SystemColors.Window
        Me.LblBuild.Location = New System.Drawing.Point(243, 57)
        Me.LblBuild.Name = "LblBuild"
        Me.LblBuild.Size = New System.Drawing.Size(68, 13)
        Me.LblBuild.TabIndex = 7
        Me.LblBuild.Text = "Build number"
        Me.LblBuild.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCopyrightDt
        '
        Me.LblCopyrightDt.AutoSize = True
        Me.LblCopyrightDt.BackColor = System.Drawing.SystemColors.Window
        Me.LblCopyrightDt.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCopyrightDt.Location = New System.Drawing.Point(12, 144)
        Me.LblCopyrightDt.Name = "LblCopyrightDt"
        Me.LblCopyrightDt.Size = New System.Drawing.Size(19, 16)
        Me.LblCopyrightDt.TabIndex = 5
        Me.LblCopyrightDt.Text = " ©"
        '
        'TxtVersionNo
        '
        Me.TxtVersionNo.BackColor = System.Drawing.SystemColors.Window
        Me.TxtVersionNo.Enabled = False
        Me.TxtVersionNo.Location = New System.Drawing.Point(246, 29)
        Me.TxtVersionNo.Name = "TxtVersionNo"
        Me.TxtVersionNo.ReadOnly = True
        Me.TxtVersionNo.Size = New System.Drawing.Size(186, 20)
        Me.TxtVersionNo.TabIndex = 9
        Me.TxtVersionNo.Text = "CAD900"
        '
        'TxtBuild
        '
        Me.TxtBuild.BackColor = System.Drawing.SystemColors.Window
        Me.TxtBuild.Enabled = False
        Me.TxtBuild.Location = New System.Drawing.Point(246, 74)
        Me.TxtBuild.Name = "TxtBuild"
        Me.TxtBuild.ReadOnly = True
        Me.TxtBuild.Size = New System.Drawing.Size(186, 20)
        Me.TxtBuild.TabIndex = 11
        Me.TxtBuild.Text = "CAD900 1.0.0.1"
        '
        'TxtLineType
        '
        Me.TxtLineType.BackColor = System.Drawing.SystemColors.Window
        Me.TxtLineType.Enabled = False
        Me.TxtLineType.Location = New System.Drawing.Point(246, 168)
        Me.TxtLineType.Name = "TxtLineType"
        Me.TxtLineType.ReadOnly = True
        Me.TxtLineType.Size = New System.Drawing.Size(186, 20)
        Me.TxtLineType.TabIndex = 13
        Me.TxtLineType.Text = "Standalone"
        '
        'LblLicenseType
        '
        Me.LblLicenseType.AutoSize = True
        Me.LblLicenseType.BackColor = System.Drawing.SystemColors.Window
        Me.LblLicenseType.Location = New System.Drawing.Point(243, 149)
        Me.LblLicenseType.Name = "LblLicenseType"
        Me.LblLicenseType.Size = New System.Drawing.Size(67, 13)
        Me.LblLicenseType.TabIndex = 12
        Me.LblLicenseType.Text = "License type"
        Me.LblLicenseType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSerialNumber
        '
        Me.TxtSerialNumber.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSerialNumber.Enabled = False
        Me.TxtSerialNumber.Location = New System.Drawing.Point(246, 120)
        Me.TxtSerialNumber.Name = "TxtSerialNumber"
        Me.TxtSerialNumber.ReadOnly = True
        Me.TxtSerialNumber.Size = New System.Drawing.Size(186, 20)
        Me.TxtSerialNumber.TabIndex = 15
        Me.TxtSerialNumber.Text = "CAD900-1234"
        '
        'LblSerialNumber
        '
        Me.LblSerialNumber.AutoSize = True
        Me.LblSerialNumber.BackColor = System.Drawing.SystemColors.Window
        Me.LblSerialNumber.Location = New System.Drawing.Point(243, 102)
        Me.LblSerialNumber.Name = "LblSerialNumber"
        Me.LblSerialNumber.Size = New System.Drawing.Size(64, 13)
        Me.LblSerialNumber.TabIndex = 14
        Me.LblSerialNumber.Text = "License key"
        Me.LblSerialNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(192, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 25)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 258)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(464, 44)
        Me.Panel1.TabIndex = 10
        '
        'LblSerName
        '
        Me.LblSerName.AutoSize = True
        Me.LblSerName.BackColor = System.Drawing.SystemColors.Window
        Me.LblSerName.Location = New System.Drawing.Point(243, 195)
        Me.LblSerName.Name = "LblSerName"
        Me.LblSerName.Size = New System.Drawing.Size(64, 13)
        Me.LblSerName.TabIndex = 14
        Me.LblSerName.Text = "Sever name"
        Me.LblSerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtHostName
        '
        Me.TxtHostName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtHostName.Enabled = False
        Me.TxtHostName.Location = New System.Drawing.Point(246, 211)
        Me.TxtHostName.Name = "TxtHostName"
        Me.TxtHostName.ReadOnly = True
        Me.TxtHostName.Size = New System.Drawing.Size(186, 20)
        Me.TxtHostName.TabIndex = 15
        Me.TxtHostName.Text = "0.0.0.0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 181)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 48)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Built on" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "AutoCAD OEM" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Version E.49.0.0"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Location = New System.Drawing.Point(32, 147)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(178, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "2016 Northwind Tools, Inc.  All rights reserved." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'FLicenseInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(464, 302)
        Me.Controls.Add(Me.TxtHostName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtSerialNumber)
        Me.Controls.Add(Me.LblSerName)
        Me.Controls.Add(Me.LblSerialNumber)
        Me.Controls.Add(Me.TxtLineType)
        Me.Controls.Add(Me.LblLicenseType)
        Me.Controls.Add(Me.TxtBuild)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TxtVersionNo)
        Me.Controls.Add(Me.LblBuild)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblCopyrightDt)
        Me.Controls.Add(Me.LblVersion)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(480, 341)
        Me.MinimizeBox = False
        Me.Name = "FLicenseInfo"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HyDraw CAD900 License Information"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents LblBuild As System.Windows.Forms.Label
    Friend WithEvents LblCopyrightDt As System.Windows.Forms.Label
    Friend WithEvents TxtVersionNo As System.Windows.Forms.TextBox
    Friend WithEvents TxtBuild As System.Windows.Forms.TextBox
    Friend WithEvents TxtLineType As System.Windows.Forms.TextBox
    Friend WithEvents LblLicenseType As System.Windows.Forms.Label
    Friend WithEvents TxtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents LblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblSerName As System.Windows.Forms.Label
    Friend WithEvents TxtHostName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
