' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.Windows (PaletteSet as a WinForms form, windows, context menus, drop target).
Imports System.Drawing
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Windows
    ''' <summary>The application or document window. No native window exists; the handle is a plain number.</summary>
    Public Class Window
        Public Enum State
            Normal = 1
            Minimized = 2
            Maximized = 3
        End Enum
        Private Shared NextHandle As Integer = &H1000
        Public ReadOnly Property Handle As IntPtr
        Public Property Visible As Boolean = True
        Public Property WindowState As State = State.Normal
        Public Property DeviceIndependentSize As System.Windows.Size = New System.Windows.Size(1024, 768)
        Friend Sub New()
            NextHandle += 4 : Handle = New IntPtr(NextHandle)
        End Sub
        ''' <summary>
        ''' Focus does nothing in this stub, unlike AutoCAD, where it gives the window the input
        ''' focus.
        ''' </summary>
        Public Sub Focus()
        End Sub
    End Class

    <Flags> Public Enum DockSides
        None = 0
        Left = &H1000
        Right = &H2000
        Top = &H4000
        Bottom = &H8000
    End Enum
    <Flags> Public Enum PaletteSetStyles
        NameEditable = 1
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        Snappable = 16
        ShowTabForSingle = 64
        UsePaletteNameAsTitleForSingle = 128
        NoTitleBar = 32768
    End Enum
    Public Enum StateEventIndex
        Show = 0
        Hide = 1
        ThemeChange = 3
    End Enum
    Public Class PaletteSetStateEventArgs
        Inherits EventArgs
        Public ReadOnly Property NewState As StateEventIndex
        Public Sub New(s As StateEventIndex)
            NewState = s
        End Sub
    End Class
    Public Delegate Sub PaletteSetStateEventHandler(sender As Object, e As PaletteSetStateEventArgs)
    Public Class PaletteSetSizeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A tool window holding the added controls, one tab each; closing it hides it (raises StateChanged Hide).</summary>
    Public Class PaletteSet
        Inherits Form
        Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}
        ''' <summary>
        ''' Style is only kept here; unlike AutoCAD, where it decides the title bar and buttons the
        ''' palette set shows, it changes nothing on the form.
        ''' </summary>
        Public Property Style As PaletteSetStyles
        Private DockSide As DockSides = DockSides.None
        Public Event StateChanged As PaletteSetStateEventHandler

        Public Sub New(name As String)
            Text = name : Me.Name = name
            FormBorderStyle = FormBorderStyle.SizableToolWindow : ShowInTaskbar = False
            Controls.Add(Tabs)
        End Sub
        ''' <summary>
        ''' The command name and GUID are ignored in this stub; AutoCAD uses the GUID to save and
        ''' restore the palette set's size, position and docking between sessions.
        ''' </summary>
        Public Sub New(name As String, cmd As String, toolId As Guid)
            Me.New(name)
        End Sub

        Public Overloads Function Add(name As String, control As Control) As Integer
            Dim page As New TabPage(name)
            control.Dock = DockStyle.Fill
            page.Controls.Add(control)
            Tabs.TabPages.Add(page)
            Return Tabs.TabPages.Count - 1
        End Function

        ''' <summary>Docking side; docked left or right the window sits at that edge of the screen.</summary>
        Public Shadows Property Dock As DockSides
            Get
                Return DockSide
            End Get
            Set(value As DockSides)
                DockSide = value
                Dim wa = Screen.PrimaryScreen.WorkingArea
                If value = DockSides.Left Then Location = wa.Location
                If value = DockSides.Right Then Location = New Point(wa.Right - Width, wa.Top)
            End Set
        End Property

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            RaiseEvent StateChanged(Me, New PaletteSetStateEventArgs(If(Visible, StateEventIndex.Show, StateEventIndex.Hide)))
        End Sub
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    ''' <summary>Right-click menu items AutoCAD adds for an object class; PerformClick raises Click.</summary>
    Public Class ContextMenuExtension
        Public ReadOnly Property MenuItems As New MenuItemCollection
    End Class
    Public Class MenuItemCollection
        Inherits List(Of MenuItem)
    End Class
    Public Class MenuItem
        Public Property Text As String
        Public Property Icon As Icon
        Public ReadOnly Property MenuItems As New MenuItemCollection
        Public Event Click As EventHandler
        Public Sub New(value As String)
            Text = value
        End Sub
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Receives a drag dropped into the drawing. There is no drawing view: the drop happens where the drag ends.</summary>
    Public MustInherit Class DropTarget
        Public Overridable Sub OnDragEnter(e As DragEventArgs)
        End Sub
        Public Overridable Sub OnDrop(e As DragEventArgs)
        End Sub
        Friend Function RunDrag(source As Control, data As Object, effects As DragDropEffects) As DragDropEffects
            Dim p = Cursor.Position
            Dim e As New DragEventArgs(New DataObject(data), 0, p.X, p.Y, effects, effects And DragDropEffects.Copy)
            OnDragEnter(e)
            OnDrop(e)
            Return e.Effect
        End Function
    End Class
End Namespace
