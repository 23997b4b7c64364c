Imports Microsoft.Win32

Public Class UpdaterTests

    ''' <summary>
    ''' Single CLSID shared by the register and unregister helpers, so cleanup removes exactly the
    ''' keys the test wrote.
    ''' </summary>
    Private Const Clsid As String = "{7E1F0A52-0000-4000-8000-00000000A001}"

    ''' <summary>
    ''' Maps the ProgID's CLSID subkey to Clsid, then stores sCodeBase as the CodeBase value under
    ''' that CLSID's InprocServer32 key.
    ''' </summary>
    Private Shared Sub RegisterInstall(sCodeBase As String)
        Using oKey = Registry.ClassesRoot.CreateSubKey("HyDrawCAD900_LicenseCheck.CLicenseCheck\CLSID")
            oKey.SetValue("", Clsid)
        End Using
        Using oKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & Clsid & "\InprocServer32")
            oKey.SetValue("CodeBase", sCodeBase)
        End Using
    End Sub

    Private Shared Sub UnregisterInstall()
        ' Passing False to DeleteSubKeyTree means a missing key raises no error, so cleanup still
        ' works if registration failed partway.
        Registry.ClassesRoot.DeleteSubKeyTree("HyDrawCAD900_LicenseCheck.CLicenseCheck", False)
        Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & Clsid, False)
    End Sub

    <Fact>
    Public Sub NextCopiesTheUpdatedFilesOverTheInstallFolder()
        ' The "N" format gives 32 hex digits without hyphens, so each run gets a fresh folder
        ' whose name also contains a space.
        Dim sInstall = Path.Combine(Path.GetTempPath(), "HyDraw Bin " & Guid.NewGuid().ToString("N"))
        Dim sUpdated = Path.Combine(My.Application.Info.DirectoryPath, "UpdatedFiles")
        ' The payload subfolder follows process bitness, for example "x64" in a 64-bit test host.
        Dim sPayload = Path.Combine(sUpdated, If(Environment.Is64BitProcess, "x64", "x86"))
        Directory.CreateDirectory(Path.Combine(sInstall, "it-IT"))
        Directory.CreateDirectory(Path.Combine(sPayload, "it-IT"))
        File.WriteAllText(Path.Combine(sInstall, "HyDrawCAD900 LicenseCheck.dll"), "old")
        File.WriteAllText(Path.Combine(sInstall, "HyDrawCAD.dll"), "old")
        File.WriteAllText(Path.Combine(sPayload, "HyDrawCAD.dll"), "new")
        File.WriteAllText(Path.Combine(sPayload, "it-IT", "HyDrawCAD.resources.dll"), "new it")
        RegisterInstall("file:///" & Path.Combine(sInstall, "HyDrawCAD900 LicenseCheck.dll"))
        Try
            Using oForm As New HyDrawCADUpdate.FHyDrawUpdate
                oForm.Show()
                ' Find with True searches nested controls, and the (0) index throws if BtnNxt is
                ' absent.
                CType(oForm.Controls.Find("BtnNxt", True)(0), Button).PerformClick()
                Assert.Equal("new", File.ReadAllText(Path.Combine(sInstall, "HyDrawCAD.dll")))
                Assert.Equal("new it", File.ReadAllText(Path.Combine(sInstall, "it-IT", "HyDrawCAD.resources.dll")))
                Assert.Equal("Finish", CType(oForm.Controls.Find("BtnFinish", True)(0), Button).Text)
            End Using
        Finally
            ' UpdatedFiles sits beside the test assembly, so it is deleted along with the
            ' temporary install folder.
            UnregisterInstall()
            Directory.Delete(sUpdated, True)
            Directory.Delete(sInstall, True)
        End Try
    End Sub

End Class
