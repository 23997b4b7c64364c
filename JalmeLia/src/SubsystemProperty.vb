' Lets the user pick one subsystem property of an application from a list box, leaving out two
' property IDs given at construction. SetResourceManager must be called before any instance is
' built, because the constructor uses the shared manager to localize controls and the message
' caption. On load the properties are fetched from the subsystem data object, filtered, and a
' "None" entry with ID 0 is appended. OK only closes when something is selected, and closing the
' form disposes the data object.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Data

Public Class SubsystemProperty

    Private Param1 As Integer, Param2 As Integer
    Private mvarApplication As String
    Private oSubSystem As New HyDrawCAD_DataInterface.Subsystems

    Shared resManager As RenneRo.ResManager
    Private MsgCaption As String
    ''' <summary>
    ''' Sets the manager for every instance of the form, current and future.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    Public Sub New(ByVal Application As String, ByVal firstParamID As Integer, ByVal secondParamID As Integer)
        InitializeComponent()

        Param1 = firstParamID
        Param2 = secondParamID
        mvarApplication = Application

        ' If SetResourceManager was never called, resManager is Nothing and this call throws.
        resManager.UpdateFromResourceFile(Me.Controls, MyBase.Text)

        MsgCaption = resManager.GetString("HyDrawLibraryExplorer")


    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With nothing selected the form stays open and only shows a message.
        If ListBoxProperty.SelectedItems.Count = 0 Then
            MsgBox(resManager.GetString("SelectItemInList"), MsgBoxStyle.OkOnly, MsgCaption)
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub StackProperty_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        oSubSystem.Dispose()
        oSubSystem = Nothing
        MyBase.Finalize()
    End Sub

    Private Sub StackProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBoxProperty.Items.Clear()

        Try
            Dim dt As System.Data.DataTable = oSubSystem.GetProperties(mvarApplication)
            Dim dRow As System.Data.DataRow
            Dim i As Integer
            ' Walks backwards so RemoveAt never shifts rows not yet visited, e.g. removing row 2
            ' of rows 0 to 3 leaves rows 0 and 1 at their indexes.
            For i = dt.Rows.Count - 1 To 0 Step -1
                Select Case dt.Rows(i).Item("DisplayName").ToString
                    Case "Manufacturer"
                        dt.Rows.RemoveAt(i)
                        ' Continue For is needed because row i is gone, so the next Select would
                        ' read a different row or an index past the end.
                        Continue For
                    Case "Model Code"
                        dt.Rows.RemoveAt(i)
                        Continue For
                End Select
                ' Rows whose ID matches either excluded parameter are dropped; a matching first
                ' case stops the check, so equal IDs still remove only one row.
                Select Case dt.Rows(i).Item("PropertyID").ToString
                    Case Param1
                        dt.Rows.RemoveAt(i)
                    Case Param2
                        dt.Rows.RemoveAt(i)
                End Select
            Next
            ' The None row is added after filtering, so it is never removed and always sits last
            ' with ID 0.
            dRow = dt.NewRow()
            dRow.Item("DisplayName") = resManager.GetString("None")
            dRow.Item("PropertyID") = "0"
            dt.Rows.Add(dRow)

            ListBoxProperty.DataSource = dt
            ListBoxProperty.DisplayMember = "DisplayName"
            ListBoxProperty.ValueMember = "PropertyID"

            ' Clears the automatic selection of the first row, so OK demands an explicit pick.
            ListBoxProperty.SelectedItem = Nothing
        Catch ex As Exception
            ' A failure while fetching or filtering only shows the message, and the list can be
            ' left empty since it was cleared above.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MsgCaption)
        End Try
    End Sub

    Private Sub SubsystemProperty_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
