' Builds the Help and Setup panels of a ribbon tab and turns named images into WPF bitmaps for
' their buttons. Each panel builder creates a RibbonPanelSource and hangs it on a new RibbonPanel
' added to the tab. It then fills row panels with buttons whose captions and tooltips come from
' oResManager and whose CommandParameter goes to an AdskCommandHandler. Each button gets its
' picture from LoadImage, which picks one of two image sources by name and loads the result
' through a memory stream. Because Panels.Add appends, the panels show on the tab in the order the
' builders are called.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Media


Partial Public Class clsRibbonMenu
    Implements IExtensionApplication

    ''' <summary>
    ''' Adds a Help panel with a drop-down menu button holding two entries, followed by a large
    ''' About button in its own row.
    ''' </summary>
    Private Sub addHelpGroup(ByVal ribTab As RibbonTab)
        Dim ribSourcePanel As New RibbonPanelSource()
        ribSourcePanel.Title = oResManager.GetString("HelpMenu")
        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribSourcePanel
        ' The panel is added to the tab before it has any items; it keeps the same source object,
        ' so items added to ribSourcePanel below still show in this panel.
        ribTab.Panels.Add(ribPanel)
        'Define the first row of the panel
        Dim rRowPanel1 As RibbonRowPanel
        'Declare the first button
        Dim rButton As RibbonMenuItem

        'Define the second row of the panel
        Dim rowBreak1 As RibbonRowBreak
        ' A single line-style separator object is reused for every separator added to this panel.
        Dim separator1 As New RibbonSeparator()
        separator1.SeparatorStyle = RibbonSeparatorStyle.Line

        Dim rTooltip As RibbonToolTip
        rRowPanel1 = New RibbonRowPanel()
        rowBreak1 = New RibbonRowBreak()
        rRowPanel1.GroupName = oResManager.GetString("HelpMenu")

        rTooltip = GetRibbonToolTip()
        rTooltip = GetRibbonToolTip()
        rTooltip.Title = oResManager.GetString("HelpMenu")
        rTooltip.Content = oResManager.GetString("HelpContent")
        ' A RibbonMenuButton opens a drop-down list; each RibbonMenuItem added to its Items
        ' carries its own command parameter and handler.
        Dim rHelpButton As New RibbonMenuButton

        rHelpButton.Text = oResManager.GetString("HelpMenu")
        rHelpButton.KeyTip = "H"
        rHelpButton.Id = "Help_2D"
        rHelpButton.ResizeStyle = RibbonItemResizeStyles.NoResize
        ' "Help_2D" contains none of LoadImage's connection keywords, so the picture comes from
        ' GetImage as an icon.
        rHelpButton.Image = LoadImage("Help_2D")

        rHelpButton.Size = RibbonItemSize.Standard
        rHelpButton.ShowText = True
        rHelpButton.ShowImage = True
        rHelpButton.CommandHandler = New AdskCommandHandler()
        rHelpButton.Orientation = System.Windows.Controls.Orientation.Vertical
        rHelpButton.ToolTip = rTooltip

        rTooltip = GetRibbonToolTip()
        rTooltip.Title = oResManager.GetString("CircuitDiagrams")
        rTooltip.Content = oResManager.GetString("CircuitDiagramsContent")
        ' rButton is reused for each menu entry; each entry needs a new instance, because the
        ' previous one is already in rHelpButton.Items.
        rButton = New RibbonMenuItem()
        rButton = New RibbonMenuItem()
        rButton.Text = "HyDraw"
        rButton.KeyTip = "CD"
        rButton.Id = "_UserManual"
        rButton.CommandParameter = "_UserManual "
        rButton.Size = RibbonItemSize.Standard
        rButton.Image = LoadImage("Help_CD")
        rButton.ShowText = True
        rButton.ShowImage = True
        rButton.ToolTip = rTooltip
        rButton.CommandHandler = New AdskCommandHandler()
        rHelpButton.Items.Add(rButton)

        rTooltip = GetRibbonToolTip()
        rTooltip.Title = oResManager.GetString("TwoDDrafting")
        rTooltip.Content = oResManager.GetString("DDraftingContent")
        rButton = New RibbonMenuItem()
        rButton.Text = oResManager.GetString("TwoDDrafting")
        rButton.KeyTip = "2D"
        rButton.Id = "_Help"
        rButton.CommandParameter = "_Help "
        rButton.Size = RibbonItemSize.Standard
        rButton.Image = LoadImage("Help_2D")
        rButton.ShowText = True
        rButton.ShowImage = True
        rButton.ToolTip = rTooltip
        rButton.CommandHandler = New AdskCommandHandler()
        rHelpButton.Items.Add(rButton)

        ' The menu button is the only item in the first row, so the two menu entries are reachable
        ' only through its drop-down.
        rRowPanel1.Items.Add(rHelpButton)
        ribSourcePanel.Items.Add(rRowPanel1)
        ribSourcePanel.Items.Add(separator1)
        ribSourcePanel.Items.Add(separator1)
        ribSourcePanel.Items.Add(separator1)

        ' A fresh row panel keeps the About button in a separate group from the help menu.
        rRowPanel1 = New RibbonRowPanel()
        Dim rAboutBtn As New RibbonButton

        rTooltip = GetRibbonToolTip()
        rTooltip.Title = oResManager.GetString("AboutHyDrawTitle")
        rTooltip.Content = oResManager.GetString("AboutHyDrawContent")

        rAboutBtn = New RibbonButton
        rAboutBtn.KeyTip = "AH"
        rAboutBtn.Text = oResManager.GetString("AboutHyDraw")
        rAboutBtn.Id = "About"
        ' Large-size buttons show LargeImage, so the image is assigned there rather than to Image.
        rAboutBtn.Size = RibbonItemSize.Large
        rAboutBtn.CommandParameter = "_About"
        rAboutBtn.ResizeStyle = RibbonItemResizeStyles.NoResize
        rAboutBtn.LargeImage = LoadImage("HyDraw")
        rAboutBtn.ShowText = True
        rAboutBtn.ToolTip = rTooltip
        rAboutBtn.Orientation = System.Windows.Controls.Orientation.Vertical
        rAboutBtn.CommandHandler = New AdskCommandHandler()
        rRowPanel1.Items.Add(rAboutBtn)


        ribSourcePanel.Items.Add(rRowPanel1)
        ribSourcePanel.Items.Add(separator1)


    End Sub

    ''' <summary>
    ''' HyDraw Options
    ''' </summary>
    Private Sub addSetupGroup(ByVal ribTab As RibbonTab)
        'Define the ribbon panel
        Dim ribSourcePanel As New RibbonPanelSource()
        ribSourcePanel.Title = oResManager.GetString("Setup")
        Dim ribPanel As New RibbonPanel()
        ribPanel.Source = ribSourcePanel
        ribTab.Panels.Add(ribPanel)

        'Define the second row of the panel
        Dim separator2 As New RibbonSeparator()
        separator2.SeparatorStyle = RibbonSeparatorStyle.Line
        ribSourcePanel.Items.Add(separator2)
        Dim rRowPanel1 As New RibbonRowPanel
        Dim rowBreak3 As New RibbonRowBreak()
        ' The row break goes in before the button, so it is the row's first item.
        rRowPanel1.Items.Add(rowBreak3)
        rRowPanel1.GroupName = oResManager.GetString("Setup")

        Dim rTooltip As RibbonToolTip = GetRibbonToolTip
        rTooltip.Title = oResManager.GetString("Options")
        rTooltip.Content = oResManager.GetString("OptionsContent")
        Dim rOptBtn As New RibbonButton
        rOptBtn = New RibbonButton
        rOptBtn.KeyTip = "OPT"
        rOptBtn.Text = oResManager.GetString("Options")
        rOptBtn.Id = "HyDrawOptions"
        rOptBtn.CommandParameter = "HyDrawOptions"
        rOptBtn.Size = RibbonItemSize.Large
        ' Unlike the NoResize help buttons, this one may be shrunk by the ribbon when the tab runs
        ' short of space.
        rOptBtn.ResizeStyle = RibbonItemResizeStyles.CollapseProgressively
        rOptBtn.LargeImage = LoadImage("Settings")
        rOptBtn.ShowText = True
        rOptBtn.ToolTip = rTooltip
        rOptBtn.Orientation = System.Windows.Controls.Orientation.Vertical
        rOptBtn.CommandHandler = New AdskCommandHandler()
        rRowPanel1.Items.Add(rOptBtn)

        ribSourcePanel.Items.Add(rRowPanel1)
        ribSourcePanel.Items.Add(separator2)

    End Sub

    ''' <summary>
    ''' Returns a BitmapImage built from either a connection bitmap or an icon. The choice depends
    ''' on whether the name contains one of seven case-sensitive substrings. For example, "Settings"
    ''' matches none and goes to GetImage. "TankLine" matches "Tank" and goes to
    ''' GetConnectionButtonImage. "tankline" matches nothing, because Contains compares case by
    ''' case. Or does not short-circuit, so every test runs.
    ''' </summary>
    Private Function LoadImage(ByVal ImageName As String) As Object
        Dim bmpImage As BitmapImage
        Dim memStream As New MemoryStream()
        If ImageName.Contains("Line") Or ImageName.Contains("Pressure") Or ImageName.Contains("Tank") Or ImageName.Contains("Suction") Or ImageName.Contains("Pilot") Or ImageName.Contains("Drain") Or ImageName.Contains("Working") Then
            Dim connImage As System.Drawing.Bitmap = GetConnectionButtonImage(ImageName)
            ' Connection images are written as PNG; icons are saved in their own format by
            ' Icon.Save.
            connImage.Save(memStream, System.Drawing.Imaging.ImageFormat.Png)
        Else
            Dim iconImage As System.Drawing.Icon = GetImage(ImageName)
            iconImage.Save(memStream)
        End If
        ' Writing leaves the stream at its end; without rewinding, the bitmap would read no data.
        memStream.Position = 0
        bmpImage = New BitmapImage()
        bmpImage.BeginInit()
        ' StreamSource must be set between BeginInit and EndInit. The stream is not disposed here
        ' and stays the bitmap's source.
        bmpImage.StreamSource = memStream
        bmpImage.EndInit()
        Return bmpImage
    End Function

End Class
