''' <summary>
''' Copies the update's bundled files over an existing installation when Next is clicked, then hides
''' the earlier labels, shows Label3 and renames the Finish button, which closes the form. The
''' install location comes from RegFunctions.InstallPath and must name an existing file.
''' RegFunctions.is64BitProcess picks the source folder. Load shows Label1 and hides Label3, so the
''' form opens in its pre-update state.
''' </summary>
Public Class FHyDrawUpdate

    Private Sub BtnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFinish.Click
        Me.Close()
    End Sub

    Private Sub BtnNxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNxt.Click

        ' Disabled so a second click cannot start another copy; the missing-file and copy-failure
        ' exits turn it back on.
        BtnNxt.Enabled = False

        Dim sPath As String = RegFunctions.InstallPath

        If sPath = "" Then
            MsgBox("You must have HyDraw CAD900 installed " & vbCrLf & "on your system to run this update.", MsgBoxStyle.Information, "Update HyDraw CAD900")
            Exit Sub
        ElseIf sPath.StartsWith("file:///") Then
            sPath = sPath.Remove(0, 8)
        End If

        sPath = sPath.Replace("/", "\")

        If IO.File.Exists((sPath)) = False Then
            MsgBox("Please install HyDraw CAD900 and try again.", , Me.Text)
            BtnNxt.Enabled = True
            Exit Sub
        End If

        ' The match is case-insensitive and the path keeps its case. The result ends with "\", so file
        ' names can be appended directly, e.g. "C:\HyDraw Bin\HyDrawCAD900 LicenseCheck.dll" becomes
        ' "C:\HyDraw Bin\".
        sPath = sPath.Remove(sPath.ToUpper.LastIndexOf("\HYDRAWCAD900 LICENSECHECK.DLL") + 1)
        Dim sPathOEM As String = sPath.ToUpper.Replace("\HYDRAW BIN\", "\")

        Dim sUpdated As String
        Dim sOEM As String

        ' Picks the x64 or x86 set of files stored beside the running updater.
        If RegFunctions.is64BitProcess = True Then
            sUpdated = My.Application.Info.DirectoryPath & "\UpdatedFiles\x64"
            sOEM = My.Application.Info.DirectoryPath & "\OEMFiles\x64"
        Else
            sUpdated = My.Application.Info.DirectoryPath & "\UpdatedFiles\x86"
            sOEM = My.Application.Info.DirectoryPath & "\OEMFiles\x86"
        End If


        Dim arFiles() As String
        Dim I As Integer
        Try
            arFiles = IO.Directory.GetFiles(sUpdated) 'get the name of the Updated Files
            For I = 0 To arFiles.Length - 1
                ' Dir yields just the source file name, which is appended to the install folder;
                ' on any failure the loop stops and files already copied stay replaced.
                IO.File.Copy(arFiles(I), sPath & Dir(arFiles(I)), True) 'overwrite the updated files.   
            Next
        Catch ex As Exception
            MsgBox("Please close the HyDraw CAD900 and try again.", , Me.Text)
            BtnNxt.Enabled = True
            Exit Sub
        End Try

        ' Italian resources go to an it-IT subfolder only when the update ships one; sPath is
        ' extended in place, so it no longer names the base folder.
        sUpdated = sUpdated & "\it-IT"
        If IO.Directory.Exists(sUpdated) = True Then
            sPath = sPath & "it-IT\"
            Try
                arFiles = IO.Directory.GetFiles(sUpdated)
                For I = 0 To arFiles.Length - 1
                    IO.File.Copy(arFiles(I), sPath & Dir(arFiles(I)), True) 'overwrite the updated files.   
                Next
            Catch ex As Exception
                MsgBox("Please close the HyDraw CAD900 and try again.", , Me.Text)
                BtnNxt.Enabled = True
                Exit Sub
            End Try
        End If

        Label2.Text = ""

        Label2.Visible = False
        Label1.Visible = False
        ' The DoEvents calls let the form repaint between label changes while this handler holds
        ' the UI thread.
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()

        Label3.Visible = True
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()

        BtnFinish.Text = "Finish"

    End Sub

    Private Sub FHyDrawUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label3.Visible = False
        Label1.Visible = True
    End Sub
End Class
