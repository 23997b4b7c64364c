Namespace HyDrawSystem

    ''' <summary>
    ''' A captioned grid that edits a Properties collection: one row per property (name, value).
    ''' Double-clicking a value raises the collection's PropertyEditValueFromMasterListInvoked.
    ''' </summary>
    Public Class Editproperties
        Inherits UserControl
        Private ReadOnly lblCaption As New Label With {.Dock = DockStyle.Top, .Height = 18}
        Private WithEvents grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Private mProps As Properties
        ''' <summary>
        ''' An empty array rather than Nothing, so SelectedObjects never returns Nothing.
        ''' </summary>
        Private mObjects As Object() = New Object(-1) {}

        Public Sub New()
            grid.Columns.Add("PropName", "Property")
            grid.Columns.Add("PropValue", "Value")
            ' Names are fixed. Only column 1 (the value) can be edited.
            grid.Columns(0).ReadOnly = True
            ' The grid is added before the label, so the label docks at the top first and the grid
            ' fills the space below it.
            Controls.Add(grid)
            Controls.Add(lblCaption)
        End Sub

        Public Property Caption As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
            End Set
        End Property
        Public Property CaptionFontBold As Boolean
            Get
                Return lblCaption.Font.Bold
            End Get
            Set(value As Boolean)
                ' Builds a new font from the current one with only the style switched.
                lblCaption.Font = New Font(lblCaption.Font, If(value, FontStyle.Bold, FontStyle.Regular))
            End Set
        End Property
        Public Property InitialColumnWidth As Integer
            Get
                Return grid.Columns(0).Width
            End Get
            Set(value As Integer)
                ' The setter clamps the value into the column's MinimumWidth (200 becomes 150, 0
                ' becomes 2). The getter returns the actual Width, which fill sizing may set
                ' differently.
                grid.Columns(0).MinimumWidth = Math.Max(2, Math.Min(value, 150))
            End Set
        End Property
        Public Property DeleteButtonEnabled As Boolean
        Public Property DeleteButtonVisible As Boolean
        Public Property ExpandCollapseButtonVisible As Boolean
        Public Property FetchButtonVisible As Boolean
        Public Property IncludeinPartListVisible As Boolean
        Public Property NewButtonVisible As Boolean
        Public Property NoteButtonVisible As Boolean
        Public Property PropertyVisible As Boolean
        Public Property SaveButtonVisible As Boolean

        Public Property SelectedObjects As Object()
            Get
                Return mObjects
            End Get
            Set(value As Object())
                ' Nothing becomes an empty array.
                mObjects = If(value, New Object(-1) {})
            End Set
        End Property

        Public Property SelectedObject As Object
            Get
                Return mProps
            End Get
            Set(value As Object)
                ' Anything that is not a Properties collection clears the grid and leaves mProps
                ' as Nothing.
                mProps = TryCast(value, Properties)
                grid.Rows.Clear()
                If mProps Is Nothing Then Return
                For Each p As PropertySpec In mProps
                    ' Only displayable properties get a row. Each row's Tag holds its PropertySpec
                    ' so that edits map back to it, and a Nothing value shows as "".
                    If p.Displayable Then grid.Rows(grid.Rows.Add(p.Name, If(p.Value, "").ToString())).Tag = p
                Next
            End Set
        End Property

        Private Sub grid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellEndEdit
            Dim p As PropertySpec = grid.Rows(e.RowIndex).Tag
            ' The edited text is stored back as a String, whatever the property's Datatype.
            If p IsNot Nothing Then p.Value = If(grid.Rows(e.RowIndex).Cells(1).Value, "").ToString()
        End Sub

        Private Sub grid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellDoubleClick
            ' Header clicks arrive with RowIndex -1 and are ignored.
            If e.RowIndex < 0 OrElse mProps Is Nothing Then Return
            Dim p As PropertySpec = grid.Rows(e.RowIndex).Tag
            ' Handlers of the collection's event may change p.Value. The cell is then refreshed
            ' from it.
            mProps.RaiseEditValueFromMasterList(p)
            grid.Rows(e.RowIndex).Cells(1).Value = If(p.Value, "").ToString()
        End Sub
    End Class

End Namespace
