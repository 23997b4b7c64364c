Namespace HyDrawCAD900_Utility

    ' The library folders: local and corporate sets kept in the registry (HKCU\Software\HyDrawCAD\Settings);
    ' an unset folder defaults to the library shipped beside the program (bin\Library).
    Partial Public Class CUtility

        ''' <summary>The library shipped with the program: the Library folder beside this assembly.</summary>
        Friend Shared ReadOnly Property ShippedLibraryPath As String
            Get
                ' Assembly.Location is the loaded DLL file, so an assembly at C:\App\U.dll gives
                ' C:\App\Library.
                Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CUtility).Assembly.Location), "Library")
            End Get
        End Property

        ''' <summary>A registry value; unset or blank gives the default.</summary>
        Private Shared Function LibraryValue(name As String, defaultValue As String) As String
            ' OpenSubKey opens the key read-only and returns Nothing when the key is missing,
            ' which the next line handles, so reading never creates the key.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HyDrawCAD\Settings")
                Dim value As String = If(key Is Nothing, "", CStr(key.GetValue(name, "")))
                ' A value made only of spaces counts as unset, but a non-blank value is returned
                ' untrimmed.
                Return If(value.Trim = "", defaultValue, value)
            End Using
        End Function

        Private Shared Sub SetLibraryValue(name As String, value As String)
            ' CreateSubKey opens the key or creates it, so the first write works on a fresh
            ' profile. A Nothing value is stored as empty text, which LibraryValue then reads back
            ' as the default, so writing Nothing restores the shipped folder.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\HyDrawCAD\Settings")
                key.SetValue(name, If(value, ""))
            End Using
        End Sub

        Private Shared Function DefaultFolder(kind As String) As String
            ' Only these two names are matched, and any other kind, "DataPath" included, gives the
            ' Data folder.
            Select Case kind
                Case "SymbolLibraryPath" : Return IO.Path.Combine(ShippedLibraryPath, "Symbol Library")
                Case "SubSystemDataPath" : Return IO.Path.Combine(ShippedLibraryPath, "Subsystems")
                Case Else : Return IO.Path.Combine(ShippedLibraryPath, "Data")
            End Select
        End Function

        Public Property IsLocalData As Boolean
            Get
                ' The stored text comes from Boolean.ToString. The comparison is case-sensitive,
                ' so an unset value reads as True, while any other text, such as "true", reads as
                ' False.
                Return LibraryValue("IsLocalData", "True") = "True"
            End Get
            Set(value As Boolean)
                SetLibraryValue("IsLocalData", value.ToString)
            End Set
        End Property

        Public Property LocalDataPath As String
            Get
                ' The local and corporate sets share the same shipped defaults, so until either
                ' set is stored both point at the same folders.
                Return LibraryValue("LocalDataPath", DefaultFolder("DataPath"))
            End Get
            Set(value As String)
                SetLibraryValue("LocalDataPath", value)
            End Set
        End Property

        Public Property LocalSymbolLibraryPath As String
            Get
                Return LibraryValue("LocalSymbolLibraryPath", DefaultFolder("SymbolLibraryPath"))
            End Get
            Set(value As String)
                SetLibraryValue("LocalSymbolLibraryPath", value)
            End Set
        End Property

        Public Property LocalSubSystemDataPath As String
            Get
                Return LibraryValue("LocalSubSystemDataPath", DefaultFolder("SubSystemDataPath"))
            End Get
            Set(value As String)
                SetLibraryValue("LocalSubSystemDataPath", value)
            End Set
        End Property

        Public Property CorporateDataPath As String
            Get
                Return LibraryValue("CorporateDataPath", DefaultFolder("DataPath"))
            End Get
            Set(value As String)
                SetLibraryValue("CorporateDataPath", value)
            End Set
        End Property

        Public Property CorporateSymbolLibraryPath As String
            Get
                Return LibraryValue("CorporateSymbolLibraryPath", DefaultFolder("SymbolLibraryPath"))
            End Get
            Set(value As String)
                SetLibraryValue("CorporateSymbolLibraryPath", value)
            End Set
        End Property

        Public Property CorporateSubSystemDataPath As String
            Get
                Return LibraryValue("CorporateSubSystemDataPath", DefaultFolder("SubSystemDataPath"))
            End Get
            Set(value As String)
                SetLibraryValue("CorporateSubSystemDataPath", value)
            End Set
        End Property

        ' The current folders are the local or the corporate set, as IsLocalData selects.
        Public Property DataPath As String
            Get
                ' IsLocalData is read from the registry on every access, so changing it redirects
                ' all three current paths at once.
                Return If(IsLocalData, LocalDataPath, CorporateDataPath)
            End Get
            Set(value As String)
                ' Only the set selected at this moment is written, and the other set keeps its
                ' value.
                If IsLocalData Then LocalDataPath = value Else CorporateDataPath = value
            End Set
        End Property

        Public Property SymbolLibraryPath As String
            Get
                Return If(IsLocalData, LocalSymbolLibraryPath, CorporateSymbolLibraryPath)
            End Get
            Set(value As String)
                If IsLocalData Then LocalSymbolLibraryPath = value Else CorporateSymbolLibraryPath = value
            End Set
        End Property

        Public Property SubSystemDataPath As String
            Get
                Return If(IsLocalData, LocalSubSystemDataPath, CorporateSubSystemDataPath)
            End Get
            Set(value As String)
                If IsLocalData Then LocalSubSystemDataPath = value Else CorporateSubSystemDataPath = value
            End Set
        End Property

        ''' <summary>True when the three current library folders exist.</summary>
        Public ReadOnly Property IsValidLibraryPaths As Boolean
            Get
                ' Each path is turned into native form first. The checks run in order and stop at
                ' the first missing folder.
                Return IO.Directory.Exists(NativePath(DataPath)) AndAlso IO.Directory.Exists(NativePath(SymbolLibraryPath)) _
                    AndAlso IO.Directory.Exists(NativePath(SubSystemDataPath))
            End Get
        End Property

        Public Property UseMDToolsData As Boolean
            Get
                ' Unlike IsLocalData, this defaults to False when unset.
                Return LibraryValue("UseMDToolsData", "False") = "True"
            End Get
            Set(value As Boolean)
                SetLibraryValue("UseMDToolsData", value.ToString)
            End Set
        End Property

        Public Property MDToolLibraryPath As String
            Get
                ' There is no shipped default here, so an unset or blank value gives an empty
                ' string.
                Return LibraryValue("MDToolLibraryPath", "")
            End Get
            Set(value As String)
                SetLibraryValue("MDToolLibraryPath", value)
            End Set
        End Property

        ''' <summary>The code builds paths with "\"; on other systems the separator is swapped.</summary>
        Friend Shared Function NativePath(path As String) As String
            ' On Windows the path comes back unchanged. Elsewhere each "\" becomes the native
            ' separator, so "Lib\Data" becomes "Lib/Data" where the separator is "/".
            If IO.Path.DirectorySeparatorChar = "\"c OrElse path Is Nothing Then Return path
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
