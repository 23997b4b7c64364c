Imports System.Runtime.CompilerServices

Namespace VESTDataGridViewAutoFilter

    ''' <summary>
    ''' A column header cell with a drop-down list of the column's distinct values; choosing one
    ''' filters the grid's bound BindingSource on that value, "(All)" clears the column's filter.
    ''' </summary>
    Public Class DataGridViewAutoFilterColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Private Const ButtonWidth As Integer = 16
        Private Shared ReadOnly Filters As New Dictionary(Of DataGridView, Dictionary(Of String, String))

        Public Sub New()
        End Sub

        Public Sub New(ByVal oldHeaderCell As DataGridViewColumnHeaderCell)
            Me.ContextMenuStrip = oldHeaderCell.ContextMenuStrip
            Me.Style = oldHeaderCell.Style
            Me.Value = oldHeaderCell.Value
            Me.ToolTipText = oldHeaderCell.ToolTipText
        End Sub

        Private Shared Function Source(ByVal dgv As DataGridView) As BindingSource
            Return TryCast(dgv.DataSource, BindingSource)
        End Function

        Private ReadOnly Property ColumnName As String
            Get
                Return If(OwningColumn.DataPropertyName <> "", OwningColumn.DataPropertyName, OwningColumn.Name)
            End Get
        End Property

        Protected Overrides Sub OnMouseDown(ByVal e As DataGridViewCellMouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso e.X >= OwningColumn.Width - ButtonWidth Then
                ShowDropDownList()
            Else
                MyBase.OnMouseDown(e)
            End If
        End Sub

        ''' <summary>Shows the list of the column's values under the header.</summary>
        Public Sub ShowDropDownList()
            Dim dgv As DataGridView = DataGridView
            If dgv Is Nothing OrElse Source(dgv) Is Nothing Then Return
            Dim values As New SortedSet(Of String)
            For Each row As DataGridViewRow In dgv.Rows
                If Not row.IsNewRow Then values.Add(Convert.ToString(row.Cells(OwningColumn.Index).Value))
            Next
            Dim list As New ListBox With {.IntegralHeight = True}
            list.Items.Add("(All)")
            For Each v In values
                list.Items.Add(v)
            Next
            Dim host As New ToolStripDropDown With {.Padding = Padding.Empty}
            list.Width = Math.Max(OwningColumn.Width, 100)
            host.Items.Add(New ToolStripControlHost(list) With {.Padding = Padding.Empty})
            AddHandler list.Click, Sub()
                                       If list.SelectedIndex >= 0 Then ApplyFilter(dgv, ColumnName, If(list.SelectedIndex = 0, Nothing, CStr(list.SelectedItem)))
                                       host.Close()
                                   End Sub
            Dim r As Rectangle = dgv.GetCellDisplayRectangle(OwningColumn.Index, -1, False)
            host.Show(dgv, New Point(r.Left, r.Bottom))
        End Sub

        ''' <summary>Filters the grid's BindingSource on one column value (Nothing removes that column's filter).</summary>
        Public Shared Sub ApplyFilter(ByVal dgv As DataGridView, ByVal column As String, ByVal value As String)
            If Not Filters.ContainsKey(dgv) Then Filters(dgv) = New Dictionary(Of String, String)
            If value Is Nothing Then Filters(dgv).Remove(column) Else Filters(dgv)(column) = value
            Dim parts = Filters(dgv).Select(Function(kv) String.Format("Convert([{0}], 'System.String') = '{1}'", kv.Key, kv.Value.Replace("'", "''")))
            Source(dgv).Filter = String.Join(" AND ", parts)
        End Sub

        ''' <summary>"" when the grid is not filtered, else "Filter: n of m records".</summary>
        Public Shared Function GetFilterStatus(ByVal dgv As DataGridView) As String
            Dim bs As BindingSource = Source(dgv)
            If bs Is Nothing OrElse String.IsNullOrEmpty(bs.Filter) Then Return String.Empty
            Dim all As Integer = bs.Count
            If TypeOf bs.List Is DataView Then all = DirectCast(bs.List, DataView).Table.Rows.Count
            Return String.Format("Filter: {0} of {1} records", bs.Count, all)
        End Function

        Public Shared Sub RemoveFilter(ByVal dgv As DataGridView)
            Filters.Remove(dgv)
            If Source(dgv) IsNot Nothing Then Source(dgv).RemoveFilter()
        End Sub
    End Class

    ''' <summary>Right-click header filter of VestLibraryDataGridView: a checked list of the column's values.</summary>
    Public Class ColumnFilter
        Public Property ShowAllFirst As Boolean
        Public ReadOnly Property Filter As New List(Of String)

        Public Sub AutoFilterColumnHeaderMouseClick(ByVal dgv As DataGridView, ByVal e As DataGridViewCellMouseEventArgs)
            Dim list As New CheckedListBox With {.CheckOnClick = True}
            For Each row As DataGridViewRow In dgv.Rows
                Dim v As String = Convert.ToString(row.Cells(e.ColumnIndex).Value)
                If Not list.Items.Contains(v) Then list.Items.Add(v, Filter.Count = 0 OrElse Filter.Contains(v))
            Next
            Dim host As New ToolStripDropDown
            host.Items.Add(New ToolStripControlHost(list))
            AddHandler host.Closed, Sub()
                                        Filter.Clear()
                                        For Each v In list.CheckedItems
                                            Filter.Add(CStr(v))
                                        Next
                                        For Each row As DataGridViewRow In dgv.Rows
                                            If Not row.IsNewRow Then row.Visible = ShowAllFirst OrElse Filter.Contains(Convert.ToString(row.Cells(e.ColumnIndex).Value))
                                        Next
                                    End Sub
            host.Show(dgv, dgv.PointToClient(Cursor.Position))
        End Sub
    End Class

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

    Public Module DataGridViewExtensions
        ''' <summary>Column headers of the grid take the auto-filter header cell.</summary>
        <Extension()>
        Public Sub GetColumnConfigs(ByVal dgv As DataGridView)
            For Each col As DataGridViewColumn In dgv.Columns
                If Not TypeOf col.HeaderCell Is DataGridViewAutoFilterColumnHeaderCell Then col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
            Next
        End Sub

        ''' <summary>Selects the rows whose cells hold the chosen grip text.</summary>
        <Extension()>
        Public Sub CMB_SelectedGrip(ByVal dgv As DataGridView, ByVal grip As String)
            For Each row As DataGridViewRow In dgv.Rows
                row.Selected = row.Cells.Cast(Of DataGridViewCell).Any(Function(c) Convert.ToString(c.Value) = grip)
            Next
        End Sub

        ''' <summary>Shows only the rows holding a value of the filter (all rows when it is empty).</summary>
        <Extension()>
        Public Sub CellAutoFilter(ByVal dgv As DataGridView, ByVal filter As ColumnFilter)
            For Each row As DataGridViewRow In dgv.Rows
                If Not row.IsNewRow Then row.Visible = filter.Filter.Count = 0 OrElse row.Cells.Cast(Of DataGridViewCell).Any(Function(c) filter.Filter.Contains(Convert.ToString(c.Value)))
            Next
        End Sub
    End Module
End Namespace
