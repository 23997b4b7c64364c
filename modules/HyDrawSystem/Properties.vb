Namespace HyDrawSystem

    ''' <summary>One property of a symbol, subsystem or model: internal name, display name and value.</summary>
    Public Class PropertySpec
        ''' <summary>
        ''' Datatype below holds these values as a plain Integer.
        ''' </summary>
        Public Enum EnumDataType
            Text = 1
            [Integer] = 2
            [Decimal] = 3
            YesNo = 4
        End Enum
        Public Property InternalName As String = ""
        Public Property Name As String = ""
        ''' <summary>
        ''' Starts as "" rather than Nothing.
        ''' </summary>
        Public Property Value As Object = ""
        Public Property Visible As Boolean
        ''' <summary>
        ''' True by default. Editproperties gives a grid row only to displayable properties.
        ''' </summary>
        Public Property Displayable As Boolean = True
        Public Property Datatype As Integer = EnumDataType.Text
        Public Property UnitCategory As Integer
        Public Property SortKey As Integer
        Public Sub New()
        End Sub
        Public Sub New(ByVal internalName As String, ByVal name As String)
            Me.InternalName = internalName
            Me.Name = name
        End Sub
    End Class

    Public Class PropertyValueChangedEventArgs
        Inherits EventArgs
        Public Property PropertyChanged As PropertySpec
        Public Sub New(ByVal prop As PropertySpec)
            PropertyChanged = prop
        End Sub
    End Class

    ''' <summary>An ordered list of PropertySpec, indexed by position or by internal name.</summary>
    Public Class Properties
        Implements IEnumerable
        ''' <summary>
        ''' Protected so that derived collections such as ModelData share the same list.
        ''' </summary>
        Protected mList As New List(Of PropertySpec)
        Public Event PropertyEditValueFromMasterListInvoked(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)

        ''' <summary>
        ''' Position lookup: an index outside 0 to Count - 1 throws, as List does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As PropertySpec
            Get
                Return mList(index)
            End Get
        End Property
        ''' <summary>
        ''' Case-insensitive match on InternalName. The first match wins among duplicates, and
        ''' Nothing is returned when there is none.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal internalName As String) As PropertySpec
            Get
                Return mList.FirstOrDefault(Function(p) String.Equals(p.InternalName, internalName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        ''' <summary>
        ''' Same value as Count.
        ''' </summary>
        Public ReadOnly Property PropertyCount As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Public Function PropertyExists(ByVal internalName As String) As Boolean
            Return Item(internalName) IsNot Nothing
        End Function
        ''' <summary>
        ''' No duplicate or Nothing check. A later duplicate can only be reached by position, since
        ''' the name lookup returns the first match.
        ''' </summary>
        Public Sub AddProperty(ByVal prop As PropertySpec)
            mList.Add(prop)
        End Sub
        ''' <summary>
        ''' Editproperties calls this on a double-click. The collection itself is the sender, and
        ''' the handler may set the property's Value.
        ''' </summary>
        Public Sub RaiseEditValueFromMasterList(ByVal prop As PropertySpec)
            RaiseEvent PropertyEditValueFromMasterListInvoked(Me, New PropertyValueChangedEventArgs(prop))
        End Sub
        ''' <summary>
        ''' Enumerates in insertion order, yielding PropertySpec items as Object.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    ''' <summary>Model properties returned by the component data service.</summary>
    Public Class ModelData
        Inherits Properties
    End Class

    Public Class LinkedDocument
        Public Property FileName As String = ""
        Public Property Description As String = ""
        Public Property FolderPath As String = ""
    End Class

    ''' <summary>The documents linked to a model.</summary>
    Public Class LinkedData
        Inherits List(Of LinkedDocument)
    End Class

    Public Class Accessory
        Public Property NameID As String = ""
        ''' <summary>
        ''' Each accessory starts with its own "ItemID" property.
        ''' </summary>
        Public Property ItemID As New PropertySpec("ItemID", "Item ID")
    End Class

    Public Class Accessories
        Inherits List(Of Accessory)
    End Class

    Namespace Utilities
        ''' <summary>Drawing unit; values match HyDrawCAD900_Utility.Settings.EnumUnitType (0 metric, 1 imperial).</summary>
        Public Enum EnumUnitType
            ''' <summary>
            ''' The aliases share the numbers 0 and 1, so casting between this enum and the other
            ''' unit enum keeps the meaning. ToString on a shared value may return any of its names.
            ''' </summary>
            Metric = 0
            MetricUnit = 0
            Imperial = 1
            ImperialUnit = 1
            ImperialUnitType = 1
            English = 1
        End Enum
    End Namespace

    Namespace Components
        ''' <summary>A symbol's data read from the drawing: its property groups.</summary>
        Public Class Component
            ''' <summary>
            ''' Each group starts as its own empty collection.
            ''' </summary>
            Public Property ModelData As New Properties
            Public Property DesignData As New Properties
            Public Property InternalProperties As New Properties
        End Class
    End Namespace

End Namespace
