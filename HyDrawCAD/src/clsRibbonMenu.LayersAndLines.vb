' Creates the ISO_LIN_* layers in the active drawing and, for a named connection line type, works
' out its caption, colour and whether it is dashed. It can then paint that colour onto an icon
' image. GetLineColor reads the type from HyDrawCAD900_Utility.ConnectionConfig and resolves
' BYLAYER entries through GetColorByLayer and GetLinePatternByLayer, which look up the layer in
' the drawing. Colours pass between methods as OLE colour integers, which the image methods turn
' back into brushes with ColorTranslator.FromOle. Several methods assign the active document to
' asdoc, and LoadLineType reads asdoc without setting it, so a caller must set it first.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD900_PropertyManager
Imports HyDrawCAD900_Utility
Imports Autodesk.AutoCAD.Colors
Imports HyDrawCAD.VariablesNFunctions
Imports HyDrawCAD900_Settings
Imports HyDrawCAD900_UnitConverter
Imports HyDrawCAD900_HoseList
Imports HyDrawCAD900_RotateDisplayText
Imports HyDrawCAD900_PortsList
Imports System.Runtime.InteropServices
Imports HyDrawCAD900_Connections
Imports Autodesk.AutoCAD
Imports System.Windows
Imports VestLocalization
Imports Autodesk.Windows
Imports System.Windows.Media
Partial Public Class clsRibbonMenu : Implements IExtensionApplication
    Private mvrPressureLinePressed As Boolean = False

    ''' <summary>
    ''' Cached connection mode read by GetAutoConnectCheched, where 0 means automatic connection. It
    ''' starts at 1, and once it becomes 0 the settings are not read again.
    ''' </summary>
    Private IsmanualConn As Integer = 1

    ''' <summary>
    ''' Captured when the instance is created, so it holds whatever ComponentManager.Ribbon was at
    ''' that moment.
    ''' </summary>
    Private ribCntrl As RibbonControl = ComponentManager.Ribbon
    Private OLicenseCheck As New HyDrawCAD900_LicenseCheck.CLicenseCheck
    Private oResManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Adds five layers with lineweight 0.20 mm: ISO_LIN_PRE and ISO_LIN_CON in colour index 30,
    ''' ISO_LIN_RES and ISO_LIN_DRA in 140, and ISO_LIN_WOR in 70. CON and DRA use the DASHED
    ''' linetype. Without an active document it does nothing.
    ''' </summary>
    Private Sub LoadISOLayers()
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub

        asdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The lock is held until the Finally block so the layer table can be written even when
        ' this runs outside a command.
        Dim acdocLock As DocumentLock = asdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Dim trans As Transaction = asdoc.Database.TransactionManager.StartTransaction()
        Dim ColVal As Autodesk.AutoCAD.Colors.Color
        Try
            Dim regenTable As Boolean = False

            Dim lyrTable As LayerTable = CType(trans.GetObject(asdoc.Database.LayerTableId,
                                                               OpenMode.ForRead), LayerTable)

            ' Only ISO_LIN_PRE is checked, so its presence is taken to mean all five layers exist.
            ' The read-only transaction is committed before exiting, and the Finally block still
            ' releases the lock.
            If lyrTable.Has("ISO_LIN_PRE") Then
                trans.Commit()
                Exit Sub
            End If

            lyrTable.UpgradeOpen()

            ColVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, 30)
            Dim lyrTableRec As LayerTableRecord = New LayerTableRecord()

            lyrTableRec.Name = "ISO_LIN_PRE"
            lyrTableRec.Color = ColVal
            lyrTableRec.LineWeight = LineWeight.LineWeight020
            lyrTable.Add(lyrTableRec)
            trans.AddNewlyCreatedDBObject(lyrTableRec, True)
            ColVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, 140)
            lyrTableRec = New LayerTableRecord()

            lyrTableRec.Name = "ISO_LIN_RES"
            lyrTableRec.Color = ColVal
            lyrTableRec.LineWeight = LineWeight.LineWeight020
            lyrTable.Add(lyrTableRec)
            trans.AddNewlyCreatedDBObject(lyrTableRec, True)

            ColVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, 30)
            lyrTableRec = New LayerTableRecord()

            lyrTableRec.Name = "ISO_LIN_CON"
            lyrTableRec.Color = ColVal
            lyrTableRec.LineWeight = LineWeight.LineWeight020
            Dim ltt As LinetypeTable
            ltt = CType(trans.GetObject(asdoc.Database.LinetypeTableId,
                                        OpenMode.ForRead), LinetypeTable)
            Try

                ' If DASHED is missing, LoadLineType loads it in a nested transaction on the same
                ' manager, and the open table is then asked again. If DASHED is still absent, Item
                ' throws, the empty Catch skips the assignment, and the layer keeps its default
                ' linetype.
                If ltt.Has("DASHED") Then

                    lyrTableRec.LinetypeObjectId = ltt.Item("DASHED")
                Else
                    LoadLineType("DASHED")

                    lyrTableRec.LinetypeObjectId = ltt.Item("DASHED")
                End If
            Catch

            End Try
            lyrTable.Add(lyrTableRec)
            trans.AddNewlyCreatedDBObject(lyrTableRec, True)
            ColVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, 140)
            lyrTableRec = New LayerTableRecord()

            lyrTableRec.Name = "ISO_LIN_DRA"
            lyrTableRec.Color = ColVal
            lyrTableRec.LineWeight = LineWeight.LineWeight020
            ltt = CType(trans.GetObject(asdoc.Database.LinetypeTableId,
                                        OpenMode.ForRead), LinetypeTable)
            Try

                If ltt.Has("DASHED") Then
                    lyrTableRec.LinetypeObjectId = ltt.Item("DASHED")
                Else
                    LoadLineType("DASHED")
                    lyrTableRec.LinetypeObjectId = ltt.Item("DASHED")
                End If
            Catch
            End Try
            lyrTable.Add(lyrTableRec)
            trans.AddNewlyCreatedDBObject(lyrTableRec, True)

            ltt.Dispose()
            ColVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByColor, 70)
            lyrTableRec = New LayerTableRecord()

            lyrTableRec.Name = "ISO_LIN_WOR"
            lyrTableRec.Color = ColVal
            lyrTableRec.LineWeight = LineWeight.LineWeight020
            lyrTable.Add(lyrTableRec)
            trans.AddNewlyCreatedDBObject(lyrTableRec, True)

            ' A single commit adds all five layers together, and an exception before this point
            ' aborts the transaction so none are added.
            trans.Commit()

        Catch ex As System.Exception
            trans.Abort()
        Finally
            ' The transaction is disposed before the document lock is released.
            trans.Dispose()
            acdocLock.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Loads the upper-cased linetype name from HyDrawiso.lin and falls back to HyDraw.lin if that
    ''' load throws. If the fallback also throws, the outer Catch aborts, and nothing is loaded when
    ''' the table already has the name.
    ''' </summary>
    Private Sub LoadLineType(ByVal LineTypeName As String)
        Dim trans As Transaction = asdoc.Database.TransactionManager.StartTransaction()
        Try
            ' open the linetype table
            Dim lineTypeTable As LinetypeTable

            lineTypeTable =
                DirectCast(trans.GetObject(asdoc.Database.LinetypeTableId, OpenMode.ForRead), _
                           LinetypeTable)

            If lineTypeTable.Has(LineTypeName.ToUpper) = False Then

                Try
                    ' load our linetypes since they don't exist
                    asdoc.Database.LoadLineTypeFile(LineTypeName.ToUpper(), "HyDrawiso.lin")
                Catch
                    asdoc.Database.LoadLineTypeFile(LineTypeName.ToUpper(), "HyDraw.lin")
                End Try
            End If

            ' we don't need to make any changes to our symbol table so just commit

            trans.Commit()

        Catch ex As System.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Returns the display name configured for LineName. It returns LineName itself when no
    ''' connection lines are configured or the lookup throws, such as for an unknown key.
    ''' </summary>
    Private Function GetUpdateLineCaption(ByVal LineName As String) As String
        Try
            Dim objDialog As New HyDrawCAD900_Utility.ConnectionConfig
            Dim AllConnectionTypes As ConnectionConfig.Connections = objDialog.ConnectionLines
            Dim Caption As String
            If AllConnectionTypes Is Nothing Then
                Caption = LineName
            Else
                Caption = AllConnectionTypes.ConnectionType(LineName).ConnectionTypeName.ToString
            End If
            Return Caption

        Catch ex As System.Exception
            Return LineName
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the connection mode is 0. With an active document it turns Orthomode
    ''' off and ends without a Return, which gives False. CUtility.ReadData is consulted only when
    ''' no document is active, and an exception returns Nothing, which is False for a Boolean.
    ''' </summary>
    Private Function GetAutoConnectCheched() As Boolean
        Try
            If IsmanualConn = 0 Then Return True
            If Not Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Orthomode = False
            Else
                Dim oSettingData As HyDrawCAD900_Utility.Settings
                oSettingData = CUtility.ReadData(Nothing)
                IsmanualConn = oSettingData.IsManualConnection
                If IsmanualConn = 0 Then Return True
                Return False
            End If
        Catch ex As System.Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the colour for LineName as an OLE colour integer and sets IsDashLine from the line
    ''' pattern. The default 255 is red in OLE order, and it survives only if an exception occurs
    ''' before the parse.
    ''' </summary>
    Private Function GetLineColor(ByVal LineName As String, ByRef IsDashLine As Boolean) As Integer
        Dim colorNum As Integer = 255
        Dim LineColor As String
        Dim LinePattern As String = Nothing
        Dim objConfig As HyDrawCAD900_Utility.ConnectionConfig
        Dim connectiontypes As ConnectionConfig.Connections
        Try
            IsDashLine = False
            objConfig = New HyDrawCAD900_Utility.ConnectionConfig
            connectiontypes = objConfig.ConnectionLines
            Try

                If connectiontypes Is Nothing Then
                    ' With no configuration, the colour text becomes "-1", which parses to -1.
                    ' LinePattern stays Nothing, so the line is not dashed.
                    LineColor = -1
                Else
                    LineColor = connectiontypes.ConnectionType(LineName).ConnectionLineColor
                    LinePattern = connectiontypes.ConnectionType(LineName).LinePattern
                End If
            Catch
                ' When the lookup by key throws, LineName is treated as a display name and mapped
                ' to its internal name before retrying.
                Dim InternalName As String = connectiontypes.InternalNameByName(LineName)

                LineColor = connectiontypes.ConnectionType(InternalName).ConnectionLineColor
                LinePattern = connectiontypes.ConnectionType(InternalName).LinePattern
            End Try

            ' BYLAYER in any case defers to the layer named in the connection type. Its OLE colour
            ' is stored as text so the parse below handles both paths alike.
            If LineColor.ToUpper = "BYLAYER" Then LineColor = CStr(GetColorByLayer(connectiontypes.ConnectionType(LineName).Layer))
            If LinePattern IsNot Nothing AndAlso LinePattern.ToUpper = "BYLAYER" Then LinePattern = GetLinePatternByLayer(connectiontypes.ConnectionType(LineName).Layer)
            ' TryParse sets colorNum to 0 when the text is not an integer, so an unparsable colour
            ' gives 0 rather than 255.
            Integer.TryParse(LineColor, colorNum)
            ' Any pattern other than Continuous, including an empty string, marks the line as
            ' dashed.
            If LinePattern IsNot Nothing AndAlso LinePattern.ToUpper <> "CONTINUOUS" Then IsDashLine = True
        Catch ex As System.Exception
        End Try
        Return colorNum
    End Function

    ''' <summary>
    ''' Finds the layer by case-insensitive name and returns its colour through
    ''' ColorTranslator.ToOle. A missing layer is created with that name, so this lookup can change
    ''' the drawing, and the new layer's default colour is returned. With no document, or on a
    ''' failure before the colour is read, it returns red, which is OLE 255.
    ''' </summary>
    Private Function GetColorByLayer(ByVal LayerName As String) As Integer
        Dim colorNum As System.Drawing.Color = System.Drawing.Color.Red
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Return System.Drawing.ColorTranslator.ToOle(colorNum)
        Dim IsFound As Boolean = False
        asdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim trans As Transaction = asdoc.Database.TransactionManager.StartTransaction()
        Try

            ' Open the Layer table for read
            Dim lyrTable As LayerTable = CType(trans.GetObject(asdoc.Database.LayerTableId,
                                               OpenMode.ForRead), LayerTable)
            Dim lyrTblRcd As LayerTableRecord
            Dim LayerId As ObjectId
            For Each LayerId In lyrTable
                lyrTblRcd = DirectCast(trans.GetObject(LayerId, OpenMode.ForRead), _
                                       LayerTableRecord)
                If lyrTblRcd.Name.ToUpper = LayerName.ToUpper Then
                    colorNum = lyrTblRcd.Color.ColorValue
                    IsFound = True
                    Exit For
                End If
            Next
            If IsFound = False Then
                lyrTable.UpgradeOpen()

                lyrTblRcd = New LayerTableRecord()

                lyrTblRcd.Name = LayerName
                colorNum = lyrTblRcd.Color.ColorValue

                lyrTable.Add(lyrTblRcd)
                trans.AddNewlyCreatedDBObject(lyrTblRcd, True)
            End If

            trans.Commit()

        Catch
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
        Return System.Drawing.ColorTranslator.ToOle(colorNum)
    End Function

    ''' <summary>
    ''' Returns the linetype name of the layer matched case-insensitively, or Continuous when
    ''' nothing matches or the lookup throws first. With no document it returns an empty string,
    ''' which GetLineColor treats as dashed. Unlike GetColorByLayer, it never creates a layer.
    ''' </summary>
    Private Function GetLinePatternByLayer(ByVal LayerName As String) As String
        Dim colorNum As System.Drawing.Color = System.Drawing.Color.Red
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Return String.Empty
        Dim LinePattern As String = "Continuous"

        asdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim trans As Transaction = asdoc.Database.TransactionManager.StartTransaction()
        Try

            ' Open the Layer table for read
            Dim lyrTable As LayerTable = CType(trans.GetObject(asdoc.Database.LayerTableId,
                                               OpenMode.ForRead), LayerTable)
            Dim lyrTblRcd As LayerTableRecord
            Dim LayerId As ObjectId
            For Each LayerId In lyrTable
                lyrTblRcd = DirectCast(trans.GetObject(LayerId, OpenMode.ForRead), _
                                       LayerTableRecord)
                If lyrTblRcd.Name.ToUpper = LayerName.ToUpper Then

                    Dim ltt As LinetypeTableRecord
                    ltt = DirectCast(trans.GetObject(lyrTblRcd.LinetypeObjectId, _
                                                     OpenMode.ForRead),  _
                                                   LinetypeTableRecord)
                    LinePattern = ltt.Name

                    Exit For
                End If
            Next
            trans.Commit()

        Catch
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
        Return LinePattern
    End Function
    ''' <summary>
    ''' Copies Line.ico from the application directory into a bitmap and paints an 18 by 8 pixel
    ''' band at x -1, y 10 in the OLE colour ColorNumber, so 255 paints red. The source image, brush
    ''' and Graphics are disposed here, and the returned bitmap belongs to the caller.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Function GetButtonImage(ByVal ColorNumber As Integer) As System.Drawing.Bitmap
        Dim LineImage As System.Drawing.Bitmap
        Dim brushWhite As System.Drawing.SolidBrush

        Dim AutoImg As System.Drawing.Image
        Dim buttonRect As System.Drawing.Rectangle
        buttonRect = New System.Drawing.Rectangle()
        AutoImg = Nothing

        Dim oCUtility As New CUtility
        Dim ImageFilePath As String
        ImageFilePath = My.Application.Info.DirectoryPath & "\" & "Line.ico"
        AutoImg = System.Drawing.Image.FromFile(ImageFilePath)
        AutoImg.HorizontalResolution.Equals(256)
        AutoImg.VerticalResolution.Equals(256)
        LineImage = New System.Drawing.Bitmap(AutoImg)
        brushWhite = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim gfx As System.Drawing.Graphics
        gfx = System.Drawing.Graphics.FromImage(LineImage)
        gfx.FillRectangle(brushWhite, -1, 10, 18, 8)
        gfx.Save()
        gfx.Dispose()
        brushWhite.Dispose()
        AutoImg.Dispose()
        Return LineImage

    End Function
    ''' <summary>
    ''' Paints the same band as GetButtonImage, but onto Line-Dash.ico.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Function GetButtonImageforDASH(ByVal ColorNumber As Integer) As System.Drawing.Bitmap
        Dim LineImage As System.Drawing.Bitmap
        Dim brushWhite As System.Drawing.SolidBrush

        Dim AutoImg As System.Drawing.Image
        Dim buttonRect As System.Drawing.Rectangle
        buttonRect = New System.Drawing.Rectangle()
        AutoImg = Nothing

        Dim oCUtility As New CUtility
        Dim ImageFilePath As String
        ImageFilePath = My.Application.Info.DirectoryPath & "\" & "Line-Dash.ico"
        AutoImg = System.Drawing.Image.FromFile(ImageFilePath)
        AutoImg.HorizontalResolution.Equals(256)
        AutoImg.VerticalResolution.Equals(256)

        LineImage = New System.Drawing.Bitmap(AutoImg)
        brushWhite = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim gfx As System.Drawing.Graphics
        gfx = System.Drawing.Graphics.FromImage(LineImage)
        gfx.FillRectangle(brushWhite, -1, 10, 18, 8)
        gfx.Save()
        gfx.Dispose()
        brushWhite.Dispose()
        AutoImg.Dispose()
        Return LineImage

    End Function
    ''' <summary>
    ''' Paints the same band onto Line.ico and returns what HyDrawContextMenu.ToOwnedIcon gives for
    ''' that bitmap.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Private Function GetLineIcon(ByVal ColorNumber As Integer) As System.Drawing.Icon
        Dim LineImage As System.Drawing.Bitmap
        Dim brushWhite As System.Drawing.SolidBrush

        Dim AutoImg As System.Drawing.Image = Nothing
        Dim ImageFilePath As String
        ImageFilePath = My.Application.Info.DirectoryPath & "\" & "Line.ico"
        AutoImg = System.Drawing.Image.FromFile(ImageFilePath)
        AutoImg.HorizontalResolution.Equals(256)
        AutoImg.VerticalResolution.Equals(256)
        LineImage = New System.Drawing.Bitmap(AutoImg)
        brushWhite = New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim gfx As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(LineImage)
        gfx.FillRectangle(brushWhite, -1, 10, 18, 8)
        gfx.Save()
        gfx.Dispose()
        brushWhite.Dispose()
        AutoImg.Dispose()
        Return HyDrawContextMenu.ToOwnedIcon(LineImage)

    End Function

End Class
