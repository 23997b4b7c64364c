' Registers an AutoCAD command that shows a docked palette hosting the library explorer control.
' The palette is built once and reused after that. On the first run the command checks the
' license, fills empty data paths from the library manager's settings, asks for a library location
' if the paths are invalid, and prepares the component database. Only then does it build the
' palette. The palette set and its control live in shared fields, which the other shared helpers
' read to refresh, hide or update the control. Document-manager handlers hide the palette when no
' drawing is current, and each size change is saved to user settings.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Interop
Imports System.Data.OleDb
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD2021_LicenseCheck
Imports HyDrawCAD2021_Utility
Imports VestLocalization
Imports HyDrawCAD_Settings
Imports HyDrawLibraryManager_Utility
Imports System.Threading.Thread
Imports HyDrawCAD_Base
Public Class VESTCommands
    ''' <summary>
    ''' Stays Nothing until a palette is built. It is reset to Nothing if the control fails to
    ''' initialise, so the next run of the command tries again from scratch.
    ''' </summary>
    Public Shared LibraryExplorerPaletteSet As HyDrawPaletteSet
    ''' <summary>
    ''' The hosted control. The forwarding helpers below check it for Nothing, so calling them
    ''' before the command has run does nothing.
    ''' </summary>
    Public Shared mypalete As LibraryExplorer
    <CommandMethod("LibraryExplorer")>
    Public Shared Sub LoadLibraryExplorer()
        Dim ResMan As New ResManager
        'Exit if the license is not valid
        Dim verifyBaseCadLicense As New CLicenseCheck
        Dim errMsg As String = String.Empty
        ' On a license failure the command returns before it touches any palette state.
        If Not verifyBaseCadLicense.CheckLicenseOnCommandRun(errMsg) Then

            verifyBaseCadLicense = Nothing
            Exit Sub
        End If
        verifyBaseCadLicense = Nothing

        If LibraryExplorerPaletteSet Is Nothing Then

            ' The database step runs only when CADUpdates returns True, and a failure there
            ' cancels the command. When CADUpdates returns False, building continues without that
            ' step.
            If CADUpdates(ResMan) = True Then
                If Not CheckForMigratedLibrary(ResMan) Then
                    Exit Sub
                End If
            End If

            Dim oCommon As New CCommand
            oCommon.ShowStatusMessage(ResMan.GetString("LoadingHyDrawLibraryExplorer"))
            LibraryExplorerPaletteSet = New HyDrawPaletteSet(ResMan.GetString("HyDrawLibraryExplorer"), "LibraryExplorer", New Guid("52E011C5-2801-495E-9085-46097F799F33"))
            LibraryExplorer.SetResourceManager(ResMan)

            mypalete = New LibraryExplorer
            ' Read after construction. If initialisation failed, the half-built palette set is
            ' disposed and cleared, so the next call rebuilds it instead of reshowing it.
            If Not LibraryExplorer.isInitialize Then
                oCommon.HideStausMessage()
                oCommon = Nothing
                LibraryExplorerPaletteSet.Dispose()
                LibraryExplorerPaletteSet = Nothing
                Exit Sub
            End If
            LibraryExplorerPaletteSet.Add(ResMan.GetString("HyDrawLibraryExplorer"), mypalete)
            LibraryExplorerPaletteSet.Icon = My.Resources.HyDrawCAD2017
            ' The saved size is applied before the SizeChanged handler is attached, so restoring
            ' it does not write the same value back to settings.
            LibraryExplorerPaletteSet.Size = CType(My.Settings.PalleteSize, Size)
            AddHandler LibraryExplorerPaletteSet.SizeChanged, AddressOf LibraryExplorerPaletteSetSizeChanged

            LibraryExplorerPaletteSet.Visible = True
            oCommon.HideStausMessage()
            oCommon = Nothing

            ' Docks to the left only when the set is not already docked, which keeps any existing
            ' dock side.
            If LibraryExplorerPaletteSet.Dock = DockSides.None Then LibraryExplorerPaletteSet.Dock = DockSides.Left
        Else
            LibraryExplorerPaletteSet.Visible = True
            LibraryExplorerPaletteSet.DisplayPalette = True
        End If
        ' Applied on every run, whether the palette was just built or only reshown.
        LibraryExplorerPaletteSet.Style = 14
        ' Removing the handlers before adding them keeps each one attached once, however often the
        ' command runs.
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed, AddressOf CloseLibraryExplorerPalette
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed, AddressOf CloseLibraryExplorerPalette
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
    End Sub
    ''' <summary>
    ''' Fills an empty local or corporate path set (chosen by IsLocalData), and then the general
    ''' path set, from the library manager's trimmed paths. It does so only when the library
    ''' manager's data folder exists. If the paths are still invalid, it shows a modal picker. It
    ''' returns False if the picker is not confirmed or any exception occurs.
    ''' </summary>
    Private Shared Function CADUpdates(ByVal oResManager As ResManager) As Boolean
        Try
            Dim oCADUtility As New HyDrawCAD2021_Utility.CUtility

            If oCADUtility.IsLocalData Then
                If oCADUtility.LocalDataPath.Trim = "" Then
                    Dim oLibMgrUtility As New HyDrawLibraryManager_Utility.CUtility
                    If Directory.Exists(oLibMgrUtility.DataPath) Then
                        oCADUtility.LocalDataPath = oLibMgrUtility.DataPath.Trim
                        oCADUtility.LocalSymbolLibraryPath = oLibMgrUtility.SymbolLibraryPath.Trim
                        oCADUtility.LocalSubSystemDataPath = oLibMgrUtility.SubSystemDataPath.Trim
                    End If
                End If
            Else
                If oCADUtility.CorporateDataPath.Trim = "" Then
                    Dim oLibMgrUtility As New HyDrawLibraryManager_Utility.CUtility
                    If Directory.Exists(oLibMgrUtility.DataPath) Then
                        oCADUtility.CorporateDataPath = oLibMgrUtility.DataPath.Trim
                        oCADUtility.CorporateSymbolLibraryPath = oLibMgrUtility.SymbolLibraryPath.Trim
                        oCADUtility.CorporateSubSystemDataPath = oLibMgrUtility.SubSystemDataPath.Trim
                    End If
                End If
            End If

            If oCADUtility.DataPath.Trim = "" Then
                Dim oLibMgrUtility As New HyDrawLibraryManager_Utility.CUtility
                If Directory.Exists(oLibMgrUtility.DataPath) Then
                    oCADUtility.DataPath = oLibMgrUtility.DataPath.Trim
                    oCADUtility.SymbolLibraryPath = oLibMgrUtility.SymbolLibraryPath.Trim
                    oCADUtility.SubSystemDataPath = oLibMgrUtility.SubSystemDataPath.Trim
                End If
            End If


            If oCADUtility.IsValidLibraryPaths = False Then
                fSetLibrary.SetResourceManager(oResManager)
                Dim oSetLibrary As New fSetLibrary
                ' Exit Function leaves the Boolean at its default, False.
                If ShowModalDialog(oSetLibrary) <> Windows.Forms.DialogResult.OK Then
                    Exit Function
                End If
            End If
            Return True
        Catch ex As System.Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns False only when UpdatetoCAD2018 fails. A database that has not been migrated
    ''' produces a warning, but the method still goes on.
    ''' </summary>
    Private Shared Function CheckForMigratedLibrary(ByVal oResManager As ResManager) As Boolean
        Dim oCADUtility As New HyDrawCAD2021_Utility.CUtility
        Dim oCompData As New ComponentData
        If Not oCompData.isDataAlreadyMigratedFor700() Then
            MsgBox(oResManager.GetString("DataBaseIsNotMigratedMigrateYourDataBaseFromHydrawLibraryManager"), MsgBoxStyle.Critical)
        End If
        ' Runs on every first load, whatever the migration result.
        oCompData.UpdateTableSize("ComponentFrameSize", "FrameSize", "Text", 100)

        ' The database is disposed here too, because returning early skips the cleanup below.
        If Not oCompData.UpdatetoCAD2018(oCADUtility.DataPath) Then
            oCompData.Dispose()
            Return False
        End If

        If Not oCompData Is Nothing Then
            oCompData.Dispose()
            oCompData = Nothing
        End If

        oCADUtility = Nothing

        Return True
    End Function

    ''' <summary>
    ''' With no current document the palette is hidden. Otherwise it takes the DisplayPalette state,
    ''' so a palette the user closed stays closed. AutoCAD runtime exceptions are ignored.
    ''' </summary>
    Private Shared Sub oDocsManager_BecameCurrent(sender As Object, e As DocumentCollectionEventArgs)
        Try
            If e.Document Is Nothing Then
                LibraryExplorerPaletteSet.Visible = False
            Else
                LibraryExplorerPaletteSet.Visible = LibraryExplorerPaletteSet.DisplayPalette
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Private Shared Sub CloseLibraryExplorerPalette(sender As Object, e As DocumentDestroyedEventArgs)
        ' Hides the palette only when the manager's count is exactly one as the event fires. Any
        ' other count leaves its visibility unchanged.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Count = 1 Then LibraryExplorerPaletteSet.Visible = False
    End Sub

    Private Shared Sub LibraryExplorerPaletteSetSizeChanged(sender As Object, e As PaletteSetSizeEventArgs)


        ' Saved at once, so the size is read back the next time the palette set is created.
        My.Settings.PalleteSize = LibraryExplorerPaletteSet.Size
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Forwards the flag to the control, and does nothing until the palette has been built.
    ''' </summary>
    Public Shared Sub UpdateLibraryExplorer(ByVal FromOption As Boolean)
        If Not mypalete Is Nothing Then
            mypalete.UpdateLibraryExplorer(FromOption)
        End If
    End Sub
    Public Shared Sub UpdateButtonState()
        If Not mypalete Is Nothing Then
            mypalete.ChangeEditButtonState()
        End If
    End Sub
    ''' <summary>
    ''' Hides the palette without disposing it, so a later LibraryExplorer command takes the reshow
    ''' branch.
    ''' </summary>
    Public Shared Sub PalleteHide()
        If Not LibraryExplorerPaletteSet Is Nothing Then
            If LibraryExplorerPaletteSet.Visible = True Then LibraryExplorerPaletteSet.Visible = False
        End If
    End Sub



End Class
