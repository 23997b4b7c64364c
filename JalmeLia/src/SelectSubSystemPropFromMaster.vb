' Lets the user pick a value for one subsystem property from the subsystems master table, add a
' new value, or rename an existing one. The constructor stores the property's internal name. Load
' then creates the Subsystems data object, sets the title from the property's display name and
' fills the list with the stored values. The caller reads SelectedItem after the dialog closes
' with DialogResult.OK. SetResourceManager must be called before the form is constructed, because
' both New and Load use the shared resManager.
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawCAD_DataInterface
Imports VestLocalization.ResManager

Public Class SelectSubSystemPropFromMaster
    Private mvarSubsystemData As Subsystems
    Private mvarPropertyInternalName As String
    Private mvarPropertyName As String
    Private mvarItemSelected As String
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Shared by every instance of this form, so a single SetResourceManager call serves every
    ''' dialog opened afterwards.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#End Region
    ''' <summary>
    ''' Stays Nothing unless OK was clicked, because only butOK_Click assigns it.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As String
        Get
            Return mvarItemSelected
        End Get
    End Property
    Private Sub SelectSubSystemPropFromMaster_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        mvarSubsystemData.Dispose()
        mvarSubsystemData = Nothing
    End Sub
    ''' <summary>
    ''' "Category" takes its title from the localized resources, and any other property uses the
    ''' master table's display name. If the lookup returns an empty name for, say, "Color", the
    ''' title falls back to the Select text followed by "Color".
    ''' </summary>
    Private Sub SelectSubSystemPropFromMaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mvarSubsystemData = New Subsystems
        If mvarPropertyInternalName = "Category" Then
            mvarPropertyName = resManager.GetString("Category")
        Else
            mvarPropertyName = mvarSubsystemData.GetPropertyDisplayName(mvarPropertyInternalName)
        End If
        If mvarPropertyName = String.Empty Then mvarPropertyName = mvarPropertyInternalName
        Me.Text = resManager.GetString("Select") & mvarPropertyName

        PopulateCategoryList()
    End Sub
    Private Sub PopulateCategoryList()
        'retrieve all the category from Sub systems master table
        Dim dtValues As DataTable
        ' Only the first column of each returned row is listed; a Nothing table leaves the list
        ' empty.
        dtValues = mvarSubsystemData.GetModelPropertyValues(mvarPropertyInternalName)
        lsbValues.Items.Clear()
        If Not (dtValues Is Nothing) Then
            For i As Integer = 0 To dtValues.Rows.Count - 1
                lsbValues.Items.Add(dtValues.Rows(i).Item(0))
            Next
        End If

    End Sub
    Public Sub New(ByVal PropertyInternalName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        mvarPropertyInternalName = PropertyInternalName
        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    ''' <summary>
    ''' OK stays disabled until a list item is selected, so butOK_Click always reads a real value.
    ''' </summary>
    Private Sub lsbProperties_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsbValues.SelectedIndexChanged
        If lsbValues.SelectedItem Is Nothing Then
            butOK.Enabled = False
        Else
            butOK.Enabled = True
        End If
    End Sub

    Private Sub butAddNew_Click(sender As Object, e As EventArgs) Handles butAddNew.Click
        ' An empty Tag means add mode; otherwise the Tag holds the old value being renamed.
        If txtPropertyName.Tag = String.Empty Then
            Dim bExist As Boolean = True
            If mvarPropertyInternalName = "Category" Then
                bExist = mvarSubsystemData.IsCategoryExist(txtPropertyName.Text.Trim)
            Else
                bExist = mvarSubsystemData.IsMasterPropertyValueExists(mvarPropertyInternalName, mvarPropertyInternalName, txtPropertyName.Text.Trim)
            End If
            If bExist Then
                MsgBox(txtPropertyName.Text & " " & resManager.GetString("AlreadyExistEnterADifferentName"), , Me.Text)
            Else
                mvarSubsystemData.InsertMasterPropertyValue(mvarPropertyInternalName, txtPropertyName.Text)
                ' The new value is appended to the end of the list. Clearing the box then fires
                ' TextChanged, which disables the Add button again.
                lsbValues.Items.Add(txtPropertyName.Text)
                txtPropertyName.Text = String.Empty
            End If
        Else
            'Assign new value to the selected record
            mvarSubsystemData.UpdateMasterPropertyValue(mvarPropertyInternalName, CStr(txtPropertyName.Tag), txtPropertyName.Text)
            Dim strTmp As String = txtPropertyName.Text
            ' The currently selected entry is removed by its text, and the renamed value is
            ' appended at the end rather than kept in its old position.
            lsbValues.Items.Remove(lsbValues.Text)
            lsbValues.Items.Add(strTmp)
        End If
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        mvarItemSelected = lsbValues.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves SelectedItem as Nothing and DialogResult unchanged.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
    Private Sub txtPropertyName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPropertyName.TextChanged
        If txtPropertyName.Text.Trim <> String.Empty Then
            butAddNew.Enabled = True
        Else
            butAddNew.Enabled = False
        End If

    End Sub
    Private Sub SelectSubSystemPropFromMaster_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call GetFormLocationAsPerScreen(Me)
    End Sub
End Class
