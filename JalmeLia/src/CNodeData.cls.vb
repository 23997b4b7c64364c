' Holds a flat list of nodes in four parallel arrays, which are filled through AddNode and read
' back by index. It also looks up a symbol's path, application name and component type for a
' drawing name. Index 0 is never filled, so valid node indices run from 1 to getCount.
Imports ZalviNex_DataInterface

Friend Class CNodeData


    Private mvarNodeID() As String
    Private mvarNodeName() As String
    Private mvarNodeParentID() As String
    Private mvarNodeTag() As String

    ''' <summary>
    ''' Count of added nodes and also the highest filled index; as an Int16 it is capped at 32767.
    ''' </summary>
    Private mvarCount As Int16

    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarNodeID(mvarCount)
        ReDim mvarNodeName(mvarCount)
        ReDim mvarNodeParentID(mvarCount)
        ReDim mvarNodeTag(mvarCount)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' The count is incremented before resizing, so each node goes into the new last slot and the
    ''' first node is stored at 1. No duplicate check is made, so adding the same ID twice keeps
    ''' both entries.
    ''' </summary>
    Public Sub AddNode(ByVal oNodeID As String, ByVal oParenID As String, ByVal oNodeName As String, ByVal oNodeTag As String)

        mvarCount = mvarCount + 1

        ReDim Preserve mvarNodeID(mvarCount)
        ReDim Preserve mvarNodeName(mvarCount)
        ReDim Preserve mvarNodeParentID(mvarCount)
        ReDim Preserve mvarNodeTag(mvarCount)
        mvarNodeID(mvarCount) = oNodeID
        mvarNodeName(mvarCount) = oNodeName
        mvarNodeParentID(mvarCount) = oParenID
        mvarNodeTag(mvarCount) = oNodeTag
    End Sub

    Public Function getCount() As Int16
        getCount = mvarCount
    End Function

    Public Function getNodeTag(ByVal Index As Int16) As String
        getNodeTag = mvarNodeTag(Index)
    End Function

    Public Function getNodeID(ByVal Index As Int16) As String
        getNodeID = mvarNodeID(Index)
    End Function

    'Read node name.
    Public Function getNodeName(ByVal Index As Int16) As String
        getNodeName = mvarNodeName(Index)
    End Function

    'Read node Parent ID.
    Public Function getNodeParentID(ByVal Index As Int16) As String
        getNodeParentID = mvarNodeParentID(Index)
    End Function

    ''' <summary>
    ''' Returns True and sets the three ByRef outputs from the first returned row only. With no rows
    ''' it returns False and leaves every ByRef argument unchanged, including strMsg.
    ''' </summary>
    Public Function GetSymbolDetailsByDrawingName(ByVal strDatabasePath As String, ByVal strDrawingName As String, ByRef strPath As String, ByRef strSymbolType As String, ByRef strCompType As String, ByRef strMsg As String) As Boolean
        Dim oSymbolLibraryData As New SymbolLibraryData(strDatabasePath)
        Dim dtGenData As DataTable
        Dim oGenData As JalnoVikGenData
        Dim oDataList As ComponentData
        Dim i As Integer
        Try
            ' An error from this query is not caught, so it reaches the caller after the symbol
            ' data object has been disposed.
            dtGenData = oSymbolLibraryData.GetSymbolDetailsByDrawingName(strDrawingName)
        Finally
            If Not oSymbolLibraryData Is Nothing Then
                oSymbolLibraryData.Dispose()
                oSymbolLibraryData = Nothing
            End If
        End Try

        oGenData = New JalnoVikGenData
        oDataList = New ComponentData
        Try
            For i = 0 To dtGenData.Rows.Count - 1
                strPath = dtGenData.Rows(i).Item("Path")
                strSymbolType = oGenData.GetApplicationName(dtGenData.Rows(i).Item("ApplicationID"))
                strCompType = oDataList.GetCompTypeFromCompTypeID(dtGenData.Rows(i).Item("ComponentTypeID"))
                GetSymbolDetailsByDrawingName = True
                Exit Function
            Next
        Catch ex As Exception
            strMsg = ex.Message
            GetSymbolDetailsByDrawingName = False
            Exit Function
        Finally
            If Not oDataList Is Nothing Then
                oDataList.Dispose()
                oDataList = Nothing
            End If
            If Not oGenData Is Nothing Then
                oGenData.Dispose()
                oGenData = Nothing
            End If
            dtGenData = Nothing
        End Try
        Return False
    End Function
End Class
