Namespace HyDrawCAD_Settings
    ''' <summary>
    ''' The Library Explorer's search settings, read with XmlSerializer from
    ''' CUtility.SearchCriteriaSettingsFile.
    ''' </summary>
    Public Class SearchCriteria
        ''' <summary>"MODELCODE" or "PARTNUMBER".</summary>
        Public Property SearchUsing As String = "MODELCODE"
        ''' <summary>The properties offered as search parameters (Nothing when none are set).</summary>
        Public Property DisplayProperty As oPropertyy()

        Public Function IsContains(ByVal internalName As String) As Boolean
            Return GetPropertyy(internalName) IsNot Nothing
        End Function

        Public Function GetPropertyy(ByVal internalName As String) As oPropertyy
            If DisplayProperty Is Nothing Then Return Nothing
            Return DisplayProperty.FirstOrDefault(Function(p) String.Equals(p.InternalName, internalName, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>One search parameter: its condition ("=", "&lt;", ...), range (percent) and master table.</summary>
    Public Class oPropertyy
        Public Property InternalName As String
        Public Property Condition As String = "="
        Public Property Range As String = ""
        Public Property UseMaster As Boolean
        Public Property TableName As String = ""
    End Class
End Namespace
