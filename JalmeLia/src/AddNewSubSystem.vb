' Collects the properties for a new subsystem, lets the user pick drawing objects and an insertion
' point, builds a subsystem symbol and then records the subsystem data. The constructor captures
' the application string and the active document and localizes the controls. Load creates the data
' interface, reads the drawing unit, gets the property set and binds the type and model property
' grids. Master-list events on either property set open a picker dialog. OK validates, hides the
' form while prompting, creates the symbol and writes the data, and FormClosed disposes the data
' interface created in Load.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data

Public Class AddNewSubSystem
    Private mvarsubsystemData As HyDrawCAD_DataInterface.Subsystems
    Private WithEvents mvarSubsystemTypeProp As HyDrawSystem.Properties
    Private WithEvents mvarSelectedSubsystemProps As HyDrawSystem.Properties
    Private mvarUnitType As HyDrawSystem.Utilities.EnumUnitType
    Private mvarApplication As String
    Private acDoc As Document

    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' The shared resource manager must be set before constructing this form, because New calls
    ''' UpdateFromResourceFile on it; the same instance is handed on to the picker dialog.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub PropGridType_Load(sender As Object, e As EventArgs) Handles PropGridType.Load
        PropGridType.CaptionFontBold = False
    End Sub

    Private Sub PropGridModelProperties_Load(sender As Object, e As EventArgs) Handles PropGridModelProperties.Load
        PropGridModelProperties.CaptionFontBold = False
    End Sub

    Private Sub AddNewSubSystem_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the data interface created in Load.
        mvarsubsystemData.Dispose()
        mvarsubsystemData = Nothing
    End Sub

    Private Sub AddNewSubSystem_Load(sender As Object, e As EventArgs) Handles Me.Load
        'read the properties
        mvarsubsystemData = New HyDrawCAD_DataInterface.Subsystems()
        ' The unit comes from the document captured in the constructor, and the same value is
        ' passed both to the property lookup and to AddSubSystem.
        mvarUnitType = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc).DrawingUnit
        mvarSelectedSubsystemProps = mvarsubsystemData.GetHyDrawSubSystemProperties(mvarApplication, mvarSubsystemTypeProp, mvarUnitType)
        PropGridModelProperties.SelectedObject = mvarSelectedSubsystemProps
        PropGridType.SelectedObject = mvarSubsystemTypeProp
    End Sub

    ''' <summary>
    ''' The application string is kept and used both when loading the property set and when adding
    ''' the subsystem.
    ''' </summary>
    Public Sub New(ByVal Application As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mvarApplication = Application
        'get the active document
        acDoc = Core.Application.DocumentManager.MdiActiveDocument

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    'show the selection object
    Private Sub mvarSubsystemTypeProp_PropertyEditValueFromMasterListInvoked(sender As Object, e As HyDrawSystem.PropertyValueChangedEventArgs) Handles mvarSubsystemTypeProp.PropertyEditValueFromMasterListInvoked
        ' Only the Category property of the type grid opens a picker; events for other type
        ' properties are ignored.
        If e.PropertyChanged.InternalName = "Category" Then
            SelectSubSystemPropFromMaster.SetResourceManager(resManager)
            Dim oSelSubSysProp As New SelectSubSystemPropFromMaster(e.PropertyChanged.InternalName)

            If oSelSubSysProp.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The value changes only on OK, so cancelling the picker leaves the current value
                ' in place.
                e.PropertyChanged.Value = oSelSubSysProp.SelectedItem
            End If
            oSelSubSysProp.Dispose()
        End If
    End Sub

    Private Sub mvarSelectedSubsystemProps_PropertyEditValueFromMasterListInvoked(sender As Object, e As HyDrawSystem.PropertyValueChangedEventArgs) Handles mvarSelectedSubsystemProps.PropertyEditValueFromMasterListInvoked
        SelectSubSystemPropFromMaster.SetResourceManager(resManager)
        ' The picker is keyed by the internal name of the property being edited.
        Dim oSelSubSysProp As New SelectSubSystemPropFromMaster(e.PropertyChanged.InternalName)

        If oSelSubSysProp.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Value As String = e.PropertyChanged.Value

            ' If reading SelectedItem throws, Value still holds the property's previous value, so
            ' the property is reassigned unchanged.
            Try
                Value = oSelSubSysProp.SelectedItem
            Catch ex As Exception

            End Try


            e.PropertyChanged.Value = Value
        End If
        oSelSubSysProp.Dispose()

    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Dim psr As PromptSelectionResult
        Dim insPnt As Point3d
        'validate the object
        If mvarSubsystemTypeProp.Item("Category").Value.Trim = String.Empty Then MsgBox(resManager.GetString("EnterCategory"), MsgBoxStyle.OkOnly, Me.Text) : Exit Sub
        'Validate the properties
        Dim mvarMessage As String = String.Empty
        'check required props
        If Not mvarsubsystemData.ValidateForRequiredData(mvarSelectedSubsystemProps, mvarMessage) Then
            MsgBox(resManager.GetString("Enter") & mvarMessage & ".", MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        Dim currSSID As ObjectId() = Nothing
        ' Passing Nothing clears any pickfirst selection, so GetSelection below always prompts for
        ' a fresh selection.
        acDoc.Editor.SetImpliedSelection(currSSID)
        Dim SelOptions As New PromptSelectionOptions() With {
            .MessageForAdding = resManager.GetString("SelectSubSystemToAdd"),
            .AllowDuplicates = False
        }

        ' The form is hidden so the user can pick in the drawing; each path out of the two prompts
        ' makes it visible again.
        Me.Visible = False
        psr = acDoc.Editor.GetSelection(SelOptions)
        Dim SSID() As ObjectId

        If psr.Status = PromptStatus.OK Then
            SSID = psr.Value.GetObjectIds()
        Else
            Me.Visible = True
            Exit Sub
        End If

        Dim ed As Editor = acDoc.Editor
        Dim opt As PromptPointOptions = New PromptPointOptions(vbLf + resManager.GetString("SpecifyInsertionPoint"))
        Dim res As PromptPointResult = ed.GetPoint(opt)
        HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()
        If Not res.Status = PromptStatus.OK Then
            Me.Visible = True
            Exit Sub
        Else
            Me.Visible = True
            insPnt = res.Value
        End If

        Try
            'add new subsystem in autocad - change the action to add in the autocad
            Dim oDrawingSymbol As HyDrawCAD_AddSymbol.SubSystemSymbol = New HyDrawCAD_AddSymbol.SubSystemSymbol()
            ' One uppercased GUID string ties the symbol to the stored record, since the same
            ' string goes to CreateSubSystemSymbol and to AddSubSystem.
            Dim oSymModGUID As Guid = Guid.NewGuid()
            Dim SymModGUID As String = oSymModGUID.ToString().ToUpper()
            Dim success As Boolean = oDrawingSymbol.CreateSubSystemSymbol(SymModGUID, SSID, insPnt)

            ' Data is written only when symbol creation reports success; on failure the form stays
            ' open without a message.
            If success Then
                'now insert data into the database
                mvarsubsystemData.AddSubSystem(PropGridModelProperties.SelectedObject, SymModGUID, mvarApplication, mvarSubsystemTypeProp.Item("Category").Value, mvarUnitType)
                ' Closing raises FormClosed, which disposes the data interface.
                Me.Close()
            End If

            oDrawingSymbol = Nothing

        Catch ex As Exception
            ' Errors from symbol creation or from adding the data are reported here, and the form
            ' stays open so the user can retry.
            MsgBox(resManager.GetString("Error") & ex.Message, MsgBoxStyle.OkOnly, "Add SubSystem")
        End Try
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Positioning runs on Shown, once the form has been created at its final size.
    ''' </summary>
    Private Sub AddNewSubSystem_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'sets form location as per screen width and height
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
