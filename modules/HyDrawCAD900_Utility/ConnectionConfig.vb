Imports Microsoft.Win32

Namespace HyDrawCAD900_Utility
    ''' <summary>
    ''' The connection line types: the six fixed ones first (Pressure, Tank, Suction, Pilot, Drain,
    ''' Working), then custom ones. Kept in the registry under Software\HyDrawCAD\ConnectionTypes as
    ''' values Type0, Type1, ... = "InternalName|Name|Colour|LinePattern|Layer".
    ''' </summary>
    Public Class ConnectionConfig
        Public Const RegistryKeyPath As String = "Software\HyDrawCAD\ConnectionTypes"
        ''' <summary>
        ''' These are used whenever fewer than six types are stored. The colours are OLE colour
        ''' numbers kept as text.
        ''' </summary>
        Private Shared ReadOnly Defaults As String() = {
            "Pressure|Pressure|255|CONTINUOUS|HYD_PRESSURE",
            "Tank|Return|16711680|CONTINUOUS|HYD_RETURN",
            "Suction|Suction|65280|CONTINUOUS|HYD_SUCTION",
            "Pilot|Pilot|16711935|DASHED|HYD_PILOT",
            "Drain|Drain|16776960|DASHED|HYD_DRAIN",
            "Working|Working|BYLAYER|BYLAYER|HYD_WORKING",
            "Line1|Custom Line 1|33023|CONTINUOUS|HYD_CUSTOM1"}

        Public Class LineType
            Public Property InternalName As String
            Public Property ConnectionTypeName As String
            ''' <summary>An OLE colour as text, or "BYLAYER".</summary>
            Public Property ConnectionLineColor As String
            ''' <summary>A linetype name, "CONTINUOUS" or "BYLAYER".</summary>
            Public Property LinePattern As String
            Public Property Layer As String
        End Class

        Public Class Connections
            Public ReadOnly Property ConnectionTypes As New List(Of LineType)

            ''' <summary>The type with this internal name; throws when there is none.</summary>
            Public ReadOnly Property ConnectionType(ByVal internalName As String) As LineType
                Get
                    ' The match is exact and case-sensitive.
                    Return ConnectionTypes.First(Function(t) t.InternalName = internalName)
                End Get
            End Property

            Public Function InternalNameByName(ByVal name As String) As String
                ' Looks the type up by its display name, as an exact match. It throws when nothing
                ' matches, and with duplicate names the first one wins.
                Return ConnectionTypes.First(Function(t) t.ConnectionTypeName = name).InternalName
            End Function
        End Class

        Public ReadOnly Property ConnectionLines As Connections
            Get
                Dim result As New Connections
                Dim stored As New List(Of String)
                ' The key is opened read-only, and a missing key falls through to the defaults.
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryKeyPath)
                    If key IsNot Nothing Then
                        ' Reads Type0, Type1 and so on, and stops at the first gap, so a missing
                        ' Type2 also hides Type3 and every later value.
                        Do While key.GetValue("Type" & stored.Count) IsNot Nothing
                            stored.Add(CStr(key.GetValue("Type" & stored.Count)))
                        Loop
                    End If
                End Using
                ' With fewer than six stored lines the stored list is dropped entirely and all
                ' seven defaults are used. With six or more, the stored lines are taken as they
                ' are.
                For Each line As String In If(stored.Count >= 6, stored.ToArray(), Defaults)
                    ' Each line needs at least five "|"-separated fields or the indexing throws,
                    ' and a "|" inside a name shifts the fields that follow.
                    Dim f As String() = line.Split("|"c)
                    result.ConnectionTypes.Add(New LineType With {.InternalName = f(0), .ConnectionTypeName = f(1), .ConnectionLineColor = f(2), .LinePattern = f(3), .Layer = f(4)})
                Next
                Return result
            End Get
        End Property

        ''' <summary>Stores the types in the given order (the six fixed ones first).</summary>
        Public Sub SaveConnectionLines(ByVal lines As Connections)
            ' The key is deleted first so that types removed from the list leave no TypeN values
            ' behind for the reader to pick up. False means no error when the key does not exist.
            Registry.CurrentUser.DeleteSubKeyTree(RegistryKeyPath, False)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryKeyPath)
                ' The list index becomes the value name, so the list order is the stored order.
                ' Saving fewer than six types makes ConnectionLines return the defaults next time.
                For i As Integer = 0 To lines.ConnectionTypes.Count - 1
                    Dim t As LineType = lines.ConnectionTypes(i)
                    key.SetValue("Type" & i, String.Join("|", t.InternalName, t.ConnectionTypeName, t.ConnectionLineColor, t.LinePattern, t.Layer))
                Next
            End Using
        End Sub
    End Class
End Namespace
