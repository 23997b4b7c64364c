' Plain stand-in for the product module HyDrawCAD_MigrateSettings: finds an earlier version's settings under
' HKLM\Software\VEST\HyDraw\R<nnn> and copies the values the current R900 key lacks.
Imports Microsoft.Win32
Imports HyDrawStubModules

Namespace HyDrawCAD_MigrateSettings
    Public Class ClsMigration
        Const Root As String = "Software\VEST\HyDraw"
        Const Current As String = "R900"

        Private Function Previous() As String
            Using k = Registry.LocalMachine.OpenSubKey(Root)
                If k Is Nothing Then Return Nothing
                Return k.GetSubKeyNames().Where(Function(n) n.StartsWith("R") AndAlso IsNumeric(n.Substring(1)) AndAlso CInt(n.Substring(1)) < 900).OrderByDescending(Function(n) CInt(n.Substring(1))).FirstOrDefault()
            End Using
        End Function

        Public Function IsPreviousCADVersionAvailable() As Boolean
            Return Previous() IsNot Nothing
        End Function

        Public Sub MigrateSettings(overwriteFlag As Boolean)
            Dim prev = Previous()
            If prev Is Nothing Then Return
            Dim n = 0
            Using src = Registry.LocalMachine.OpenSubKey(Root & "\" & prev), dst = Registry.LocalMachine.CreateSubKey(Root & "\" & Current)
                n = Copy(src, dst)
            End Using
            Registry.SetValue("HKEY_LOCAL_MACHINE\" & Root & "\" & Current & "\HyDraw-F001:409\HyDrawVariable", "IsMigrated", "True")
            Say(String.Format("Settings migration: {0} values copied from {1}.", n, prev))
        End Sub

        Private Function Copy(src As RegistryKey, dst As RegistryKey) As Integer
            Dim n = 0
            For Each v In src.GetValueNames()
                If dst.GetValue(v) Is Nothing Then dst.SetValue(v, src.GetValue(v), src.GetValueKind(v)) : n += 1
            Next
            For Each s In src.GetSubKeyNames()
                Using a = src.OpenSubKey(s), b = dst.CreateSubKey(s)
                    n += Copy(a, b)
                End Using
            Next
            Return n
        End Function
    End Class
End Namespace
