' Shows a grid of model codes linked to a model family and lets the user pick one. The constructor
' relabels the supplied table's columns with display names from the component property list, then
' localizes the controls. The Load handler binds and lays out the grid. Closing with Insert stores
' the first cell of the single selected row, which callers read back through ReturnModelData.
' SetResourceManager must be called before any instance is constructed, because both the
' constructor and Load use the shared resource manager.
Imports HyDrawCAD_DataInterface
Imports System.Data.OleDb
Imports VestLocalization

Public Class LinkedModelCode

    ''' <summary>
    ''' Stays empty unless Insert is clicked while exactly one grid row is selected.
    ''' </summary>
    Dim SelectedModelCode As String = String.Empty

    Private Shared oResManager As VestLocalization.ResManager

    Private ModelCodesTable As DataTable = Nothing

    ''' <summary>
    ''' The caller's table is renamed in place before the designer builds the controls, so the grid
    ''' later binds to display-name columns.
    ''' </summary>
    Public Sub New(ByVal ModelCodeLinkedWithModelFamily As DataTable)

        Me.ModelCodesTable = ModelCodeLinkedWithModelFamily

        Me.ChangeColumnNames(Me.ModelCodesTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        oResManager = oResourceManager
    End Sub

    Public Function ReturnModelData() As String

        If Me.SelectedModelCode <> String.Empty Then
            Return Me.SelectedModelCode
        Else
            'Do Nothing
        End If

    End Function

    ''' <summary>
    ''' Each column is looked up by internal name in the property table and renamed to its
    ''' DisplayName. ComponentTypeId is left unchanged so Load can still hide it by that name.
    ''' </summary>
    Private Sub ChangeColumnNames(ByRef oTable As DataTable)

        'Change column names to Properties DisplayName
        Dim oComponentData As New HyDrawCAD_DataInterface.ComponentData()

        Dim oProperty As DataTable = oComponentData.GetProperties

        For i As Integer = 0 To oTable.Columns.Count - 1

            If oTable.Columns(i).ColumnName = "ComponentTypeId" Then
                Continue For
            Else
                Try
                    Dim oRowCollection() As DataRow
                    Dim sFilter As String = "InternalName = " & "'" & oTable.Columns(i).ColumnName & "'"
                    oRowCollection = oProperty.Select(sFilter)
                    ' When no property matches, indexing the empty result throws, the error is
                    ' swallowed, and the column keeps its original name.
                    oTable.Columns(i).ColumnName = CStr(oRowCollection(0)("DisplayName"))
                Catch ex As Exception

                End Try
            End If

        Next

        oComponentData.Dispose()
        oComponentData = Nothing

    End Sub

    Private Sub ButSave_Click(sender As Object, e As EventArgs) Handles ButInsert.Click

        Dim oSelectedRow As DataGridViewSelectedRowCollection = Me.DataGridViewLMC.SelectedRows

        ' With zero or several rows selected, no code is stored, yet the dialog still closes with
        ' OK.
        If oSelectedRow.Count = 1 Then
            Dim oRow As DataGridViewRow = oSelectedRow(0)
            ' Cell 0 is the grid's first column, which follows the table's column order.
            Me.SelectedModelCode = CStr(oRow.Cells(0).Value)
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub ButCancel_Click(sender As Object, e As EventArgs) Handles ButCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub LinkedModelCode_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.DataGridViewLMC.Columns.Clear()
        Me.DataGridViewLMC.ColumnHeadersVisible = True
        Me.DataGridViewLMC.DataSource = Me.ModelCodesTable
        Me.DataGridViewLMC.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DataGridViewLMC.Columns("ComponentTypeId").Visible = False

        ' Freezes the model code column, trying the localized header first and then the literal
        ' "Model Code".
        If Me.DataGridViewLMC.Columns.Contains(oResManager.GetString("ModelCode")) Then
            Me.DataGridViewLMC.Columns(oResManager.GetString("ModelCode")).Frozen = True
        ElseIf Me.DataGridViewLMC.Columns.Contains("Model Code") Then
            Me.DataGridViewLMC.Columns("Model Code").Frozen = True
        End If

        ' When the last column is the hidden ComponentTypeId, the visible column before it takes
        ' the remaining width instead.
        If Me.DataGridViewLMC.Columns(Me.DataGridViewLMC.Columns.Count - 1).Name = "ComponentTypeId" Then

            Me.DataGridViewLMC.Columns(Me.DataGridViewLMC.Columns.Count - 2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        Else
            Me.DataGridViewLMC.Columns(Me.DataGridViewLMC.Columns.Count - 1).MinimumWidth = Me.DataGridViewLMC.Columns(Me.DataGridViewLMC.Columns.Count - 1).HeaderCell.Size.Width
            Me.DataGridViewLMC.Columns(Me.DataGridViewLMC.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        ' Sizes the columns once and then switches auto-size off, so the user's manual resizing is
        ' kept.
        Me.DataGridViewLMC.AutoResizeColumns()
        Me.DataGridViewLMC.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Me.DataGridViewLMC.AllowUserToResizeColumns = True


    End Sub

    Private Sub LinkedModelCode_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)

    End Sub
End Class
