' A dialog lets the user choose between the QM library and their own MD tools library folder, and
' enter QM credentials. On load it takes the active AutoCAD document, reads oConfig from it, and
' fills the controls from oUtility. On OK it validates the path, copies the control values into
' oUtility, passes oConfig and that document to CUtility.SaveData, and closes with
' DialogResult.OK. The browse button accepts a folder only if all four library databases are in
' it.
Imports VestLocalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD900_Utility

Public Class FQMSettings
    Private resManager As New ResManager
    Private msgCaption As String
    ''' <summary>
    ''' Filled in the Load handler by CUtility.ReadData and handed unchanged to CUtility.SaveData on
    ''' OK.
    ''' </summary>
    Private oConfig As Settings
    Private oUtility As New HyDrawCAD900_Utility.CUtility
    ''' <summary>
    ''' Captured at load, so the save on OK uses the same document the settings were read from.
    ''' </summary>
    Private acDoc As Autodesk.AutoCAD.ApplicationServices.Document
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' Used as the title of every message box this form shows.
        msgCaption = resManager.GetString("HyDrawOptions")

    End Sub


#End Region

    Private Sub ButtOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtOK.Click
        ' Validation runs before anything is stored, so a failed check leaves oUtility unchanged
        ' and keeps the form open.
        If Not validateQMData() Then
            Exit Sub
        End If
        SaveQMSettings()
        CUtility.SaveData(oConfig, acDoc)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub ButtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' The path is written only when the custom library is chosen, so choosing the QM library keeps
    ''' the previous MDToolLibraryPath. The path is trimmed, but the credentials are copied exactly
    ''' as typed.
    ''' </summary>
    Private Sub SaveQMSettings()
        If optMyMDToolsLibrary.Checked Then
            oUtility.UseMDToolsData = True
            oUtility.MDToolLibraryPath = Trim(txtMDToolsLibrary.Text)
        Else
            oUtility.UseMDToolsData = False
        End If
        oUtility.QMPassword = txtQMPassword.Text
        oUtility.QMUserName = txtQmUsername.Text
    End Sub
    Private Function validateQMData() As Boolean
        If optMyMDToolsLibrary.Checked Then

            ' A path made only of spaces counts as empty. This check tests only for an empty
            ' value; the file-existence check is made in the browse handler.
            If (txtMDToolsLibrary.Text.Trim() = String.Empty) Then
                MsgBox(resManager.GetString("EnterMDToolsLibraryPath"), vbOKOnly, msgCaption)
                txtMDToolsLibrary.Focus()
                Return False
            End If
        End If
        Return True

    End Function

    Private Sub butBrowseMDToolsLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseMDToolsLibrary.Click
        Dim strMdToolLibraryPath As String
        Dim strFileNames As String = String.Empty
        Dim iNotFoundFileCounts As Integer = 0

        FolderBrowserDialog1.Description = resManager.GetString("SelectMdtoolsLibraryPath")
        ' An existing path becomes the dialog's starting folder.
        If txtMDToolsLibrary.Text <> String.Empty Then
            FolderBrowserDialog1.SelectedPath = txtMDToolsLibrary.Text
        End If
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.Cancel Then
            Exit Sub
        End If

        strMdToolLibraryPath = FolderBrowserDialog1.SelectedPath
        strFileNames = String.Empty
        iNotFoundFileCounts = 0


        ' Each missing file adds its name to strFileNames and raises the count. A missing file
        ' after the first gets a leading vbLf. For example, if only the MM and material files are
        ' missing, the count is 2 and the list starts with a line feed.
        If Not System.IO.File.Exists(strMdToolLibraryPath + "\InchVESTMDToolsLibrary.mdb") Then
            strFileNames = "InchVESTMDToolsLibrary.mdb"
            iNotFoundFileCounts = 1
        End If

        If Not System.IO.File.Exists(strMdToolLibraryPath + "\MMVESTMDToolsLibrary.mdb") Then
            strFileNames = strFileNames + vbLf + "MMVESTMDToolsLibrary.mdb"
            iNotFoundFileCounts = iNotFoundFileCounts + 1
        End If


        If Not System.IO.File.Exists(strMdToolLibraryPath + "\ToolingAndManufacturing.mdb") Then
            strFileNames = strFileNames + vbLf + "ToolingAndManufacturing.mdb"
            iNotFoundFileCounts = iNotFoundFileCounts + 1
        End If


        If Not System.IO.File.Exists(strMdToolLibraryPath + "\VESTMDToolsMaterialLibrary.mdb") Then
            strFileNames = strFileNames + vbLf + "VESTMDToolsMaterialLibrary.mdb"
            iNotFoundFileCounts = iNotFoundFileCounts + 1
        End If

        ' The text box takes the new folder only when none of the files is missing. One missing
        ' file gives its name followed by the message; two or more give a heading followed by the
        ' list.
        If iNotFoundFileCounts = 0 Then
            txtMDToolsLibrary.Text = FolderBrowserDialog1.SelectedPath
        ElseIf iNotFoundFileCounts = 1 Then
            MsgBox(strFileNames + " " + resManager.GetString("FileDoesnotExistInTheSelectedPath"), vbOKOnly, msgCaption)
        Else
            MsgBox(resManager.GetString("FollowingFilesDoesnotExistInTheSelectedPath") + vbLf + strFileNames, vbOKOnly, msgCaption)
        End If

    End Sub

    Private Sub FQMSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oConfig = CUtility.ReadData(acDoc)

        optQMLibrary.Enabled = True
        optMyMDToolsLibrary.Enabled = True
        ' The path box is enabled here; optMyMDToolsLibrary_CheckedChanged then sets the state of
        ' the path controls whenever that option's checked state changes.
        txtMDToolsLibrary.Enabled = True

        If oUtility.UseMDToolsData = True Then
            optMyMDToolsLibrary.Checked = True
            txtMDToolsLibrary.Text = oUtility.MDToolLibraryPath
        Else
            optQMLibrary.Checked = True
        End If

        txtQmUsername.Text = oUtility.QMUserName
        txtQMPassword.Text = oUtility.QMPassword
    End Sub
   
    Private Sub optMyMDToolsLibrary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMyMDToolsLibrary.CheckedChanged
        ' The label, browse button and text box are disabled whenever the custom library option is
        ' cleared.
        lblMDToolsLibraryPath.Enabled = optMyMDToolsLibrary.Checked
        butBrowseMDToolsLibrary.Enabled = optMyMDToolsLibrary.Checked
        txtMDToolsLibrary.Enabled = optMyMDToolsLibrary.Checked
    End Sub

    Private Sub optQMLibrary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optQMLibrary.CheckedChanged

    End Sub
End Class
