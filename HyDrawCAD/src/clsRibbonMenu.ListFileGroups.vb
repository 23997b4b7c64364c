' Builds several panels of a HyDraw ribbon tab (lists, title block, calculator, collate, export
' and convert) inside a class that implements AutoCAD's IExtensionApplication. Each method takes
' an existing RibbonTab and creates a panel source titled from oResManager. It attaches that
' source to a new RibbonPanel added to the tab, then fills it with buttons whose captions and
' tooltips come from the same resource manager and whose icons come from LoadImage. Every button
' gets an AdskCommandHandler and a CommandParameter string naming its action. Panels appear on the
' tab in the order callers invoke these methods.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Controls
Imports System.Windows
Imports System.Text.RegularExpressions
Imports System.Resources

Partial Public Class clsRibbonMenu
    Implements IExtensionApplication

#Region "List Group"
    ''' <summary>
    ''' Builds the Lists panel. It holds three large buttons (parts, ports, hoses), each in its own
    ''' row panel followed by a spacer. After them comes one row panel with three standard buttons
    ''' (actuation, net, design note) stacked with row breaks, and a closing spacer.
    ''' </summary>
    Private Sub addListGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim ribPaneSrc As Autodesk.Windows.RibbonPanelSource
        Dim ribPanel As RibbonPanel
        Dim ribBtn As RibbonButton
        Dim ribSep As RibbonSeparator
        'List Group
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("Lists")

        ' The panel is added to the tab before its source is filled; items added later to
        ' ribPaneSrc still belong to it because the panel holds that same source object.
        ribPanel = New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)

        'Separator
        ribSep = New RibbonSeparator()
        ' Spacer style gives blank padding rather than a drawn line; this one instance in ribSep
        ' is added again after every group of buttons in the panel.
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        'Parts 
        Dim rowPanel As New RibbonRowPanel
        ' This same row break object is reused later between the stacked standard buttons.
        Dim ribRowbreak As New RibbonRowBreak
        rowPanel.Items.Add(ribRowbreak)

        'label
        rowPanel.GroupName = oResManager.GetString("Lists")

        ' tt is reassigned from GetRibbonToolTip before each button and then given that button's
        ' localized title and body text.
        Dim tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("PartsTitle")
        tt.Content = oResManager.GetString("PartsContent")

        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "BOM"
        ribBtn.Text = oResManager.GetString("Parts")
        ribBtn.Id = "PartsList"
        ' Id and CommandParameter carry the same literal, which bypasses the resource manager, so
        ' it stays identical in every language while Text changes.
        ribBtn.CommandParameter = "PartsList"
        ' Large size with NoResize keeps this button at full size when the ribbon narrows; it is
        ' the only button in the file given both a small Image and a LargeImage.
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribBtn.Image = LoadImage("CreatePartList")
        ribBtn.LargeImage = LoadImage("CreatePartList32")
        ribBtn.ToolTip = tt
        ribBtn.ShowText = True
        ' Every button in this file receives its own new AdskCommandHandler instance rather than a
        ' shared one.
        ribBtn.CommandHandler = New AdskCommandHandler
        ' Vertical orientation places the caption under the large icon.
        ribBtn.Orientation = Controls.Orientation.Vertical
        rowPanel.Items.Add(ribBtn)
        ' The row panel goes into the source first and the spacer after it, producing the button,
        ' gap, button sequence across the panel.
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

        'Ports
        rowPanel = New RibbonRowPanel
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("PortsTitle")
        tt.Content = oResManager.GetString("PortsContent")

        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "POL"
        ribBtn.Text = oResManager.GetString("Ports")
        ribBtn.Id = "PortsList"
        ribBtn.CommandParameter = "PortsList"
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribBtn.LargeImage = LoadImage("CreatePortList")
        ribBtn.ShowText = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

        'Hoses
        rowPanel = New RibbonRowPanel
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("CreateHoseList")
        tt.Content = oResManager.GetString("CreateAHoseListAndDisplayInDrawingOrExportToExcel")

        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "HL"
        ribBtn.Text = oResManager.GetString("Hose")
        ribBtn.Id = "HosesList"
        ribBtn.CommandParameter = "HosesList"
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribBtn.LargeImage = LoadImage("HosesList")
        ribBtn.ShowText = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

        'sol act chart
        rowPanel = New RibbonRowPanel
        tt = GetRibbonToolTip()
        tt.Title = " " + oResManager.GetString("ActuationTitle")
        tt.Content = oResManager.GetString("ActuationContent")

        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "SL"
        ribBtn.Text = oResManager.GetString("Actuation")
        ribBtn.Id = "SolenoidList"
        ribBtn.CommandParameter = "SolenoidList"
        ' Standard size with HideText lets these three smaller buttons drop their captions when
        ' the ribbon runs short of room, while the large buttons above stay fixed.
        ribBtn.Size = RibbonItemSize.Standard
        ribBtn.ResizeStyle = RibbonItemResizeStyles.HideText
        ribBtn.Image = LoadImage("SolenoidList")
        ribBtn.ShowText = True
        ribBtn.ToolTip = tt
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ' The row break ends the current row, so the next button starts a new line; the three
        ' standard buttons therefore stack vertically in one column of this row panel.
        rowPanel.Items.Add(ribRowbreak)

        'net list
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("NetTitle")
        tt.Content = oResManager.GetString("NetContent")
        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "NL"
        ribBtn.Text = oResManager.GetString("Net")
        ribBtn.Id = "NetList"
        ribBtn.CommandParameter = "NetList"
        ribBtn.Size = RibbonItemSize.Standard
        ribBtn.ResizeStyle = RibbonItemResizeStyles.HideText
        ribBtn.Image = LoadImage("CreateNetList")
        ribBtn.ShowText = True
        ribBtn.ToolTip = tt
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        rowPanel.Items.Add(ribRowbreak)

        'design note
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("CreateDesignNoteList")
        tt.Content = oResManager.GetString("CreateADesignNoteListAndDisplayInDrawingOrExportToExcel")
        ribBtn = New RibbonButton()
        ribBtn.KeyTip = "DNL"
        ribBtn.Text = oResManager.GetString("Note")
        ribBtn.Id = "DesignNoteList"
        ribBtn.CommandParameter = "DesignNoteList"
        ribBtn.Size = RibbonItemSize.Standard
        ribBtn.ResizeStyle = RibbonItemResizeStyles.HideText
        ribBtn.Image = LoadImage("DesignNoteList")
        ribBtn.ShowText = True
        ribBtn.ToolTip = tt
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ' A row break also follows the last button, so this column ends with a break like the two
        ' entries above it.
        rowPanel.Items.Add(ribRowbreak)
        ' Only now is the row panel holding all three stacked buttons added to the source, after
        ' which the final spacer closes the panel.
        ribPaneSrc.Items.Add(rowPanel)

        ribPaneSrc.Items.Add(ribSep)
    End Sub
#End Region

#Region "Title Block Group"
    ''' <summary>
    ''' Builds the Title Block panel with two large buttons, insert and edit, each in its own row
    ''' panel and each followed by the shared spacer.
    ''' </summary>
    Private Sub AddTitleBlockGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim ribPaneSrc As RibbonPanelSource
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("TitleBlock")

        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)


        Dim ribSep As New RibbonSeparator
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        Dim rowPanel As RibbonRowPanel
        Dim tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("InsertTitleBlock")
        tt.Content = oResManager.GetString("InsertATitleBlockToTheDrawing")

        rowPanel = New RibbonRowPanel()

        Dim ribBtn As New RibbonButton
        ribBtn.Text = oResManager.GetString("InsertTitleBlockStr")
        ribBtn.KeyTip = "IT"
        ribBtn.Id = "InsertTitleBlock"
        ' Unlike the other buttons, both title block CommandParameters end with a space, so the
        ' string given to the handler differs from the Id.
        ribBtn.CommandParameter = "InsertTitleBlock "
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.LargeImage = LoadImage("InsertTitleBlock")
        ribBtn.ShowText = True
        ' ShowImage is set explicitly here; no ResizeStyle is set for either title block button,
        ' so they keep the ribbon's default resize behaviour.
        ribBtn.ShowImage = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler

        rowPanel.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

        rowPanel = New RibbonRowPanel

        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("EditTitleBlock")
        tt.Content = oResManager.GetString("EditTitleBlockProperties")

        ribBtn = New RibbonButton
        ribBtn.Text = oResManager.GetString("EditBlockStr")
        ribBtn.KeyTip = "ET"
        ribBtn.Id = "EditTitleBlock"
        ribBtn.CommandParameter = "EditTitleBlock "
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.LargeImage = LoadImage("EditTitleBlock")
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler

        rowPanel.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)
    End Sub
#End Region

#Region "Unit Converter"
    ''' <summary>
    ''' Builds the Calculator panel with one large unit converter button. The button is added
    ''' straight to the panel source without a row panel and placed between two uses of the same
    ''' spacer.
    ''' </summary>
    Private Sub addUnitGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim ribPaneSrc As RibbonPanelSource
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("Calculator")

        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)

        Dim ribSep As New RibbonSeparator
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        Dim tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("HydrawUnitConverter")
        ' Title and content read the same resource key, so the tooltip shows the same text in both
        ' places.
        tt.Content = oResManager.GetString("HydrawUnitConverter")

        Dim ribBtn As New RibbonButton
        ribBtn = New RibbonButton
        ' The caption and image keys are the literal UnitConveter and must match the resource
        ' entries character for character for the lookups to succeed.
        ribBtn.Text = oResManager.GetString("UnitConveter")
        ribBtn.KeyTip = "UC"
        ribBtn.Id = "HyDrawUnit"
        ribBtn.CommandParameter = "HyDrawUnit"
        ribBtn.LargeImage = LoadImage("UnitConveter")
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.CommandHandler = New AdskCommandHandler
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.ToolTip = tt
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribPaneSrc.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(ribSep)

    End Sub
#End Region

#Region "Collate Group"
    ''' <summary>
    ''' Builds the Collate panel with two large buttons, linked documents and CAD files, each
    ''' wrapped in its own row panel with a spacer after it.
    ''' </summary>
    Private Sub addFileGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)

        Dim ribPaneSrc As Autodesk.Windows.RibbonPanelSource
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("Collate")

        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)
        'Separator
        Dim ribSep As New RibbonSeparator
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        'Collate linked Documents 
        Dim tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("CollateTitle")
        tt.Content = oResManager.GetString("CollateContent")

        ' rowPanel is inferred as RibbonRowPanel from the New expression, which lets the second
        ' button reuse the variable with a fresh row panel.
        Dim rowPanel = New RibbonRowPanel
        Dim ribBtn As New RibbonButton
        ribBtn.Text = oResManager.GetString("Docs")
        ribBtn.KeyTip = "CD"
        ribBtn.Id = "CollateDocs"
        ribBtn.CommandParameter = "CollateDocs"
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.LargeImage = LoadImage("CollatelinkedDocs_32")
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ' As in the list panel, the row panel and then the spacer are appended so a gap follows
        ' each button.
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

        'Collate CAD Files
        rowPanel = New RibbonRowPanel
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("CADFileTitle")
        tt.Content = oResManager.GetString("CADFileContent")

        ribBtn = New RibbonButton
        ribBtn.Text = oResManager.GetString("CADFile")
        ribBtn.KeyTip = "CAD"
        ribBtn.Id = "CollateCADFiles"
        ribBtn.CommandParameter = "CollateCADFiles"
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.LargeImage = LoadImage("CollateCAD")
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.ToolTip = tt
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.CommandHandler = New AdskCommandHandler
        rowPanel.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(rowPanel)
        ribPaneSrc.Items.Add(ribSep)

    End Sub
#End Region

#Region "Export Tab"
    ''' <summary>
    ''' Builds the Export panel with one large button whose CommandParameter is ExportToMDTools.
    ''' Like the unit converter, it sits directly in the panel source with NoResize, so it keeps its
    ''' full size.
    ''' </summary>
    Private Sub AddExportGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim ribPaneSrc As RibbonPanelSource
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("Export")

        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)

        Dim ribSep As New RibbonSeparator
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        Dim tt = GetRibbonToolTip()
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("ExpMDToolsTitle")
        tt.Content = oResManager.GetString("ExpMDToolsContent")


        Dim ribBtn As New RibbonButton
        ribBtn = New RibbonButton
        ribBtn.Text = oResManager.GetString("MDTools")
        ribBtn.KeyTip = "EM"
        ribBtn.Id = "ExportToMDTools"
        ribBtn.CommandParameter = "ExportToMDTools"
        ribBtn.LargeImage = LoadImage("MDTools")
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.CommandHandler = New AdskCommandHandler
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.ToolTip = tt
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribPaneSrc.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(ribSep)

    End Sub
#End Region

#Region "ConvertToHydraw"
    ''' <summary>
    ''' Builds the Convert panel with one large button whose caption and tooltip title read the same
    ''' resource key; its layout mirrors the export panel.
    ''' </summary>
    Private Sub AddConvertGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim ribPaneSrc As RibbonPanelSource
        ribPaneSrc = New RibbonPanelSource()
        ribPaneSrc.Title = oResManager.GetString("Convert")

        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribPaneSrc
        ribTab.Panels.Add(ribPanel)

        Dim ribSep As New RibbonSeparator
        ribSep.SeparatorStyle = RibbonSeparatorStyle.Spacer
        ribPaneSrc.Items.Add(ribSep)

        Dim tt = GetRibbonToolTip()
        tt = GetRibbonToolTip()
        tt.Title = oResManager.GetString("ConvertToHydraw")
        tt.Content = oResManager.GetString("ConvertAutocadEntitiesToHydrawEntities")

        Dim ribBtn As New RibbonButton
        ribBtn = New RibbonButton
        ribBtn.Text = oResManager.GetString("ConvertToHydraw")
        ribBtn.KeyTip = "EM"
        ribBtn.Id = "ConvertToHydraw"
        ' Id and CommandParameter match the key used for the caption text, but only the caption is
        ' localized; the command string stays fixed.
        ribBtn.CommandParameter = "ConvertToHydraw"
        ribBtn.LargeImage = LoadImage("ConvertToHyDraw")
        ribBtn.Size = RibbonItemSize.Large
        ribBtn.ShowText = True
        ribBtn.ShowImage = True
        ribBtn.CommandHandler = New AdskCommandHandler
        ribBtn.Orientation = Controls.Orientation.Vertical
        ribBtn.ToolTip = tt
        ribBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        ribPaneSrc.Items.Add(ribBtn)
        ribPaneSrc.Items.Add(ribSep)

    End Sub
#End Region

End Class
