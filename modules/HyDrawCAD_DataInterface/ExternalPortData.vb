Namespace HyDrawCAD_DataInterface

    ''' <summary>Port types and sizes of external ports (general data, values kept in metric units).</summary>
    Public Class ExternalPortData
        Implements IDisposable

        Private ReadOnly mData As DataSet = DataStore.Open(DataStore.GeneralDataPath(), False)

        ''' <summary>The port types: [0] PortType.</summary>
        Public Function GetPortType() As DataTable
            Return New DataView(mData.Tables("PortSizes"), "", "PortType", DataViewRowState.CurrentRows).ToTable(True, "PortType")
        End Function

        ''' <summary>
        ''' The sizes of a port type rated for at least the pressure (given in the drawing's unit; blank: all), in
        ''' the drawing's unit (0 metric, 1 imperial), smallest flow first (pressure or return line flow).
        ''' </summary>
        Public Function GetPortSizeData(ByVal PressureLine As Boolean, ByVal PortType As String, ByVal Pressure As String, ByVal PortSizeID As Integer, ByVal UnitType As Integer) As DataTable
            Dim units As New HyDrawGenData()
            Dim bar As Integer = units.GetUnitIDByInternalName("bar"), psi As Integer = units.GetUnitIDByInternalName("poundspersquareinch")
            Dim lpm As Integer = units.GetUnitIDByInternalName("litresperminute"), gpm As Integer = units.GetUnitIDByInternalName("gallonsperminute")
            Dim flow As String = If(PressureLine, "PressureLineMaxFlow", "ReturnLineMaxFlow")
            Dim filter As String = "PortType = " & DataStore.Q(PortType)
            Dim p As Double
            If Double.TryParse(Pressure, p) Then
                If UnitType = 1 Then p = CDbl(units.GetConvertedValue(p.ToString, psi, bar))
                filter &= " AND RatedPressure >= " & p.ToString(Globalization.CultureInfo.InvariantCulture)
            End If
            Dim t As DataTable = New DataView(mData.Tables("PortSizes"), filter, flow, DataViewRowState.CurrentRows).ToTable()
            t.Columns.Remove("PortType")
            If UnitType = 1 Then
                For Each r As DataRow In t.Rows
                    r("RatedPressure") = CDbl(units.GetConvertedValue(CStr(r("RatedPressure")), bar, psi))
                    r("PressureLineMaxFlow") = CDbl(units.GetConvertedValue(CStr(r("PressureLineMaxFlow")), lpm, gpm))
                    r("ReturnLineMaxFlow") = CDbl(units.GetConvertedValue(CStr(r("ReturnLineMaxFlow")), lpm, gpm))
                Next
            End If
            Return t
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
