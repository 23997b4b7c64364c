' Builds two ribbon panels on a given tab, one with buttons for changing symbols (move, rotate,
' flip, delete, edit, edit port) and one with buttons for connections (stretch, match, merge).
' Each method creates a RibbonPanelSource with a localized title from oResManager, wraps it in a
' RibbonPanel, appends that to the tab, and then fills the source with RibbonRowPanels of buttons
' divided by spacer separators. Every button takes its tooltip from GetRibbonToolTip, its icons
' from LoadImage and its own new AdskCommandHandler. The CommandParameter string is what tells
' buttons that share the handler type apart. Panels.Add appends, so the order in which the two
' methods are called sets the order of the panels on the tab.
Imports System.Drawing.Imaging
Imports System.Resources
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows
Imports HydrawControls

Partial Public Class clsRibbonMenu: Implements IExtensionApplication
#Region "Add Ribbon item "

#Region "Modify symbol Group"

    ''' <summary>
    ''' Lays out the symbol panel from left to right as: a spacer, a large Move button, a rotate
    ''' pair, a flip pair, and a stack of delete, edit and edit-port buttons, with a spacer after
    ''' each group. Standard-size buttons in one row panel are stacked vertically by the row break
    ''' that follows each of them.
    ''' </summary>
    Private Sub addModifySymbolsGroup(ByVal ribTab As RibbonTab)
        Dim ribbonpanelsource As New RibbonPanelSource()

        ribbonpanelsource.Title = oResManager.GetString("ModifySymbols")

        Dim ribbonpanel As New RibbonPanel()
        ribbonpanel.Source = ribbonpanelsource
        ' The panel is added to the tab before the source is filled; because Source holds the same
        ' object, the items added below still appear on this panel.
        ribTab.Panels.Add(ribbonpanel)

        Dim rowPanel As RibbonRowPanel
        Dim ribRows As RibbonRowBreak
        ' This one spacer instance is added to the source after every group, so its settings apply
        ' to each gap.
        Dim separator As New RibbonSeparator()
        separator.SeparatorStyle = RibbonSeparatorStyle.Spacer
        Dim separator1 As New RibbonSeparator()
        separator1.SeparatorStyle = RibbonSeparatorStyle.Line
        ribbonpanelsource.Items.Add(separator)
        rowPanel = New RibbonRowPanel()
        ribRows = New RibbonRowBreak

        ' Only this first row panel gets a group name; the later row panels are left without one.
        rowPanel.GroupName = oResManager.GetString("Modify")
        Dim tooltip1 As RibbonToolTip = GetRibbonToolTip()
        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("MoveTitle")
        tooltip1.Content = oResManager.GetString("MoveContent")
        Dim button As RibbonButton = New RibbonButton()
        button.KeyTip = "MS"
        ' The spaces around the localized word widen the label under the large Move icon.
        button.Text = " " & oResManager.GetString("Move") & " "
        button.Id = "MoveSymbol"
        button.CommandParameter = "MoveSymbol"
        ' Large with NoResize keeps Move as a full-size icon with text when the ribbon shrinks,
        ' while the other buttons in this panel may collapse.
        button.Size = RibbonItemSize.Large
        button.ResizeStyle = RibbonItemResizeStyles.NoResize
        button.LargeImage = LoadImage("RelocateSymbol")
        button.Image = LoadImage("RelocateSymbol")
        button.ShowText = True
        button.ShowImage = True
        button.ToolTip = tooltip1
        button.Orientation = System.Windows.Controls.Orientation.Vertical
        ' Each button gets its own handler instance; the CommandParameter set above is what sets
        ' this button apart from the others.
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)

        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        ' Reassigning the variable starts a new group; the previous row panel is already in the
        ' source's Items and stays there.
        rowPanel = New RibbonRowPanel()
        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("RotateLeft")
        tooltip1.Content = oResManager.GetString("RotateLeftContent")

        button = New RibbonButton()
        button.KeyTip = "RL"
        button.Text = oResManager.GetString("RotateLeft")
        button.Id = "RotateLeft"
        button.CommandParameter = "RotateLeft"
        button.Size = RibbonItemSize.Standard
        ' HideText lets the ribbon drop the label and show only the small image when space runs
        ' short.
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        button.Image = LoadImage("FlipLeft")
        button.LargeImage = LoadImage("FlipLeft")
        button.ShowText = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        ' The break after each button puts the next button on a new line, so RotateLeft sits above
        ' RotateRight within this group.
        rowPanel.Items.Add(ribRows)

        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("RotateRight")
        tooltip1.Content = oResManager.GetString("RotateRightContent")


        button = New RibbonButton()
        button.KeyTip = "RR"
        button.Text = oResManager.GetString("RotateRight")
        button.Id = "RotateRight"
        button.CommandParameter = "RotateRight"
        button.Size = RibbonItemSize.Standard
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        button.Image = LoadImage("FlipRight")
        button.LargeImage = LoadImage("FlipRight")
        button.ShowText = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)
        ' The rotate pair becomes one column on the panel, with a spacer after it.
        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        rowPanel = New RibbonRowPanel()
        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("FlipHorizontal")
        tooltip1.Content = oResManager.GetString("FlipHorizontalContent")


        ' The flip pair repeats the rotate layout: two stacked Standard buttons with HideText,
        ' each followed by a break.
        button = New RibbonButton()
        button.KeyTip = "FH"
        button.Text = oResManager.GetString("FlipHorizontal")
        button.Id = "FlipHorizontal"
        button.CommandParameter = "FlipHorizontal"
        button.Size = RibbonItemSize.Standard
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        button.Image = LoadImage("FlipHorizontal")
        button.LargeImage = LoadImage("FlipHorizontal")
        button.ShowText = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)

        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("FlipVertical")
        tooltip1.Content = oResManager.GetString("FlipVerticalContent")


        button = New RibbonButton()
        button.KeyTip = "FV"
        button.Text = oResManager.GetString("FlipVertical")
        button.CommandParameter = "FlipVertical"
        button.Id = "FlipVertical"
        button.Size = RibbonItemSize.Standard
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        button.Image = LoadImage("FlipVertical")
        button.LargeImage = LoadImage("FlipVertical")
        button.ShowText = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)
        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        rowPanel = New RibbonRowPanel()

        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("DeleteSymbol")
        tooltip1.Content = oResManager.GetString("DeleteSymbolContent")


        ' Starts the third stacked group, which holds three buttons (delete, edit, edit port) in a
        ' single column.
        button = New RibbonButton()
        button.KeyTip = "DS"
        ' The label comes from the resource key "DeleteSymb", which is not the same key the
        ' tooltip title uses.
        button.Text = oResManager.GetString("DeleteSymb")
        button.Id = "DeleteSymbol"
        button.Size = RibbonItemSize.Standard
        button.Id = "DeleteSymbol"
        button.CommandParameter = "DeleteSymbol"
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        ' Only the small image is set here; the other buttons in this panel set both images.
        button.Image = LoadImage("DeleteSymbol_16")
        button.ShowText = True
        button.ShowImage = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)

        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("EditSymbol")
        tooltip1.Content = oResManager.GetString("EditSymbolContent")

        ' Edit and edit-port set no ResizeStyle, so they keep the ribbon's default resize
        ' behaviour rather than HideText.
        button = New RibbonButton()
        button.Text = oResManager.GetString("EditSymb")
        button.KeyTip = "ES"
        button.CommandParameter = "EditSymbol"
        button.Id = "EditSymbol"
        button.Size = RibbonItemSize.Standard
        button.Image = LoadImage("EditinPlace")
        button.LargeImage = LoadImage("EditinPlace")
        button.ShowText = True
        button.ShowImage = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)


        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("EditSymbolPort")
        tooltip1.Content = oResManager.GetString("EditSymbolPortContent")


        button = New RibbonButton()
        button.Text = oResManager.GetString("EditSymbPort")
        ' This key tip has three letters, while all the other key tips in this file have two.
        button.KeyTip = "ESP"
        button.Id = "EditPortName"
        button.CommandParameter = "EditPortName"
        button.Size = RibbonItemSize.Standard
        button.Image = LoadImage("EditPortName")
        button.LargeImage = LoadImage("EditPortName")
        button.ShowText = True
        button.ShowImage = True
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        rowPanel.Items.Add(ribRows)

        ' The delete/edit/port column closes the panel, followed by one more spacer.
        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        rowPanel = New RibbonRowPanel()


    End Sub

#End Region

#Region "Modify connection Group"

    ''' <summary>
    ''' Lays out the connection panel as three large vertical buttons, stretch, match and merge,
    ''' each in its own row panel. Spacers separate them, but unlike the symbol panel there is no
    ''' leading spacer and no spacer after the last button.
    ''' </summary>
    Private Sub addModifyConnectionGroup(ByVal ribTab As RibbonTab)
        Dim ribbonpanelsource As New RibbonPanelSource()
        ribbonpanelsource.Title = oResManager.GetString("ModifyConnection")

        Dim ribbonpanel As New RibbonPanel()
        ribbonpanel.Source = ribbonpanelsource
        ribTab.Panels.Add(ribbonpanel)
        Dim separator As New RibbonSeparator()
        separator.SeparatorStyle = RibbonSeparatorStyle.Spacer

        Dim rowPanel As New RibbonRowPanel()
        Dim ribRows As New RibbonRowBreak

        ' The group name is set only on the first row panel, the one that holds the stretch
        ' button.
        rowPanel.GroupName = oResManager.GetString("RibbonConnection")


        Dim tooltip1 As RibbonToolTip = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("StretchConnTitle")
        tooltip1.Content = oResManager.GetString("StretchConnContent")


        Dim button As RibbonButton = New RibbonButton()
        button.KeyTip = "SC"
        button.Text = oResManager.GetString("StretchConn")
        ' The command string "StretchCon" matches the Id but not the resource key used for the
        ' label.
        button.CommandParameter = "StretchCon"
        button.Id = "StretchCon"
        button.Size = RibbonItemSize.Large
        ' NoResize keeps stretch at full size with text; merge further down uses HideText and may
        ' lose its label when space is short.
        button.ResizeStyle = RibbonItemResizeStyles.NoResize
        ' Only LargeImage is set on the three connection buttons, which fits their Large size.
        button.LargeImage = LoadImage("StretchConn")
        button.ShowText = True
        button.ShowImage = True
        button.ToolTip = tooltip1
        button.Orientation = System.Windows.Controls.Orientation.Vertical
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        ' A row break follows stretch only; match and merge sit alone in their row panels without
        ' one.
        rowPanel.Items.Add(ribRows)
        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        rowPanel = New RibbonRowPanel()

        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("MatchConn")
        tooltip1.Content = oResManager.GetString("MatchConnContent")


        button = New RibbonButton()
        button.KeyTip = "MC"
        button.Text = oResManager.GetString("MatchConn")
        button.Id = "MatchConn"
        ' This parameter ends with a space, unlike the Id, so any code that compares the parameter
        ' string must include that space.
        button.CommandParameter = "MatchConProp "
        button.Size = RibbonItemSize.Large
        button.ResizeStyle = RibbonItemResizeStyles.NoResize
        button.ShowImage = True
        button.ShowText = True
        button.LargeImage = LoadImage("MatchConProp")
        button.ToolTip = tooltip1
        button.Orientation = System.Windows.Controls.Orientation.Vertical
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        ribbonpanelsource.Items.Add(rowPanel)
        ribbonpanelsource.Items.Add(separator)

        rowPanel = New RibbonRowPanel()
        tooltip1 = GetRibbonToolTip()
        tooltip1.Title = oResManager.GetString("MergeConnection")
        ' The tooltip body uses a long descriptive resource key, while the button label uses the
        ' short key "Merge".
        tooltip1.Content = oResManager.GetString("MergeAllTheUnconnectedConnectionsInTheDrawing")


        button = New RibbonButton()
        button.KeyTip = "DC"
        button.Text = oResManager.GetString("Merge")
        button.Id = "MergeConn"
        ' Like the match button, this parameter ends with a space and differs from the Id
        ' "MergeConn".
        button.CommandParameter = "MergeConnections "
        button.Size = RibbonItemSize.Large
        button.ResizeStyle = RibbonItemResizeStyles.HideText
        button.LargeImage = LoadImage("joinConnection")
        button.ShowText = True
        button.ShowImage = True
        button.Orientation = System.Windows.Controls.Orientation.Vertical
        button.ToolTip = tooltip1
        button.CommandHandler = New AdskCommandHandler()
        rowPanel.Items.Add(button)
        ' The merge row panel is the last item in the connection panel, so no separator follows
        ' it.
        ribbonpanelsource.Items.Add(rowPanel)

    End Sub

#End Region

#End Region

End Class
