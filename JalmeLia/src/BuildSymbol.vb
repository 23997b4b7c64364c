' Starts symbol-building sessions in the AutoCAD block editor. The BuildSymbol command and
' BuildNewSymbol both record in document user data whether the property manager palette is
' visible, then hand off to BuildSymbolFromBlockEditor. That method gets an ObjectId from
' CreateBlk, opens it in the block editor under a document lock, and attaches extension data; the
' caller then sets the default application and component type from LibraryType. BuildNewSymbol
' first opens a new drawing from a template, carrying over the unit settings and the folder and
' library IDs. CDrawingData keeps parallel drawing arrays that are indexed from 1.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports VestLocalization
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_PropertyManager
Public Class BuildSymbol
#Region "Variable Declaration"
    ''' <summary>
    ''' Shared by both entry points. CustomCommand6 forces it to "COMPONENT", while BuildNewSymbol
    ''' uses whatever the caller set. It is compared case-insensitively with "SUBSYSTEM" to pick the
    ''' folder ID.
    ''' </summary>
    Public LibraryType As String = ""
    Dim oResManager As New VestLocalization.ResManager
#End Region

#Region "Main Method"
    <CommandMethod("BuildSymbol")>
    Public Sub CustomCommand6()

        Dim oDoc As Document
        ' When CheckAlreadyOpenInBE returns True, the command ends before any document is read or
        ' changed.
        Dim res As Boolean = CheckAlreadyOpenInBE(False)
        If res Then
            Exit Sub
        Else
            oDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        ' Records the palette's current visibility under "PropManagerVisible". If the palette set
        ' has not been created yet, False is stored.
        If Not HyDrawPropertyManager.PropManagerPaletteSet Is Nothing Then
            AddUserDataInDoc(oDoc, "PropManagerVisible", CType(HyDrawPropertyManager.PropManagerPaletteSet, Autodesk.AutoCAD.Windows.PaletteSet).Visible)
        Else
            AddUserDataInDoc(oDoc, "PropManagerVisible", False)
        End If
        Dim oSelectedEntity As ObjectId()
        ' The array is never assigned, so Nothing is passed and no entities are placed in the
        ' implied selection.
        oDoc.Editor.SetImpliedSelection(oSelectedEntity)

        LibraryType = "COMPONENT"
        BuildSymbolFromBlockEditor(EditMode.IsBuildSymbol, oDoc)
        SetDefaultApplicationAndComponentType("COMPONENT", oResManager)
    End Sub

#End Region
    Public Sub BuildNewSymbol()
        Try


#Region "Variable Declaraion"
            Dim res As Boolean = False
            Dim oDoc As Document
            Dim oDocMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            ' The ContainsKey check keeps Add from throwing on a duplicate key when this runs more
            ' than once for the same drawing.
            If oDocMgr.CurrentDocument.UserData.ContainsKey("PrevDoc") = False Then oDocMgr.CurrentDocument.UserData.Add("PrevDoc", True)
#End Region
            If Not HyDrawPropertyManager.PropManagerPaletteSet Is Nothing Then
                AddUserDataInDoc(oDocMgr.CurrentDocument, "PropManagerVisible", CType(HyDrawPropertyManager.PropManagerPaletteSet, Autodesk.AutoCAD.Windows.PaletteSet).Visible)
            Else
                AddUserDataInDoc(oDocMgr.CurrentDocument, "PropManagerVisible", False)
            End If

            ' The settings are read before the new drawing is added, so they come from the
            ' originating drawing. They are then written into the new one.
            Dim oUnits As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocMgr.CurrentDocument)
            oDoc = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Add(oDocMgr, "HyDraw Metric.dwt")
            HyDrawCAD2021_Utility.CUtility.SaveData(oUnits, oDoc)

            ' For example, LibraryType "subsystem" becomes "SUBSYSTEM" and selects the subsystem
            ' folder ID. "COMPONENT", "" or any other value selects the component folder ID.
            AddUserDataInDoc(oDoc, "FolderID", If(LibraryType.ToUpperInvariant() = "SUBSYSTEM", LibraryExplorer.mvrSubsystemFolderID, LibraryExplorer.mvrComponentFolderID))
            AddUserDataInDoc(oDoc, "LibraryID", LibraryExplorer.oLibraryID)

            BuildSymbolFromBlockEditor(EditMode.IsAddMaster, oDoc)
            SetDefaultApplicationAndComponentType(LibraryType, oResManager)
        Catch ex As Exception
            ' Any failure shows its message, and the remaining steps are skipped.
            MsgBox(ex.Message)
        End Try

    End Sub


#Region "Edit Symbol Method"
    Private Sub BuildSymbolFromBlockEditor(ByVal editMode As EditMode, ByVal oDoc As Document)
        Try
#Region "Variable Declaration"
            Dim insertionPoint As Point3d
#End Region
            ' The parameter is overwritten with the active document, which is then made current.
            ' The block is therefore built in whichever document is active at this point.
            oDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument = oDoc
            Dim idCol As New ObjectIdCollection()
            insertionPoint = New Point3d
            Dim id As ObjectId = CreateBlk(idCol, oDoc, insertionPoint, False, "")

            ' Only the block editor step runs under the ProtectedAutoWrite lock; CreateBlk runs
            ' before the lock is taken.
            Using doclock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

                OpenSymbolInBlockEditor(oDoc, editMode, LibraryType, id, Nothing)

            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Placed after the Try, so it still runs when an exception was caught above.
        AddExtensionData(oDoc, "", editMode, LibraryType, False)
    End Sub


#End Region

#Region "Entity Selection Method"
    ''' <summary>
    ''' Prefers the pickfirst set and clears it once it has been read. Otherwise it prompts the
    ''' user, and it returns Nothing if Enter or cancel ends the prompt.
    ''' </summary>
    Private Function SelectEntities(ByVal oDocs As Document) As ObjectId()
        Dim res As PromptSelectionResult = oDocs.Editor.SelectImplied()
        Dim oSelectedEntities As ObjectId()
        Dim oClearSelection As ObjectId()
        If res.Status = PromptStatus.OK Then

            oSelectedEntities = res.Value.GetObjectIds
            oDocs.Editor.SetImpliedSelection(oClearSelection)
        End If
        If oSelectedEntities Is Nothing Then

            oDocs.Window.Focus()
            Dim prSetOpts As New PromptSelectionOptions()
            prSetOpts.MessageForAdding = "Select symbol to add or press enter to go to Symbol Editor"
            Dim prRes As PromptSelectionResult = oDocs.Editor.GetSelection(prSetOpts)
            If (prRes.Status = PromptStatus.OK) Then

                Dim prSSet As SelectionSet = prRes.Value
                oSelectedEntities = prSSet.GetObjectIds

            End If

        End If
        Return oSelectedEntities
    End Function
#End Region


End Class
''' <summary>
''' Slot 0 of each array is an empty placeholder, so entries live at indices 1 through getCount. For
''' example, after two AddDrawingData calls the arrays have length 3, indices 1 and 2 hold data, and
''' getCount returns 2.
''' </summary>
Friend Class CDrawingData

#Region "Private Variables"
    Private mvarDrawingName() As String
    Private mvarDrawingPath() As String
    Private mvarDrawingDispOrder() As Integer
    ''' <summary>
    ''' Held as a Short, so adding past 32767 entries raises an overflow.
    ''' </summary>
    Private mvarCount As Short
#End Region

#Region "Class Event"
    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarDrawingName(0 To mvarCount)
        ReDim mvarDrawingPath(0 To mvarCount)
        ReDim mvarDrawingDispOrder(0 To mvarCount)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#End Region

#Region "Public Method"
    Sub AddDrawingData(ByVal oDrawingName As String, ByVal oPath As String, Optional ByVal oDispOrder As Integer = 0)
        ' Each add grows all three arrays by one slot, copying their contents, so the arrays stay
        ' the same length.
        mvarCount = mvarCount + 1
        ReDim Preserve mvarDrawingName(0 To mvarCount)
        ReDim Preserve mvarDrawingPath(0 To mvarCount)
        ReDim Preserve mvarDrawingDispOrder(0 To mvarCount)
        mvarDrawingName(mvarCount) = oDrawingName
        mvarDrawingPath(mvarCount) = oPath
        mvarDrawingDispOrder(mvarCount) = oDispOrder
    End Sub

#Region "Public Properties"
    Function getDrawingName(ByVal Index As Short) As String
        getDrawingName = mvarDrawingName(Index)
    End Function

    Function getDrawingPath(ByVal Index As Short) As String
        getDrawingPath = mvarDrawingPath(Index)
    End Function

    ''' <summary>
    ''' Returns the order as a string; an entry added without an order gives "0".
    ''' </summary>
    Function getDisplayOrder(ByVal Index As Short) As String
        getDisplayOrder = CStr(mvarDrawingDispOrder(Index))
    End Function

    Function getCount() As Short
        getCount = mvarCount
    End Function
#End Region

#End Region

End Class
''' <summary>
''' A Component whose only state is the designer container created in InitializeComponent.
''' </summary>
Friend Class CheckedComboBox
    Inherits System.ComponentModel.Component
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            ' Registering with the container lets the container dispose this component along with
            ' itself.
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The child components are released only on an explicit Dispose. The Finally block
            ' makes sure the base Dispose runs even if that release throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
