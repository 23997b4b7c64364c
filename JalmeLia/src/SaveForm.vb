' Shows a confirmation dialog inside AutoCAD that either saves or discards edits, depending on the
' flag passed to the constructor. The constructor localizes the control text through the resource
' manager and then overrides the caption and the three labels for the chosen mode. Discard then
' shows the form modally through AutoCAD and hands back the result the form closed with. Dragging
' anywhere on the form with the left mouse button moves it.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms


Public Class SaveForm
    Dim oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document
    Shared resManager As RenneRo.ResManager
    Dim PressedESC As Boolean = False
    Dim PressedESCANDCancel As Boolean = False
    Friend Shared myInstance As SaveForm
    Dim ClosedFrmGUI As Boolean
    Private BaseDoc As Document
    Public Shared CurrentlyProcessing As Boolean = False
    Public Event EditFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    Dim isOpenedForSave As Boolean
    Public Sub New(ByVal OpenedForSave As Boolean)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' resManager is Shared, so each new instance replaces the manager seen by every other
        ' instance.
        resManager = New RenneRo.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, MyBase.Text)
        LblClickCancel.Text = "- " & resManager.GetString("ToCancelTheCommandClickCancel")
        isOpenedForSave = OpenedForSave
        ' False selects the discard wording; any other value selects the save wording, which warns
        ' that the master symbol edits cannot be undone.
        If OpenedForSave = False Then
            MyBase.Text = resManager.GetString("DiscardChanges")
            LblClickOK.Text = "- " & resManager.GetString("ToDiscardChangesClickOK")
            LblSaveChanges.Text = resManager.GetString("AllChangesWillBeDiscarded")
        Else
            MyBase.Text = resManager.GetString("SaveChanges")
            LblClickOK.Text = "- " & resManager.GetString("ToSaveChangesClickOK")
            LblSaveChanges.Text = resManager.GetString("MasterSymbolWillGetEditedAndTheChangesAreIrreversible")
        End If
    End Sub
    Public Function Discard() As System.Windows.Forms.DialogResult
        ' Cancel is only the preset value; once ShowModalDialog returns, it is replaced by
        ' whatever DialogResult the form closed with.
        Discard = System.Windows.Forms.DialogResult.Cancel
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Me)
        Discard = Me.DialogResult
    End Function
    ' Moving of the form.
    Private Pos As Point
    ''' <summary>
    ''' Each move with the left button held shifts the form by the cursor's change since the last
    ''' event, e.g. cursor from (100,100) to (105,98) moves the form by (5,-2).
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' if you are moving the form with you left mouse button
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' move the form location
            Me.Location += Control.MousePosition - Pos
        End If
        ' Pos is refreshed on every move, even with no button pressed, so the first drag step
        ' starts from the current cursor and the form does not jump.
        Pos = Control.MousePosition
    End Sub

    Private Sub Btn_SaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SaveChanges.Click
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_DiscardChanges.Click
        ReleasesMemory()
        Me.Close()
    End Sub

    Private Sub ReleasesMemory()
        Try
            ' Waits for pending finalizers before collecting; any exception here is swallowed so
            ' closing still goes ahead.
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
        Catch ex As Exception
        End Try
    End Sub
End Class
