Namespace HyDrawCAD_DataInterface

    ''' <summary>The online-data access settings (XmlSerializer, OnlineDataAccessSettings.xml): the manufacturers to search.</summary>
    Public Class ManufacturersSettings
        ''' <summary>
        ''' Created with the settings object, so the list is never Nothing even when the stored
        ''' settings hold no manufacturers.
        ''' </summary>
        Public Property Manufacturers As New ManufacturerList
    End Class

    Public Class ManufacturerList
        Public Property ManufacturerNames As New List(Of ManufacturerName)

        ''' <summary>
        ''' Computed from ManufacturerNames on every read and has no setter, so it always matches
        ''' the list's real size.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return ManufacturerNames.Count
            End Get
        End Property
    End Class

    Public Class ManufacturerName
        Public Property Name As String
        Public Property IsChecked As Boolean
    End Class

End Namespace
