' Runs a command when a ribbon item is clicked. Execute reads the item's CommandParameter, which
' is either a bare command name or "assembly|command", and loads the named assembly first if
' needed. It records any pick-first selection in VariablesNFunctions.ImpliedSelectedObjIDs and
' then queues the command in the active document. After LoadAssembly loads an assembly, it calls
' the native acedPostCommandPrompt to redisplay the command prompt. GetRGB extracts one byte from
' a 24-bit colour value.
Imports System.Windows.Input
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Windows
Imports Autodesk.AutoCAD
Imports System.Runtime.InteropServices

Public Class AdskCommandHandler : Implements ICommand

    <DllImport("accore.dll", EntryPoint:="acedPostCommandPrompt")> _
    Private Shared Sub acedPostCommandPrompt()
    End Sub
    ''' <summary>
    ''' Every item is always executable, and CanExecuteChanged is never raised in this class.
    ''' </summary>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    ''' <summary>
    ''' The parameter is the ribbon item itself. The three Autodesk.Windows item types are matched
    ''' explicitly, and any other object falls through to a late-bound CommandParameter lookup.
    ''' </summary>
    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute

        Dim strData As String = String.Empty

        If TypeOf parameter Is Autodesk.Windows.RibbonButton Then
            Dim oRibbonButton As Autodesk.Windows.RibbonButton = TryCast(parameter, Autodesk.Windows.RibbonButton)
            strData = oRibbonButton.CommandParameter.ToString
        ElseIf TypeOf parameter Is Autodesk.Windows.RibbonMenuItem Then
            Dim oRibbonButton As Autodesk.Windows.RibbonMenuItem = TryCast(parameter, Autodesk.Windows.RibbonMenuItem)
            strData = oRibbonButton.CommandParameter.ToString
        ElseIf TypeOf parameter Is Autodesk.Windows.RibbonMenuButton Then
            Dim oRibbonButton As Autodesk.Windows.RibbonMenuButton = TryCast(parameter, Autodesk.Windows.RibbonMenuButton)
            strData = oRibbonButton.CommandParameter.ToString
        Else
            strData = parameter.CommandParameter.ToString
        End If

        Dim AssemblyName As String
        Dim CommandName As String
        AssemblyName = String.Empty
        CommandName = String.Empty
        Dim IsWithAssmNamed As Boolean = False
        ' A pipe selects the two-part form: "Tools.dll|MYCMD" gives AssemblyName "Tools.dll" and
        ' CommandName "MYCMD", and text after a second pipe is ignored. Without a pipe, the whole
        ' string is the command.
        Dim strPos As Integer = strData.IndexOf("|")
        If strPos.CompareTo(-1) <> 0 Then
            Dim struArray As String() = strData.Split("|"c)
            AssemblyName = struArray(0)
            CommandName = struArray(1)
            IsWithAssmNamed = True
        Else
            CommandName = strData
        End If


        If IsWithAssmNamed Then LoadAssembly(AssemblyName)


        ' This is cleared on every click so a command never sees an earlier click's selection. It
        ' stays Nothing when PICKFIRST is off, when nothing is preselected, or when reading the
        ' selection throws.
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing

        If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKFIRST") = 1 Then
            Try
                Dim selImplied As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied

                If selImplied.Status = PromptStatus.OK Then
                    VariablesNFunctions.ImpliedSelectedObjIDs = selImplied.Value.GetObjectIds
                    Dim sIds() As ObjectId
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(sIds) ' Deselect
                End If

            Catch

            End Try
        End If
        ' Two ChrW(3) characters cancel any active command before the trimmed command name and a
        ' carriage return are sent. The last argument echoes the command on the command line.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ChrW(3) & ChrW(3) & CommandName.Trim & vbCr, False, False, True)

    End Sub
    ''' <summary>
    ''' Returns byte Num-1 of a 24-bit value, where Num 1 is the lowest byte. For RGBVal 1193046
    ''' (hex 123456) and Num 2: 1193046 \ 256 = 4660, and 4660 And 255 = 52 (hex 34). Values of
    ''' 16777216 or more shrink by 16777216 per recursive call until they fit.
    ''' </summary>
    Private Shared Function GetRGB(ByRef RGBVal As Int32, ByRef Num As Int16) As Integer
        ' First Check that Num <4 && Num >0 
        ' then Check that rgb_val is between 0 and 256^Num-1 .. 
        '    if so, Return ( rgb_val >> ((Num-1) * 8)) && 0x00ff;  
        ' else keep trying  return GetRGB( rgb_val  , Num); 
        If ((Num > 0 And Num < 4) And (RGBVal > -1 And RGBVal < 16777216)) Then

            Return CInt((RGBVal \ Math.Round(256 ^ (Num - 1))) And 255)
        End If
        Return GetRGB(RGBVal - 16777216, Num)
    End Function
    ''' <summary>
    ''' Loads AssemblyName from the application directory only when that full path is not already
    ''' loaded, so repeated clicks load it once.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Shared Sub LoadAssembly(ByRef AssemblyName As String)
        Dim filename As String
        ' Opening the Assembly
        filename = My.Application.Info.DirectoryPath & "\"

        If Not Autodesk.AutoCAD.Runtime.ExtensionLoader.IsLoaded(filename & AssemblyName) Then
            ' The assembly hasn't been loaded yet so let's load it.
            Autodesk.AutoCAD.Runtime.ExtensionLoader.Load(filename & AssemblyName)
            acedPostCommandPrompt()


        End If
    End Sub

End Class
