' Stands in for MetroFramework (MetroModernUI): the style and theme enums the designer files set.
Namespace MetroFramework

    Public Enum MetroColorStyle
        [Default] = 0
        Blue = 4
    End Enum

    Public Enum MetroThemeStyle
        [Default] = 0
        Light = 1
    End Enum

End Namespace
