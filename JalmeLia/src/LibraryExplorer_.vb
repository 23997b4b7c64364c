' Handles a library palette's clicks and hovers: a right click in the models grid selects that row
' and enables context-menu items by grid mode and data source, and close buttons re-trigger the
' edit-mode button. Enter and leave handlers swap close icons (each passed through ScaleImage) and
' button or label colours. A background worker fetches online components and then, on the
' palette's thread, selects the data source saved in settings. Search-view buttons drive the
' subsystem list's own delete and edit menu items. A grid that swallows paint errors and a panel
' that draws a coloured border are also declared.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports CADApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.ComponentModel

Partial Public Class LibraryExplorer
    Inherits UserControl

        ''' <summary>
        ''' A pair of double coordinates; Dim inside a Structure makes both fields public.
        ''' </summary>
        Public Structure ControlXY
            Dim X As Double
            Dim Y As Double
        End Structure

        Public Delegate Sub EditLinkedSymbolClickedEventHandler()
        ''' <summary>
        ''' Handlers receive the edit-mode state as a flag.
        ''' </summary>
        Public Delegate Sub EditModeEventHandler(ByVal IsEditMode As Boolean)
        Public Delegate Sub ShowLinkedSymbolClickedEventHandler()

        Private Sub DGVBaseModels_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGVBaseModels.CellMouseDown
            ' Cleared on every press, so only a selection made by this handler below leaves it
            ' True.
            RowSelectedProgramatically = False

            If (e.Button = MouseButtons.Right) Then 'show context menu Strip on mouse right click
                If DGVBaseModels.SelectedRows.Count > 0 Then
                    'If the index is not the same as the currently selected index
                    If (Not DGVBaseModels.SelectedRows.Item(0).Index = e.RowIndex) And e.RowIndex >= 0 Then
                        RowSelectedProgramatically = True
                        DGVBaseModels.Rows(e.RowIndex).Selected = True
                    End If
                ElseIf e.RowIndex >= 0 Then
                    RowSelectedProgramatically = True
                    DGVBaseModels.Rows(e.RowIndex).Selected = True
                End If


                ' Reattached on every right click, before the item states below are set.
                DGVBaseModels.ContextMenuStrip = ContextMenuListViewMenu

                ' Column 0's Tag must be set, since its text picks the menu layout. "Base" grids
                ' enable items 0 and 2, and other grids enable item 1.
                If Me.DGVBaseModels.Columns(0).Tag.ToString.Contains("Base") Then
                    Me.ContextMenuListViewMenu.Items(0).Enabled = True
                    Me.ContextMenuListViewMenu.Items(1).Enabled = False
                    Me.ContextMenuListViewMenu.Items(2).Enabled = True
                Else
                    Me.ContextMenuListViewMenu.Items(0).Enabled = False
                    Me.ContextMenuListViewMenu.Items(1).Enabled = True
                    ' Only local data checks the row's catalog; any other source leaves item 2
                    ' enabled.
                    If Me.rbLocalComponentData.Checked Then
                        ' The row just selected, which the menu items act on; setting Selected
                        ' does not move CurrentRow.
                        Dim RowIndex As Integer = If(DGVBaseModels.SelectedRows.Count > 0, DGVBaseModels.SelectedRows(0).Index, -1)

                        ' Without a ModelCode column or a selected row, item 2 keeps whatever state
                        ' an earlier click left it in.
                        If RowIndex >= 0 AndAlso DGVBaseModels.Columns.Contains("ModelCode") Then
                            Dim ColIndex As Integer = DGVBaseModels.Columns("ModelCode").Index

                            ' Example: if IsCatalogPresent returns False for the selected row's
                            ' ModelCode text, item 2 is greyed out for this menu.
                            If Not IsCatalogPresent(CStr(DGVBaseModels.Rows(RowIndex).Cells(ColIndex).Value)) Then
                                Me.ContextMenuListViewMenu.Items(2).Enabled = False
                            Else
                                Me.ContextMenuListViewMenu.Items(2).Enabled = True
                            End If
                        End If

                    Else
                        Me.ContextMenuListViewMenu.Items(2).Enabled = True
                    End If
                End If
            Else
                ' The flag was reset at entry and only right clicks set it, so this call always
                ' receives False.
                If Me.DGVBaseModels.AreAllCellsSelected(False) Then
                    DGVBaseModels_MouseClick1(RowSelectedProgramatically)
                End If

            End If
        End Sub

        Private Sub tbSymols_MouseEnter(sender As Object, e As EventArgs) Handles tbSymols.MouseEnter
            ' The user control is focused before the strip, so hovering moves keyboard focus into
            ' the strip. The two handlers below follow the same pattern.
            Me.Focus()
            tbSymols.Focus()
        End Sub

        Private Sub ToolStripPort_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripPort.MouseEnter
            Me.Focus()
            ToolStripPort.Focus()
        End Sub

        Private Sub ToolStripSubSystem_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripSubSystem.MouseEnter
            Me.Focus()
            ToolStripSubSystem.Focus()
        End Sub


        ''' <summary>
        ''' All five close buttons share this handler.
        ''' </summary>
        Private Sub Btn_CloseEditMode_Click(sender As Object, e As EventArgs) Handles Btn_CloseEditMode.Click,
            Btn_CloseEditorSub.Click, Btn_CloseEditorPort.Click,
            Btn_CloseEditModeInSearch.Click, Btn_CloseEditorSubSearch.Click
            ' PerformClick does nothing on a hidden button or item, so the edit-mode button is
            ' shown first and its click is then raised as if pressed.
            Me.BtnEditMode.Visible = True
            Me.BtnEditMode.PerformClick()
        End Sub
        Private Sub PictureBox2_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox2.MouseEnter
            ' The highlight icon is assigned and then replaced by its ScaleImage result, and the
            ' leave handlers restore the plain icon the same way.
            Me.PictureBox2.Image = My.Resources.Resources.SearchCloseHighlight
            Me.PictureBox2.Image = ScaleImage(PictureBox2.Image)
        End Sub
        Private Sub PictureBoxClose_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxClose.MouseEnter
            Me.PictureBoxClose.Image = My.Resources.Resources.SearchCloseHighlight
            Me.PictureBoxClose.Image = ScaleImage(PictureBoxClose.Image)
        End Sub

        Private Sub PictureBoxCloseSubsystem_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxCloseSubsystem.MouseEnter
            Me.PictureBoxCloseSubsystem.Image = My.Resources.Resources.SearchCloseHighlight
            Me.PictureBoxCloseSubsystem.Image = ScaleImage(PictureBoxCloseSubsystem.Image)
        End Sub

        Private Sub PicCloseSubSysResult_MouseEnter(sender As Object, e As EventArgs) Handles PicCloseSubSysResult.MouseEnter
            Me.PicCloseSubSysResult.Image = My.Resources.Resources.SearchCloseHighlight
            Me.PicCloseSubSysResult.Image = ScaleImage(PicCloseSubSysResult.Image)
        End Sub

        Private Sub Btn_CloseEditMode_MouseEnter(sender As Object, e As EventArgs) Handles Btn_CloseEditMode.MouseEnter
            ' The same red hover and grey rest colours are used by all five close buttons.
            Me.Btn_CloseEditMode.BackColor = Color.FromArgb(232, 17, 35)
        End Sub

        Private Sub PicCloseSubSysResult_MouseLeave(sender As Object, e As EventArgs) Handles PicCloseSubSysResult.MouseLeave
            Me.PicCloseSubSysResult.Image = My.Resources.Resources.SearchClose
            Me.PicCloseSubSysResult.Image = ScaleImage(PicCloseSubSysResult.Image)
        End Sub

        Private Sub Btn_CloseEditorSubSearch_MouseLeave(sender As Object, e As EventArgs) Handles Btn_CloseEditorSubSearch.MouseLeave
            Me.Btn_CloseEditorSubSearch.BackColor = Color.FromArgb(205, 205, 205)
        End Sub

        Private Sub Btn_CloseEditorSubSearch_MouseEnter(sender As Object, e As EventArgs) Handles Btn_CloseEditorSubSearch.MouseEnter
            Me.Btn_CloseEditorSubSearch.BackColor = Color.FromArgb(232, 17, 35)
        End Sub

        Private Sub PictureBox2_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox2.MouseLeave
            Me.PictureBox2.Image = My.Resources.Resources.SearchClose
            Me.PictureBox2.Image = ScaleImage(PictureBox2.Image)
        End Sub

        Private Sub PictureBoxClose_MouseLeave(sender As Object, e As EventArgs) Handles PictureBoxClose.MouseLeave
            Me.PictureBoxClose.Image = My.Resources.Resources.SearchClose
            Me.PictureBoxClose.Image = ScaleImage(PictureBoxClose.Image)
        End Sub

        Private Sub PictureBoxCloseSubsystem_MouseLeave(sender As Object, e As EventArgs) Handles PictureBoxCloseSubsystem.MouseLeave
            Me.PictureBoxCloseSubsystem.Image = My.Resources.Resources.SearchClose
            Me.PictureBoxCloseSubsystem.Image = ScaleImage(PictureBoxCloseSubsystem.Image)
        End Sub
        Private Sub Btn_CloseEditMode_MouseLeave(sender As Object, e As EventArgs) Handles Btn_CloseEditMode.MouseLeave
            Me.Btn_CloseEditMode.BackColor = Color.FromArgb(205, 205, 205)
        End Sub
        Private Sub Btn_CloseEditorSub_MouseLeave(sender As Object, e As EventArgs) Handles Btn_CloseEditorSub.MouseLeave
            Me.Btn_CloseEditorSub.BackColor = Color.FromArgb(205, 205, 205)
        End Sub

        Private Sub Btn_CloseEditorSub_MouseEnter(sender As Object, e As EventArgs) Handles Btn_CloseEditorSub.MouseEnter
            Me.Btn_CloseEditorSub.BackColor = Color.FromArgb(232, 17, 35)
        End Sub

        ''' <summary>
        ''' Despite the name, these two handlers serve Btn_CloseEditorPort.
        ''' </summary>
        Private Sub ToolStripButton1_MouseLeave(sender As Object, e As EventArgs) Handles Btn_CloseEditorPort.MouseLeave
            Me.Btn_CloseEditorPort.BackColor = Color.FromArgb(205, 205, 205)
        End Sub

        Private Sub ToolStripButton1_MouseEnter(sender As Object, e As EventArgs) Handles Btn_CloseEditorPort.MouseEnter
            Me.Btn_CloseEditorPort.BackColor = Color.FromArgb(232, 17, 35)
        End Sub

        Private Sub Btn_CloseEditModeInSearch_MouseLeave(sender As Object, e As EventArgs) Handles Btn_CloseEditModeInSearch.MouseLeave
            Me.Btn_CloseEditModeInSearch.BackColor = Color.FromArgb(205, 205, 205)
        End Sub

        Private Sub Btn_CloseEditModeInSearch_MouseEnter(sender As Object, e As EventArgs) Handles Btn_CloseEditModeInSearch.MouseEnter
            Me.Btn_CloseEditModeInSearch.BackColor = Color.FromArgb(232, 17, 35)
        End Sub

        Private Sub LblAvlSymbolColapse_MouseLeave(sender As Object, e As EventArgs) Handles LblAvlSymbolColapse.MouseLeave
            Me.LblAvlSymbolColapse.BackColor = Color.AliceBlue
        End Sub

        Private Sub LblAvlSymbolColapse_MouseEnter(sender As Object, e As EventArgs) Handles LblAvlSymbolColapse.MouseEnter
            Me.LblAvlSymbolColapse.BackColor = Color.LightBlue
        End Sub


        ''' <summary>
        ''' These handle LblAvLinkedSymbolColapse, not a search-model label.
        ''' </summary>
        Private Sub LblSearchModel_MouseLeave(sender As Object, e As EventArgs) Handles LblAvLinkedSymbolColapse.MouseLeave
            Me.LblAvLinkedSymbolColapse.BackColor = Color.AliceBlue
        End Sub

        Private Sub LblSearchModel_MouseEnter(sender As Object, e As EventArgs) Handles LblAvLinkedSymbolColapse.MouseEnter
            Me.LblAvLinkedSymbolColapse.BackColor = Color.LightBlue
        End Sub

        Private Sub LblSubSysSearchResultColapse_MouseLeave(sender As Object, e As EventArgs) Handles LblSubSysSearchResultColapse.MouseLeave
            Me.LblSubSysSearchResultColapse.BackColor = Color.AliceBlue
        End Sub

        Private Sub LblSubSysSearchResultColapse_MouseEnter(sender As Object, e As EventArgs) Handles LblSubSysSearchResultColapse.MouseEnter
            Me.LblSubSysSearchResultColapse.BackColor = Color.LightBlue
        End Sub

        ''' <summary>
        ''' Subclassing AxHost is what gives access to its protected shared
        ''' GetPictureFromIPictureDisp, which turns a COM IPictureDisp into a System.Drawing Image.
        ''' </summary>
        Private Class PictureDispConverterToImage
            Inherits AxHost
            Public Sub New()
                ' AxHost's constructor requires a class id string.
                MyBase.New("{63109182-966B-4e3c-A8B2-8BC4A88D221C}")
            End Sub

            Public Shadows Function GetImageFromIPictureDisp _
            (ByVal objImage As stdole.IPictureDisp) As Image

                Return AxHost.GetPictureFromIPictureDisp(objImage)

            End Function

        End Class

        Private Sub DGVBaseModels_Scroll(sender As Object, e As ScrollEventArgs) Handles DGVBaseModels.Scroll
            ' The grid takes focus when scrolled, so later wheel and key input goes to it.
            DGVBaseModels.Focus()
        End Sub

        Private Sub PanelEditControlsInSearch_VisibleChanged(sender As Object, e As EventArgs) Handles PanelEditControlsInSearch.VisibleChanged
            ' One of the two controls always carries the single border: the search close panel
            ' while the edit controls show, and the split container otherwise.
            If PanelEditControlsInSearch.Visible Then
                SplitContainerInsertComponent.BorderStyle = BorderStyle.None
                PanelSearchClose.BorderStyle = BorderStyle.FixedSingle
            Else
                SplitContainerInsertComponent.BorderStyle = BorderStyle.FixedSingle
                PanelSearchClose.BorderStyle = BorderStyle.None
            End If
        End Sub

        Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
            ' Runs on the worker thread. The flag is reset before each fetch starts.
            FPTComponentsFetched = False
            GetOnlineComponents(True)
            ' The saved setting decides which data source is selected once the fetch returns. The
            ' buttons, and the lists their change refills, are set on the palette's own thread.
            Me.Invoke(Sub()
                          If My.Settings.IsSerchUsingLocalDatabase Then
                              rbLocalComponentData.Checked = True
                          Else
                              rbVESTOnlineData.Checked = True
                          End If
                      End Sub)
        End Sub

        Private Sub BtnDeleteSubsysFromSearch_Click(sender As Object, e As EventArgs) Handles BtnDeleteSubsysFromSearch.Click
            ' PerformClick on a disabled menu item does nothing, so it is enabled first and left
            ' enabled afterwards.
            If Not Me.HyDrawSubSysListViewSearch.DeleteSubSysToolStripMenuItem.Enabled Then
                Me.HyDrawSubSysListViewSearch.DeleteSubSysToolStripMenuItem.Enabled = True
            End If
            Me.HyDrawSubSysListViewSearch.DeleteSubSysToolStripMenuItem.PerformClick()
            ' The searched-symbol view is refreshed with whether any list item is still selected
            ' after the delete.
            If Me.HyDrawSubSysListViewSearch.ListViewExplorer.SelectedItems.Count > 0 Then
                Me.LSviewSearchedSymbol_ControlListViewClick(Nothing, True, False)
            Else
                Me.LSviewSearchedSymbol_ControlListViewClick(Nothing, False, False)
            End If
        End Sub

        Private Sub BtnEditSubsysFromSearch_Click(sender As Object, e As EventArgs) Handles BtnEditSubsysFromSearch.Click
            ' The searched-symbol flag is set before the edit item is clicked, so the edit runs in
            ' that mode.
            Me.HyDrawSubSysListViewSearch.IsSeachedSymbol = True
            Me.HyDrawSubSysListViewSearch.EditSubSysToolStripMenuItem.PerformClick()
        End Sub
End Class
Public Class SafeDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' An exception from base painting is dropped rather than raised, and Invalidate queues another
    ''' paint of the whole grid.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Try
            MyBase.OnPaint(e)
        Catch ex As Exception
            MyBase.Invalidate() ' force redraw
        End Try
    End Sub
End Class
Public Class LightBorderPanel
    Inherits Panel
    Public Sub New()
        ' UserPaint makes the control raise OnPaint itself, so the border below is drawn on every
        ' paint.
        Me.SetStyle(ControlStyles.UserPaint, True)
    End Sub
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim myPen As New Pen(New SolidBrush(colorBorder), 2)
        ' A 2-pixel pen is centred on the rectangle's edge, so about half its width falls outside
        ' the clip area.
        e.Graphics.DrawRectangle(myPen, e.ClipRectangle)
    End Sub
    ''' <summary>
    ''' Transparent by default, so no border shows until BorderColor is set.
    ''' </summary>
    Private colorBorder As Color = Color.Transparent
    Public Property BorderColor As Color
        Set(ByVal valueColor As Color)
            ' A new colour takes effect at the next paint, because the setter does not invalidate
            ' the panel.
            colorBorder = valueColor
        End Set
        Get
            Return colorBorder
        End Get
    End Property
End Class
