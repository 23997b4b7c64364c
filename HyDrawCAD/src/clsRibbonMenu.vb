' Builds and maintains the HyDraw tabs on the AutoCAD ribbon as an extension application that
' AutoCAD loads. Initialize either waits for the first Idle event on which the ribbon exists or
' runs SetUINEvents at once. SetUINEvents reads the active drawing's settings, creates any missing
' tabs, hooks workspace and customization events so the tabs are recreated, and loads companion
' add-in DLLs. The fields asdoc and DrgSetting are set during setup and read later by
' LoadSettings, and the licence object checked here is checked back in by Terminate.
' RefreshRibbonMenu reloads connection-line images and rebuilds the custom connection drop-down
' from the connection configuration.
Imports System.Linq
Imports System.Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Controls
Imports System.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Windows
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Math

Imports adWin = Autodesk.Windows

Imports HyDrawCAD900_Utility
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class clsRibbonMenu
    Implements IExtensionApplication

#Region "'FIELDS'"

    Friend Const AutoConnectUID As String = "FB8A80FE-CD20-4987-A83C-09712A4EEE76"
    Private HyDrawEHandler As HyDrawEventHandler
    Private asdoc As Autodesk.AutoCAD.ApplicationServices.Document
    Private DrgSetting As HyDrawCAD900_Utility.Settings
    Private Const strXDataAppName As String = "VESTHyDraw"
    Private Const BalloonXdataAppName As String = "HyDrawBalloon"
    ''' <summary>
    ''' Guards MigrateSettingsForFirstTime so the registry check runs at most once per instance,
    ''' even though CreateRibbon calls it on every workspace change.
    ''' </summary>
    Private MigrationChecked As Boolean = False
#End Region

#Region " 'INTERFACE IMPLEMENTATION' "

    ''' <summary>
    ''' If this loads before the ribbon exists, setup waits for an Idle event on which the ribbon is
    ''' available; otherwise the resource manager is created and setup runs immediately.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        If ComponentManager.Ribbon Is Nothing Then
            AddHandler acApp.Idle, AddressOf ApplicationsIdle
        Else
            oResManager = New VestLocalization.ResManager
            If Not acApp.DocumentManager.MdiActiveDocument Is Nothing Then
                SetUINEvents()
            Else
                SetUINEvents()
            End If
        End If

        ' PushDbmod saves the DBMOD state and PopDbmod restores it, so setting the system
        ' variables below does not mark the open drawing as modified.
        If Not acApp.DocumentManager.MdiActiveDocument Is Nothing Then
            acApp.DocumentManager.MdiActiveDocument.PushDbmod()

            ' A failure to set this variable is ignored so the remaining settings still apply.
            Try
                acApp.SetSystemVariable("NAVVCUBEDISPLAY", 1)
            Catch

            End Try

            Try
                acApp.SetSystemVariable("COLORTHEME", 1)
            Catch

            End Try

            acApp.SetSystemVariable("VPCONTROL", 0)

            acApp.DocumentManager.MdiActiveDocument.PopDbmod()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every Idle event until the ribbon exists, then detaches itself so setup happens
    ''' once.
    ''' </summary>
    Private Sub ApplicationsIdle(ByVal sender As Object, ByVal e As EventArgs)
        If Not ComponentManager.Ribbon Is Nothing Then
            RemoveHandler acApp.Idle, AddressOf ApplicationsIdle
            ribCntrl = ComponentManager.Ribbon()
            SetUINEvents()
        End If
    End Sub

    ''' <summary>
    ''' Settings are read from the active drawing before CreateRibbon and LoadSettings run, because
    ''' LoadSettings reads DrgSetting and asdoc to decide which palettes to open; with no active
    ''' document both stay unset and the startup commands are skipped.
    ''' </summary>
    Private Sub SetUINEvents()
        Try
            If Not acApp.DocumentManager.MdiActiveDocument Is Nothing Then
                acApp.DocumentManager.MdiActiveDocument.PushDbmod()
                asdoc = acApp.DocumentManager.MdiActiveDocument
                DrgSetting = CUtility.ReadData(asdoc)
                IsmanualConn = DrgSetting.IsManualConnection
            End If

            CreateRibbon()

            ' These handlers make the HyDraw tabs get recreated after a workspace switch or after
            ' the customization editor closes.
            AddHandler acApp.SystemVariableChanged, AddressOf TrapWSCurrentChange
            AddHandler Autodesk.AutoCAD.ApplicationServices.Application.EndCustomizationMode, AddressOf Trapcustomization
            HyDrawEHandler = New HyDrawEventHandler()
            LoadSettings()
            acApp.DocumentManager.MdiActiveDocument.PopDbmod()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Performs the same deferred setup as ApplicationsIdle, triggered by ribbon item
    ''' initialization, and detaches itself on the first call that finds a ribbon.
    ''' </summary>
    Private Sub ComponentManager_ItemInitialized(ByVal sender As Object, ByVal e As RibbonItemEventArgs)
        If Not ComponentManager.Ribbon Is Nothing Then
            RemoveHandler ComponentManager.ItemInitialized, AddressOf ComponentManager_ItemInitialized
            ribCntrl = ComponentManager.Ribbon()
            SetUINEvents()
        End If
    End Sub

    ''' <summary>
    ''' Each add-in DLL sits beside this assembly and is loaded in its own Try, so one missing or
    ''' failing module does not stop the others from loading; IsLoaded prevents loading a module
    ''' twice.
    ''' </summary>
    Private Sub LoadSettings()
        Dim ModulePath As String = My.Application.Info.DirectoryPath & "\"
        Try
            If (Not ExtensionLoader.IsLoaded(ModulePath & "HyDrawCAD PropertyManager.dll")) Then ExtensionLoader.Load(ModulePath & "HyDrawCAD PropertyManager.dll")
        Catch

        End Try

        Try
            If (Not ExtensionLoader.IsLoaded(ModulePath & "HyDrawCAD LibraryExplorer.dll")) Then ExtensionLoader.Load(ModulePath & "HyDrawCAD LibraryExplorer.dll")
        Catch

        End Try
        Try
            If (Not ExtensionLoader.IsLoaded(ModulePath & "HyDrawCAD Connections.dll")) Then ExtensionLoader.Load(ModulePath & "HyDrawCAD Connections.dll")
        Catch

        End Try

        Try
            If (Not ExtensionLoader.IsLoaded(ModulePath & "HyDrawCAD DesignNote.dll")) Then ExtensionLoader.Load(ModulePath & "HyDrawCAD DesignNote.dll")
        Catch

        End Try
        Try
            If Not asdoc Is Nothing Then
                Dim sstr As String = String.Empty
                ' The palettes open at startup only with a valid licence and only when the drawing
                ' settings ask for them.
                If OLicenseCheck.CheckLicenseOnCommandRun(sstr) Then

                    If DrgSetting.PropertyManagerLoadAtStartup Then
                        ' The two Chr(3) characters act as Ctrl+C to cancel any running command,
                        ' and the trailing space ends the command name the way Enter would.
                        asdoc.SendStringToExecute(Chr(3) & Chr(3) & "PropertyManager ", True, False, False)
                    End If

                    If DrgSetting.ExplorerLoadAtStartup Then
                        asdoc.SendStringToExecute(Chr(3) & Chr(3) & "Libraryexplorer ", True, False, False)
                    End If

                End If

            End If


        Catch

        End Try
    End Sub

#End Region

#Region " 'MIDB'  "
    ''' <summary>
    ''' Each fixed connection button is found by its ribbon Id and its image is reloaded; if
    ''' FindItem returns Nothing, the exception lands in the Catch and the later refresh steps are
    ''' skipped.
    ''' </summary>
    Public Sub RefreshRibbonMenu()
        Try
            Dim RibItem As RibbonItem
            RibItem = ribCntrl.FindItem("645B513D-6606-4FA0-8CF8-83BFBA7485B1") 'Pressure
            RibItem.Image = LoadImage("Pressure")

            RibItem = ribCntrl.FindItem("1CE26D91-9A1E-43A5-B6E0-AC4A854CA028") 'Tank
            RibItem.Image = LoadImage("Tank")

            RibItem = ribCntrl.FindItem("7EA4DAA5-7C75-46A9-A9A8-AFFD5055CA7D") 'Suction
            RibItem.Image = LoadImage("Suction")

            RibItem = ribCntrl.FindItem("D52AC9BB-3B0B-462C-9271-A80616D02E9C") 'Pilot
            RibItem.Image = LoadImage("Pilot")

            RibItem = ribCntrl.FindItem("FB8AC9E4-C9F0-4C87-8625-BBF0360A90C0") 'Drain
            RibItem.Image = LoadImage("Drain")

            RibItem = ribCntrl.FindItem("B3FAD318-5747-4745-AA5F-9FCCC49B625D") 'Working
            RibItem.Image = LoadImage("Working")

            RibItem = ribCntrl.FindItem("AC9E0AC2-4D96-47B9-9FF2-D1C98A6457A1") 'LineDefault
            RibItem.Image = LoadImage("Line1")

            ' The default line button's tooltip is built from the current caption of the line
            ' named Line1, so a renamed line shows its new name.
            Dim strCaption As String = GetUpdateLineCaption("Line1")

            RibItem.ToolTip.Title = oResManager.GetString("CustomConnectionLine") & strCaption
            RibItem.ToolTip.Content = oResManager.GetString("InsertCustomConnectionLine") & strCaption & "."

            Dim MoreConnecLines As RibbonMenuButton
            ' The same Id is fetched again as a RibbonMenuButton because the default line button
            ' also hosts the drop-down of extra connection lines.
            MoreConnecLines = ribCntrl.FindItem("AC9E0AC2-4D96-47B9-9FF2-D1C98A6457A1")
            UpdateConnectionLines(MoreConnecLines)

            '----Refresh to Library Explorer ---------'
            JalmeLia.VESTCommands.UpdateLibraryExplorer(True)

            ' Re-captures the active document, which may differ from the one seen at setup.
            asdoc = acApp.DocumentManager.MdiActiveDocument

            RibItem = Nothing

        Catch ex As System.Exception

        End Try

    End Sub

#End Region

#Region " 'FUNCTIONS OF INTERFACE IMPLEMENTATION' "

    ''' <summary>
    ''' Rebuilds the drop-down from scratch: existing items are removed from the end backwards so
    ''' each removal does not shift the indexes still to be visited, then one menu item is added per
    ''' configured connection type.
    ''' </summary>
    Private Sub UpdateConnectionLines(ByRef MoreConDropDown As RibbonMenuButton)
        Dim index As Integer
        For index = (MoreConDropDown.Items.Count - 1) To 0 Step -1
            MoreConDropDown.Items.RemoveAt(index)
        Next index
        Try
            Dim objConnectionConfig As New HyDrawCAD900_Utility.ConnectionConfig()
            Dim ToolTip As RibbonToolTip = Me.GetRibbonToolTip()
            Dim cnects As HyDrawCAD900_Utility.ConnectionConfig.Connections = objConnectionConfig.ConnectionLines()
            If cnects.ConnectionTypes.Count > 0 Then
                ' Entries before index 6 are not added. For example, with nine connection types,
                ' indexes 6, 7 and 8 become items with key tips L2, L3 and L4.
                For i As Integer = 6 To (cnects.ConnectionTypes.Count - 1)
                    Dim Caption As String = cnects.ConnectionTypes(i).ConnectionTypeName
                    Dim strSysName As String = cnects.ConnectionTypes(i).InternalName
                    Dim RConnection As New adWin.RibbonMenuItem
                    Dim strCaption As String = GetUpdateLineCaption(Caption)
                    ' Each item gets a new tooltip, since a tooltip object carries its own title
                    ' and content.
                    ToolTip = GetRibbonToolTip()
                    ToolTip.Title = oResManager.GetString("CustomConnTitle") & strCaption
                    ToolTip.Content = oResManager.GetString("CustomConnContent") & strCaption & "."
                    ' The internal name serves as both the item Id and the image key, while Tag
                    ' and CommandParameter mark the item as a custom line.
                    RConnection.Id = strSysName
                    RConnection.Text = strCaption
                    RConnection.KeyTip = "L" & (i - 4)
                    RConnection.CommandParameter = "CustomLine "
                    RConnection.Size = RibbonItemSize.Standard
                    RConnection.Image = LoadImage(RConnection.Id)
                    RConnection.ShowText = False
                    RConnection.ShowImage = True
                    RConnection.ToolTip = ToolTip
                    RConnection.Tag = "CustomLine"
                    MoreConDropDown.Items.Add(RConnection)
                Next
            End If
            cnects = Nothing

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Finds the item whose Id equals str, refreshes its caption, image and tooltip in place and
    ''' returns True; if no item matches it returns False and leaves the drop-down unchanged.
    ''' </summary>
    Private Function IsLineContain(ByVal str As String, ByRef MoreConDropDown As RibbonMenuButton) As Boolean
        For i As Integer = 0 To MoreConDropDown.Items.Count - 1 Step 1
            If (str = MoreConDropDown.Items.Item(i).Id) Then
                MoreConDropDown.Items.Item(i).Text = GetUpdateLineCaption(MoreConDropDown.Items.Item(i).Id)
                MoreConDropDown.Items.Item(i).Image = LoadImage(MoreConDropDown.Items.Item(i).Id)

                MoreConDropDown.Items.Item(i).ToolTip.Title = oResManager.GetString("CustomConnectionLine") & MoreConDropDown.Items.Item(i).Id
                MoreConDropDown.Items.Item(i).ToolTip.Content = oResManager.GetString("InsertCustomConnectionLine") & MoreConDropDown.Items.Item(i).Id & "."

                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Drops the references held since setup and checks the licence back in; any exception from the
    ''' check-in is ignored during shutdown.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
        DrgSetting = Nothing
        HyDrawEHandler = Nothing
        Try
            Dim spr As String = String.Empty
            If Not OLicenseCheck.LicenseCheckIn() Then
                Exit Sub
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' CreateRibbon adds only the tabs that are missing, so repeated workspace changes do not
    ''' duplicate them.
    ''' </summary>
    Private Sub TrapWSCurrentChange(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)
        If e.Name.Equals("WSCURRENT") Then
            CreateRibbon()
        End If

    End Sub

    ''' <summary>
    ''' The ribbon is rebuilt on the next Idle event rather than inside the customization event
    ''' itself.
    ''' </summary>
    Private Sub Trapcustomization(ByVal sender As Object, ByVal e As EventArgs)
        AddHandler acApp.Idle, AddressOf AppIsIdle
    End Sub

    Private Sub AppIsIdle(ByVal sender As Object, ByVal e As EventArgs)
        ' Detaching first means the rebuild happens once each time customization ends.
        RemoveHandler acApp.Idle, AddressOf AppIsIdle
        CreateRibbon()
    End Sub

    ''' <summary>
    ''' Ids are compared case-insensitively, so HyDrawHome and hydrawhome count as the same tab.
    ''' </summary>
    Private Function TabExist(ByVal ID As String) As Boolean
        For Each T As adWin.RibbonTab In ribCntrl.Tabs
            If (T.Id.ToLower() = ID.ToLower()) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Migrates only when the installation is flagged as new and not yet migrated, then clears the
    ''' new-installation flag so later sessions skip the step.
    ''' </summary>
    Private Sub MigrateSettingsForFirstTime()
        If MigrationChecked Then
            Exit Sub
        End If
        ' Set before the Try so a failure here is not retried in this session.
        MigrationChecked = True
        Try
            Dim RPath As String = "HKEY_LOCAL_MACHINE\Software\VEST\HyDraw\R900\HyDraw-F001:409"
            Dim IsFirstInstallation As String = My.Computer.Registry.GetValue(RPath & "\HyDrawVariable", "IsNewInstallation", Nothing)
            ' A missing registry value comes back as Nothing, which the VB = operator treats as
            ' equal to String.Empty, so the second key is also tried in that case.
            If (IsFirstInstallation = String.Empty) Then
                RPath = "HKEY_LOCAL_MACHINE\Software\VEST\HyDraw\R900\HyDraw-F001:410"
                IsFirstInstallation = My.Computer.Registry.GetValue(RPath & "\HyDrawVariable", "IsNewInstallation", Nothing)
            End If
            ' The comparison is case-insensitive, so True, TRUE and true all match.
            If (IsFirstInstallation.ToUpper() = "True".ToUpper()) Then
                Dim IsMigrated As String = My.Computer.Registry.GetValue(RPath & "\HyDrawVariable", "IsMigrated", Nothing)
                If (IsMigrated.ToUpper() = "False".ToUpper()) Then
                    Dim objMigrationClass As New HyDrawCAD_MigrateSettings.ClsMigration()
                    If (objMigrationClass.IsPreviousCADVersionAvailable()) Then
                        objMigrationClass.MigrateSettings(True)
                    End If
                End If
                Try
                    ' Writing False here is what makes this a one-time step across sessions.
                    My.Computer.Registry.SetValue(RPath & "\HyDrawVariable", "IsNewInstallation", "False")
                Catch exx As Autodesk.AutoCAD.Runtime.Exception
                    Exit Sub
                End Try
            End If
        Catch

        End Try
    End Sub

#End Region

#Region " 'CREATE RIBBON' "

    ''' <summary>
    ''' Creates only the tabs that do not exist yet. Home, System and Services go to positions 0–2,
    ''' and Help goes at the end. The licence check runs on every call, including each workspace
    ''' change; migration is tried once per session.
    ''' </summary>
    Private Sub CreateRibbon()
        ' Stays Nothing unless the Home tab is created in this call, so the activation below
        ' applies only to a freshly built tab.
        Dim ribTabVestHome As RibbonTab = Nothing
        If Not TabExist("HyDrawHome") Then
            ribTabVestHome = New RibbonTab
            ribTabVestHome.Title = oResManager.GetString("Circuit")
            ribTabVestHome.Id = "HyDrawHome"
            ribTabVestHome.Name = "HyDrawHome"
            ribCntrl.Tabs.Insert(0, ribTabVestHome)
            ribTabVestHome.KeyTip = "HC"

            addInsertGroup(ribTabVestHome)
            addModifyConnectionGroup(ribTabVestHome)
            addModifySymbolsGroup(ribTabVestHome)
            addAlignGroup(ribTabVestHome)
            addPropertiesGroup(ribTabVestHome)
            addSetupGroup(ribTabVestHome)

        End If

        If Not TabExist("HyDrawSystem") Then
            Dim ribTabVestSystem As RibbonTab = New RibbonTab
            ribTabVestSystem.Title = oResManager.GetString("System")
            ribTabVestSystem.Id = "HyDrawSystem"
            ribTabVestSystem.Name = "HyDrawSystem"
            ribTabVestSystem.KeyTip = "HS"
            ribCntrl.Tabs.Insert(1, ribTabVestSystem)

            addPropertyTextGroup(ribTabVestSystem)
            AddShowHideGroup(ribTabVestSystem)
            addIDGroup(ribTabVestSystem)
            addListGroup(ribTabVestSystem)
            addFileGroup(ribTabVestSystem)
            AddExportGroup(ribTabVestSystem)
            AddConvertGroup(ribTabVestSystem)
            AddTitleBlockGroup(ribTabVestSystem)
            addUnitGroup(ribTabVestSystem)

        End If

        If Not TabExist("HyDrawServices") Then
            Dim ribTabHyDrawServices As RibbonTab = New RibbonTab
            ribTabHyDrawServices.Title = oResManager.GetString("RibbonServices")
            ribTabHyDrawServices.Id = "HyDrawServices"
            ribTabHyDrawServices.Name = "HyDrawServices"
            ribTabHyDrawServices.KeyTip = "S"

            ribCntrl.Tabs.Insert(2, ribTabHyDrawServices)

            addFluidPowerToolsGroup(ribTabHyDrawServices)
            addServicesSetupGroup(ribTabHyDrawServices)

        End If

        If Not TabExist("HyDrawHelp") Then
            Dim ribTabHyDrawHelp As RibbonTab = New RibbonTab
            ribTabHyDrawHelp.Title = oResManager.GetString("RibbonHelp")
            ribTabHyDrawHelp.Id = "HyDrawHelp"
            ribTabHyDrawHelp.Name = "HyDrawHelp"
            ribTabHyDrawHelp.KeyTip = "HE"

            ribCntrl.Tabs.Add(ribTabHyDrawHelp)

            addHelpGroup(ribTabHyDrawHelp)

        End If

        Try
            If Not ribTabVestHome Is Nothing Then
                ' If activation throws, the message is shown and the licence and migration steps
                ' that follow still run.
                ribTabVestHome.IsActive = True
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

        ' The licence object is created on first use here, so it exists when LoadSettings runs
        ' after CreateRibbon in SetUINEvents.
        If OLicenseCheck Is Nothing Then
            OLicenseCheck = New HyDrawCAD900_LicenseCheck.CLicenseCheck()
        End If
        Dim sstr As String = String.Empty

        If OLicenseCheck.CheckLicenseOnCommandRun(sstr) Then
            MigrateSettingsForFirstTime()
        End If

    End Sub

#End Region

#Region "'FUNCTION'"
    ''' <summary>
    ''' Each call returns a new tooltip with help disabled; callers fill in the title and content.
    ''' </summary>
    Private Function GetRibbonToolTip() As RibbonToolTip
        Dim objToolTip As RibbonToolTip
        objToolTip = New RibbonToolTip()
        objToolTip.IsHelpEnabled = False
        Return objToolTip
    End Function
#End Region
End Class
