' Two routines build the Align and Properties panels of an AutoCAD ribbon tab, using the
' Autodesk.Windows ribbon classes. Each one creates a panel source, wraps it in a panel, adds the
' panel to the tab it is given, and then fills the source with separators, row panels and buttons.
' Labels and tooltip text come from oResManager.GetString by resource key, and icons come from
' LoadImage by image name. Each button carries a command string in CommandParameter and its own
' AdskCommandHandler, which receives the click.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime

Partial Public Class clsRibbonMenu : Implements IExtensionApplication
    ''' <summary>
    ''' Builds the Align panel: one large Stack button on the left, and three standard-size align
    ''' buttons stacked in rows beside it, with line separators around both groups.
    ''' </summary>
    Private Sub addAlignGroup(ByVal ribTab As RibbonTab)

        'create a new Panel Source with a title
        Dim ribbonPanelSource As New RibbonPanelSource()
        ' The panel title is the localized "Align" resource, so the caption follows the resource
        ' manager's language rather than a fixed string.
        ribbonPanelSource.Title = oResManager.GetString("Align")

        'create a panel with the panel source and add it to the tab
        Dim ribbonPanel As New RibbonPanel()
        ribbonPanel.Source = ribbonPanelSource
        ' The panel is attached to the tab before any items exist; every later Items.Add goes
        ' through ribbonPanelSource, which this panel references as its Source.
        ribTab.Panels.Add(ribbonPanel)

        'create a separator and add it to the panel source
        Dim rbSeparator As New RibbonSeparator()
        Dim rowBreak As New RibbonRowBreak
        ' Line style gives a visible vertical rule; the same separator object is added again after
        ' each group below.
        rbSeparator.SeparatorStyle = RibbonSeparatorStyle.Line
        ribbonPanelSource.Items.Add(rbSeparator)

        'Add Stack button to Toolbar
        Dim rbToolTip As RibbonToolTip = GetRibbonToolTip()
        Dim rbButton As New RibbonButton
        Dim rbRowPanel As New RibbonRowPanel

        ' A tooltip is fetched and its title and content set before each button, and that object
        ' is then assigned to the button's ToolTip.
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("Stack")
        rbToolTip.Content = oResManager.GetString("StackContent")

        rbButton = New RibbonButton()
        rbButton.KeyTip = "SS"
        rbButton.Text = oResManager.GetString("Stack")
        ' Id and CommandParameter use the same string, so the button identifies itself and the
        ' command it sends by one name.
        rbButton.Id = "CreateStack"
        rbButton.CommandParameter = "CreateStack"
        ' Large size with NoResize keeps this button at full size when the ribbon narrows, while
        ' the standard buttons beside it may shrink.
        rbButton.Size = RibbonItemSize.Large
        rbButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbButton.Image = LoadImage("StackSymbols")
        rbButton.LargeImage = LoadImage("StackSymbols")
        rbButton.ShowText = True
        rbButton.ToolTip = rbToolTip
        ' Vertical orientation places the text under the large icon instead of beside it.
        rbButton.Orientation = System.Windows.Controls.Orientation.Vertical
        ' Every button gets a new handler instance; the button's CommandParameter is the only
        ' thing that tells the handlers apart.
        rbButton.CommandHandler = New AdskCommandHandler()
        rbRowPanel.Items.Add(rbButton)
        ' The Stack row panel holds only one button, so it forms its own column between the
        ' separators.
        ribbonPanelSource.Items.Add(rbRowPanel)
        ribbonPanelSource.Items.Add(rbSeparator)

        'Add Align Symbols Button
        rbRowPanel = New RibbonRowPanel
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("AlignSymbols")
        rbToolTip.Content = oResManager.GetString("AlignSymbolsContent")
        rbButton = New RibbonButton
        rbButton.Text = oResManager.GetString("Symbols")
        rbButton.KeyTip = "AS"
        rbButton.Id = "AlignSymbols"
        rbButton.CommandParameter = "AlignSymbols"
        ' Standard size, unlike Stack, lets three buttons fit in the height of one large button.
        rbButton.Size = RibbonItemSize.Standard
        rbButton.Image = LoadImage("AlignSymbols")
        rbButton.LargeImage = LoadImage("AlignSymbols")
        rbButton.ShowText = True
        rbButton.ShowImage = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()
        ' The row break added after each button starts the next row, so Symbols, Symbol Ports and
        ' Port Names appear one above another.
        rbRowPanel.Items.Add(rbButton)

        'Add Horizontal Break after the first button
        rbRowPanel.Items.Add(rowBreak)

        'Add Align Symbol Ports Button
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("AlignSymbolPorts")
        rbToolTip.Content = oResManager.GetString("AlignSymbolPortsContent")
        rbButton = New RibbonButton
        rbButton.Text = oResManager.GetString("SymbolPorts")
        rbButton.KeyTip = "AP"
        rbButton.Id = "AlignSymPorts"
        rbButton.CommandParameter = "AlignSymPorts"
        rbButton.Size = RibbonItemSize.Standard
        rbButton.Image = LoadImage("AlignPorts")
        rbButton.LargeImage = LoadImage("AlignPorts")
        rbButton.ShowText = True
        rbButton.ShowImage = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()
        rbRowPanel.Items.Add(rbButton)

        'Add Horizontal Break after the second button
        rbRowPanel.Items.Add(rowBreak)

        'Add Align External Port Name Button
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("AlignExternalPortsTitle")
        rbToolTip.Content = oResManager.GetString("AlignExternalPortsContent")
        rbButton = New RibbonButton
        rbButton.Text = oResManager.GetString("PortNames")
        ' KeyTips differ within the panel (AS, AP, APN), so keyboard navigation can reach each
        ' button; APN is longer because AP is already used.
        rbButton.KeyTip = "APN"
        rbButton.Id = "AlignExtPortNames"
        rbButton.CommandParameter = "AlignExtPortNames"
        rbButton.Size = RibbonItemSize.Standard
        rbButton.Image = LoadImage("AlignSystemPortName")
        rbButton.LargeImage = LoadImage("AlignSystemPortName")
        rbButton.ShowText = True
        rbButton.ShowImage = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()
        rbRowPanel.Items.Add(rbButton)

        'Add Horizontal Break after the third button
        rbRowPanel.Items.Add(rowBreak)

        ' The group is added to the panel source only after all its buttons are in the row panel,
        ' and the closing separator ends the panel.
        ribbonPanelSource.Items.Add(rbRowPanel)
        ribbonPanelSource.Items.Add(rbSeparator)

    End Sub
    ''' <summary>
    ''' Builds the Properties panel: an Edit split button with a menu, a stacked column of Copy,
    ''' Refresh and Update buttons, then large Solenoid Info and ERP buttons, with a separator
    ''' between each group.
    ''' </summary>
    Private Sub addPropertiesGroup(ByVal ribTab As RibbonTab)
        'create a new Panel Source with a title
        Dim ribbonPanelSource As New RibbonPanelSource()
        ribbonPanelSource.Title = oResManager.GetString("Properties")

        'create a panel with the panel source and add it to the tab
        Dim ribbonPanel As New RibbonPanel()
        ribbonPanel.Source = ribbonPanelSource
        ribTab.Panels.Add(ribbonPanel)

        'create a separator and add it to the panel source
        Dim rbSeparator As New RibbonSeparator()
        ' rowBreak is only declared here; an instance is assigned just before the row panel that
        ' uses it.
        Dim rowBreak As RibbonRowBreak
        rbSeparator.SeparatorStyle = RibbonSeparatorStyle.Line
        ribbonPanelSource.Items.Add(rbSeparator)

        ' Create Edit Property Split Button
        Dim rbToolTip As RibbonToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("EditPropertyTitle")
        rbToolTip.Content = oResManager.GetString("EditPropertyContent")

        ' A menu button rather than a plain button, so that Edit, Purge and Purge Price can share
        ' one large slot in the panel.
        Dim rbMenuButton As New RibbonMenuButton
        rbMenuButton.Text = oResManager.GetString("Edit")
        rbMenuButton.KeyTip = "EP"
        rbMenuButton.Id = "EditProperty"
        rbMenuButton.LargeImage = LoadImage("EditProperty")
        ' The split button's own parameter matches the Edit menu item's parameter, trailing space
        ' included, so clicking the main part and choosing Edit both send the same string.
        rbMenuButton.CommandParameter = "PropertyManager "
        ' IsSplit separates the button face, which runs its own command, from the arrow, which
        ' opens the item list.
        rbMenuButton.IsSplit = True
        rbMenuButton.Size = RibbonItemSize.Large
        rbMenuButton.ShowText = True
        rbMenuButton.ShowImage = True
        rbMenuButton.CommandHandler = New AdskCommandHandler()
        rbMenuButton.Orientation = System.Windows.Controls.Orientation.Vertical
        rbMenuButton.ToolTip = rbToolTip

        ' Create Edit Property split button menu
        Dim rbMenuItemButton = New RibbonMenuItem
        rbMenuItemButton.KeyTip = "E"
        rbMenuItemButton.Text = oResManager.GetString("Edit")
        rbMenuItemButton.Id = "PropertyManager"
        rbMenuItemButton.CommandParameter = "PropertyManager "
        rbMenuItemButton.Size = RibbonItemSize.Standard
        rbMenuItemButton.Image = LoadImage("EditProperty_16")
        ' The Edit and Purge items show only their icons; Purge Price below shows its text and may
        ' resize its width.
        rbMenuItemButton.ShowText = False
        rbMenuItemButton.ShowImage = True
        rbMenuItemButton.ToolTip = rbToolTip
        ' Menu items carry their own handler and parameter, so choosing one sends that item's
        ' command, not the parent's.
        rbMenuItemButton.CommandHandler = New AdskCommandHandler()

        ' The order of Items.Add calls sets the menu order: Edit, then Purge, then Purge Price.
        rbMenuButton.Items.Add(rbMenuItemButton)

        ' Create Purge symbol property tool tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("PurgeTitle")
        rbToolTip.Content = oResManager.GetString("PurgeContent")

        ' Create Purge symbol property menu item
        rbMenuItemButton = New RibbonMenuItem
        rbMenuItemButton.KeyTip = "P"
        rbMenuItemButton.Text = oResManager.GetString("Purge")
        rbMenuItemButton.Id = "PurgeProps"
        rbMenuItemButton.CommandParameter = "PurgeProps"
        rbMenuItemButton.Size = RibbonItemSize.Standard
        rbMenuItemButton.Image = LoadImage("PurgeProperty")
        rbMenuItemButton.ShowText = False
        rbMenuItemButton.ShowImage = True
        rbMenuItemButton.ToolTip = rbToolTip
        rbMenuItemButton.CommandHandler = New AdskCommandHandler()

        rbMenuButton.Items.Add(rbMenuItemButton)

        ' Create Purge Price tool tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("PurgePrice")
        rbToolTip.Content = oResManager.GetString("PurgePriceContent")

        ' Create Purge Price menu item
        rbMenuItemButton = New RibbonMenuItem
        rbMenuItemButton.KeyTip = "PP"
        rbMenuItemButton.Text = oResManager.GetString("PurgePrice")
        rbMenuItemButton.Id = "PurgePrice"
        rbMenuItemButton.CommandParameter = "PurgePrice"
        rbMenuItemButton.Size = RibbonItemSize.Standard
        rbMenuItemButton.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        rbMenuItemButton.Image = LoadImage("PurgePrice")
        rbMenuItemButton.ShowText = True
        rbMenuItemButton.ToolTip = rbToolTip
        rbMenuItemButton.CommandHandler = New AdskCommandHandler()

        rbMenuButton.Items.Add(rbMenuItemButton)

        ' The split button, with its menu filled in, goes into the panel as a single item,
        ' followed by a separator.
        ribbonPanelSource.Items.Add(rbMenuButton)
        ribbonPanelSource.Items.Add(rbSeparator)

        ' Create Copy Properties Button
        Dim rbRowPanel = New RibbonRowPanel
        ' This row panel starts with a row break, then adds another break after Copy and after
        ' Refresh, so the three buttons stack vertically.
        rowBreak = New RibbonRowBreak
        rbRowPanel.Items.Add(rowBreak)

        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("CopyTitle")
        rbToolTip.Content = oResManager.GetString("CopyContent")

        Dim rbButton = New RibbonButton
        rbButton.KeyTip = "CP"
        rbButton.Text = oResManager.GetString("Copy")
        rbButton.Id = "CopyProps"
        rbButton.CommandParameter = "CopyProps"
        rbButton.Size = RibbonItemSize.Standard
        ' ResizeWidth lets these standard buttons narrow when ribbon space is short, unlike the
        ' large NoResize buttons later in the panel.
        rbButton.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        rbButton.Image = LoadImage("CopyProp")
        rbButton.LargeImage = LoadImage("CopyProp")
        rbButton.ShowText = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()

        rbRowPanel.Items.Add(rbButton)
        rbRowPanel.Items.Add(rowBreak)

        ' Create Refresh Property tool tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("RefreshTitle")
        rbToolTip.Content = oResManager.GetString("RefreshContent")

        ' Create Refresh Property button
        rbButton = New RibbonButton
        rbButton.KeyTip = "RP"
        rbButton.Text = oResManager.GetString("Refresh")
        rbButton.Id = "RefreshProps"
        rbButton.CommandParameter = "RefreshProps"
        rbButton.Size = RibbonItemSize.Standard
        rbButton.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        rbButton.Image = LoadImage("Refresh")
        rbButton.LargeImage = LoadImage("Refresh")
        rbButton.ShowText = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()

        rbRowPanel.Items.Add(rbButton)
        rbRowPanel.Items.Add(rowBreak)

        ' Create Update Property Tool Tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("Update")
        rbToolTip.Content = oResManager.GetString("UpdateContent")

        ' Create Update Property Button
        rbButton = New RibbonButton
        rbButton.Text = oResManager.GetString("Update")
        ' KeyTip UPL differs from the Refresh button's RP, keeping keyboard access unique within
        ' the panel.
        rbButton.KeyTip = "UPL"
        rbButton.Id = "UpdateProps"
        rbButton.CommandParameter = "UpdateProps"
        rbButton.Size = RibbonItemSize.Standard
        rbButton.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        rbButton.Image = LoadImage("UpdateProp")
        rbButton.LargeImage = LoadImage("UpdateProp")
        rbButton.ShowText = True
        rbButton.ToolTip = rbToolTip
        rbButton.CommandHandler = New AdskCommandHandler()

        rbRowPanel.Items.Add(rbButton)

        ' The three stacked buttons become one column, closed by a separator.
        ribbonPanelSource.Items.Add(rbRowPanel)
        ribbonPanelSource.Items.Add(rbSeparator)

        ' Solenoid Info gets its own row panel, so the large button forms a separate column
        ' instead of joining the stacked rows.
        rbRowPanel = New RibbonRowPanel()

        ' Create Solenoid Info tool tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("SolenoidTitle")
        rbToolTip.Content = oResManager.GetString("SolenoidContent")

        ' Create Solenoid Info button
        rbButton = New RibbonButton
        rbButton.KeyTip = "SI"
        rbButton.Text = oResManager.GetString("SolenoidInfoRibbon")
        rbButton.Id = "SolenoidInfo"
        rbButton.CommandParameter = "SolenoidInfo"
        ' Large, NoResize and vertical orientation match the Stack button: full-height icon with
        ' the text below.
        rbButton.Size = RibbonItemSize.Large
        rbButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbButton.LargeImage = LoadImage("SolenoidInfo")
        rbButton.Image = LoadImage("SolenoidInfo")
        rbButton.ShowText = True
        rbButton.ShowImage = True
        rbButton.ToolTip = rbToolTip
        rbButton.Orientation = System.Windows.Controls.Orientation.Vertical
        rbButton.CommandHandler = New AdskCommandHandler()
        rbRowPanel.Items.Add(rbButton)

        ribbonPanelSource.Items.Add(rbRowPanel)
        ribbonPanelSource.Items.Add(rbSeparator)

        rbRowPanel = New RibbonRowPanel
        ' Create ERP FETCH tool tip
        rbToolTip = GetRibbonToolTip()
        rbToolTip.Title = oResManager.GetString("ERP")
        ' The resource text is followed by a period to form the tooltip sentence; the title reuses
        ' the same "ERP" key as the button label.
        rbToolTip.Content = oResManager.GetString("FetchDataFromERP") & "."

        ' Create ERP FETCH button
        rbButton = New RibbonButton
        rbButton.KeyTip = "ERP"
        rbButton.Text = oResManager.GetString("ERP")
        rbButton.Id = "ERPINTERFACE"
        rbButton.CommandParameter = "ERPINTERFACE"
        rbButton.Size = RibbonItemSize.Large
        rbButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbButton.Image = LoadImage("ERPInterface")
        ' Only this button loads a separate large image ("ERPInterface32"); the other buttons pass
        ' the same name for Image and LargeImage.
        rbButton.LargeImage = LoadImage("ERPInterface32")
        rbButton.ToolTip = rbToolTip
        rbButton.ShowText = True
        rbButton.CommandHandler = New AdskCommandHandler()
        rbButton.Orientation = System.Windows.Controls.Orientation.Vertical
        rbRowPanel.Items.Add(rbButton)

        ' The ERP column is the last group; the separator after it ends the Properties panel.
        ribbonPanelSource.Items.Add(rbRowPanel)
        ribbonPanelSource.Items.Add(rbSeparator)

    End Sub


End Class
