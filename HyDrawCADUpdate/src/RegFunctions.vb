Imports Microsoft.Win32

''' <summary>
''' Where the product is installed: the code base of the licence-check library as its COM
''' registration records it ("" when it is not registered).
''' </summary>
Module RegFunctions

    Public ReadOnly Property InstallPath As String
        Get
            Using oProgId As RegistryKey = Registry.ClassesRoot.OpenSubKey("HyDrawCAD900_LicenseCheck.CLicenseCheck\CLSID")
                If oProgId Is Nothing Then Return ""
                Using oServer As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & CStr(oProgId.GetValue("")) & "\InprocServer32")
                    If oServer Is Nothing Then Return ""
                    Return CStr(oServer.GetValue("CodeBase", ""))
                End Using
            End Using
        End Get
    End Property

    Public ReadOnly Property is64BitProcess As Boolean
        Get
            Return Environment.Is64BitProcess
        End Get
    End Property

End Module
