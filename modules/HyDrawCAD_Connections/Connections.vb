Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Namespace HyDrawCAD_Connections

    ''' <summary>A connection line and the symbol ports its two ends lie on.</summary>
    Public Class Connection
        Public Property ObjectId As ObjectId
        Public Property ConnectionType As String = ""
        ''' <summary>
        ''' True only when that end matched a port; otherwise the matching symbol and port ids keep
        ''' their default ObjectId.Null.
        ''' </summary>
        Public Property isStartContsToSymbol As Boolean
        Public Property isEndContsToSymbol As Boolean
        Public Property StartConnectedToSymbolID As ObjectId
        Public Property StartConnectedToPortID As ObjectId
        Public Property EndConnectedToSymbolID As ObjectId
        Public Property EndConnectedToPortID As ObjectId
    End Class

    ''' <summary>The connection lines of a drawing, keyed by polyline id.</summary>
    Public Class Connections
        Private ReadOnly mDoc As Document
        ''' <summary>
        ''' Filled by ReadConnections and cleared at the start of each call, so it holds only the
        ''' result of the last read.
        ''' </summary>
        Public ReadOnly Property Connections As New Dictionary(Of ObjectId, Connection)

        Public Sub New(ByVal doc As Document)
            mDoc = doc
        End Sub

        ''' <summary>
        ''' Works in two passes: collect the ports of all symbol references except terminators, then
        ''' match each connector's first and last vertex against them.
        ''' </summary>
        Public Sub ReadConnections()
            Connections.Clear()
            Using tr As Transaction = mDoc.Database.TransactionManager.StartTransaction()
                ' Each entry holds the owning reference id, the port id and the port position.
                Dim ports As New List(Of Tuple(Of ObjectId, ObjectId, Point3d))
                For Each e As Entity In FindAll(mDoc.Database, tr, Function(x) TypeOf x Is BlockReference AndAlso Kind(x) <> "" AndAlso Kind(x) <> "TERMINATOR")
                    For Each p In DrawingData.Ports(e, tr)
                        ports.Add(Tuple.Create(e.ObjectId, p.Value.Key, p.Value.Value))
                    Next
                Next
                For Each e As Entity In FindAll(mDoc.Database, tr, AddressOf IsConnector)
                    Dim pl As Polyline = e
                    ' The type is the second value of the polyline's XData under AppName.
                    Dim c As New Connection With {.ObjectId = pl.ObjectId, .ConnectionType = XValues(pl, AppName)(1)}
                    ' When several ports are near one end, the first one collected wins;
                    ' FirstOrDefault gives Nothing when none is near, which leaves that end
                    ' unconnected.
                    Dim s = ports.FirstOrDefault(Function(p) Near(p.Item3, pl.GetPoint3dAt(0)))
                    Dim t = ports.FirstOrDefault(Function(p) Near(p.Item3, pl.GetPoint3dAt(pl.NumberOfVertices - 1)))
                    If s IsNot Nothing Then
                        c.isStartContsToSymbol = True : c.StartConnectedToSymbolID = s.Item1 : c.StartConnectedToPortID = s.Item2
                    End If
                    If t IsNot Nothing Then
                        c.isEndContsToSymbol = True : c.EndConnectedToSymbolID = t.Item1 : c.EndConnectedToPortID = t.Item2
                    End If
                    Connections.Add(c.ObjectId, c)
                Next
                tr.Commit()
            End Using
        End Sub
    End Class

    ''' <summary>Changes a connection line's type and its look (layer, colour, line pattern from ConnectionConfig).</summary>
    Public Class ConnectionProperties
        Private ReadOnly mDoc As Document

        Public Sub New(ByVal doc As Document)
            mDoc = doc
        End Sub

        ''' <summary>
        ''' Looks up the type's look in ConnectionConfig, then, under one lock and transaction, tags
        ''' the polyline with the type in XData and applies layer, colour and line pattern.
        ''' </summary>
        Public Sub UpadateConnectionType(ByVal id As ObjectId, ByVal connectionType As String)
            Dim lt = New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.ConnectionType(connectionType)
            Using lk As DocumentLock = mDoc.LockDocument()
                Using tr As Transaction = mDoc.Database.TransactionManager.StartTransaction()
                    Dim pl As Polyline = tr.GetObject(id, OpenMode.ForWrite)
                    SetXData(pl, tr, AppName, "CONNECTOR", connectionType)
                    ' An empty layer leaves the polyline on its current layer; a missing layer is
                    ' created with default settings before it is assigned.
                    If Not String.IsNullOrEmpty(lt.Layer) Then
                        Dim lt2 As LayerTable = tr.GetObject(mDoc.Database.LayerTableId, OpenMode.ForRead)
                        If Not lt2.Has(lt.Layer) Then
                            Dim rec As New LayerTableRecord With {.Name = lt.Layer}
                            Write(lt2).Add(rec)
                            tr.AddNewlyCreatedDBObject(rec, True)
                        End If
                        pl.Layer = lt.Layer
                    End If
                    ' "BYLAYER" in any case gives index 256; a number is read as an OLE colour,
                    ' e.g. 255 becomes RGB 255,0,0; any other text leaves the colour unchanged.
                    If String.Equals(lt.ConnectionLineColor, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then
                        pl.ColorIndex = 256
                    ElseIf IsNumeric(lt.ConnectionLineColor) Then
                        Dim c As Color = ColorTranslator.FromOle(CInt(lt.ConnectionLineColor))
                        pl.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(c.R, c.G, c.B)
                    End If
                    Dim ltt As LinetypeTable = tr.GetObject(mDoc.Database.LinetypeTableId, OpenMode.ForRead)
                    ' Only BYLAYER or a line pattern already in the drawing's linetype table is
                    ' assigned; other names leave the line pattern as it was.
                    If String.Equals(lt.LinePattern, "BYLAYER", StringComparison.OrdinalIgnoreCase) OrElse ltt.Has(lt.LinePattern) Then pl.Linetype = lt.LinePattern
                    tr.Commit()
                End Using
            End Using
        End Sub
    End Class

End Namespace
