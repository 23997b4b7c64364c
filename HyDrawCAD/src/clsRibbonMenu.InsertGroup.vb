' Builds the ribbon's Insert panel and adds it to a given tab, filling one panel source from top
' to bottom: a symbol split button, a row panel of connection-line buttons, an Auto Connect
' toggle, Envelope and Gauge buttons, Symbol Port and Terminator buttons, and a dialog launcher.
' Every caption and tooltip is read from oResManager by key. Images come from LoadImage by name.
' Extra connection types are read from ConnectionConfig and become entries of a "more connections"
' menu. The buttons carry command strings and one of three handler classes (AdskCommandHandler,
' AdskCommandHandlerArx, AdskCommandHandlerChangeSettings), which act when a button is clicked.
Option Strict Off
Imports HyDrawCAD900_LicenseCheck.LicenseCheck
Imports HyDrawCAD900_Utility
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Windows
Imports System.Windows.Controls
Imports Autodesk.Private.Windows


Partial Public Class clsRibbonMenu
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' Takes the tab that receives the panel and creates every item anew on each call, so calling
    ''' it twice adds a second Insert panel. The visual order of the items is the order of the
    ''' rpsx.Items.Add calls below.
    ''' </summary>
    Private Sub addInsertGroup(ByVal ribTab As RibbonTab)
        Dim ribPanel As RibbonPanel
        Dim rpsx As RibbonPanelSource

        ' Runs before any ribbon object is created, so its work is done by the time the panel
        ' exists.
        LoadISOLayers()
        'Insert Group
        rpsx = New RibbonPanelSource
        rpsx.Title = oResManager.GetString("RibbonInsert")
        rpsx.Name = "Insert"
        ' The fixed Id string gives the panel source the same identity on every build.
        rpsx.Id = "BD0887B5-CEE7-408D-BBEB-D665A058AB2D" 'Ribbon Insert ID

        ribPanel = New RibbonPanel
        ' The panel only points at rpsx, so anything added to rpsx later, even after the panel
        ' joins the tab, still shows in it.
        ribPanel.Source = rpsx

        Dim c As String
        Dim toolTipForButton As RibbonToolTip
        'symbol
        Dim item1 As RibbonMenuItem
        Dim rbsButton1 As RibbonMenuButton
        Dim rbsRowBreak As RibbonRowBreak
        Dim rbsToggleButton As RibbonToggleButton

        'seperator
        Dim rbsButton As RibbonButton
        Dim rbsRowPanel As RibbonRowPanel
        Dim separator As RibbonSeparator
        Dim separator1 As RibbonSeparator
        Dim separator2 As RibbonSeparator
        Dim separator3 As RibbonSeparator

        separator = New RibbonSeparator()
        ' A spacer-style separator leaves an empty gap rather than drawing a line, here ahead of
        ' the first button.
        separator.SeparatorStyle = RibbonSeparatorStyle.Spacer
        rpsx.Items.Add(separator)

        ' Symbols
        toolTipForButton = GetRibbonToolTip()
        ' GetRibbonToolTip is called again before each button, so every item gets its own tooltip
        ' object. Reassigning the variable does not change tooltips already attached to earlier
        ' items.
        toolTipForButton.Title = oResManager.GetString("RibbonInsertToolTipTitle")
        toolTipForButton.Content = oResManager.GetString("RibbonInsertToolTipContent")
        rbsButton1 = New RibbonMenuButton
        rbsButton1.Text = oResManager.GetString("RibbonInsertSymbol")
        rbsButton1.KeyTip = "S"
        rbsButton1.ToolTip = toolTipForButton
        rbsButton1.Id = "LibraryExplorerSymbol"
        rbsButton1.CommandParameter = "LibraryExplorer "
        rbsButton1.Orientation = Orientation.Vertical
        rbsButton1.Size = RibbonItemSize.Large
        rbsButton1.LargeImage = LoadImage("Insert")
        rbsButton1.ShowText = True
        rbsButton1.ShowImage = True
        ' As a split button in SplitCombo style, the main part runs its own CommandParameter and
        ' the arrow opens the list of items added below. Both the main part and the first item
        ' carry "LibraryExplorer ".
        rbsButton1.IsSplit = True
        rbsButton1.ListButtonStyle = RibbonListButtonStyle.SplitCombo
        rbsButton1.CommandHandler = New AdskCommandHandler

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("RibbonInsertSymbolTitle")
        toolTipForButton.Content = oResManager.GetString("RibbonInsertSymbolContent")
        item1 = New RibbonMenuItem
        item1.Text = oResManager.GetString("RibbonFromLibrary")
        item1.ToolTip = oResManager.GetString("RibbonFromLibraryTootTip")
        item1.KeyTip = "L"
        item1.Id = "LibraryExplorer"
        item1.CommandParameter = "LibraryExplorer "
        item1.Size = RibbonItemSize.Standard
        item1.Image = LoadImage("Insert_16")
        item1.ShowText = False
        item1.ShowImage = True
        ' This tooltip object replaces the string assigned to ToolTip a few lines above, so the
        ' string is not what the user sees.
        item1.ToolTip = toolTipForButton
        item1.CommandHandler = New AdskCommandHandler
        rbsButton1.Items.Add(item1)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("RibbonFromPartsListTitle")
        toolTipForButton.Content = oResManager.GetString("RibbonFromPartsListContent")
        item1 = New RibbonMenuItem
        item1.Text = oResManager.GetString("FromPartsList")
        item1.KeyTip = "P"
        item1.Id = "InsertFromPartsList"
        item1.CommandParameter = "InsertFromPartsList"
        item1.Size = RibbonItemSize.Standard
        item1.Image = LoadImage("Insert_PartList")
        item1.ShowText = False
        item1.ShowImage = True
        item1.ToolTip = toolTipForButton
        item1.CommandHandler = New AdskCommandHandler
        rbsButton1.Items.Add(item1)

        ' The panel is placed on the tab before most items exist. This works because the panel
        ' reads its content from rpsx.
        ribTab.Panels.Add(ribPanel)
        rpsx.Items.Add(rbsButton1)

        separator1 = New RibbonSeparator()
        separator1.SeparatorStyle = RibbonSeparatorStyle.Line
        rpsx.Items.Add(separator1)


        ' Connections
        rbsRowPanel = New RibbonRowPanel
        rbsRowBreak = New RibbonRowBreak
        ' One RibbonRowBreak instance is added at several points of this row panel. Each break
        ' begins a new row, so the connection buttons are stacked in rows.
        rbsRowPanel.Items.Add(rbsRowBreak)

        rbsRowPanel.GroupName = oResManager.GetString("RibbonConnection")
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("RibbonPressConnTitle")
        toolTipForButton.Content = oResManager.GetString("RibbonPressConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "645B513D-6606-4FA0-8CF8-83BFBA7485B1"
        rbsButton.KeyTip = "PL"
        ' GetUpdateLineCaption returns a resource key here, which is then resolved through
        ' oResManager. In the custom-line loop below, its result is used directly as display text
        ' instead.
        c = GetUpdateLineCaption("Pressure")
        rbsButton.Text = oResManager.GetString(c)
        rbsButton.CommandParameter = "PresLine "
        rbsButton.Size = RibbonItemSize.Standard
        ' HideText lets the ribbon drop the caption when the panel has to shrink, leaving only the
        ' icon.
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("Pressure")
        rbsButton.LargeImage = LoadImage("Pressure")
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        ' The fixed connection-line buttons all use AdskCommandHandlerArx, while the symbol,
        ' envelope, gauge and port buttons use AdskCommandHandler.
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("TankConnTitle")
        toolTipForButton.Content = oResManager.GetString("TankConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "1CE26D91-9A1E-43A5-B6E0-AC4A854CA028"
        rbsButton.Text = oResManager.GetString("Tank")
        rbsButton.KeyTip = "TL"
        rbsButton.CommandParameter = "ReservoirLine "
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("Tank")
        rbsButton.LargeImage = LoadImage("Tank")
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("SuctionConnTitle")
        toolTipForButton.Content = oResManager.GetString("SuctionConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "7EA4DAA5-7C75-46A9-A9A8-AFFD5055CA7D"
        rbsButton.KeyTip = "SL"
        rbsButton.Text = oResManager.GetString("Suction")
        rbsButton.CommandParameter = "SuctLine "
        rbsButton.Image = LoadImage("Suction")
        rbsButton.LargeImage = LoadImage("Suction")
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        ' Ends the row holding pressure, tank and suction, so pilot, drain and working fall on the
        ' next row.
        rbsRowPanel.Items.Add(rbsRowBreak)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("PilotConnTitle")
        toolTipForButton.Content = oResManager.GetString("PilotConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "D52AC9BB-3B0B-462C-9271-A80616D02E9C"
        rbsButton.Text = oResManager.GetString("PilotConn")
        rbsButton.KeyTip = "OL"
        rbsButton.CommandParameter = "ControlLine "
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("Pilot")
        rbsButton.LargeImage = LoadImage("Pilot")
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("DrainConnTitle")
        toolTipForButton.Content = oResManager.GetString("DrainConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "FB8AC9E4-C9F0-4C87-8625-BBF0360A90C0"
        rbsButton.Text = oResManager.GetString("Drain")
        rbsButton.KeyTip = "DL"
        rbsButton.CommandParameter = "DrainLine "
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("Drain")
        rbsButton.LargeImage = LoadImage("Drain")
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("WorkingConnTitle")
        toolTipForButton.Content = oResManager.GetString("WorkingConnContent")
        rbsButton = New RibbonButton
        rbsButton.Id = "B3FAD318-5747-4745-AA5F-9FCCC49B625D"
        rbsButton.KeyTip = "WL"
        rbsButton.Text = oResManager.GetString("Working")
        rbsButton.CommandParameter = "WorkingLine "
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("Working")
        rbsButton.LargeImage = LoadImage("Working")
        rbsButton.ShowText = False
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandlerArx
        rbsRowPanel.Items.Add(rbsButton)

        ' Ends the second row, so the "more connections" menu sits alone on a third row.
        rbsRowPanel.Items.Add(rbsRowBreak)

        toolTipForButton = GetRibbonToolTip()
        ' The caption for "Line1" is built into this menu's tooltip title and content, with a full
        ' stop after the content.
        Dim sCaption As String = GetUpdateLineCaption("Line1")
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("CustomConnTitle") & sCaption
        toolTipForButton.Content = oResManager.GetString("CustomConnContent") & sCaption & "."
        rbsButton1 = New RibbonMenuButton
        rbsButton1.Id = "AC9E0AC2-4D96-47B9-9FF2-D1C98A6457A1"
        rbsButton1.Text = oResManager.GetString("MoreConn")
        rbsButton1.KeyTip = "M"
        rbsButton1.Orientation = Orientation.Horizontal
        rbsButton1.Size = RibbonItemSize.Standard
        rbsButton1.Image = LoadImage("Line1")
        rbsButton1.ShowText = True
        ' ShowImage is False, so the Line1 image is loaded but only the text is shown.
        rbsButton1.ShowImage = False
        rbsButton1.ToolTip = toolTipForButton
        rbsButton1.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbsButton1.ListButtonStyle = RibbonListButtonStyle.SplitCombo
        rbsButton1.CommandHandler = New AdskCommandHandlerArx

        'Insert lines from ConnectionConfig
        Dim cnsConfig As ConnectionConfig
        Dim myConnection As ConnectionConfig.Connections
        ' Reading the configuration is wrapped so that any exception leaves the menu with whatever
        ' items were added before the failure, and the rest of the panel is still built.
        Try
            cnsConfig = New ConnectionConfig
            myConnection = cnsConfig.ConnectionLines
            ' With zero connection types the loop is skipped and the menu is added empty.
            If myConnection.ConnectionTypes.Count > 0 Then
                ' The loop starts at index 6, so entries 0 through 5 never become menu items. If
                ' the list holds six or fewer entries, the loop body does not run.
                For i As Integer = 6 To myConnection.ConnectionTypes.Count - 1
                    Dim objType As String = myConnection.ConnectionTypes(i).ConnectionTypeName
                    Dim objName As String = myConnection.ConnectionTypes(i).ConnectionTypeName
                    sCaption = GetUpdateLineCaption(objType)
                    toolTipForButton = GetRibbonToolTip()
                    toolTipForButton.Title = oResManager.GetString("CustomConnTitle") & sCaption
                    toolTipForButton.Content = oResManager.GetString("CustomConnContent") & sCaption & "."
                    item1 = New RibbonMenuItem
                    item1.Id = objName
                    item1.Text = sCaption
                    ' The concatenation operator binds looser than subtraction, so the key tip is
                    ' "L" followed by i - 4. For example, i = 6 gives "L2" and i = 8 gives "L4".
                    item1.KeyTip = "L" & i - 4
                    ' Every custom item shares the same command string and tag. The Id, set to the
                    ' connection type name, is what tells the items apart.
                    item1.CommandParameter = "CustomLine "
                    item1.Size = RibbonItemSize.Standard
                    ' The image is looked up under the connection type name, so each configured
                    ' type needs an image resource of that exact name.
                    item1.Image = LoadImage(item1.Id)
                    item1.ShowText = False
                    item1.ShowImage = True
                    item1.ToolTip = toolTipForButton
                    item1.Tag = "CustomLine"
                    item1.CommandHandler = New AdskCommandHandlerArx
                    rbsButton1.Items.Add(item1)
                Next
                ' Releases the local reference once all items are built; cnsConfig still refers to
                ' the config object until the method ends.
                myConnection = Nothing
            End If
        Catch ex As System.Exception
        End Try

        ' Runs whether or not the configuration was read, so the menu button always appears in the
        ' row panel.
        rbsRowPanel.Items.Add(rbsButton1)
        rbsRowPanel.Items.Add(rbsRowBreak)

        ' The whole connection block goes into the panel source as a single row panel, placed
        ' after the symbol split button and its line separator.
        rpsx.Items.Add(rbsRowPanel)

        separator2 = New RibbonSeparator()
        separator2.SeparatorStyle = RibbonSeparatorStyle.Spacer
        rpsx.Items.Add(separator2)


        'Auto connect
        rbsRowPanel = New RibbonRowPanel
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("AutoConnectTitle")
        toolTipForButton.Content = oResManager.GetString("AutoConnectContent")
        rbsToggleButton = New RibbonToggleButton
        rbsToggleButton.KeyTip = "AC"
        rbsToggleButton.Text = oResManager.GetString("Auto") & vbNewLine & oResManager.GetString("Connect")
        ' The toggle's checked state is read once when the panel is built. Afterwards it changes
        ' only through the button itself or through other code that reaches the button.
        rbsToggleButton.IsChecked = GetAutoConnectCheched()
        rbsToggleButton.Size = RibbonItemSize.Large
        rbsToggleButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbsToggleButton.LargeImage = LoadImage("AutoConnect")
        rbsToggleButton.ShowText = True
        rbsToggleButton.ToolTip = toolTipForButton
        rbsToggleButton.Orientation = Orientation.Vertical
        ' Unlike the command buttons, the toggle uses AdskCommandHandlerChangeSettings and has no
        ' CommandParameter.
        rbsToggleButton.CommandHandler = New AdskCommandHandlerChangeSettings
        ' The UID is set to the shared AutoConnectUID value, not to a literal, so code holding
        ' that value can match this toggle.
        rbsToggleButton.UID = AutoConnectUID
        rbsRowPanel.Items.Add(rbsToggleButton)
        rpsx.Items.Add(rbsRowPanel)

        separator1 = New RibbonSeparator()
        separator1.SeparatorStyle = RibbonSeparatorStyle.Line
        rpsx.Items.Add(separator1)

        ' Envelop
        rbsRowPanel = New RibbonRowPanel
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("InsertEnvelopeTitle")
        toolTipForButton.Content = oResManager.GetString("InsertEnvelopeContent")
        ' Large size with vertical orientation puts the caption under a big icon. NoResize keeps
        ' the button at that size when the ribbon narrows.
        rbsButton = New RibbonButton
        rbsButton.KeyTip = "IE"
        rbsButton.Text = oResManager.GetString("Envelope")
        rbsButton.CommandParameter = "Envelope"
        rbsButton.Size = RibbonItemSize.Large
        rbsButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbsButton.Id = "Envelope"
        rbsButton.LargeImage = LoadImage("Envelop")
        rbsButton.ShowText = True
        rbsButton.ToolTip = toolTipForButton
        rbsButton.Orientation = Orientation.Vertical
        rbsButton.CommandHandler = New AdskCommandHandler
        rbsRowPanel.Items.Add(rbsButton)
        rbsRowPanel.Items.Add(rbsRowBreak)
        rpsx.Items.Add(rbsRowPanel)

        separator3 = New RibbonSeparator()
        separator3.SeparatorStyle = RibbonSeparatorStyle.Spacer
        rpsx.Items.Add(separator3)

        ' Gauge Port
        rbsRowPanel = New RibbonRowPanel
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("InsertGaugePort")
        ' The title and content use the same resource string; the content only adds a full stop.
        toolTipForButton.Content = oResManager.GetString("InsertGaugePort") & "."
        rbsButton = New RibbonButton
        rbsButton.KeyTip = "IP"
        rbsButton.Text = oResManager.GetString("Gauge")
        rbsButton.CommandParameter = "InsertGaugePort"
        rbsButton.Id = "InsertGaugePort"
        rbsButton.Size = RibbonItemSize.Large
        rbsButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbsButton.LargeImage = LoadImage("InsertGaugePort")
        rbsButton.ShowText = True
        rbsButton.ToolTip = toolTipForButton
        rbsButton.Orientation = Orientation.Vertical
        rbsButton.CommandHandler = New AdskCommandHandler
        rbsRowPanel.Items.Add(rbsButton)
        rbsRowPanel.Items.Add(rbsRowBreak)
        rpsx.Items.Add(rbsRowPanel)

        ' The Line-style separator created before the envelope block is added again, so a divider
        ' line also appears between the gauge button and the symbol-port buttons.
        rpsx.Items.Add(separator1)

        ' Symbol Port
        rbsRowPanel = New RibbonRowPanel
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("SymbolPortTitle")
        toolTipForButton.Content = oResManager.GetString("SymbolPortContent")
        rbsButton = New RibbonButton
        rbsButton.KeyTip = "IS"
        rbsButton.Text = oResManager.GetString("SymbolPort")
        rbsButton.CommandParameter = "InsertSymPort"
        rbsButton.Id = "InsertSymPort"
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("InsertConnctionPoint")
        rbsButton.LargeImage = LoadImage("InsertConnctionPoint")
        rbsButton.ShowText = True
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandler
        rbsRowPanel.Items.Add(rbsButton)
        ' The break puts the Terminator button on a second row beneath Symbol Port inside the same
        ' row panel.
        rbsRowPanel.Items.Add(rbsRowBreak)

        'Terminator
        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("TerminatorTitle")
        toolTipForButton.Content = oResManager.GetString("TerminatorContent")
        rbsButton = New RibbonButton
        rbsButton.KeyTip = "IT"
        rbsButton.Text = oResManager.GetString("Terminator")
        rbsButton.CommandParameter = "InsertTerminator"
        rbsButton.Id = "InsertTerminator"
        rbsButton.Size = RibbonItemSize.Standard
        rbsButton.ResizeStyle = RibbonItemResizeStyles.HideText
        rbsButton.Image = LoadImage("InsertTerminator")
        rbsButton.LargeImage = LoadImage("InsertTerminator")
        rbsButton.ShowText = True
        rbsButton.ToolTip = toolTipForButton
        rbsButton.CommandHandler = New AdskCommandHandler
        rbsRowPanel.Items.Add(rbsButton)

        rpsx.Items.Add(rbsRowPanel)

        ' Assigning a new Spacer-style object to the variable leaves the Line-style separators
        ' already in rpsx unchanged.
        separator1 = New RibbonSeparator()
        separator1.SeparatorStyle = RibbonSeparatorStyle.Spacer
        rpsx.Items.Add(separator1)

        toolTipForButton = GetRibbonToolTip()
        toolTipForButton.Title = oResManager.GetString("ConnectionSettingsTitle")
        toolTipForButton.Content = oResManager.GetString("ConnectionSettingsContent")
        rbsButton = New RibbonButton
        ' The localized string goes to Name, while Text gets the fixed English word and the image
        ' is hidden.
        rbsButton.Name = oResManager.GetString("ConnectionSettings")
        rbsButton.CommandParameter = "ConfigCon"
        rbsButton.Id = "ConfigCon"
        rbsButton.ShowImage = False
        rbsButton.Text = "ConnectionSettings"
        rbsButton.CommandHandler = New AdskCommandHandler
        rbsButton.ToolTip = toolTipForButton
        ' This button is not added to rpsx.Items. As the panel source's DialogLauncher it appears
        ' as the panel's launcher control and runs "ConfigCon" through AdskCommandHandler.
        rpsx.DialogLauncher = rbsButton

    End Sub

End Class
