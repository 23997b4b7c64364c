' A read-only dialog that lists properties as label/value rows in a two-column grid, filled either
' from a Properties collection or from the first row of a DataTable. Labels come from the
' display-name lookup of ComponentData or Subsystems for the drawing's unit type, falling back to
' the raw name when the lookup is blank. SetResourceManager must be called before any instance is
' built, because the constructor and the Shown handler read the shared resource manager to
' localize the controls and the title.
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawSystem
Imports System.Data.OleDb
Imports HyDrawCAD_DataInterface
Imports VestLocalization

Public Class DShowData
    Private IsSub As Boolean
    Private DrgUnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType
    ''' <summary>
    ''' Shared by all instances, and Nothing until SetResourceManager is called.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with exactly Propcount rows and two columns: column 0 holds labels on a
    ''' control-coloured background, and column 1 fills the remaining width with values. Adding,
    ''' deleting and resizing rows are all disabled, so the rows created here are the only ones the
    ''' grid has.
    ''' </summary>
    Private Sub InitializeDataGrid(ByVal Propcount As Integer)
        Dim coldyn As DataGridViewCellStyle
        DataGridView1.Columns.Clear()
        DataGridView1.Rows.Clear()
        DataGridView1.ColumnCount = 2
        DataGridView1.RowCount = Propcount
        With DataGridView1
            ' The value 0 converts to False, which hides the column headers.
            .ColumnHeadersVisible = 0
            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .AllowUserToOrderColumns = False
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            .Columns(0).DefaultCellStyle.BackColor = SystemColors.Control
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(0).Width = 75
            .ReadOnly = True
        End With

    End Sub

    Public Sub New(ByVal UnitType As EnumUnitType, ByVal oIsSubSystem As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DrgUnitType = UnitType
        Me.IsSub = oIsSubSystem
        ' Needs resManager to be set already; otherwise this call throws NullReferenceException.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Sub PopulateData(ByVal oProps As Properties)
        Dim i As Integer
        Dim objComp As HyDrawCAD_DataInterface.ComponentData
        Dim results As String
        Dim Ans As Integer

        ' One more row than there are properties is created, so property i fills row i and the
        ' last row stays empty.
        InitializeDataGrid(oProps.Count + 1)
        objcomp = New HyDrawCAD_DataInterface.ComponentData
        With oProps
            For i = 0 To oProps.Count - 1
                results = objComp.GetPropertyDisplayname(.Item(i).InternalName, Me.DrgUnitType)
                If Not results.Trim = String.Empty Then
                    Me.DataGridView1.Rows(i).Cells(0).Value = results
                Else
                    Me.DataGridView1.Rows(i).Cells(0).Value = .Item(i).InternalName
                End If
                Me.DataGridView1.Rows(i).Cells(1).Value = .Item(i).Value
                ' The remainder of i divided by 2 stripes the rows: odd rows such as 1 and 3 are
                ' beige, and even rows use the window colour.
                Math.DivRem(i, 2, Ans)
                If Ans > 0 Then Me.DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Beige Else Me.DataGridView1.Rows(i).DefaultCellStyle.BackColor = SystemColors.Window
            Next
        End With
        If Not objcomp Is Nothing Then
            objcomp.Dispose()
            objcomp = Nothing
        End If
    End Sub

    Public Sub PopulateData(ByVal tempTable As System.Data.DataTable)
        Dim i As Integer
        Dim objSubsys As HyDrawCAD_DataInterface.Subsystems
        Dim results As String
        Dim Ans As Integer
        ' A null or empty table leaves the grid unchanged.
        If Not tempTable Is Nothing Then
            If tempTable.Rows.Count > 0 Then
                ' Column 0 is skipped, so Columns.Count rows leave the last row blank: with 5
                ' columns, columns 1..4 fill rows 0..3 and row 4 stays empty.
                InitializeDataGrid(tempTable.Columns.Count)
                objSubsys = New HyDrawCAD_DataInterface.Subsystems
                With tempTable
                    For i = 1 To .Columns.Count - 1
                        results = objsubsys.GetPropertyDisplayName(.Columns(i).ToString, Me.DrgUnitType)
                        If Not results.Trim = String.Empty Then
                            Me.DataGridView1.Rows(i - 1).Cells(0).Value = results
                        Else
                            Me.DataGridView1.Rows(i - 1).Cells(0).Value = .Columns(i).ToString
                        End If
                        ' Only the values of the first data row are shown.
                        Me.DataGridView1.Rows(i - 1).Cells(1).Value = .Rows(0).Item(i)
                        ' Striping is based on the column number rather than the grid row, so grid
                        ' row 0 (column 1) is beige, the opposite of the Properties overload.
                        Math.DivRem(i, 2, Ans)
                        If Ans > 0 Then Me.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Beige Else Me.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = SystemColors.Window
                    Next
                End With
                objsubsys.Dispose()
                objsubsys = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a subsystem the title is replaced when the form is shown; otherwise the current title is
    ''' kept.
    ''' </summary>
    Private Sub DShowData_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If IsSub Then
            Me.Text = resManager.GetString("SubSystemModelProperties")
        End If
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

End Class
