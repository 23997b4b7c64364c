' Stand-in for the online component-data service: its data-access settings dialog, the manufacturers whose
' online data the Library Explorer searches (kept in <LocalSettingsPath>\OnlineDataAccessSettings.xml).
Imports System.Xml.Serialization

Namespace HyDrawCAD_DataInterface

    Public Class ManufacturerNames

        Private ReadOnly mSerialNumber As String
        Private ReadOnly mInternet As Boolean

        Public Sub New(ByVal SerialNumber As String, ByVal Internet As Boolean)
            mSerialNumber = SerialNumber
            mInternet = Internet
        End Sub

        Friend Shared ReadOnly Property SettingsFile As String
            Get
                Return IO.Path.Combine(New HyDrawCAD900_Utility.CUtility().LocalSettingsPath, "OnlineDataAccessSettings.xml")
            End Get
        End Property

        ''' <summary>The stored settings, Nothing when there are none.</summary>
        Friend Shared Function ReadSettings() As ManufacturersSettings
            Dim path As String = SettingsFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(path) Then Return Nothing
            Using reader As New IO.StreamReader(path)
                Return CType(New XmlSerializer(GetType(ManufacturersSettings)).Deserialize(reader), ManufacturersSettings)
            End Using
        End Function

        ''' <summary>
        ''' Shows the service's manufacturers with the stored choice (all checked when none is stored); OK stores
        ''' the checked ones.
        ''' </summary>
        Public Sub ShowSettingsOption()
            Dim stored As ManufacturersSettings = ReadSettings()
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim names As New List(Of String)
            For Each r As DataRow In New ComponentData(HyDrawComponentDataService.DataFile).GetManufacturers().Rows
                names.Add(CStr(r("Manufacturer")))
            Next
            If stored IsNot Nothing Then names.AddRange(stored.Manufacturers.ManufacturerNames.Select(Function(m) m.Name).Where(Function(n) Not names.Contains(n)))
            For Each name As String In names
                Dim entry As ManufacturerName = If(stored Is Nothing, Nothing, stored.Manufacturers.ManufacturerNames.FirstOrDefault(Function(m) m.Name = name))
                list.Items.Add(name, entry Is Nothing OrElse entry.IsChecked)
            Next
            Using dlg As New Form With {.Text = "Component data access", .ClientSize = New Size(300, 320), .StartPosition = FormStartPosition.CenterScreen,
                                        .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False}
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                buttons.Controls.AddRange({cancel, ok})
                dlg.Controls.Add(list)
                dlg.Controls.Add(buttons)
                dlg.AcceptButton = ok
                dlg.CancelButton = cancel
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            End Using
            Dim settings As New ManufacturersSettings
            For i As Integer = 0 To list.Items.Count - 1
                settings.Manufacturers.ManufacturerNames.Add(New ManufacturerName With {.Name = CStr(list.Items(i)), .IsChecked = list.GetItemChecked(i)})
            Next
            Dim path As String = SettingsFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            Using writer As New IO.StreamWriter(path)
                Call New XmlSerializer(GetType(ManufacturersSettings)).Serialize(writer, settings)
            End Using
        End Sub

    End Class

End Namespace
