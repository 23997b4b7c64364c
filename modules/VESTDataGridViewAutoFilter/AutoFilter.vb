Imports System.Runtime.CompilerServices

Namespace VESTDataGridViewAutoFilter

    Public Class Auto_Filter
        Public Enum AutoFilterMode
            CheckedListBox
            ComboBox
        End Enum
        Public Enum ComboItemsFormat
            AllItems
            Unique
        End Enum
    End Class

    ''' <summary>
    ''' A column header that filters its grid: a click on the header opens a list of the column's distinct values;
    ''' choosing one keeps only the rows holding it ("(All)" removes the filter). Works on a grid bound to a
    ''' DataTable, DataView or BindingSource (RowFilter), else by hiding rows.
    ''' </summary>
    Public Class DataGridViewAutoFilterColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell
        ''' <summary>
        ''' Choosing the entry with this text clears the column's filter, even if a cell really
        ''' holds "(All)".
        ''' </summary>
        Private Const AllText As String = "(All)"
        ''' <summary>
        ''' Nothing means this column does not filter.
        ''' </summary>
        Public Property FilterValue As String

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Copies the caption value, style and tooltip. FilterValue is not copied, so a clone
        ''' starts unfiltered.
        ''' </summary>
        Public Sub New(ByVal oldHeaderCell As DataGridViewColumnHeaderCell)
            Value = oldHeaderCell.Value
            Style = oldHeaderCell.Style
            ToolTipText = oldHeaderCell.ToolTipText
        End Sub

        ''' <summary>
        ''' Overridden so that copies the grid makes stay filter headers.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Return New DataGridViewAutoFilterColumnHeaderCell(Me)
        End Function

        Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnMouseClick(e)
            ' Only a left click opens the list, and only while the column belongs to a grid.
            If e.Button = MouseButtons.Left AndAlso DataGridView IsNot Nothing Then ShowDropDownList()
        End Sub

        ''' <summary>
        ''' A BindingSource is unwrapped to its list. A DataTable gives its DefaultView. Anything
        ''' else that is not a DataView gives Nothing, which sends Refilter down the row-hiding
        ''' path.
        ''' </summary>
        Private Shared Function View(ByVal dgv As DataGridView) As DataView
            Dim src As Object = dgv.DataSource
            If TypeOf src Is BindingSource Then src = CType(src, BindingSource).List
            If TypeOf src Is DataTable Then Return CType(src, DataTable).DefaultView
            Return TryCast(src, DataView)
        End Function

        Public Sub ShowDropDownList()
            Dim dgv As DataGridView = DataGridView
            ' Distinct cell texts, sorted by the default string comparer. Empty and DBNull cells
            ' both become "".
            Dim values As New SortedSet(Of String)
            For Each r As DataGridViewRow In dgv.Rows
                If Not r.IsNewRow Then values.Add(Convert.ToString(r.Cells(ColumnIndex).Value))
            Next
            Dim menu As New ContextMenuStrip
            For Each v As String In {AllText}.Concat(values)
                Dim item As ToolStripItem = menu.Items.Add(v)
                AddHandler item.Click, Sub() ApplyFilter(If(v = AllText, Nothing, v))
            Next
            ' Row index -1 gives the header's rectangle, so the menu opens just below the header.
            Dim rect As Rectangle = dgv.GetCellDisplayRectangle(ColumnIndex, -1, False)
            menu.Show(dgv, New Point(rect.Left, rect.Bottom))
        End Sub

        Private Sub ApplyFilter(ByVal value As String)
            FilterValue = value
            Refilter(DataGridView)
        End Sub

        Private Shared Function Cells(ByVal dgv As DataGridView) As IEnumerable(Of DataGridViewAutoFilterColumnHeaderCell)
            Return dgv.Columns.Cast(Of DataGridViewColumn).Select(Function(c) TryCast(c.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)).Where(Function(h) h IsNot Nothing)
        End Function

        Private Shared Sub Refilter(ByVal dgv As DataGridView)
            ' Filters from all columns apply together, joined by AND.
            Dim active = Cells(dgv).Where(Function(h) h.FilterValue IsNot Nothing).ToList()
            Dim dv As DataView = View(dgv)
            If dv IsNot Nothing Then
                ' Each cell is compared as a string, with single quotes doubled. A filter value of
                ' O'Neil on column Name gives Convert([Name], 'System.String') = 'O''Neil'. With
                ' no active filters the string is "", which shows every row.
                dv.RowFilter = String.Join(" AND ", active.Select(Function(h) String.Format("Convert([{0}], 'System.String') = '{1}'", h.OwningColumn.DataPropertyName, h.FilterValue.Replace("'", "''"))))
                Return
            End If
            For Each r As DataGridViewRow In dgv.Rows
                If r.IsNewRow Then Continue For
                ' A row stays visible only if it matches every active filter. With none active,
                ' All is True and every row shows.
                r.Visible = active.All(Function(h) Convert.ToString(r.Cells(h.ColumnIndex).Value) = h.FilterValue)
            Next
        End Sub

        ''' <summary>"Showing n of m rows" while a filter is on, else "".</summary>
        Public Shared Function GetFilterStatus(ByVal dgv As DataGridView) As String
            If Not Cells(dgv).Any(Function(h) h.FilterValue IsNot Nothing) Then Return ""
            Dim shown As Integer = dgv.Rows.Cast(Of DataGridViewRow).Count(Function(r) r.Visible AndAlso Not r.IsNewRow)
            Dim dv As DataView = View(dgv)
            ' When bound, the total counts every table row, including those filtered out. For
            ' example, "3 of 10 records found".
            Dim total As Integer = If(dv IsNot Nothing, dv.Table.Rows.Count, dgv.Rows.Count)
            Return String.Format("{0} of {1} records found", shown, total)
        End Function

        ''' <summary>
        ''' Clears every column's filter before a single Refilter call.
        ''' </summary>
        Public Shared Sub RemoveFilter(ByVal dgv As DataGridView)
            For Each h In Cells(dgv)
                h.FilterValue = Nothing
            Next
            Refilter(dgv)
        End Sub
    End Class

    ''' <summary>Checked-list filter of a grid's rows by the values of the clicked column.</summary>
    Public Class ColumnFilter
        ''' <summary>
        ''' When True, the next header click resets Filter to every value; the click then clears the
        ''' flag.
        ''' </summary>
        Public Property ShowAllFirst As Boolean
        Public Property Filter As New List(Of String)
        ''' <summary>
        ''' -1 until the first header click. CellAutoFilter does nothing while it stays negative.
        ''' </summary>
        Friend FilterColumn As Integer = -1

        Public Sub AutoFilterColumnHeaderMouseClick(ByVal dgv As DataGridView, ByVal e As DataGridViewCellMouseEventArgs)
            Dim values As New SortedSet(Of String)
            For Each r As DataGridViewRow In dgv.Rows
                If Not r.IsNewRow Then values.Add(Convert.ToString(r.Cells(e.ColumnIndex).Value))
            Next
            ' Clicking the same column again keeps the earlier checks. A new column, or
            ' ShowAllFirst, starts with every value checked.
            If ShowAllFirst OrElse FilterColumn <> e.ColumnIndex Then Filter = values.ToList()
            ShowAllFirst = False
            FilterColumn = e.ColumnIndex
            Dim menu As New ContextMenuStrip
            For Each v As String In values
                Dim item As New ToolStripMenuItem(v) With {.CheckOnClick = True, .Checked = Filter.Contains(v)}
                AddHandler item.CheckedChanged, Sub()
                                                    ' Each toggle updates Filter and reapplies the
                                                    ' filter at once.
                                                    If item.Checked Then Filter.Add(v) Else Filter.Remove(v)
                                                    dgv.CellAutoFilter(Me)
                                                End Sub
                menu.Items.Add(item)
            Next
            ' Opens at the mouse position, not under the header.
            menu.Show(Cursor.Position)
        End Sub
    End Class

    Public Module DataGridViewFilterExtensions
        ''' <summary>Column set-up of a filtered grid: every column sorts automatically.</summary>
        <Extension()>
        Public Sub GetColumnConfigs(ByVal dgv As DataGridView)
            For Each c As DataGridViewColumn In dgv.Columns
                c.SortMode = DataGridViewColumnSortMode.Automatic
            Next
        End Sub

        ''' <summary>Selects the rows holding the value in any cell.</summary>
        <Extension()>
        Public Sub CMB_SelectedGrip(ByVal dgv As DataGridView, ByVal value As String)
            For Each r As DataGridViewRow In dgv.Rows
                ' A row is selected when any of its cells shows the value as text. Every other row
                ' is deselected.
                r.Selected = r.Cells.Cast(Of DataGridViewCell).Any(Function(c) Convert.ToString(c.Value) = value)
            Next
        End Sub

        ''' <summary>Shows only the rows whose value in the filter's column is checked.</summary>
        <Extension()>
        Public Sub CellAutoFilter(ByVal dgv As DataGridView, ByVal filter As ColumnFilter)
            If filter.FilterColumn < 0 Then Return
            ' Cleared first, because the grid refuses to hide the row holding the current cell.
            dgv.CurrentCell = Nothing
            For Each r As DataGridViewRow In dgv.Rows
                ' The new-row placeholder is never hidden. Every other row shows only if its text
                ' in the filter column is checked.
                If Not r.IsNewRow Then r.Visible = filter.Filter.Contains(Convert.ToString(r.Cells(filter.FilterColumn).Value))
            Next
        End Sub
    End Module

End Namespace
