' Shows a dialog with the product version and OS bitness, the build, the licence mode (network
' lock host or standalone) and the licence serial number, all filled in when the form loads. The
' constructor localizes the control texts first, the Load handler fills in the values, and the
' Shown handler then places the form on screen. The OK button closes it.
Imports HyDrawCAD900_Utility
Imports HyDrawCAD900_LicenseCheck

Public Class FLicenseInfo
    Dim oResManager As New VestLocalization.ResManager
#Region "Events"
    'button1 = "OK"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
#End Region
    Private Sub fAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'check license type & display license details
        Dim oUtility As New CUtility
        Dim oLicense As New CLicenseCheck

        TxtVersionNo.Text = oUtility.ProductVersion
        If System.Environment.Is64BitOperatingSystem Then
            TxtVersionNo.Text = TxtVersionNo.Text & " 64-bit"
        Else
            TxtVersionNo.Text = TxtVersionNo.Text & " 32-bit"
        End If

        TxtBuild.Text = oUtility.ProductBuildVersion
        If oUtility.LockIsStandAlone Then
            TxtHostName.Visible = False
            LblSerName.Visible = False
            ' Standalone locks hide the server-name row and shrink the form by 40 to close the
            ' gap.
            Me.Height = Me.Height - 40
        Else
            ' Only network locks set this text; standalone leaves the existing text as it is.
            TxtLineType.Text = oResManager.GetString("Network")
            TxtHostName.Visible = True
            LblSerName.Visible = True
            TxtHostName.Text = oUtility.LockComputerName
        End If

        TxtSerialNumber.Text = oLicense.LicenseSerialNumber()
        ' A blank or whitespace-only serial is shown as the localized "None" text.
        If TxtSerialNumber.Text.Trim = String.Empty Then
            TxtSerialNumber.Text = oResManager.GetString("None")
        End If

        oUtility = Nothing
        oLicense = Nothing
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' This must follow InitializeComponent, because it walks the controls that call creates.
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub FLicenseInfo_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Placement runs on Shown, after Load has settled the final height.
        HyDrawCAD900_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub


End Class
