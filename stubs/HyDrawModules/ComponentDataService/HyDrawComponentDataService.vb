' Stand-in for the online component-data service (a web service that cannot be had here). It answers from a
' local data file of the library's general-data layout (DataSet XML): the file named by the registry value
' HKCU\Software\HyDrawCAD\Settings\OnlineComponentDataFile, default <DataPath>\OnlineComponentData.xml.
' Its table "Subscriptions" (SerialNumber, ValidFrom, Expiry) holds the subscribed licence serials.
Imports Microsoft.Win32

Namespace HyDrawCAD_DataInterface

    Public Class HyDrawComponentDataService

        Private Const MaxRows As Integer = 200

        ''' <summary>The service's data file (the setting, or the default beside the general data).</summary>
        Public Shared ReadOnly Property DataFile As String
            Get
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\HyDrawCAD\Settings")
                    Dim value As String = If(key Is Nothing, "", CStr(key.GetValue("OnlineComponentDataFile", "")))
                    If value.Trim <> "" Then Return value
                End Using
                Return New HyDrawCAD900_Utility.CUtility().DataPath & "\OnlineComponentData.xml"
            End Get
        End Property

        Private ReadOnly mData As New ComponentData(DataFile)

        Private Shared Function NativeDataFile() As String
            Return DataFile.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The whole data file with the tables its schema names (empty when missing).</summary>
        Private Shared Function ReadData() As DataSet
            Dim ds As New DataSet()
            If IO.File.Exists(NativeDataFile) Then ds.ReadXml(NativeDataFile)
            Return ds
        End Function

        ''' <summary>
        ''' The subscription of a licence serial: True with its dates when subscribed and not expired.
        ''' An unknown or empty serial is not subscribed; an expired one sets Expired. When the service's data
        ''' cannot be reached the service shows its own message (MessageShown).
        ''' </summary>
        Public Function ValidateVESTOnlineDataUser(ByVal SerialNumber As String, ByRef MessageShown As Boolean, ByRef ValidFrom As DateTime, ByRef Expiry As DateTime, ByRef Expired As Boolean) As Boolean
            MessageShown = False
            Expired = False
            If Not IO.File.Exists(NativeDataFile) Then
                MsgBox("The component data service cannot be reached (" & DataFile & ").", MsgBoxStyle.Exclamation)
                MessageShown = True
                Return False
            End If
            If String.IsNullOrWhiteSpace(SerialNumber) Then Return False
            Dim ds As DataSet = ReadData()
            If Not ds.Tables.Contains("Subscriptions") Then Return False
            For Each r As DataRow In ds.Tables("Subscriptions").Rows
                If String.Equals(CStr(r("SerialNumber")).Trim, SerialNumber.Trim, StringComparison.OrdinalIgnoreCase) Then
                    ValidFrom = CDate(r("ValidFrom"))
                    Expiry = CDate(r("Expiry"))
                    Expired = Expiry < DateTime.Today
                    Return Not Expired
                End If
            Next
            Return False
        End Function

        Public Function ISUserDataAvailable(ByVal SerialNumber As String) As Boolean
            Dim from, until As DateTime, shown, expired As Boolean
            Return ValidateVESTOnlineDataUser(SerialNumber, shown, from, until, expired) OrElse expired
        End Function

        ''' <summary>The subscription periods used by a serial ("from - to" texts); Expired when the last has ended.</summary>
        Public Function UserLicenseUsed(ByVal SerialNumber As String, ByRef Expired As Boolean) As String()
            Dim from, until As DateTime, shown As Boolean
            If ValidateVESTOnlineDataUser(SerialNumber, shown, from, until, Expired) OrElse Expired Then
                Return {from.ToShortDateString & " - " & until.ToShortDateString}
            End If
            Return New String() {}
        End Function

        Public Function GetCompTypeGroup(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean, ByVal IsAll As Boolean, ByVal IsFirstTime As Boolean) As DataTable
            Return mData.GetComponentTypeGroup(ApplicationID, IsSubSystem, IsAll)
        End Function

        ''' <summary>A whole table of the service's data ("ComponentTypes": ID, ComponentType, ComponentType_IT, ComponentTypeGroupID, ApplicationID, HasSymbol, IsSubSystems).</summary>
        Public Function GetTableData(ByVal TableName As String) As DataTable
            Dim ds As DataSet = ReadData()
            Return If(ds.Tables.Contains(TableName), ds.Tables(TableName).Copy(), New DataTable(TableName))
        End Function

        Public Function GetCompTypeIDFromCompType(ByVal ComponentType As String, ByVal ApplicationID As Integer) As Integer
            Return mData.GetCompTypeIDFromCompType(ComponentType, ApplicationID)
        End Function

        Public Function GetMasterTableByComponentType(ByVal ComponentType As String, ByVal TableName As String) As DataTable
            Return mData.GetMasterTableByComponentType(ComponentType, TableName)
        End Function

        Private Shared Function TypeList(ByVal ComponentTypeID As Integer) As Integer()
            Return If(ComponentTypeID > 0, {ComponentTypeID}, Nothing)
        End Function

        ''' <summary>At most the first 200 rows; RowCount gets the number found.</summary>
        Private Shared Function Limited(ByVal t As DataTable, ByRef RowCount As Integer) As DataTable
            RowCount = t.Rows.Count
            While t.Rows.Count > MaxRows
                t.Rows.RemoveAt(t.Rows.Count - 1)
            End While
            Return t
        End Function

        ''' <summary>The model search of the local data (ComponentData.GetSearchDataBaseModel) over the service's data; 0 = all types.</summary>
        Public Function GetSearchDataBaseModelServices(ByVal SerialNumber As String, ByVal ComponentTypeID As Integer, ByVal Manufacturers As String(), ByVal ModelCode As String, ByVal Criteria As String(), ByRef SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As Integer, ByVal Conditions As String(), ByRef RowCount As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
            Dim multiple As Boolean
            Return Limited(mData.GetSearchDataBaseModel(TypeList(ComponentTypeID), Manufacturers, ModelCode, Criteria, SearchBy, ApplicationID, UnitType, Conditions, multiple), RowCount)
        End Function

        Public Function GetModelsLinkedByModelFamilyServices(ByVal SerialNumber As String, ByVal ComponentTypeID As Integer, ByVal Manufacturers As String(), ByVal BaseModel As String, ByVal Criteria As String(), ByVal ApplicationID As Integer, ByVal UnitType As Integer, ByVal Conditions As String(), ByRef RowCount As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
            Return Limited(mData.GetModelsLinkedByModelFamily(TypeList(ComponentTypeID), Manufacturers, BaseModel, Criteria, ApplicationID, UnitType, Conditions), RowCount)
        End Function

        ''' <summary>The models linked to a symbol of a library: ModelCode, BaseModel, Description, Manufacturer, ComponentTypeId, ModelCodeId.</summary>
        Public Function GetModelDataLinkedToSymbol(ByVal DrawingName As String, ByVal LibraryID As Integer) As DataTable
            Dim multiple As Boolean
            Return mData.GetModelDataLinkedToSymbolMultModelFamily(DrawingName, LibraryID, multiple)
        End Function

        Public Function GetSymbolNamesFromModelCodeServices(ByVal ModelCode As String, ByVal SerialNumber As String, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
            Return mData.GetSymbolNamesFromModelCode(ModelCode)
        End Function

        Public Function GetSymbolNamesFromBaseModelServices(ByVal BaseModel As String, ByVal SerialNumber As String, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
            Return mData.GetSymbolNamesFromBaseModel(BaseModel)
        End Function

        ''' <summary>The symbols of a library linked to a model family of a manufacturer and component types: [0] DrawingName, [1] LibraryID.</summary>
        Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal SerialNumber As String, ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal ComponentTypeIDs As Integer(), ByVal BaseModel As String, ByVal IsUserOnlineData As Boolean) As DataTable
            Dim t As DataTable = mData.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(Manufacturer, ComponentTypeIDs, BaseModel)
            Return New DataView(t, "LibraryID = " & LibraryID, "", DataViewRowState.CurrentRows).ToTable()
        End Function

        ''' <summary>A model's data in the unit type (Nothing for an unknown model).</summary>
        Public Function GetModelProperties(ByVal SerialNumber As String, ByVal ModelCode As String, ByVal UnitType As Integer, ByVal IsUserOnlineData As Boolean) As HyDrawSystem.ModelData
            Dim found As HyDrawSystem.Properties = mData.GetModelProperties(ModelCode, UnitType)
            If found.Count = 0 Then Return Nothing
            Dim result As New HyDrawSystem.ModelData
            For Each spec As HyDrawSystem.PropertySpec In found
                result.AddProperty(spec)
            Next
            Return result
        End Function

        ''' <summary>The documents linked to a model (file name, description, folder).</summary>
        Public Function GetLnkedDocs(ByVal SerialNumber As String, ByVal ModelCode As String, ByVal IsUserOnlineData As Boolean) As HyDrawSystem.LinkedData
            Dim result As New HyDrawSystem.LinkedData
            For Each r As DataRow In mData.GetLinkDocs(mData.getModelCodeIDbyModelCode(ModelCode)).Rows
                result.Add(New HyDrawSystem.LinkedDocument With {.FileName = CStr(r("FileName")), .Description = r("Description").ToString, .FolderPath = r("DocPath").ToString})
            Next
            Return result
        End Function

        ''' <summary>The manufacturers chosen in the data-access settings (Nothing when none are stored: all).</summary>
        Public Function FetchManufacturersFromXml() As String()
            Dim stored As ManufacturersSettings = ManufacturerNames.ReadSettings()
            If stored Is Nothing Then Return Nothing
            Return stored.Manufacturers.ManufacturerNames.Where(Function(m) m.IsChecked).Select(Function(m) m.Name).ToArray()
        End Function

        Public Function GetDataSheet(ByVal SerialNumber As String, ByVal ModelCode As String, ByVal IsUserOnlineData As Boolean) As String
            Return mData.GetDataSheet(ModelCode)
        End Function

    End Class

End Namespace
