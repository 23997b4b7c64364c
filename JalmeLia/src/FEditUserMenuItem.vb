' Dialog that renames a folder in a symbol or subsystem library menu. The caller must call
' SetResourceManager before constructing it, then set NodeID, ParentNodeID and LibraryName. On OK
' the name is checked against the library database and written there. IsButtonOKClicked then tells
' the caller, after the dialog closes, whether the rename was saved.
Imports HyDrawCAD_DataInterface

Partial Public Class FEditUserMenuItem
    ''' <summary>
    ''' Stays False on cancel, on a duplicate name and on a failed save; only a successful save sets
    ''' it True.
    ''' </summary>
    Public IsButtonOKClicked As Boolean
    ''' <summary>
    ''' Shared by all instances and read in the constructor, so it must be set first or construction
    ''' throws a null reference error.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Public Sub New(ByVal FolderName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        TextBoxName.Text = FolderName
        ' Tag keeps the name as it was before any edit.
        TextBoxName.Tag = FolderName
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private mvarParentNodeID As Integer
    Private mvarNodeName As String
    Private mvarNodeID As Integer
    Private mvarLibraryName As String
    Property NodeID() As Integer
        Get
            NodeID = mvarNodeID
        End Get
        Set(ByVal Value As Integer)
            mvarNodeID = Value
        End Set
    End Property

    Property ParentNodeID() As Integer
        Get
            ParentNodeID = mvarParentNodeID
        End Get
        Set(ByVal Value As Integer)
            mvarParentNodeID = Value
        End Set
    End Property
    WriteOnly Property LibraryName() As String
        Set(ByVal Value As String)
            mvarLibraryName = Value
        End Set
    End Property
    Property NodeName() As String
        Get
            NodeName = mvarNodeName
        End Get
        Set(ByVal Value As String)
            mvarNodeName = Value
        End Set
    End Property

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim Name As String = TextBoxName.Text.Trim
        ' The name is trimmed first, so a name made only of spaces counts as empty and leaves the
        ' dialog open.
        If Name = "" Then
            MsgBox(resManager.GetString("EnterFolderName"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxName.Focus()
        Else
            Dim oSymbolLibraryData As SymbolLibraryData
            Dim Err As String = String.Empty
            Dim dbpath As String = String.Empty
            Dim obj As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
            ' The Subsystems library keeps its database under SubSystemDataPath plus MenuData,
            ' using the returned file name. Other libraries use the path returned through dbpath,
            ' prefixed with SymbolLibraryPath.
            If mvarLibraryName = "Subsystems" Then
                Dim dbFileName As String = GetDatabaseNamebyLibraryName(mvarLibraryName, Err, dbpath)
                dbpath = "\MenuData\" + dbFileName
                dbpath = obj.SubSystemDataPath + dbpath
            Else
                GetDatabaseNamebyLibraryName(mvarLibraryName, Err, dbpath)
                dbpath = obj.SymbolLibraryPath + dbpath
            End If
            oSymbolLibraryData = New SymbolLibraryData(dbpath)
            Dim strerror As String = String.Empty
            ' A name that already exists under the same parent keeps the dialog open, with focus
            ' on the name so the user can retry.
            If oSymbolLibraryData.IsMenuItemExist(mvarParentNodeID, mvarNodeID, Name) Then
                MsgBox(resManager.GetString("FolderNameAlreadyExists"), MsgBoxStyle.OkOnly, Me.Text)
                Me.IsButtonOKClicked = False
                TextBoxName.Focus()
                ' The library data is disposed on every branch, so no database handle outlives the
                ' click.
                oSymbolLibraryData.Dispose()
                oSymbolLibraryData = Nothing
            ElseIf Not oSymbolLibraryData.EditMenuItem(mvarNodeID, Name) Then
                MsgBox(strerror, MsgBoxStyle.OkOnly, Me.Text)
                Me.IsButtonOKClicked = False
                oSymbolLibraryData.Dispose()
                oSymbolLibraryData = Nothing
            Else

                oSymbolLibraryData.Dispose()
                oSymbolLibraryData = Nothing
                Me.IsButtonOKClicked = True
                obj = Nothing
                Me.Close()
            End If
        End If
     End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
    Private Sub FEditUserMenuItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBoxName.Select()
    End Sub
    Private Sub TextBoxName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxName.KeyPress
        ' Characters rejected by IsValidCharaterForFolderName are marked handled, so typing them
        ' leaves the text box unchanged.
        If (Not IsValidCharaterForFolderName(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub FEditUserMenuItem_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Positions the form once it is shown, according to the current screen.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
