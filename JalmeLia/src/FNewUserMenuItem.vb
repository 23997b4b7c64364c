' A dialog that asks for a folder name and adds it as a menu item under ParentNodeID in the symbol
' library database chosen by LibraryName. SetResourceManager must be called before any instance is
' constructed, because the constructor localizes the controls through the shared manager. On OK, a
' blank or already used name keeps the dialog open. Otherwise the new item's ID is kept for NodeID
' and DialogResult becomes OK.
Imports HyDrawCAD_DataInterface

Partial Public Class FNewUserMenuItem
    ''' <summary>
    ''' Shared by every instance of the dialog; while it is Nothing, the constructor's call on it
    ''' throws.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private mvarParentNodeID As Integer
    Private mvarNodeID As Integer
    Private mvarLibraryName As String
    ''' <summary>The ID of the new folder, set once OK has added it.</summary>
    ReadOnly Property NodeID() As Integer
        Get
            NodeID = mvarNodeID
        End Get
    End Property

    Property ParentNodeID() As Integer
        Get
            ParentNodeID = mvarParentNodeID
        End Get
        Set(ByVal Value As Integer)
            mvarParentNodeID = Value
        End Set
    End Property
    ''' <summary>
    ''' Decides which database gets the folder. Only the exact string "Subsystems" selects the
    ''' subsystem data path.
    ''' </summary>
    WriteOnly Property LibraryName() As String
        Set(ByVal Value As String)
            mvarLibraryName = Value
        End Set
    End Property

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim Name As String = TextBoxNodeName.Text.Trim
        If Name = "" Then
            MsgBox(resManager.GetString("EnterFolderName"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxNodeName.Focus()
            Exit Sub
        End If
        Dim Err As String = String.Empty
        Dim dbpath As String = String.Empty
        Dim obj As New HyDrawCAD2021_Utility.CUtility
        ' The Subsystems branch puts the function's result under SubSystemDataPath\MenuData\.
        ' Every other library appends dbpath, as it stands after the call, straight onto
        ' SymbolLibraryPath with no separator added.
        If mvarLibraryName = "Subsystems" Then
            dbpath = obj.SubSystemDataPath + "\MenuData\" + GetDatabaseNamebyLibraryName(mvarLibraryName, Err, dbpath)
        Else
            GetDatabaseNamebyLibraryName(mvarLibraryName, Err, dbpath)
            dbpath = obj.SymbolLibraryPath + dbpath
        End If
        Dim oSymbolLibraryData As New SymbolLibraryData(dbpath)
        ' A name already used under the same parent keeps the dialog open for another name.
        If oSymbolLibraryData.IsMenuItemExist(mvarParentNodeID, 0, Name) Then
            MsgBox(resManager.GetString("FolderNameAlreadyExists"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxNodeName.Focus()
        Else
            ' NodeID reports this ID to the caller once the dialog closes with OK.
            mvarNodeID = oSymbolLibraryData.AddMenuItem(mvarParentNodeID, Name)
            TextBoxNodeName.Text = Name
            Me.DialogResult = DialogResult.OK
        End If
        ' Reached on both branches, so the database is released whether or not a folder was added.
        oSymbolLibraryData.Dispose()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
    Private Sub TextBoxNodeName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxNodeName.KeyPress
        If (Not IsValidCharaterForFolderName(e.KeyChar)) Then
            ' Handled drops the keystroke, so characters the name check rejects are never typed
            ' into the box.
            e.Handled = True
        End If
    End Sub

    Private Sub FNewUserMenuItem_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TextBoxNodeName.Select()
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
