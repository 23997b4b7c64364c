Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32

Namespace HyDrawCAD900_Utility
    ''' <summary>
    ''' Product information, user settings kept in the registry, the drawing's HyDraw settings and
    ''' small file/form helpers. The library paths are in CUtility.Paths.vb.
    ''' </summary>
    Partial Public Class CUtility
        ''' <summary>
        ''' This is the same key the library-path helpers read and write, so these settings and the
        ''' library folders are stored side by side.
        ''' </summary>
        Public Const RegistryKeyPath As String = "Software\HyDrawCAD\Settings"
        ''' <summary>
        ''' ReadData and SaveData both look up the Xrecord under this key of the named objects
        ''' dictionary, so they must agree on it.
        ''' </summary>
        Private Const SettingsRecordName As String = "HyDrawSettings"

        ''' <summary>A value under HKEY_CURRENT_USER\Software\HyDrawCAD\Settings, or defaultValue.</summary>
        Friend Shared Function RegRead(ByVal name As String, ByVal defaultValue As String) As String
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryKeyPath)
                If key Is Nothing Then Return defaultValue
                ' GetValue falls back to the default only when the value is absent. An existing
                ' empty value comes back as empty text, whereas LibraryValue treats a blank value
                ' as unset.
                Return CStr(key.GetValue(name, defaultValue))
            End Using
        End Function

        Friend Shared Sub RegWrite(ByVal name As String, ByVal value As String)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryKeyPath)
                ' A Nothing value is stored as empty text, which RegRead then returns as is rather
                ' than as the default.
                key.SetValue(name, If(value, ""))
            End Using
        End Sub

        Public ReadOnly Property ProductVersion As String
            Get
                Dim v As Version = GetType(CUtility).Assembly.GetName().Version
                ' Only the first two parts are kept, so a version Major.Minor.Build.Revision gives
                ' "Major.Minor".
                Return v.Major & "." & v.Minor
            End Get
        End Property

        Public ReadOnly Property ProductBuildVersion As String
            Get
                Return GetType(CUtility).Assembly.GetName().Version.ToString()
            End Get
        End Property

        ''' <summary>True unless a licence server (LockServer) is set.</summary>
        Public ReadOnly Property LockIsStandAlone As Boolean
            Get
                ' RegRead does not trim, so any non-empty LockServer value, even a single space,
                ' makes this False.
                Return LockComputerName = ""
            End Get
        End Property

        Public ReadOnly Property LockComputerName As String
            Get
                Return RegRead("LockServer", "")
            End Get
        End Property

        Public Property QMUserName As String
            Get
                Return RegRead("QMUserName", "")
            End Get
            Set(ByVal value As String)
                RegWrite("QMUserName", value)
            End Set
        End Property

        Public Property QMPassword As String
            Get
                Return RegRead("QMPassword", "")
            End Get
            Set(ByVal value As String)
                RegWrite("QMPassword", value)
            End Set
        End Property

        ''' <summary>Whether the user may edit the local library.</summary>
        Public Property IsLocalDataPermission As Boolean
            Get
                ' The check is case-sensitive against "True", and an unset value means permitted.
                Return RegRead("LocalDataPermission", "True") = "True"
            End Get
            Set(ByVal value As Boolean)
                RegWrite("LocalDataPermission", value.ToString())
            End Set
        End Property

        ''' <summary>Folder of the drawing templates and settings files (default: the library's Settings folder).</summary>
        Public Property LocalSettingsPath As String
            Get
                ' Until a value is stored, the default follows the current DataPath, so it moves
                ' whenever IsLocalData or the data folder changes.
                Return RegRead("LocalSettingsPath", Path.Combine(DataPath, "Settings"))
            End Get
            Set(ByVal value As String)
                RegWrite("LocalSettingsPath", value)
            End Set
        End Property

        Public ReadOnly Property SearchCriteriaSettingsFile As String
            Get
                ' Derived on each read, so it always follows LocalSettingsPath.
                Return Path.Combine(LocalSettingsPath, "SearchCriteria.xml")
            End Get
        End Property

        ''' <summary>True when the current symbol library may be written (showMessage: tell the user when not).</summary>
        Public Function CheckDataWritePermission(ByVal showMessage As Boolean) As Boolean
            ' For the corporate set the registry permission flag is ignored, and only the write
            ' probe below decides.
            Dim permitted As Boolean = Not IsLocalData OrElse IsLocalDataPermission
            If permitted Then
                Try
                    ' Creating and deleting a file proves real write access to the folder. Any
                    ' exception, such as a missing folder or access denied, counts as not
                    ' permitted.
                    Dim probe As String = Path.Combine(SymbolLibraryPath, "~write.tmp")
                    File.WriteAllText(probe, "")
                    File.Delete(probe)
                Catch
                    permitted = False
                End Try
            End If
            If Not permitted AndAlso showMessage Then
                ' The message appears only when the caller asks for it, so the check can also run
                ' silently.
                MsgBox(New VestLocalization.ResManager().GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator"), MsgBoxStyle.Exclamation)
            End If
            Return permitted
        End Function

        Public Function GetFileName(ByVal filePath As String) As String
            Return Path.GetFileName(filePath)
        End Function

        Public Function GetFileNameWithOutExt(ByVal filePath As String) As String
            Return Path.GetFileNameWithoutExtension(filePath)
        End Function

        Public Function GetFolderPath(ByVal filePath As String) As String
            Return Path.GetDirectoryName(filePath)
        End Function

        ''' <summary>Centres the form on the screen under the mouse, kept inside its working area.</summary>
        Public Shared Sub GetFormLocationAsPerScreen(ByVal frm As Form)
            ' The screen is chosen from the cursor position, so with several monitors the form
            ' opens where the mouse is.
            Dim area As Rectangle = Screen.FromPoint(Cursor.Position).WorkingArea
            frm.StartPosition = FormStartPosition.Manual
            ' Integer division centres the form, so a 400-wide form in a 1920-wide area starts at
            ' Left + 760. Math.Max pins a form larger than the area to the area's top-left instead
            ' of a negative offset.
            frm.Location = New Point(area.Left + Math.Max(0, (area.Width - frm.Width) \ 2), area.Top + Math.Max(0, (area.Height - frm.Height) \ 2))
        End Sub

        ''' <summary>Scales the images of the controls to the screen's DPI (nothing to do at 96 DPI).</summary>
        Public Shared Sub SetImageScaling(ByVal controls As Control.ControlCollection)
            For Each c As Control In controls
                Dim factor As Single
                Using g As Graphics = c.CreateGraphics()
                    ' DPI is read per control through a short-lived Graphics. At 144 DPI the
                    ' factor is 1.5, so a 16×16 image becomes 24×24.
                    factor = g.DpiX / 96.0F
                End Using
                ' At 96 DPI or below the factor is at most 1, and images stay as they are.
                If factor > 1 Then
                    If TypeOf c Is ButtonBase AndAlso CType(c, ButtonBase).Image IsNot Nothing Then
                        Dim img As Image = CType(c, ButtonBase).Image
                        ' Each call scales from the current image, so this must run only once per
                        ' form, or images grow by the factor again.
                        CType(c, ButtonBase).Image = New Bitmap(img, CInt(img.Width * factor), CInt(img.Height * factor))
                    ElseIf TypeOf c Is PictureBox AndAlso CType(c, PictureBox).Image IsNot Nothing Then
                        ' The picture box keeps its size, and Zoom fits the image inside it while
                        ' keeping its aspect ratio.
                        CType(c, PictureBox).SizeMode = PictureBoxSizeMode.Zoom
                    End If
                End If
                ' Recursing reaches controls nested in containers, and it happens whether or not
                ' the parent itself was scaled.
                SetImageScaling(c.Controls)
            Next
        End Sub

        ''' <summary>
        ''' The HyDraw settings of the drawing (Xrecord "HyDrawSettings" of its named objects dictionary,
        ''' one "Name=Value" text per setting) over the program defaults (registry value DrawingSettings).
        ''' </summary>
        Public Shared Function ReadData(ByVal doc As Document) As Settings
            ' Starts from the class's own property defaults, and only named lines below override
            ' them.
            Dim result As New HyDrawCAD2021_Utility.Settings
            ' The program defaults come first and the drawing's lines are appended after them.
            ' Later lines overwrite earlier ones, so a setting stored in the drawing wins. An
            ' empty registry value yields one empty line, which is skipped below.
            Dim lines As New List(Of String)(RegRead("DrawingSettings", "").Split(ChrW(10)))
            If doc IsNot Nothing Then
                Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                    Dim nod As DBDictionary = CType(tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                    If nod.Contains(SettingsRecordName) Then
                        Dim rec As Xrecord = CType(tr.GetObject(nod.GetAt(SettingsRecordName), OpenMode.ForRead), Xrecord)
                        ' Every entry of the Xrecord is taken as one Name=Value line, whatever its
                        ' type code.
                        lines.AddRange(rec.Data.AsArray().Select(Function(tv) CStr(tv.Value)))
                    End If
                    tr.Commit()
                End Using
            End If
            For Each line As String In lines
                Dim i As Integer = line.IndexOf("="c)
                ' i > 0 skips lines without "=" and lines with an empty name. GetProperty is
                ' case-sensitive and returns Nothing for unknown names, so stale or misspelt
                ' entries are ignored.
                Dim p = If(i > 0, GetType(Settings).GetProperty(line.Substring(0, i)), Nothing)
                If p Is Nothing Then Continue For
                ' Everything after the first "=" is the value, so "Prefix=A=B" gives "A=B".
                Dim value As String = line.Substring(i + 1)
                ' Enums are stored as integers, so "Name=2" sets the member whose value is 2.
                ' Other types parse with the invariant culture, so "1.5" reads the same on every
                ' locale. A value that cannot be converted throws and stops the whole read.
                p.SetValue(result, If(p.PropertyType.IsEnum, [Enum].ToObject(p.PropertyType, CInt(value)), Convert.ChangeType(value, p.PropertyType, Globalization.CultureInfo.InvariantCulture)))
            Next
            Return result
        End Function

        ''' <summary>Keeps the settings in the drawing; with no drawing, as the program defaults.</summary>
        Public Shared Sub SaveData(ByVal oSettings As Settings, ByVal doc As Document)
            Dim lines As New List(Of String)
            For Each p In GetType(Settings).GetProperties()
                Dim value As Object = p.GetValue(oSettings)
                ' Enums are written as integers and everything else with the invariant culture, so
                ' ReadData can parse the text back.
                If p.PropertyType.IsEnum Then value = CInt(value)
                lines.Add(p.Name & "=" & Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
            Next
            If doc Is Nothing Then
                ' Without a drawing, the lines become the registry defaults, joined with line
                ' feeds to match the split in ReadData.
                RegWrite("DrawingSettings", String.Join(ChrW(10), lines))
                Return
            End If
            ' The document is locked because its database is written here, even when the caller
            ' runs outside a command.
            Using docLock As DocumentLock = doc.LockDocument()
                Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                    Dim nod As DBDictionary = CType(tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
                    Dim rec As Xrecord
                    ' An existing record is reused and overwritten. Otherwise a new one is put in
                    ' the dictionary and registered with the transaction so that the commit keeps
                    ' it.
                    If nod.Contains(SettingsRecordName) Then
                        rec = CType(tr.GetObject(nod.GetAt(SettingsRecordName), OpenMode.ForWrite), Xrecord)
                    Else
                        rec = New Xrecord()
                        nod.SetAt(SettingsRecordName, rec)
                        tr.AddNewlyCreatedDBObject(rec, True)
                    End If
                    ' All entries are replaced, one DxfCode.Text entry per line, so the record
                    ' always mirrors the full current property list.
                    rec.Data = New ResultBuffer(lines.Select(Function(l) New TypedValue(CInt(DxfCode.Text), l)).ToArray())
                    tr.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>The next item ID of the drawing: one more than the last used.</summary>
        Public Shared Function GetNewItemID(ByVal doc As Document) As String
            ' Nothing is stored here, so with a last used ID of 41 every call returns "42" until
            ' SaveLastItemIDUsed records a higher one.
            Return (ReadData(doc).LastItemIDUsed + 1).ToString()
        End Function

        ''' <summary>Records itemId as the drawing's last used item ID when it is numeric and higher.</summary>
        Public Shared Sub SaveLastItemIDUsed(ByVal itemId As Object, ByVal doc As Document)
            Dim n As Integer
            Dim s As Settings = ReadData(doc)
            ' Non-numeric IDs, and IDs not above the stored one, change nothing. With 41 stored,
            ' "40" and "A7" are ignored, while "57" stores 57. When doc is Nothing, the registry
            ' defaults are updated instead.
            If Integer.TryParse(CStr(itemId), n) AndAlso n > s.LastItemIDUsed Then
                s.LastItemIDUsed = n
                SaveData(s, doc)
            End If
        End Sub
    End Class
End Namespace
