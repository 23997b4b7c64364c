' Builds four ribbon panels (quote, QM, fluid power tools and setup) onto a ribbon tab that the
' caller passes in. Each method follows the same path: it creates a RibbonPanelSource with a
' localized title from oResManager, wraps it in a RibbonPanel, adds that panel to the tab, and
' then fills the source with buttons, row panels, row breaks and separators. Every button gets its
' tooltip from GetRibbonToolTip, its picture from LoadImage and a new AdskCommandHandler, and it
' carries a CommandParameter string equal to its Id. The order in which a caller invokes these
' methods sets the left-to-right order of the panels on the tab, because each one appends to
' ribTab.Panels.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Windows
Imports System.Windows.Markup
Imports Autodesk.AutoCAD.Interop
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class clsRibbonMenu
    Implements IExtensionApplication


#Region "Quote"
    ''' <summary>
    ''' Adds the quote panel, which holds one large button that requests a quote. The button sits in
    ''' its own row panel, with a line separator before it and after it.
    ''' </summary>
    Private Sub addServicePriceGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)

        ' The panel source owns the item list and the title. The RibbonPanel made below only
        ' points at it, so items added after the panel joins the tab still show up in it.
        Dim rpsWarron As Autodesk.Windows.RibbonPanelSource = New Autodesk.Windows.RibbonPanelSource
        ' Titles, texts and tooltip strings all come from oResManager by key, so the displayed
        ' wording changes with the loaded resources rather than with this code.
        rpsWarron.Title = oResManager.GetString("Quote")

        ' One separator object is created here and added to the item list twice, at the start and
        ' again after the row. The items therefore run separator, row, separator.
        Dim rsprWarron1 As New Autodesk.Windows.RibbonSeparator
        rsprWarron1.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Line
        rpsWarron.Items.Add(rsprWarron1)

        Dim rpWarron As Autodesk.Windows.RibbonPanel = New Autodesk.Windows.RibbonPanel
        rpWarron.Source = rpsWarron
        ribTab.Panels.Add(rpWarron)

        Dim ringottipWarron As Autodesk.Windows.RibbonToolTip = GetRibbonToolTip()

        Dim rrpSendtOffice As Autodesk.Windows.RibbonRowPanel = New Autodesk.Windows.RibbonRowPanel

        ringottipWarron = GetRibbonToolTip()
        ' Each button gets a fresh tooltip object from GetRibbonToolTip, which is then filled with
        ' a title and content drawn from resource keys.
        ringottipWarron.Title = oResManager.GetString("QuoteGenTitle")
        ringottipWarron.Content = oResManager.GetString("QuoteGenContent")
        Dim rbtnRequestQuote As Autodesk.Windows.RibbonButton = New Autodesk.Windows.RibbonButton
        rbtnRequestQuote.Text = oResManager.GetString("QuoteGen")
        ' KeyTip is the letter sequence the ribbon shows for keyboard access when key tips are
        ' turned on. Here it is "RQ".
        rbtnRequestQuote.KeyTip = "RQ"
        rbtnRequestQuote.Size = RibbonItemSize.Large
        ' Id and CommandParameter carry the same string. That gives the command handler a single
        ' name per button to act on.
        rbtnRequestQuote.Id = "RequestQuote"
        rbtnRequestQuote.CommandParameter = ("RequestQuote")
        rbtnRequestQuote.LargeImage = LoadImage("RequestQuotes")
        rbtnRequestQuote.ShowText = True
        rbtnRequestQuote.ShowImage = True
        rbtnRequestQuote.ToolTip = ringottipWarron
        ' NoResize keeps this button at its large size when the ribbon shrinks the panel for lack
        ' of space.
        rbtnRequestQuote.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbtnRequestQuote.Orientation = Controls.Orientation.Vertical
        ' Each button gets its own new AdskCommandHandler instance rather than sharing one.
        rbtnRequestQuote.CommandHandler = New AdskCommandHandler
        rrpSendtOffice.Items.Add(rbtnRequestQuote)
        rpsWarron.Items.Add(rrpSendtOffice)
        rpsWarron.Items.Add(rsprWarron1)

    End Sub

#End Region


    ''' <summary>
    ''' Adds the QM panel. It holds a large submit button, then a grouped row panel with three small
    ''' stacked buttons (check status, purge data and go to), then a separate large settings button.
    ''' Line separators divide these three parts.
    ''' </summary>
    Private Sub addQuickManifoldsGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim rpsQMTab As Autodesk.Windows.RibbonPanelSource = New Autodesk.Windows.RibbonPanelSource
        rpsQMTab.Title = oResManager.GetString("QuickManifoldsMenu")
        Dim rpQMTab As Autodesk.Windows.RibbonPanel = New Autodesk.Windows.RibbonPanel
        rpQMTab.Source = rpsQMTab
        ribTab.Panels.Add(rpQMTab)

        ' This single separator instance is reused for every divider in the panel, so it appears
        ' once at the start and once after each of the three parts.
        Dim rsprSharingNotMenuPrice2 As New Autodesk.Windows.RibbonSeparator
        rsprSharingNotMenuPrice2.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Line
        rpsQMTab.Items.Add(rsprSharingNotMenuPrice2)
        ' The tooltip variable and the button variable are reused for every button in this method.
        ' Each button gets a newly created object before its properties are set, so earlier
        ' buttons keep their own settings.
        Dim ringottipQMTab As Autodesk.Windows.RibbonToolTip = GetRibbonToolTip()

        ringottipQMTab.Title = oResManager.GetString("SubmitCircuit")
        ringottipQMTab.Content = oResManager.GetString("SubmitCircuitContent")
        Dim rbtnRibbonSharingNot As Autodesk.Windows.RibbonButton = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot.Text = oResManager.GetString("SubmitCircuit")
        rbtnRibbonSharingNot.KeyTip = "SC"
        rbtnRibbonSharingNot.Id = "QMSubmitDesign"
        rbtnRibbonSharingNot.CommandParameter = ("QMSubmitDesign")
        rbtnRibbonSharingNot.LargeImage = LoadImage("SubmitToQM")
        rbtnRibbonSharingNot.Size = RibbonItemSize.Large
        rbtnRibbonSharingNot.ShowText = True
        rbtnRibbonSharingNot.ShowImage = True
        rbtnRibbonSharingNot.CommandHandler = New AdskCommandHandler
        rbtnRibbonSharingNot.Orientation = Controls.Orientation.Vertical
        rbtnRibbonSharingNot.ToolTip = ringottipQMTab
        rbtnRibbonSharingNot.ResizeStyle = RibbonItemResizeStyles.NoResize
        ' The submit button goes straight into the panel source rather than into a row panel, so
        ' it stands as its own large column.
        rpsQMTab.Items.Add(rbtnRibbonSharingNot)

        rpsQMTab.Items.Add(rsprSharingNotMenuPrice2)
        ' One RibbonRowBreak instance is placed between the small buttons. Each break starts a new
        ' row inside the row panel, which stacks the standard-size buttons vertically in a single
        ' column.
        Dim BreakQM As New RibbonRowBreak


        Dim rrpSendtOffice = New RibbonRowPanel
        ' GroupName labels the row panel as the QM group. It does not affect which command a
        ' button runs.
        rrpSendtOffice.GroupName = "QM"
        rrpSendtOffice.Items.Add(BreakQM)
        ringottipQMTab = GetRibbonToolTip()
        ringottipQMTab.Title = oResManager.GetString("CheckStatus")
        ringottipQMTab.Content = oResManager.GetString("CheckStatusContent")

        rbtnRibbonSharingNot = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot.KeyTip = "CS"
        rbtnRibbonSharingNot.Text = oResManager.GetString("CheckStatus")
        rbtnRibbonSharingNot.Id = "QMDesignStatus"
        rbtnRibbonSharingNot.CommandParameter = ("QMDesignStatus")
        ' Standard size combined with HideText lets these stacked buttons fall back to showing
        ' only their icon when the panel is narrowed. This differs from the NoResize large
        ' buttons.
        rbtnRibbonSharingNot.Size = RibbonItemSize.Standard
        rbtnRibbonSharingNot.ResizeStyle = RibbonItemResizeStyles.HideText
        ' Standard-size buttons use Image, while the large buttons use LargeImage. Setting the
        ' wrong one leaves the button without a picture at its size.
        rbtnRibbonSharingNot.Image = LoadImage("CheckStatus")
        rbtnRibbonSharingNot.ShowText = True
        rbtnRibbonSharingNot.ShowImage = True
        rbtnRibbonSharingNot.ToolTip = ringottipQMTab
        rbtnRibbonSharingNot.CommandHandler = New AdskCommandHandler
        rrpSendtOffice.Items.Add(rbtnRibbonSharingNot)
        rrpSendtOffice.Items.Add(BreakQM)

        ringottipQMTab = GetRibbonToolTip()
        ringottipQMTab.Title = oResManager.GetString("PurgeQMDataTitle")
        ringottipQMTab.Content = oResManager.GetString("PurgeQMDataContent")

        rbtnRibbonSharingNot = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot.KeyTip = "PD"
        rbtnRibbonSharingNot.Text = oResManager.GetString("PurgeQMData")
        rbtnRibbonSharingNot.Id = "QMPurgeData"
        rbtnRibbonSharingNot.CommandParameter = ("QMPurgeData")
        rbtnRibbonSharingNot.Size = RibbonItemSize.Standard
        rbtnRibbonSharingNot.ResizeStyle = RibbonItemResizeStyles.HideText
        rbtnRibbonSharingNot.Image = LoadImage("PurgeQmData")
        rbtnRibbonSharingNot.ShowText = True
        rbtnRibbonSharingNot.ToolTip = ringottipQMTab
        rbtnRibbonSharingNot.CommandHandler = New AdskCommandHandler
        rrpSendtOffice.Items.Add(rbtnRibbonSharingNot)
        rrpSendtOffice.Items.Add(BreakQM)

        ringottipQMTab = GetRibbonToolTip()
        ringottipQMTab.Title = oResManager.GetString("GoToTitle")
        ' Both the title and the content of this tooltip read the same resource key, so the
        ' tooltip shows the same text twice.
        ringottipQMTab.Content = oResManager.GetString("GoToTitle")
        rbtnRibbonSharingNot = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot.KeyTip = "GO"
        rbtnRibbonSharingNot.Text = oResManager.GetString("GoToMenu")
        rbtnRibbonSharingNot.Id = "QMHome"
        rbtnRibbonSharingNot.CommandParameter = ("QMHome")
        rbtnRibbonSharingNot.Size = RibbonItemSize.Standard
        rbtnRibbonSharingNot.ResizeStyle = RibbonItemResizeStyles.HideText
        rbtnRibbonSharingNot.Image = LoadImage("QMHome")
        rbtnRibbonSharingNot.ShowText = True
        rbtnRibbonSharingNot.ToolTip = ringottipQMTab
        rbtnRibbonSharingNot.CommandHandler = New AdskCommandHandler
        rrpSendtOffice.Items.Add(rbtnRibbonSharingNot)

        ' The row panel is added only after all three buttons and their breaks are in it. The
        ' separator that follows closes off the grouped part.
        rpsQMTab.Items.Add(rrpSendtOffice)
        rpsQMTab.Items.Add(rsprSharingNotMenuPrice2)

        ' The settings button gets a fresh row panel of its own, so it appears as a separate large
        ' column after the grouped small buttons.
        rrpSendtOffice = New RibbonRowPanel
        ringottipQMTab = GetRibbonToolTip()
        ringottipQMTab.Title = oResManager.GetString("Settings")
        ringottipQMTab.Content = oResManager.GetString("Settings")
        rbtnRibbonSharingNot = New Autodesk.Windows.RibbonButton
        rbtnRibbonSharingNot.KeyTip = "ERP"
        rbtnRibbonSharingNot.Text = oResManager.GetString("Settings")
        ' The Id and command parameter here are "CC1", which is not derived from the button text.
        ' Anything that dispatches on this string must use it exactly as written.
        rbtnRibbonSharingNot.Id = "CC1"
        rbtnRibbonSharingNot.CommandParameter = ("CC1")
        rbtnRibbonSharingNot.Size = RibbonItemSize.Large
        rbtnRibbonSharingNot.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbtnRibbonSharingNot.LargeImage = LoadImage("QMSettings")
        rbtnRibbonSharingNot.ToolTip = ringottipQMTab
        rbtnRibbonSharingNot.ShowText = True
        rbtnRibbonSharingNot.CommandHandler = New AdskCommandHandler
        rbtnRibbonSharingNot.Orientation = Controls.Orientation.Vertical
        rrpSendtOffice.Items.Add(rbtnRibbonSharingNot)
        rpsQMTab.Items.Add(rrpSendtOffice)
        rpsQMTab.Items.Add(rsprSharingNotMenuPrice2)

    End Sub

#Region "Fluid Power Tools"

    ''' <summary>
    ''' Adds the fluid power tools panel. It holds a large data access button, then two rows of
    ''' small stacked buttons: subscription information with component data, and terms with contact
    ''' information.
    ''' </summary>
    Private Sub addFluidPowerToolsGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)

        Dim rpsFPT As Autodesk.Windows.RibbonPanelSource = New Autodesk.Windows.RibbonPanelSource
        rpsFPT.Title = oResManager.GetString("FluidPowerTools")

        Dim rpFPT As Autodesk.Windows.RibbonPanel = New Autodesk.Windows.RibbonPanel
        rpFPT.Source = rpsFPT
        ribTab.Panels.Add(rpFPT)

        ' The separator is created here but is first added after the data access row, so this
        ' panel starts without a leading divider.
        Dim rsprFPT As New Autodesk.Windows.RibbonSeparator
        rsprFPT.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Line
        Dim ringottipFPT As Autodesk.Windows.RibbonToolTip = GetRibbonToolTip()
        Dim rbtnFPT As Autodesk.Windows.RibbonButton
        Dim rmbFPT As Autodesk.Windows.RibbonMenuButton
        ' rrbFPT is reused as the break between the two standard buttons in each small-button row.
        ' That stacks each pair vertically.
        Dim rrbFPT As New Autodesk.Windows.RibbonRowBreak
        Dim rrpFPT As New Autodesk.Windows.RibbonRowPanel
        ' The row panel's group name is the same localized string as the panel title.
        rrpFPT.GroupName = oResManager.GetString("FluidPowerTools")

        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("DataAccessTitle")
        ringottipFPT.Content = oResManager.GetString("DataAccessContent")
        rbtnFPT = New Autodesk.Windows.RibbonButton
        rbtnFPT.KeyTip = "DA"
        rbtnFPT.Text = oResManager.GetString("DataAccess")
        rbtnFPT.Id = "FPTDataSetting"
        rbtnFPT.CommandParameter = ("FPTDataSetting")
        rbtnFPT.Size = RibbonItemSize.Large
        rbtnFPT.LargeImage = LoadImage("DataAcessSettings")
        rbtnFPT.ShowText = True
        rbtnFPT.ShowImage = True
        rbtnFPT.ToolTip = ringottipFPT

        rbtnFPT.CommandHandler = New AdskCommandHandler
        rbtnFPT.Orientation = Controls.Orientation.Vertical
        ' The large data access button is wrapped in its own row panel before it is added. The
        ' separator that follows divides it from the stacked rows.
        rrpFPT.Items.Add(rbtnFPT)
        rpsFPT.Items.Add(rrpFPT)
        rpsFPT.Items.Add(rsprFPT)

        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("HelpMenu")
        ringottipFPT.Content = oResManager.GetString("HelpContentFPT")
        rmbFPT = New Autodesk.Windows.RibbonMenuButton
        rmbFPT.Text = oResManager.GetString("HelpMenu")
        rmbFPT.KeyTip = "H"
        rmbFPT.Id = "HelpMenu"
        rmbFPT.Size = RibbonItemSize.Standard
        rmbFPT.ShowImage = True
        rmbFPT.ShowText = True
        rmbFPT.Image = LoadImage("Help_2D")
        rmbFPT.CommandHandler = New AdskCommandHandler
        rmbFPT.Orientation = Controls.Orientation.Vertical
        rmbFPT.ToolTip = ringottipFPT
        ' A fresh row panel is needed at this point. The earlier one is already in the panel
        ' source, and adding more items to it would place them in the data access column.
        rrpFPT = New RibbonRowPanel
        rbtnFPT = New Autodesk.Windows.RibbonButton
        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("SubscriptionIfo")
        ringottipFPT.Content = oResManager.GetString("SubscriptionIfoContent")
        ' The button made just above is replaced here before it is used, so only this instance is
        ' configured and added.
        rbtnFPT = New Autodesk.Windows.RibbonButton
        rbtnFPT.KeyTip = "SI"
        rbtnFPT.Text = oResManager.GetString("SubscriptionIfo")
        rbtnFPT.Id = "FTPSubsInfo"
        rbtnFPT.CommandParameter = ("FTPSubsInfo")
        rbtnFPT.Size = RibbonItemSize.Standard
        rbtnFPT.Image = LoadImage("FPTSubscriptionInfo")
        rbtnFPT.ShowText = True
        rbtnFPT.ShowImage = True
        rbtnFPT.ToolTip = ringottipFPT

        rbtnFPT.CommandHandler = New AdskCommandHandler
        rrpFPT.Items.Add(rbtnFPT)
        rrpFPT.Items.Add(rrbFPT)

        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("ComponentDataAvailable")
        ringottipFPT.Content = oResManager.GetString("ComponentDataAvailableContent")
        rbtnFPT = New Autodesk.Windows.RibbonButton
        rbtnFPT.KeyTip = "CD"
        rbtnFPT.Text = oResManager.GetString("ComponentDataAvailable")
        rbtnFPT.Id = "FPTCompData"
        rbtnFPT.CommandParameter = ("FPTCompData")
        rbtnFPT.Size = RibbonItemSize.Standard
        rbtnFPT.Image = LoadImage("DataLibrary")
        rbtnFPT.ShowText = True
        rbtnFPT.ShowImage = True
        rbtnFPT.ToolTip = ringottipFPT
        rbtnFPT.CommandHandler = New AdskCommandHandler
        rrpFPT.Items.Add(rbtnFPT)
        ' The subscription and component data row is added to the panel source and then followed
        ' by the shared separator.
        rpsFPT.Items.Add(rrpFPT)
        rpsFPT.Items.Add(rsprFPT)

        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("Terms")
        ringottipFPT.Content = oResManager.GetString("Terms")
        ' The terms and contact buttons go into another new row panel, so they form a third
        ' column.
        rrpFPT = New RibbonRowPanel
        rbtnFPT = New Autodesk.Windows.RibbonButton
        rbtnFPT.Text = oResManager.GetString("Terms")
        rbtnFPT.KeyTip = "TC"
        rbtnFPT.Id = "FPTTerms"
        rbtnFPT.CommandParameter = ("FPTTerms")
        rbtnFPT.Size = RibbonItemSize.Standard
        rbtnFPT.Image = LoadImage("TermsOfUsage")
        rbtnFPT.ShowText = True
        rbtnFPT.ShowImage = True
        rbtnFPT.ToolTip = ringottipFPT
        rbtnFPT.CommandHandler = New AdskCommandHandler
        rrpFPT.Items.Add(rbtnFPT)
        rrpFPT.Items.Add(rrbFPT)

        ringottipFPT = GetRibbonToolTip()
        ringottipFPT.Title = oResManager.GetString("ContactInfo")
        ringottipFPT.Content = oResManager.GetString("ContactInfoContent")
        rbtnFPT = New Autodesk.Windows.RibbonButton
        rbtnFPT.KeyTip = "CI"
        rbtnFPT.Text = oResManager.GetString("ContactInfo")
        rbtnFPT.Id = "FPTContact"
        rbtnFPT.CommandParameter = ("FPTContact")
        rbtnFPT.Size = RibbonItemSize.Standard
        rbtnFPT.Image = LoadImage("ContactInfo")
        rbtnFPT.ShowText = True
        rbtnFPT.ShowImage = True
        rbtnFPT.ToolTip = ringottipFPT
        rbtnFPT.CommandHandler = New AdskCommandHandler
        rrpFPT.Items.Add(rbtnFPT)
        ' In this row the separator is added inside the row panel after the contact button. The
        ' row panel is then added to the source, instead of the separator going straight into the
        ' panel source as it does for the earlier rows.
        rrpFPT.Items.Add(rsprFPT)
        rpsFPT.Items.Add(rrpFPT)


    End Sub

#End Region

    ''' <summary>
    ''' Adds the setup panel, which holds a single large button for internet settings. The button is
    ''' wrapped in a row panel between two uses of the same line separator.
    ''' </summary>
    Private Sub addServicesSetupGroup(ByVal ribTab As Autodesk.Windows.RibbonTab)
        Dim rpsSetup As Autodesk.Windows.RibbonPanelSource = New Autodesk.Windows.RibbonPanelSource
        rpsSetup.Title = oResManager.GetString("Setup")
        Dim rpSetup As Autodesk.Windows.RibbonPanel = New Autodesk.Windows.RibbonPanel
        rpSetup.Source = rpsSetup
        ribTab.Panels.Add(rpSetup)
        Dim sprSetup As New Autodesk.Windows.RibbonSeparator
        sprSetup.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Line
        rpsSetup.Items.Add(sprSetup)
        Dim rrpInternetSettings As Autodesk.Windows.RibbonRowPanel = New Autodesk.Windows.RibbonRowPanel
        ' The tooltip returned here is replaced on the next line by another call to
        ' GetRibbonToolTip, and only that second object is filled and attached to the button.
        Dim ringottipSetup As Autodesk.Windows.RibbonToolTip = GetRibbonToolTip()
        ringottipSetup = GetRibbonToolTip()
        ringottipSetup.Title = oResManager.GetString("InternetSettingsTitle")
        ringottipSetup.Content = oResManager.GetString("InternetSettingsContent")
        Dim rbtnInternetSetting As Autodesk.Windows.RibbonButton = New Autodesk.Windows.RibbonButton
        rbtnInternetSetting.KeyTip = "IS"
        rbtnInternetSetting.Text = oResManager.GetString("InternetSettingsRibbon")
        rbtnInternetSetting.Id = "InternetSettings"
        rbtnInternetSetting.CommandParameter = ("InternetSettings")
        rbtnInternetSetting.Size = RibbonItemSize.Large
        ' NoResize keeps this large button at full size when the ribbon runs short of space, like
        ' the other large buttons in this class.
        rbtnInternetSetting.ResizeStyle = RibbonItemResizeStyles.NoResize
        rbtnInternetSetting.LargeImage = LoadImage("QMConnectionSettings")
        rbtnInternetSetting.ShowText = True
        rbtnInternetSetting.ShowImage = True
        rbtnInternetSetting.ToolTip = ringottipSetup
        rbtnInternetSetting.Orientation = Controls.Orientation.Vertical
        rbtnInternetSetting.CommandHandler = New AdskCommandHandler
        rrpInternetSettings.Items.Add(rbtnInternetSetting)
        rpsSetup.Items.Add(rrpInternetSettings)
        rpsSetup.Items.Add(sprSetup)
    End Sub

End Class
