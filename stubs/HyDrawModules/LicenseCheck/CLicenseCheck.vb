' Stand-in for the product's licence lock and licence server (not the product's licence check).
' It always refuses: no key, setting, environment variable or test hook makes it pass.

Namespace HyDrawCAD900_LicenseCheck
    Public Class CLicenseCheck
        Public Const RefusalMessage As String = "No valid HyDraw licence was found (licence lock and licence server are not available)."

        ''' <summary>Always False; msg receives the refusal.</summary>
        Public Function CheckLicenseOnCommandRun(ByRef msg As String) As Boolean
            msg = RefusalMessage
            Return False
        End Function

        ''' <summary>Nothing is checked out, so there is nothing to check in.</summary>
        Public Function LicenseCheckIn() As Boolean
            Return False
        End Function

        Public ReadOnly Property LicenseSerialNumber As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property IsTrialLicense As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property GetDiskID As String
            Get
                Return ""
            End Get
        End Property
    End Class
End Namespace

Namespace HyDrawCAD2021_LicenseCheck
    ''' <summary>The same stand-in under the name the Library Explorer uses.</summary>
    Public Class CLicenseCheck
        Inherits HyDrawCAD900_LicenseCheck.CLicenseCheck
    End Class
End Namespace
