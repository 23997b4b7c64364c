' Extends DataGridView into a read-only grid with tall rows and right-click column-header
' filtering in one of two modes. In CheckedListBox mode, header clicks and the show-all menu item
' go to a ColumnFilter instance, and DataFilter returns that instance's Filter list. In ComboBox
' mode, a right-clicked DataGridViewComboBoxColumn is filled from the current row values, and
' DataFilter gathers the non-empty values those combo cells hold. AutoFilterMode and
' ComboItemsFormat choose the behaviour and default to CheckedListBox and AllItems.
Imports ZalviNex.DataInterface
Imports ZalviNex.SymbolManager
Imports JalmeLia.VESTCheckComboBox
Imports VESTDataGridViewAutoFilter
Class VestLibraryDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' Filter state for CheckedListBox mode; FitData passes it to CellAutoFilter.
    ''' </summary>
    Dim m_AutoFilter As New ColumnFilter
    Friend WithEvents tsmShowAllFirst As ToolStripMenuItem

    Public Delegate Sub SelectedItemDelegate()


    Public Structure GripItem
        Dim sGrip As String
        Dim Back As Image
        Dim Fore As Image
    End Structure

    Private oselectedGrip As String


    Public Property SelectedGrip() As String
        Get
            Return Me.oselectedGrip
        End Get
        Set(ByVal value As String)
            Me.oselectedGrip = value
            Me.CMB_SelectedGrip(value)
        End Set
    End Property

    Public Sub New()
        MyBase.New

        Me.GetColumnConfigs()
        Me.RowTemplate.Resizable = DataGridViewTriState.True

        ' A fresh style object is assigned before its padding is set. The header style then copies
        ' that Padding value.
        Me.RowTemplate.DefaultCellStyle = New DataGridViewCellStyle
        Me.AllowUserToAddRows = False
        Me.RowTemplate.Height = 50
        Me.RowTemplate.DefaultCellStyle.Padding = New Padding(2)
        Me.Padding = New Padding(1)
        Me.DefaultCellStyle.BackColor = Color.Transparent
        Me.ColumnHeadersDefaultCellStyle.Padding = Me.RowTemplate.DefaultCellStyle.Padding
        Me.ReadOnly = True
        AddHandler Me.CellValueChanged, AddressOf dgvLibrarySymbol_CellValueChanged
    End Sub

#Region "Cells"


    Private Sub dgvLibrarySymbol_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If (e.RowIndex >= 0) Then

        End If
    End Sub



#End Region

#Region "Header"
    'The Filter Implementations

    Private Sub tsmShowAllFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmShowAllFirst.Click
        ' The show-all-first flag belongs to the ColumnFilter, so it is set only in CheckedListBox
        ' mode.
        If Me.AutoFilterMode = Auto_Filter.AutoFilterMode.CheckedListBox Then
            Me.m_AutoFilter.ShowAllFirst = True
        End If
    End Sub

    Public Sub AutoResizesColumns()
        ' Every column becomes sortable. Column 4 keeps its width, and every other column is sized
        ' to its header text plus the vertical scrollbar width plus 10. For example, a 60-px
        ' header with a 17-px scrollbar gives 87.
        For i = 0 To Me.ColumnCount - 1
            Me.Columns(i).SortMode = DataGridViewColumnSortMode.Automatic

            Select Case i
                Case 4 '' description column

                Case Else

                    Me.Columns(i).Width = System.Windows.Forms.TextRenderer.MeasureText(Me.Columns(i).HeaderText, Me.Font).Width _
                        + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 10
            End Select
        Next
    End Sub

    Private Sub dgvLibrarySymbol_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.ColumnHeaderMouseClick

        ' Only right clicks act. In CheckedListBox mode the grid takes focus before the
        ' ColumnFilter handles the click.
        If Me.AutoFilterMode = [Auto_Filter].AutoFilterMode.CheckedListBox AndAlso e.Button = MouseButtons.Right Then
            Me.Select()


            Me.m_AutoFilter.AutoFilterColumnHeaderMouseClick(Me, e)

        ElseIf Me.AutoFilterMode = Auto_Filter.AutoFilterMode.ComboBox AndAlso e.Button = MouseButtons.Right Then
            Dim hti As DataGridView.HitTestInfo = Me.HitTest(e.X, e.Y)

            ' Hits outside a column header, and clicks with Ctrl held, are ignored.
            If (hti.Type <> DataGridViewHitTestType.ColumnHeader) OrElse (Control.ModifierKeys And Keys.Control) = Keys.Control Then Return

            ' Only a DataGridViewComboBoxColumn is filled; clicks on other columns are ignored.
            Dim cbx As DataGridViewComboBoxColumn = TryCast(Me.Columns(hti.ColumnIndex), DataGridViewComboBoxColumn)
            If cbx Is Nothing Then Return

            ' ComboItemsFormat chooses the list. AllItems copies one value per row in row order.
            ' Unique keeps the first occurrence of each value, as judged by List.Contains
            ' (Equals). Any other value throws.
            Select Case Me.ComboItemsFormat
                Case Auto_Filter.ComboItemsFormat.AllItems
                    ' One entry per row is listed, duplicates included.
                    Dim al As List(Of Object) = New List(Of Object)
                    For Each row As DataGridViewRow In Me.Rows
                        al.Add(row.Cells(hti.ColumnIndex).Value)
                    Next
                    cbx.DataSource = al
                Case Auto_Filter.ComboItemsFormat.Unique
                    Dim il As List(Of Object) = New List(Of Object)

                    For Each row As DataGridViewRow In Me.Rows

                        If Not il.Contains(row.Cells(hti.ColumnIndex).Value) Then
                            il.Add(row.Cells(hti.ColumnIndex).Value)
                        End If
                    Next

                    cbx.DataSource = il
                Case Else
                    Throw New ArgumentOutOfRangeException

            End Select

            ' Combo cells then show their drop-down button on every row, not only on the current
            ' cell.
            cbx.DropDownWidth = 1
            cbx.DisplayStyleForCurrentCellOnly = False
            cbx.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

        End If

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the ColumnFilter's list in CheckedListBox mode and the values collected from combo
    ''' columns in ComboBox mode. In any other mode it returns an empty list.
    ''' </summary>
    Public ReadOnly Property DataFilter() As List(Of String)
        Get
            If Me.AutoFilterMode = [Auto_Filter].AutoFilterMode.CheckedListBox Then
                Return Me.m_AutoFilter.Filter
            ElseIf Me.AutoFilterMode = Auto_Filter.AutoFilterMode.ComboBox Then
                Return GetComboFilter()
            Else
                Return New List(Of String)
            End If
        End Get
    End Property

    Private Function GetComboFilter() As List(Of String)
        Dim lComboFilter As List(Of String) = New List(Of String)

        For Each col As DataGridViewColumn In Me.Columns
            If TypeOf col Is DataGridViewComboBoxColumn Then
                For Each row As DataGridViewRow In Me.Rows
                    ' When a cell holds a DataRowView, the field named by the column's header text
                    ' is used; otherwise the cell value itself is used. Values equal to "" are
                    ' skipped, and under VB's late-bound comparison a Nothing value counts as ""
                    ' too.
                    If TypeOf row.Cells(col.Index).Value Is System.Data.DataRowView Then
                        If DirectCast(row.Cells(col.Index).Value, System.Data.DataRowView).Item(col.HeaderText) <> "" Then lComboFilter.Add(DirectCast(row.Cells(col.Index).Value, System.Data.DataRowView).Item(col.HeaderText))
                    Else
                        If row.Cells(col.Index).Value <> "" Then lComboFilter.Add(row.Cells(col.Index).Value)
                    End If
                Next
            End If
        Next
        Return lComboFilter
    End Function

    Public Sub FitData()
        Me.CellAutoFilter(Me.m_AutoFilter)
    End Sub

    Private m_ComboItemsFormat As Auto_Filter.ComboItemsFormat = Auto_Filter.ComboItemsFormat.AllItems
    Public Property ComboItemsFormat() As Auto_Filter.ComboItemsFormat
        Get
            Return Me.m_ComboItemsFormat
        End Get
        Set(ByVal Value As [Auto_Filter].ComboItemsFormat)
            Me.m_ComboItemsFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Read at click time, so a change affects the next header click without rebuilding anything.
    ''' </summary>
    Private m_AutoFilterMode As Auto_Filter.AutoFilterMode = Auto_Filter.AutoFilterMode.CheckedListBox
    Public Property AutoFilterMode() As Auto_Filter.AutoFilterMode
        Get
            Return Me.m_AutoFilterMode
        End Get
        Set(ByVal Value As Auto_Filter.AutoFilterMode)
            Me.m_AutoFilterMode = Value
        End Set
    End Property

#End Region

End Class
