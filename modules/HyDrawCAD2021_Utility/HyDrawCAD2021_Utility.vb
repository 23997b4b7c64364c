Namespace HyDrawCAD2021_Utility
    ''' <summary>The utility module under the name the Library Explorer uses (same members).</summary>
    Public Class CUtility
        Inherits HyDrawCAD900_Utility.CUtility
    End Class

    ''' <summary>CUtility.ReadData returns instances of this class, so both names take them.</summary>
    Public Class Settings
        Inherits HyDrawCAD900_Utility.Settings
    End Class
End Namespace
