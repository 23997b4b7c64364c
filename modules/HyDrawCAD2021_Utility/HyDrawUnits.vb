Imports Autodesk.AutoCAD.ApplicationServices

Namespace HyDrawCAD2021_Utility
    ''' <summary>The unit categories of the library (table UnitCategories of the general data file) with their primary units.</summary>
    Public Class HyDrawUnits
        Public ReadOnly Property Categories As New Units

        Public Sub New(ByVal doc As Document, ByVal fromLibraryOnly As Boolean)
            ' Opens the general data file on each construction and reads every row of its
            ' UnitCategories table, in row order. The columns ID, InternalName, MetricUnit and
            ' ImperialUnit must be present and non-null, or CInt or CStr throws.
            For Each row As DataRow In HyDrawCAD_DataInterface.DataStore.Open(HyDrawCAD_DataInterface.DataStore.GeneralDataPath(), False).Tables("UnitCategories").Rows
                Categories.Add(New UnitCategoryInfo With {.ID = CInt(row("ID")), .InternalName = CStr(row("InternalName")),
                               .PrimaryUnitMetric = CStr(row("MetricUnit")), .PrimaryUnitImperial = CStr(row("ImperialUnit"))})
            Next
        End Sub

        Public Class UnitCategoryInfo
            Public Property ID As Integer
            Public Property InternalName As String
            Public Property PrimaryUnitMetric As String
            Public Property PrimaryUnitImperial As String
        End Class

        Public Class Units
            Inherits List(Of UnitCategoryInfo)

            ''' <summary>The category with this ID; throws when there is none.</summary>
            Public Function UnitCategory(ByVal id As Integer) As UnitCategoryInfo
                ' When the ID may be missing, call UnitCategoryExistByID first. With duplicate IDs
                ' the row added first wins.
                Return First(Function(c) c.ID = id)
            End Function

            Public Function UnitCategoryExistByID(ByVal id As Integer) As Boolean
                ' Returns False on an empty list, and does not throw.
                Return Exists(Function(c) c.ID = id)
            End Function

            Public Function UnitByInternalName(ByVal internalName As String) As UnitCategoryInfo
                ' Matching ignores case, so "length" and "LENGTH" find the same category. Like
                ' UnitCategory, this throws when nothing matches.
                Return First(Function(c) String.Equals(c.InternalName, internalName, StringComparison.OrdinalIgnoreCase))
            End Function
        End Class
    End Class
End Namespace
