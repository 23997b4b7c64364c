' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.ApplicationServices Application / Core.Application.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    ''' <summary>The session: documents, system variables, dialogs, idle and sysvar events.</summary>
    Public Class Application
        Protected Sub New()
        End Sub
        Private Shared ReadOnly Docs As New DocumentCollection
        Private Shared ReadOnly Main As New Autodesk.AutoCAD.Windows.Window
        ''' <summary>
        ''' The table starts from fixed values rather than the user's profile and drawing, so any
        ''' name that is neither in it nor handled in GetSystemVariable's cases makes
        ''' GetSystemVariable throw here, though AutoCAD knows many more variables.
        ''' </summary>
        Friend Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"PICKFIRST", 1S}, {"OSMODE", 4133S}, {"GRIDUNIT", New Point2d(10, 10)}, {"SNAPUNIT", New Point2d(10, 10)},
            {"GRIDMODE", 0S}, {"SNAPMODE", 0S}, {"GRIDDISPLAY", 2S}, {"LINESMOOTHING", 0S}, {"COLORTHEME", 0S},
            {"NAVVCUBEDISPLAY", 3S}, {"VPCONTROL", 1}, {"FILEDIA", 1S}, {"CMDECHO", 1S}}

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Docs
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Autodesk.AutoCAD.Windows.Window
            Get
                Return Main
            End Get
        End Property

        Public Shared Event Idle As EventHandler
        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler
        Public Shared Event EndCustomizationMode As EventHandler
        Friend Shared Sub RaiseIdle()
            RaiseEvent Idle(Nothing, EventArgs.Empty)
        End Sub

        ''' <summary>Per-drawing variables read the active database; CMDACTIVE/BLOCKEDITOR the host state.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Dim db As Database = Docs.MdiActiveDocument?.Database
            Select Case name.ToUpperInvariant()
                Case "CMDACTIVE" : Return If(AcadStandIn.Host.ActiveCommand Is Nothing, 0S, 1S)
                Case "BLOCKEDITOR" : Return If(Docs.MdiActiveDocument IsNot Nothing AndAlso Docs.MdiActiveDocument.EditedBlock IsNot Nothing, 1S, 0S)
                Case "LTSCALE" : If db IsNot Nothing Then Return db.Ltscale
                Case "INSBASE" : If db IsNot Nothing Then Return db.Insbase
                Case "DWGNAME" : Return IO.Path.GetFileName(Docs.MdiActiveDocument?.Name)
            End Select
            Dim v As Object = Nothing
            If SysVars.TryGetValue(name, v) Then Return v
            Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Dim db As Database = Docs.MdiActiveDocument?.Database
            Select Case name.ToUpperInvariant()
                Case "LTSCALE" : If db IsNot Nothing Then db.Ltscale = CDbl(value)
                Case "INSBASE" : If db IsNot Nothing Then db.Insbase = CType(value, Point3d)
                Case "CMDACTIVE", "BLOCKEDITOR", "DWGNAME" : Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
                ' An unknown name is simply added to the table in this stub, whereas AutoCAD
                ' throws for a system variable it does not know.
                Case Else : SysVars(name) = value
            End Select
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(name, True))
        End Sub

        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            ' The form gets no owner in this stub, unlike AutoCAD's ShowModalDialog, which parents
            ' the dialog to AutoCAD's main window.
            Return formToShow.ShowDialog()
        End Function
        Public Shared Sub ShowModelessDialog(formToShow As Form)
            ' As with the modal call, the form is shown with no owner here, while AutoCAD parents
            ' a modeless dialog to its main window.
            formToShow.Show()
        End Sub

        ''' <summary>Starts a WinForms drag from the control; a drop anywhere is handed to the target.</summary>
        Public Shared Function DoDragDrop(dragSource As Object, data As Object, allowedEffect As DragDropEffects, target As Autodesk.AutoCAD.Windows.DropTarget) As DragDropEffects
            Return target.RunDrag(TryCast(dragSource, Control), data, allowedEffect)
        End Function

        ''' <summary>The late-bound option tree (Preferences.Display.GraphicsWinModelBackgrndColor ...).</summary>
        Public Shared ReadOnly Property Preferences As Object = New AcadStandIn.Preferences
        ''' <summary>The COM application object; ActiveDocument is the active document's AcadDocument.</summary>
        Public Shared ReadOnly Property AcadApplication As Object = New Autodesk.AutoCAD.Interop.AcadApplication
        Public Shared ReadOnly Property LongTransactionManager As New LongTransactionManager
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices
    ''' <summary>The acmgd Application: everything of Core.Application plus context menus.</summary>
    Public NotInheritable Class Application
        Inherits Core.Application
        Private Sub New()
        End Sub
        Friend Shared ReadOnly ObjectMenus As New List(Of KeyValuePair(Of Runtime.RXClass, Autodesk.AutoCAD.Windows.ContextMenuExtension))
        Public Shared Sub AddObjectContextMenuExtension(rxClass As Runtime.RXClass, e As Autodesk.AutoCAD.Windows.ContextMenuExtension)
            ObjectMenus.Add(New KeyValuePair(Of Runtime.RXClass, Autodesk.AutoCAD.Windows.ContextMenuExtension)(rxClass, e))
        End Sub
        ''' <summary>Stand-in view: the context menus attached for the class or one of its base classes.</summary>
        Public Shared Function GetObjectContextMenus(rxClass As Runtime.RXClass) As Autodesk.AutoCAD.Windows.ContextMenuExtension()
            Return ObjectMenus.Where(Function(p) rxClass.IsDerivedFrom(p.Key)).Select(Function(p) p.Value).ToArray()
        End Function
        Public Shared Sub RemoveObjectContextMenuExtension(rxClass As Runtime.RXClass, e As Autodesk.AutoCAD.Windows.ContextMenuExtension)
            ObjectMenus.RemoveAll(Function(p) p.Key Is rxClass AndAlso p.Value Is e)
        End Sub
    End Class

    Public Delegate Sub SystemVariableChangedEventHandler(sender As Object, e As SystemVariableChangedEventArgs)
    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property Changed As Boolean
        Public Sub New(name As String, changed As Boolean)
            Me.Name = name : Me.Changed = changed
        End Sub
    End Class

    Public Class LongTransactionManager
        ''' <summary>No reference is ever checked out for in-place editing here.</summary>
        Public Function CurrentLongTransactionFor(doc As Document) As ObjectId
            ' This always gives Null in this stub, while AutoCAD returns the long transaction of a
            ' reference being edited in place.
            Return ObjectId.Null
        End Function
    End Class
End Namespace
