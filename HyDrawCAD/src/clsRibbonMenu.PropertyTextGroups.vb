' Builds three panels of an AutoCAD ribbon tab: property text, ID, and show/hide. Each method
' creates a RibbonPanelSource, attaches it to a new RibbonPanel, and adds that panel to the tab it
' is given. It then fills the source with separators and row panels of buttons. Every button's
' captions and tooltip text come from oResManager lookups, and its images come from LoadImage.
' Each button gets its own AdskCommandHandler and a CommandParameter naming the command it stands
' for.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Windows

Partial Public Class clsRibbonMenu

    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

#Region "RibbonButtonGroup"

    ''' <summary>
    ''' Lays out two columns, the large height button and then the large rotate button, each in its
    ''' own row panel with separators between them. The panel is added to the tab before any item
    ''' exists; items are then added through the source object the panel already references.
    ''' </summary>
    Private Sub addPropertyTextGroup(ByVal ribTab As RibbonTab)
        Dim ribPnlSrc As New RibbonPanelSource
        ' The panel title is a resource lookup, so its wording follows the loaded resource culture
        ' rather than a literal in code.
        ribPnlSrc.Title = oResManager.GetString("PropertyText")

        'Create a ribbon panel and add it to the tab
        Dim ribPnl As New RibbonPanel
        ribPnl.Source = ribPnlSrc
        ribTab.Panels.Add(ribPnl)

        'Create separator
        Dim pSeparator As New RibbonSeparator
        pSeparator.SeparatorStyle = RibbonSeparatorStyle.Line
        ribPnlSrc.Items.Add(pSeparator)

        ' A RibbonRowPanel groups items into one column. A RibbonRowBreak placed after an item
        ' ends that line, so the next item in the same row panel drops below it.
        Dim ribRowPnl As New RibbonRowPanel
        Dim ribBrkPnl As New RibbonRowBreak

        ribRowPnl.GroupName = "Text"

        'Create ChangeTextHeight Command
        Dim ribChgTextBtn As RibbonButton
        Dim ribChgTextToolTip As RibbonToolTip = GetRibbonToolTip()
        ribChgTextToolTip = GetRibbonToolTip()
        ribChgTextToolTip.Title = oResManager.GetString("ChangeTextHeight")
        ribChgTextToolTip.Content = oResManager.GetString("ChangeTextHeightContent") 'Change the selected text attribute to user specified height.

        ribChgTextBtn = New RibbonButton
        ribChgTextBtn.Text = oResManager.GetString("Height") 'RibbonButtonGroup.Height
        ' KeyTip gives the keyboard-access letters shown when ribbon key tips are active. Id and
        ' CommandParameter carry the same string, so the item's identity and the value the handler
        ' reads stay matched.
        ribChgTextBtn.KeyTip = "CTH"
        ribChgTextBtn.Id = "ChangeTextHeight"
        ribChgTextBtn.CommandParameter = "ChangeTextHeight"
        ' Large size with NoResize keeps this button at full size when the ribbon narrows. The
        ' Standard buttons further down use Shrink so they can compress instead.
        ribChgTextBtn.Size = RibbonItemSize.Large
        ribChgTextBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribChgTextBtn.LargeImage = LoadImage("ChangeText")
        ribChgTextBtn.ShowText = True
        ribChgTextBtn.ShowImage = True
        ribChgTextBtn.ToolTip = ribChgTextToolTip
        ' Vertical orientation stacks the caption under the large image.
        ribChgTextBtn.Orientation = System.Windows.Controls.Orientation.Vertical
        ' Each button gets a separate handler instance rather than sharing one.
        ribChgTextBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribChgTextBtn)
        ribRowPnl.Items.Add(ribBrkPnl)

        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)

        '****************Create RotatePropertyText Command**********************
        ribRowPnl = New RibbonRowPanel

        Dim ribRotatePropTextBtn As RibbonButton
        ' A new tooltip object is fetched before the title and content are set. Changing the
        ' object already assigned to the height button would also change what that button shows.
        ribChgTextToolTip = GetRibbonToolTip()
        ribChgTextToolTip.Title = oResManager.GetString("RotatePropertyText")
        ribChgTextToolTip.Content = oResManager.GetString("RotatePropertyTextContent") 'Rotates the selected text properties of the symbol or connection.

        ribRotatePropTextBtn = New RibbonButton
        ribRotatePropTextBtn.Text = oResManager.GetString("Rotate") 'RibbonButtonGroup.Rotate
        ribRotatePropTextBtn.KeyTip = "RPT"
        ribRotatePropTextBtn.Id = "RotatePropText"
        ribRotatePropTextBtn.CommandParameter = "RotatePropText"
        ribRotatePropTextBtn.Size = RibbonItemSize.Large
        ribRotatePropTextBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribRotatePropTextBtn.LargeImage = LoadImage("RotateText")
        ribRotatePropTextBtn.ShowText = True
        ribRotatePropTextBtn.ToolTip = ribChgTextToolTip
        ribRotatePropTextBtn.Orientation = System.Windows.Controls.Orientation.Vertical
        ribRotatePropTextBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribRotatePropTextBtn)

        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)
    End Sub
    ''' <summary>
    ''' Builds the ID panel with a literal, non-localized title. Its three Standard, shrinkable
    ''' buttons (balloon, item ID, hose ID) share one row panel, and a row break after each stacks
    ''' them vertically in a single column.
    ''' </summary>
    Private Sub addIDGroup(ByVal ribTab As RibbonTab)

        Dim ribPnlSrc As New RibbonPanelSource
        ribPnlSrc.Title = "ID"
        ' Enables the slide-out area beneath the panel title.
        ribPnlSrc.IsSlideOutPanelVisible = True

        'Create a ribbon panel and add it to the tab
        Dim ribPnl As New RibbonPanel
        ribPnl.Source = ribPnlSrc
        ribTab.Panels.Add(ribPnl)

        'Create separator
        Dim pSeparator As New RibbonSeparator
        pSeparator.SeparatorStyle = RibbonSeparatorStyle.Line

        Dim ribRowPnl As New RibbonRowPanel
        Dim ribBrkPnl As New RibbonRowBreak

        ribRowPnl.GroupName = oResManager.GetString("ID")

        Dim ribCmdTooltip As RibbonToolTip = GetRibbonToolTip()

        'Create Balloon Command
        ribPnlSrc.Items.Add(pSeparator)

        ribRowPnl = New RibbonRowPanel

        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("BalloonTitle") 'Insert Balloon
        ribCmdTooltip.Content = oResManager.GetString("BalloonContent") 'Enters or edits Item or Hose ID number of symbol's property grip.

        ' Only the small Image is set for this Standard-size button. The other two buttons in this
        ' column set Image and LargeImage.
        Dim ribAutoIDBtn As New RibbonButton
        ribAutoIDBtn.KeyTip = "B"
        ribAutoIDBtn.Text = oResManager.GetString("Balloon")
        ribAutoIDBtn.Id = "UpdateBalloon"
        ribAutoIDBtn.CommandParameter = "UpdateBalloon"
        ribAutoIDBtn.Size = RibbonItemSize.Standard
        ribAutoIDBtn.ResizeStyle = RibbonItemResizeStyles.Shrink
        ribAutoIDBtn.Image = LoadImage("InsertBalloon")
        ribAutoIDBtn.ToolTip = ribCmdTooltip
        ribAutoIDBtn.ShowText = True
        ribAutoIDBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribAutoIDBtn)
        ' Each row break makes the next button start a new line, which produces the three-high
        ' stack.
        ribRowPnl.Items.Add(ribBrkPnl)

        'Create Balloon Item ID Command
        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("ItemIDTitle") 'Balloon Item
        ribCmdTooltip.Content = oResManager.GetString("ItemIDContent") 'Enters or edits Item or Hose ID number of symbol's property grip.


        Dim ribCreateItemIDBtn As New RibbonButton
        ribCreateItemIDBtn.KeyTip = "ID"
        ribCreateItemIDBtn.Text = oResManager.GetString("Item") 'RibbonButtonGroup.Item
        ribCreateItemIDBtn.Id = "AssignItemID"
        ribCreateItemIDBtn.CommandParameter = "AssignItemID"
        ribCreateItemIDBtn.Size = RibbonItemSize.Standard
        ribCreateItemIDBtn.ResizeStyle = RibbonItemResizeStyles.Shrink
        ' Small and large images use the same resource, so the picture stays the same whichever
        ' size the ribbon picks.
        ribCreateItemIDBtn.Image = LoadImage("InsertBalloonNo")
        ribCreateItemIDBtn.LargeImage = LoadImage("InsertBalloonNo")
        ribCreateItemIDBtn.ShowText = True
        ribCreateItemIDBtn.ToolTip = ribCmdTooltip
        ribCreateItemIDBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribCreateItemIDBtn)
        ribRowPnl.Items.Add(ribBrkPnl)

        ribCmdTooltip = GetRibbonToolTip()
        ' The tooltip title and content use hose-ID resource keys, while the caption comes from
        ' the "Hose" key.
        ribCmdTooltip.Title = oResManager.GetString("ReassignHoseId")
        ribCmdTooltip.Content = oResManager.GetString("RegenerateHoseIdsForHoses")
        Dim ribCreateHoseID As New RibbonButton
        ribCreateHoseID.KeyTip = "HID"
        ribCreateHoseID.Text = oResManager.GetString("Hose") 'RibbonButtonGroup.Hose
        ribCreateHoseID.Id = "AssignHoseID"
        ribCreateHoseID.CommandParameter = "AssignHoseID"
        ribCreateHoseID.Size = RibbonItemSize.Standard
        ribCreateHoseID.ResizeStyle = RibbonItemResizeStyles.Shrink
        ribCreateHoseID.Image = LoadImage("ReassignHoseID")
        ribCreateHoseID.LargeImage = LoadImage("ReassignHoseID")
        ribCreateHoseID.ShowText = True
        ribCreateHoseID.ToolTip = ribCmdTooltip
        ribCreateHoseID.CommandHandler = New AdskCommandHandler


        ribRowPnl.Items.Add(ribCreateHoseID)
        ribRowPnl.Items.Add(ribBrkPnl)

        ' The three-button column is added to the panel source once, after all its items are in
        ' place.
        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)
    End Sub
    ''' <summary>
    ''' Builds the show/hide panel with three columns. The first holds the large property-display
    ''' button, the second the large display-format button, and the third stacks the port-name and
    ''' design-note buttons.
    ''' </summary>
    Private Sub AddShowHideGroup(ByVal ribTab As RibbonTab)
        Dim ribPnlSrc As New RibbonPanelSource
        ribPnlSrc.Title = oResManager.GetString("ShowHide")
        ribPnlSrc.IsSlideOutPanelVisible = True

        'Create a ribbon panel and add it to the tab
        Dim ribPnl As New RibbonPanel
        ribPnl.Source = ribPnlSrc
        ribTab.Panels.Add(ribPnl)

        'Create separator
        Dim pSeparator As New RibbonSeparator
        pSeparator.SeparatorStyle = RibbonSeparatorStyle.Line

        Dim ribRowPnl As New RibbonRowPanel
        Dim ribBrkPnl As New RibbonRowBreak

        ribRowPnl.GroupName = "ShowHide"

        Dim ribCmdTooltip As RibbonToolTip = GetRibbonToolTip()

        ' A leading separator goes in before the first column, as in the ID panel.
        ribPnlSrc.Items.Add(pSeparator)

        ribRowPnl = New RibbonRowPanel

        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("DispTextTitle") 'Show / Hide Display Properties
        ribCmdTooltip.Content = oResManager.GetString("DispTextContent") 'Set display properties of the selected symbols and connections.

        Dim ribChgDispTxtBtn As New RibbonButton
        ribChgDispTxtBtn = New RibbonButton
        ribChgDispTxtBtn.KeyTip = "DP"
        ribChgDispTxtBtn.Text = oResManager.GetString("Property")
        ribChgDispTxtBtn.Id = "ShowHideProps"
        ribChgDispTxtBtn.CommandParameter = "ShowHideProps"
        ribChgDispTxtBtn.Size = RibbonItemSize.Large
        ribChgDispTxtBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ' Distinct small and large image resources are loaded here. With Size set to Large, the
        ' LargeImage is the one shown in the ribbon.
        ribChgDispTxtBtn.Image = LoadImage("ShowHideProp")
        ribChgDispTxtBtn.LargeImage = LoadImage("ShowHideProp32")
        ribChgDispTxtBtn.ShowText = True
        ribChgDispTxtBtn.ToolTip = ribCmdTooltip
        ribChgDispTxtBtn.CommandHandler = New AdskCommandHandler
        ribChgDispTxtBtn.Orientation = System.Windows.Controls.Orientation.Vertical

        ribRowPnl.Items.Add(ribChgDispTxtBtn)

        ' The column is added and then followed by a separator. That puts a divider line between
        ' this button and the display-format column.
        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)

        ' Another new row panel keeps the display-format button as its own column.
        ribRowPnl = New RibbonRowPanel

        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("AddNewDisplayFormat") 'Add New Display Format
        ribCmdTooltip.Content = oResManager.GetString("AddNewDisplayFormatOfTheSelectedSymbolsAndConnections") 'Add New Display Format of the selected symbols and connections.
        Dim ribAddNewViewCmdBtn As New RibbonButton
        ribAddNewViewCmdBtn.KeyTip = "ADP"
        ' The caption uses the "RibbonDisplayFormat" key, while the tooltip uses the longer
        ' add-display-format keys.
        ribAddNewViewCmdBtn.Text = oResManager.GetString("RibbonDisplayFormat")
        ribAddNewViewCmdBtn.Id = "AddNewDispProps"
        ribAddNewViewCmdBtn.CommandParameter = "AddNewDispProps"
        ribAddNewViewCmdBtn.Size = RibbonItemSize.Large
        ribAddNewViewCmdBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribAddNewViewCmdBtn.Image = LoadImage("AddNewDispProp")
        ribAddNewViewCmdBtn.LargeImage = LoadImage("AddNewDispProp")
        ribAddNewViewCmdBtn.ShowText = True
        ribAddNewViewCmdBtn.ToolTip = ribCmdTooltip
        ribAddNewViewCmdBtn.CommandHandler = New AdskCommandHandler
        ribAddNewViewCmdBtn.Orientation = System.Windows.Controls.Orientation.Vertical

        ribRowPnl.Items.Add(ribAddNewViewCmdBtn)

        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)

        ' The third column holds two Standard, shrinkable buttons instead of one large one.
        ribRowPnl = New RibbonRowPanel

        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("ShowPortNamesTitle") 'Show/Hide Port Names
        ribCmdTooltip.Content = oResManager.GetString("ShowPortNamesContent") 'Represents the Symbol port name on/off.

        Dim ribShowHidePortNameBtn As RibbonButton
        ribShowHidePortNameBtn = New RibbonButton
        ribShowHidePortNameBtn.KeyTip = "SH"
        ribShowHidePortNameBtn.Text = oResManager.GetString("PortNames")
        ribShowHidePortNameBtn.Id = "ShowHidePortName"
        ribShowHidePortNameBtn.CommandParameter = "ShowHidePortName"
        ribShowHidePortNameBtn.Size = RibbonItemSize.Standard
        ribShowHidePortNameBtn.ResizeStyle = RibbonItemResizeStyles.Shrink
        ribShowHidePortNameBtn.Image = LoadImage("ShowHidePortName")
        ribShowHidePortNameBtn.LargeImage = LoadImage("ShowHidePortName")
        ribShowHidePortNameBtn.ShowText = True
        ' ShowImage is set explicitly here, alongside ShowText, so both image and caption display.
        ribShowHidePortNameBtn.ShowImage = True
        ribShowHidePortNameBtn.ToolTip = ribCmdTooltip
        ribShowHidePortNameBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribShowHidePortNameBtn)
        ' The row break places the design-notes button beneath the port-names button in the same
        ' column.
        ribRowPnl.Items.Add(ribBrkPnl)

        'Add Show/Hide Design Notes button
        ribCmdTooltip = GetRibbonToolTip()
        ribCmdTooltip.Title = oResManager.GetString("ShowHideDesignNotes")
        ' Title and Content read the same resource key, so the tooltip body repeats its heading.
        ribCmdTooltip.Content = oResManager.GetString("ShowHideDesignNotes")

        Dim ribDesignNoteVisibilityBtn As New RibbonButton
        ribDesignNoteVisibilityBtn.KeyTip = "SDN"
        ribDesignNoteVisibilityBtn.Text = oResManager.GetString("DesignNotes")
        ribDesignNoteVisibilityBtn.Id = "ShowHideDesignNotes"
        ribDesignNoteVisibilityBtn.CommandParameter = "ShowHideDesignNotes"
        ribDesignNoteVisibilityBtn.Size = RibbonItemSize.Standard
        ribDesignNoteVisibilityBtn.ResizeStyle = RibbonItemResizeStyles.Shrink
        ' Only the small image is assigned, which suits the Standard size set just above.
        ribDesignNoteVisibilityBtn.Image = LoadImage("DesignNoteShow")
        ribDesignNoteVisibilityBtn.ShowText = True
        ribDesignNoteVisibilityBtn.ToolTip = ribCmdTooltip
        ribDesignNoteVisibilityBtn.CommandHandler = New AdskCommandHandler

        ribRowPnl.Items.Add(ribDesignNoteVisibilityBtn)

        ' The two-button column and a closing separator finish the panel.
        ribPnlSrc.Items.Add(ribRowPnl)
        ribPnlSrc.Items.Add(pSeparator)
    End Sub

#End Region

End Class
