Imports System.IO
''' <summary>
''' Asks for the library folder when the data paths are not valid. The folder holds Data,
''' Symbol Library and Subsystems; OK stores them as the current paths.
''' </summary>
Public Class fSetLibrary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every instance, so SetResourceManager must run before any form is constructed,
    ''' because the constructor and the OK handler both call into it.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Friend WithEvents LabelFolder As New System.Windows.Forms.Label
    Friend WithEvents TextBoxFolder As New System.Windows.Forms.TextBox
    Friend WithEvents ButtonBrowse As New System.Windows.Forms.Button
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button

    Public Sub New()
        LabelFolder.AccessibleName = "LabelFolder"
        LabelFolder.Text = "Library folder"
        LabelFolder.SetBounds(3, 9, 200, 13)
        TextBoxFolder.SetBounds(6, 25, 280, 20)
        ButtonBrowse.Text = "..."
        ButtonBrowse.SetBounds(290, 24, 30, 22)
        ButtonOK.AccessibleName = "ButtonOK"
        ButtonOK.Text = "OK"
        ButtonOK.SetBounds(164, 51, 75, 25)
        ButtonCancel.AccessibleName = "ButtonCancel"
        ButtonCancel.Text = "Cancel"
        ButtonCancel.SetBounds(245, 51, 75, 25)
        ' Cancel closes the dialog through its DialogResult alone, while OK has none, so the
        ' dialog closes on OK only when ButtonOK_Click sets DialogResult after the check passes.
        ButtonCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({LabelFolder, TextBoxFolder, ButtonBrowse, ButtonOK, ButtonCancel})
        Me.AcceptButton = ButtonOK
        Me.CancelButton = ButtonCancel
        Me.ClientSize = New System.Drawing.Size(326, 84)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Library"
        ' Runs after every control is added and the caption is set, so the resource manager works
        ' on the final control collection and title.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        Using dlg As New FolderBrowserDialog
            If dlg.ShowDialog() = DialogResult.OK Then TextBoxFolder.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Trimmed so that spaces around a typed or pasted path do not end up in the three stored
        ' folders.
        Dim Folder As String = TextBoxFolder.Text.Trim
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        ' Each of these assignments writes straight to the registry, into the local or the
        ' corporate set as IsLocalData selects, so the paths are stored even when the check below
        ' fails and the dialog stays open.
        oUtility.DataPath = Path.Combine(Folder, "Data")
        oUtility.SymbolLibraryPath = Path.Combine(Folder, "Symbol Library")
        oUtility.SubSystemDataPath = Path.Combine(Folder, "Subsystems")
        ' For example, the folder C:\Lib passes only if C:\Lib\Data, C:\Lib\Symbol Library and
        ' C:\Lib\Subsystems all exist.
        If oUtility.IsValidLibraryPaths Then
            Me.DialogResult = DialogResult.OK
        Else
            ' The dialog stays open so the user can correct the folder and press OK again.
            MsgBox(resManager.GetString("SelectValidLibraryFolder"), MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub
End Class
