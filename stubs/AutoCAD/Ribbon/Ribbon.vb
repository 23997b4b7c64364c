' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.Windows ribbon object model as plain objects (images and orientation kept as Object, no WPF).
Imports System.Collections.ObjectModel

Namespace Autodesk.Windows
    Public Enum RibbonItemSize
        Standard = 0
        Large = 1
    End Enum
    <Flags> Public Enum RibbonItemResizeStyles
        NoResize = 0
        HideText = 1
        ResizeWidth = 2
        ChangeSize = 4
        Collapse = 8
        CollapseProgressively = 16
        Shrink = 32
        [Default] = 37
    End Enum
    Public Enum RibbonSeparatorStyle
        Line = 0
        Spacer = 1
        Invisible = 2
    End Enum
    Public Enum RibbonListButtonStyle
        List = 0
        Split = 1
        SplitCombo = 2
        Menu = 3
    End Enum

    Public Class RibbonItemEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The ribbon exists from the start, as in AutoCAD once its UI is up.</summary>
    Public NotInheritable Class ComponentManager
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Ribbon As New RibbonControl
        ''' <summary>
        ''' Nothing in this stub ever raises this event, so its handlers never run. AutoCAD raises
        ''' it as ribbon items are initialized.
        ''' </summary>
        Public Shared Event ItemInitialized As EventHandler(Of RibbonItemEventArgs)
    End Class

    Public Class RibbonControl
        Public ReadOnly Property Tabs As New ObservableCollection(Of RibbonTab)
        Public Function FindTab(id As String) As RibbonTab
            Return Tabs.FirstOrDefault(Function(t) t.Id = id)
        End Function
        Public Function FindItem(id As String) As RibbonItem
            For Each t In Tabs
                For Each p In t.Panels
                    Dim i = p.FindItem(id)
                    If i IsNot Nothing Then Return i
                Next
            Next
            Return Nothing
        End Function
    End Class

    Public Class RibbonTab
        Public Property Title As String
        Public Property Id As String
        Public Property Name As String
        Public Property KeyTip As String
        Public Property IsActive As Boolean
        Public ReadOnly Property Panels As New ObservableCollection(Of RibbonPanel)
        Public Function FindPanel(id As String) As RibbonPanel
            Return Panels.FirstOrDefault(Function(p) p.Source IsNot Nothing AndAlso p.Source.Id = id)
        End Function
    End Class

    Public Class RibbonPanel
        Public Property Source As RibbonPanelSource
        Public Property IsVisible As Boolean = True
        Public Function FindItem(id As String) As RibbonItem
            Return If(Source Is Nothing, Nothing, RibbonItemCollection.Find(Source.Items, id))
        End Function
    End Class

    Public Class RibbonItemCollection
        Inherits ObservableCollection(Of RibbonItem)
        ''' <summary>Depth-first search by Id through row panels and list buttons.</summary>
        Friend Shared Function Find(items As IEnumerable(Of RibbonItem), id As String) As RibbonItem
            For Each i In items
                If i.Id = id Then Return i
                Dim inner As IEnumerable(Of RibbonItem) = If(TryCast(i, RibbonRowPanel)?.Items, TryCast(i, RibbonListButton)?.Items)
                Dim f = If(inner Is Nothing, Nothing, Find(inner, id))
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function
    End Class

    Public Class RibbonPanelSource
        Public Property Title As String
        Public Property Name As String
        Public Property Id As String
        Public Property DialogLauncher As RibbonCommandItem
        Public Property IsSlideOutPanelVisible As Boolean
        Public ReadOnly Property Items As New RibbonItemCollection
    End Class

    Public Class RibbonItem
        Public Property Id As String
        Public Property Name As String
        Public Property Text As String
        Public Property KeyTip As String
        Public Property Tag As Object
        Public Property GroupName As String
        ''' <summary>An ImageSource in AutoCAD; any object here.</summary>
        Public Property Image As Object
        Public Property LargeImage As Object
        Public Property ToolTip As Object
        Public Property Size As RibbonItemSize
        Public Property ResizeStyle As RibbonItemResizeStyles
        Public Property ShowText As Boolean = True
        Public Property ShowImage As Boolean = True
        Public Property IsVisible As Boolean = True
        Public Property IsEnabled As Boolean = True
    End Class
    Public Class RibbonCommandItem
        Inherits RibbonItem
        Public Property CommandParameter As Object
        Public Property CommandHandler As System.Windows.Input.ICommand
    End Class
    Public Class RibbonButton
        Inherits RibbonCommandItem
        ''' <summary>A System.Windows.Controls.Orientation in AutoCAD; any object here.</summary>
        Public Property Orientation As Object
    End Class
    Public Class RibbonToggleButton
        Inherits RibbonButton
        Public Property IsChecked As Boolean
        Public Property UID As String
    End Class
    Public Class RibbonListButton
        Inherits RibbonButton
        Public Property IsSplit As Boolean
        Public Property ListButtonStyle As RibbonListButtonStyle
        Public ReadOnly Property Items As New RibbonItemCollection
    End Class
    Public Class RibbonMenuButton
        Inherits RibbonListButton
    End Class
    Public Class RibbonMenuItem
        Inherits RibbonCommandItem
    End Class
    Public Class RibbonRowPanel
        Inherits RibbonItem
        Public ReadOnly Property Items As New RibbonItemCollection
    End Class
    Public Class RibbonRowBreak
        Inherits RibbonItem
    End Class
    Public Class RibbonSeparator
        Inherits RibbonItem
        Public Property SeparatorStyle As RibbonSeparatorStyle
    End Class
    ''' <summary>A drop-down list; Items holds any objects (RibbonButtons with Text in the code).</summary>
    Public Class RibbonCombo
        Inherits RibbonItem
        Public ReadOnly Property Items As New ObservableCollection(Of Object)
        Public Property Current As Object
    End Class
    Public Class RibbonToolTip
        Public Property Title As String
        Public Property Content As Object
        Public Property IsHelpEnabled As Boolean
    End Class
End Namespace
