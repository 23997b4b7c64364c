' Provides a localized form whose close button is disabled through its window class style and
' which is repositioned for the current screen when shown. SetResourceManager must be called
' before construction.
Imports HyDrawCAD2021_Utility.CUtility
Imports Microsoft.VisualBasic.ApplicationServices
Imports VestLocalization

Public Class LoadFrom

    Dim Shared resManager As VestLocalization.ResManager

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            Const CS_NOCLOSE As Integer = &H200
            ' CS_NOCLOSE disables the Close command on the window menu and the title-bar close
            ' button.
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Call GetFormLocationAsPerScreen(Me)
        Me.Refresh()

    End Sub


    Private Sub LoadFrom_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub
End Class
