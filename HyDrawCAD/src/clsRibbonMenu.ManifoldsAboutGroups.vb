' Adds two panels to a ribbon tab that the caller supplies: a manifold panel with four command
' buttons and an About panel with one button. Both methods use the same order. Each creates a
' panel source, attaches it to a new panel and adds the panel to the tab. It then fills the source
' with spacers, buttons and row panels. Each button gets a tooltip from GetRibbonToolTip, an icon
' from LoadImage, a new AdskCommandHandler and a CommandParameter string that is passed along for
' that handler.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports adWin = Autodesk.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class clsRibbonMenu
    Implements IExtensionApplication

#Region "ralvoVik Managold"
    ''' <summary>
    ''' Builds the ralvoVikManifolds panel: one large Submit Circuit button, then a row panel stacking
    ''' Check Status, Purge Data and Go to beside it.
    ''' </summary>
    Private Sub addeFASTGroup(ByVal ribTab As RibbonTab)

        Dim oRibPanSrc As New RibbonPanelSource()
        Dim oRibbonRowPanel As RibbonRowPanel
        Dim oRibbonButtonNew As RibbonButton
        Dim oRibPan As RibbonPanel
        Dim oRibRowBreak As RibbonRowBreak
        Dim oRibbonsepa As RibbonSeparator
        Dim oRibTooltip As RibbonToolTip

        oRibPanSrc.Title = "ralvoVikManifolds"
        oRibPan = New RibbonPanel()
        oRibPan.Source = oRibPanSrc

        ' The panel is added to the tab before it has any items. Because the panel displays its
        ' source, items added to oRibPanSrc afterwards still appear in it.
        ribTab.Panels.Add(oRibPan)

        oRibbonsepa = New RibbonSeparator
        ' The spacer style leaves blank space instead of drawing a line. This one object pads the
        ' left edge, and it is added again after the large button and after the row panel.
        oRibbonsepa.SeparatorStyle = RibbonSeparatorStyle.Spacer
        oRibPanSrc.Items.Add(oRibbonsepa)

        'Submit Circuit 
        oRibTooltip = GetRibbonToolTip()
        oRibTooltip.Title = "Submit Circuit"
        oRibTooltip.Content = "Submit to ralvoVikManifolds.com for automated manifold design."


        oRibbonButtonNew = New RibbonButton()
        oRibbonButtonNew = New RibbonButton()
        oRibbonButtonNew.Text = "Submit Circuit"
        oRibbonButtonNew.KeyTip = "SC"
        ' The CommandParameter is the value carried to the command handler, so it must match what
        ' that handler expects. Text is display only and can be relabelled without changing the
        ' action.
        oRibbonButtonNew.CommandParameter = "CC1"
        oRibbonButtonNew.LargeImage = LoadImage("SubmitToQM")
        ' Large size with vertical orientation uses LargeImage and puts the caption under the
        ' icon, so this button fills the panel height beside the stacked row panel.
        oRibbonButtonNew.Size = RibbonItemSize.Large
        oRibbonButtonNew.ShowText = True
        oRibbonButtonNew.ShowImage = True
        oRibbonButtonNew.CommandHandler = New AdskCommandHandler()
        oRibbonButtonNew.Orientation = System.Windows.Controls.Orientation.Vertical
        oRibbonButtonNew.ToolTip = oRibTooltip
        oRibbonButtonNew.ResizeStyle = RibbonItemResizeStyles.Default

        oRibPanSrc.Items.Add(oRibbonButtonNew)

        oRibPanSrc.Items.Add(oRibbonsepa)

        oRibRowBreak = New RibbonRowBreak()

        ' A row panel lays its items out left to right until a RibbonRowBreak. The breaks added
        ' between buttons therefore stack Check Status, Purge Data and Go to as three rows.
        oRibbonRowPanel = New RibbonRowPanel()

        oRibbonRowPanel.GroupName = "ralvoVik"
        'Row1
        oRibbonRowPanel.Items.Add(oRibRowBreak)
        'Check Status
        oRibTooltip = GetRibbonToolTip()
        oRibTooltip.Title = "Check Status"
        oRibTooltip.Content = "Check manifold design status, and revise input to ralvoVikManifolds.com"

        oRibbonButtonNew = New RibbonButton()
        ' The KeyTip letters are the keyboard shortcut shown when the ribbon's key tips are turned
        ' on.
        oRibbonButtonNew.KeyTip = "CSeFAST"
        oRibbonButtonNew.Text = "Check Status"
        oRibbonButtonNew.CommandParameter = "CC2"
        oRibbonButtonNew.Size = RibbonItemSize.Standard
        ' Standard size with ResizeWidth lets the ribbon narrow these stacked buttons when the tab
        ' runs short of room, while the large button keeps Default sizing.
        oRibbonButtonNew.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        oRibbonButtonNew.Image = LoadImage("CheckStatus")

        oRibbonButtonNew.ShowText = True
        oRibbonButtonNew.ShowImage = True
        oRibbonButtonNew.ToolTip = oRibTooltip
        oRibbonButtonNew.CommandHandler = New AdskCommandHandler()
        oRibbonRowPanel.Items.Add(oRibbonButtonNew)
        ' The same break object is added after each button except the last, so no empty row
        ' follows Go to.
        oRibbonRowPanel.Items.Add(oRibRowBreak)

        'Purge ralvoVik Data
        oRibTooltip = GetRibbonToolTip()
        oRibTooltip.Title = "Purge ralvoVikManifolds data"
        oRibTooltip.Content = "Purge ralvoVikManifolds data from the drawing."

        oRibbonButtonNew = New RibbonButton()
        oRibbonButtonNew.KeyTip = "PDeFAST"
        oRibbonButtonNew.Text = "Purge Data"
        oRibbonButtonNew.CommandParameter = "ralvoVikPurgeData"
        oRibbonButtonNew.Size = RibbonItemSize.Standard
        oRibbonButtonNew.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        oRibbonButtonNew.Image = LoadImage("PurgeQmData")
        oRibbonButtonNew.ShowText = True
        oRibbonButtonNew.ToolTip = oRibTooltip
        oRibbonButtonNew.CommandHandler = New AdskCommandHandler()
        oRibbonRowPanel.Items.Add(oRibbonButtonNew)
        oRibbonRowPanel.Items.Add(oRibRowBreak)

        'Go to 
        oRibTooltip = GetRibbonToolTip()
        oRibTooltip.Title = "Go to ralvoVikManifolds.com"
        oRibTooltip.Content = "Go to ralvoVikManifolds.com"

        oRibbonButtonNew = New RibbonButton()
        oRibbonButtonNew.KeyTip = "GOeFAST"
        oRibbonButtonNew.Text = "Go to..."
        oRibbonButtonNew.CommandParameter = "CC3"
        oRibbonButtonNew.Size = RibbonItemSize.Standard
        oRibbonButtonNew.ResizeStyle = RibbonItemResizeStyles.ResizeWidth
        oRibbonButtonNew.Image = LoadImage("ralvoVikHome")
        oRibbonButtonNew.ShowText = True
        oRibbonButtonNew.ToolTip = oRibTooltip
        oRibbonButtonNew.CommandHandler = New AdskCommandHandler()
        oRibbonRowPanel.Items.Add(oRibbonButtonNew)

        ' The row panel joins the panel source only after all three buttons are in it, which
        ' places the stack to the right of the large button and its spacer.
        oRibPanSrc.Items.Add(oRibbonRowPanel)

        oRibPanSrc.Items.Add(oRibbonsepa)

    End Sub

    ''' <summary>
    ''' Add the About Group in the ribbon
    ''' </summary>
    ''' <param name="ribTab">The Ribbon tab</param>
    Private Sub addRALVOVIKAbout(ByVal ribTab As RibbonTab)
        Dim oRibPanSrc As New RibbonPanelSource()
        Dim oRibbonRowPanel As RibbonRowPanel
        Dim oRibbonButtonNew As RibbonButton
        Dim oRibPan As RibbonPanel
        Dim oRibbonsepa As RibbonSeparator
        Dim oRibTooltip As RibbonToolTip

        ' The panel title is read from the resource manager under the key "About", so it follows
        ' the loaded resources instead of being fixed text like the manifold panel's title.
        oRibPanSrc.Title = oResManager.GetString("About")
        oRibPan = New RibbonPanel()

        oRibPan.Source = oRibPanSrc
        ribTab.Panels.Add(oRibPan)

        oRibbonsepa = New RibbonSeparator
        oRibbonsepa.SeparatorStyle = RibbonSeparatorStyle.Spacer
        oRibPanSrc.Items.Add(oRibbonsepa)

        ' The row panel holds a single large button, so it needs no row breaks.
        oRibbonRowPanel = New RibbonRowPanel()

        oRibTooltip = GetRibbonToolTip()
        oRibTooltip.Title = "About ralvoVikManifolds Add-In."
        oRibTooltip.Content = "About ralvoVikManifolds Add-In."

        oRibbonButtonNew = New RibbonButton()
        oRibbonButtonNew.KeyTip = "AB"
        oRibbonButtonNew.Text = "About"
        oRibbonButtonNew.CommandParameter = "CC4"
        oRibbonButtonNew.Size = RibbonItemSize.Large
        oRibbonButtonNew.ResizeStyle = RibbonItemResizeStyles.Default
        oRibbonButtonNew.LargeImage = LoadImage("Help_2D")
        oRibbonButtonNew.ShowText = True
        oRibbonButtonNew.ShowImage = True
        oRibbonButtonNew.ToolTip = oRibTooltip
        oRibbonButtonNew.Orientation = System.Windows.Controls.Orientation.Vertical
        oRibbonButtonNew.CommandHandler = New AdskCommandHandler()
        oRibbonRowPanel.Items.Add(oRibbonButtonNew)

        oRibPanSrc.Items.Add(oRibbonRowPanel)

        ' A trailing spacer gives this panel the same right-hand padding as the manifold panel.
        oRibPanSrc.Items.Add(oRibbonsepa)
    End Sub
#End Region

End Class
