' Adds right-click menu entries to AutoCAD for block references and polylines, and sends each
' click on to a HyDraw command. AttachBlkContextMenu and AttachConnContextMenu each build a
' ContextMenuExtension once and keep it in a field, so a repeated call does nothing. Each
' registers its extension against the BlockReference or Polyline runtime class. The matching
' DeAttach method unregisters the extension, unhooks the Click handlers and clears the field, so
' the next Attach rebuilds it. Most handlers only queue a command string on the active document,
' but the connection-type submenu turns the clicked caption back into an internal name and updates
' each selected entity through ConnectionProperties. Submenu icons are drawn at build time: a line
' icon file is tinted with the colour and pattern from the connection configuration or, for
' BYLAYER entries, from the active drawing's layer table.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports System.Runtime.InteropServices
Imports VestLocalization
Imports HyDrawCAD_Connections
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class HyDrawContextMenu
    ''' <summary>
    ''' The two extensions also act as attached flags: Nothing means not registered, and both the
    ''' Attach and DeAttach methods test for that.
    ''' </summary>
    Dim oContextMenuBLk As ContextMenuExtension
    Dim oContextMenuConn As ContextMenuExtension
    ''' <summary>
    ''' Menu items are kept in fields so that DeAttachBlkContextMenu can remove the handlers from
    ''' the same objects they were added to.
    ''' </summary>
    Dim RLeft, RRight, oMove, oDelete, FVert, FHorz As MenuItem
    ''' <summary>
    ''' oConn is reassigned for each connection type in AttachConnContextMenu, so once building ends
    ''' it refers only to the last submenu item.
    ''' </summary>
    Dim oStretch, oMatch, oJoin, oConvHyd, oConn As MenuItem
    Dim oResManager As New ResManager
    ''' <summary>
    ''' This is captured when the instance is created; handlers and layer lookups reassign it from
    ''' MdiActiveDocument before use, so they act on whichever drawing is active when they run.
    ''' </summary>
    Dim acDoc As Document = AcApp.DocumentManager.MdiActiveDocument
    Public Sub DeAttachBlkContextMenu()
        If Not oContextMenuBLk Is Nothing Then
            ' Removal must name the same runtime class used at attach time, or the extension stays
            ' registered.
            Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(BlockReference)), oContextMenuBLk)
            ' RemoveHandler with a new delegate matches the one added earlier, because delegate
            ' equality compares the target instance and the method.
            RemoveHandler RLeft.Click, New EventHandler(AddressOf RotateLeft)
            RemoveHandler RRight.Click, New EventHandler(AddressOf RotateRight)
            RemoveHandler FVert.Click, New EventHandler(AddressOf FlipVertical)
            RemoveHandler FHorz.Click, New EventHandler(AddressOf FlipHorizontal)
            RemoveHandler oDelete.Click, New EventHandler(AddressOf [Delete])
            RemoveHandler oMove.Click, New EventHandler(AddressOf Move)
            ' Clearing the field makes the next AttachBlkContextMenu call build new items instead
            ' of returning early.
            oContextMenuBLk = Nothing
        End If
    End Sub

    Public Sub DeAttachConnContextMenu()
        If Not oContextMenuConn Is Nothing Then
            Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Polyline)), oContextMenuConn)
            RemoveHandler oStretch.Click, New EventHandler(AddressOf StretchConn)
            RemoveHandler oMatch.Click, New EventHandler(AddressOf MatchConn)
            RemoveHandler oJoin.Click, New EventHandler(AddressOf JoinConn)
            ' Only the ChangeConnectionType submenu has children, so this nested walk unhooks
            ' ConnLine from each connection-type item; for Stretch, Match and Merge the inner loop
            ' finds no children and does nothing.
            For Each oItem As MenuItem In oContextMenuConn.MenuItems
                For Each oSub As MenuItem In oItem.MenuItems
                    RemoveHandler oSub.Click, New EventHandler(AddressOf ConnLine)
                Next
            Next
            ' Clearing the field lets AttachConnContextMenu re-read the configuration and rebuild
            ' the submenu on its next call.
            oContextMenuConn = Nothing
        End If
    End Sub

    Public Sub AttachBlkContextMenu()
        Try


            ' The guard keeps the extension from being registered twice; items appear in the order
            ' they are added, with captions looked up by key in oResManager and icons by key in
            ' GetImage.
            If oContextMenuBLk Is Nothing Then
                oContextMenuBLk = New ContextMenuExtension
                RLeft = New MenuItem(oResManager.GetString("RotateLeft"))
                RLeft.Icon = GetImage("FlipLeftOnly16")
                AddHandler RLeft.Click, New EventHandler(AddressOf RotateLeft)
                oContextMenuBLk.MenuItems.Add(RLeft)

                RRight = New MenuItem(oResManager.GetString("RotateRight"))
                RRight.Icon = GetImage("FlipRightOnly16")
                AddHandler RRight.Click, New EventHandler(AddressOf RotateRight)
                oContextMenuBLk.MenuItems.Add(RRight)

                FVert = New MenuItem(oResManager.GetString("FlipVertical"))
                FVert.Icon = GetImage("FlipVertical")
                AddHandler FVert.Click, New EventHandler(AddressOf FlipVertical)
                oContextMenuBLk.MenuItems.Add(FVert)

                FHorz = New MenuItem(oResManager.GetString("FlipHorizontal"))
                FHorz.Icon = GetImage("FlipHorizontal")
                AddHandler FHorz.Click, New EventHandler(AddressOf FlipHorizontal)
                oContextMenuBLk.MenuItems.Add(FHorz)

                oMove = New MenuItem(oResManager.GetString("Move"))
                oMove.Icon = GetImage("RelocateSymbol_16")
                AddHandler oMove.Click, New EventHandler(AddressOf Move)
                oContextMenuBLk.MenuItems.Add(oMove)


                oDelete = New MenuItem(oResManager.GetString("Delete"))
                oDelete.Icon = GetImage("DeleteSymbol_Only16")
                AddHandler oDelete.Click, New EventHandler(AddressOf [Delete])
                oContextMenuBLk.MenuItems.Add(oDelete)

                ' Registration comes last, after every item and handler is in place.
                Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(BlockReference)), oContextMenuBLk)
            End If
        Catch
        End Try
    End Sub

    Public Sub AttachConnContextMenu()
        Try
            ' This builds Stretch, Match and Merge, then the connection-type submenu, and
            ' registers the extension only at the end.
            If oContextMenuConn Is Nothing Then

                oContextMenuConn = New ContextMenuExtension

                oStretch = New MenuItem(oResManager.GetString("Stretch"))
                oStretch.Icon = GetImage("StretchConn_Only16")
                AddHandler oStretch.Click, New EventHandler(AddressOf StretchConn)
                oContextMenuConn.MenuItems.Add(oStretch)


                oMatch = New MenuItem(oResManager.GetString("Match"))
                oMatch.Icon = GetImage("MatchConProp_16")
                AddHandler oMatch.Click, New EventHandler(AddressOf MatchConn)
                oContextMenuConn.MenuItems.Add(oMatch)

                oJoin = New MenuItem(oResManager.GetString("Merge"))
                oJoin.Icon = GetImage("Join")
                AddHandler oJoin.Click, New EventHandler(AddressOf JoinConn)
                oContextMenuConn.MenuItems.Add(oJoin)
                ' The submenu captions are the configured ConnectionTypeName values; ConnLine
                ' later turns a clicked caption back into its internal name.
                Dim oConvHyd As New MenuItem(oResManager.GetString("ChangeConnectionType"))
                Dim _ConfigHandler As New HyDrawCAD900_Utility.ConnectionConfig
                Dim oConnections As HyDrawCAD900_Utility.ConnectionConfig.Connections = _ConfigHandler.ConnectionLines
                ' One item is made per configured connection type, in configuration order; with
                ' zero types the loop does not run, but the empty submenu is still added.
                For i = 0 To oConnections.ConnectionTypes.Count - 1
                    oConn = New MenuItem(oConnections.ConnectionTypes(i).ConnectionTypeName)
                    Dim IsDashed As Boolean = False
                    ' GetLineColor returns an OLE colour Integer, which is stored here as its
                    ' decimal string, for example 255 becomes "255". GetLineIcon turns it back
                    ' into an Integer for ColorTranslator.FromOle, and IsDashed is set by
                    ' reference.
                    Dim picColor As String = GetLineColor(oConnections.ConnectionTypes(i).InternalName, IsDashed)
                    ' A dashed linetype gets the Line-Dash.ico template, and anything Continuous
                    ' gets Line.ico.
                    If IsDashed Then
                        oConn.Icon = GetLineDASHIcon(picColor)
                    Else
                        oConn.Icon = GetLineIcon(picColor)
                    End If

                    AddHandler oConn.Click, New EventHandler(AddressOf ConnLine)
                    oConvHyd.MenuItems.Add(oConn)
                Next

                oConnections = Nothing
                oContextMenuConn.MenuItems.Add(oConvHyd)

                ' Registering against Polyline makes these items show on right-click of polylines.
                Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Polyline)), oContextMenuConn)
            End If
        Catch
            ' Since registration is the last step, a failure before it leaves nothing registered,
            ' and clearing the field lets a later call start again.
            oContextMenuConn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Maps an internal connection name to its display caption, and returns the input unchanged
    ''' when the configuration yields Nothing or any exception is raised.
    ''' </summary>
    Private Function GetUpdateLineCaption(ByVal LineName As String) As String
        Try
            Dim _ConfigHandler As New HyDrawCAD900_Utility.ConnectionConfig
            Dim oConnections As HyDrawCAD900_Utility.ConnectionConfig.Connections = _ConfigHandler.ConnectionLines
            If oConnections Is Nothing Then
                Return LineName
            Else
                Return oConnections.ConnectionType(LineName).ConnectionTypeName.ToString
            End If
        Catch ex As System.Exception
            Return LineName
        End Try
    End Function

    ''' <summary>
    ''' Maps a key to an embedded icon resource through a chain of string comparisons. Some
    ''' resources have two keys, for example QMCheckDesign and CheckStatus both return the
    ''' Check_Design_Status icon.
    ''' </summary>
    Function GetImage(ByVal imageName As String) As System.Drawing.Icon
        If imageName = "HyDraw" Then
            Return My.Resources.HyDrawCAD_900
        ElseIf imageName = "HyDraw_LI" Then
            Return My.Resources.HyDrawLM
        ElseIf imageName = "Refresh" Then
            Return My.Resources.Refresh_Properties_16_n_i32
        ElseIf imageName = "ShowHideProp" Then
            Return My.Resources.Show_Hide_Properties_16_n_i32
        ElseIf imageName = "ShowHideProp32" Then
            Return My.Resources.Show_Hide_Properties_32_n_i32
        ElseIf imageName = "StackSymbols" Then
            Return My.Resources.Stack_32_n_i32
        ElseIf imageName = "Insert" Then
            Return My.Resources.Insert_From_Library_32_n_i32
        ElseIf imageName = "Insert_16" Then
            Return My.Resources.Insert_From_Library_16_n_i32
        ElseIf imageName = "RequestQuotes" Then
            Return My.Resources.Request_Manifold_Quote_32_n_i32
        ElseIf imageName = "Insert_PartList" Then
            Return My.Resources.Insert_From_Part_List_16_n_i32
        ElseIf imageName = "Settings" Then
            Return My.Resources.Options_32_n_i32
        ElseIf imageName = "Envelop" Then
            Return My.Resources.Insert__Envelope_32_n_i32
        ElseIf imageName = "FlipRight" Then
            Return My.Resources.Rotate_Clockwise_16_n_i32
        ElseIf imageName = "FlipLeft" Then
            Return My.Resources.Rotate_Counter_Clockwise_16_n_i32
        ElseIf imageName = "FlipHorizontal" Then
            Return My.Resources.Flip_Horizontal_16_n_i32
        ElseIf imageName = "FlipVertical" Then
            Return My.Resources.Flip_Vertical_16_n_i32
        ElseIf imageName = "AlignPorts" Then
            Return My.Resources.Align_Symbol_Ports_16_n_i32
        ElseIf imageName = "AlignSymbols" Then
            Return My.Resources.Align_Symbols_Left_16_n_i32
        ElseIf imageName = "AlignSystemPortName" Then
            Return My.Resources.Align_External_Port_Names_16_n_i32
        ElseIf imageName = "InsertTerminator" Then
            Return My.Resources.Insert_Terminator_16_n_i32
        ElseIf imageName = "InsertConnctionPoint" Then
            Return My.Resources.Insert_a_Connection_Point_16_n_i32
        ElseIf imageName = "EditProperty" Then
            Return My.Resources.Edit_Properties_32_n_i32
        ElseIf imageName = "EditProperty_16" Then
            Return My.Resources.Edit_Properties_16_n_i32
        ElseIf imageName = "EditPortName" Then
            Return My.Resources.Edit_Symbol_Port_16_n_i32
        ElseIf imageName = "ShowHidePortName" Then
            Return My.Resources.Show_Hide_Port_Name_16_n_i32
        ElseIf imageName = "PurgePrice" Then
            Return My.Resources.Purge_Price_Data_16_n_i32
        ElseIf imageName = "CopyProp" Then
            Return My.Resources.Copy_Properties_16_n_i32
        ElseIf imageName = "InsertBalloon" Then
            Return My.Resources.Recreate_Balloon_16_n_i32
        ElseIf imageName = "InsertBalloonNo" Then
            Return My.Resources.Reassign_Item_ID_16_n_i32
        ElseIf imageName = "MDTools" Then
            Return My.Resources.Export_to_MDTools_32_n_i32
        ElseIf imageName = "ChangeText" Then
            Return My.Resources.Change_Text_Height_32_n_i32
        ElseIf imageName = "CostEstimation" Then
            Return My.Resources.estimatemanifoldcost
        ElseIf imageName = "CollatelinkedDocs_32" Then
            Return My.Resources.Collate_Document_32_n_i32
        ElseIf imageName = "CollateCAD" Then
            Return My.Resources.Collate_CAD_Files_32_n_i32
        ElseIf imageName = "CreatePartList" Then
            Return My.Resources.Parts_List_16_n_i32
        ElseIf imageName = "CreatePartList32" Then
            Return My.Resources.Parts_List_32_n_i32
        ElseIf imageName = "CreatePortList" Then
            Return My.Resources.Port_List_32_n_i32
        ElseIf imageName = "CreateNetList" Then
            Return My.Resources.Net_List_16_n_i32
        ElseIf imageName = "EditinPlace" Then
            Return My.Resources.Edit__Symbol_16_n_i32
        ElseIf imageName = "Help" Then
            Return My.Resources.Help
        ElseIf imageName = "ChekPointerTools" Then
            Return My.Resources.Check_Image
        ElseIf imageName = "RelocateSymbol" Then
            Return My.Resources.Move_Symbol_32_n_i32
        ElseIf imageName = "RelocateSymbol_16" Then
            Return My.Resources.Move_Symbol16
        ElseIf imageName = "FlipRightOnly16" Then
            Return My.Resources.Rotate_Clockwise_Only16
        ElseIf imageName = "FlipLeftOnly16" Then
            Return My.Resources.Rotate_Counter_Clockwise_Only16
        ElseIf imageName = "PurgeProperty" Then
            Return My.Resources.Purge_Properties_16_n_i32
        ElseIf imageName = "RotateText" Then
            Return My.Resources.Rotate_Text_32_n_i32
        ElseIf imageName = "CADText" Then
            Return My.Resources.Text
        ElseIf imageName = "QMHome" Then
            Return My.Resources.Go_to_16_n_i32
        ElseIf imageName = "QMConnectionSettings" Then
            Return My.Resources.Internet_Settings_32_n_i32
        ElseIf imageName = "PurgeQmData" Then
            Return My.Resources.Purge_Data_16_n_i32
        ElseIf imageName = "SubmitToQM" Then
            Return My.Resources.Submit_Circuit_32_n_i32
        ElseIf imageName = "SubmitToQM_16" Then
            Return My.Resources.Submit_Circuit_16_n_i32
        ElseIf imageName = "QMCheckDesign" Then
            Return My.Resources.Check_Design_Status_16_n_i32
        ElseIf imageName = "StretchConn" Then
            Return My.Resources.Stretch_Connection_32_n_i32
        ElseIf imageName = "StretchConn_16" Then
            Return My.Resources.Stretch_Connection_16
        ElseIf imageName = "StretchConn_Only16" Then
            Return My.Resources.Stretch_Connection_Only16
        ElseIf imageName = "AutoConnect" Then
            Return My.Resources.Auto_Connect_32_n_i32
        ElseIf imageName = "DeleteSymbol" Then
            Return My.Resources.Delete_Symbol_16_n_i32
        ElseIf imageName = "DeleteSymbol_16" Then
            Return My.Resources.DeleteSymbol
        ElseIf imageName = "DeleteSymbol_Only16" Then
            Return My.Resources.DeleteSymbol_Only16
        ElseIf imageName = "MatchConProp" Then
            Return My.Resources.Match_Connection_Properties_32_n_i32
        ElseIf imageName = "MatchConProp_16" Then
            Return My.Resources.Match_Connection_Properties_16
        ElseIf imageName = "DataAcessSettings" Then
            Return My.Resources.Data_Access_Settings_32_n_i32
        ElseIf imageName = "FPTSubscriptionInfo" Then
            Return My.Resources.Subscription_Information_16_n_i32
        ElseIf imageName = "DataLibrary" Then
            Return My.Resources.Component_Data_Available_16_n_i32
        ElseIf imageName = "TermsOfUsage" Then
            Return My.Resources.Terms_of_Usage_16_n_i32
        ElseIf imageName = "ContactInfo" Then
            Return My.Resources.Contact_Info_16_n_i32
        ElseIf imageName = "CheckStatus" Then
            Return My.Resources.Check_Design_Status_16_n_i32
        ElseIf imageName = "SolenoidList" Then
            Return My.Resources.Create_Solenoid_Actuation_Chart_16_n_i32
        ElseIf imageName = "SolenoidInfo" Then
            Return My.Resources.Edit_Solenoid_Info_32_n_i32
        ElseIf imageName = "UpdateProp" Then
            Return My.Resources.Update_Property_List_16_n_i32
        ElseIf imageName = "Help_2D" Then
            Return My.Resources.AutoCAD_Help_16_n_i32
        ElseIf imageName = "Help_CD" Then
            Return My.Resources.HyDraw_User_Manual_16_n_i32
        ElseIf imageName = "AddNewDispProp" Then
            Return My.Resources.Add_New_Properties_32_n_i32
        ElseIf imageName = "UnitConveter" Then
            Return My.Resources.Unit_Converter
        ElseIf imageName = "Join" Then
            Return My.Resources.Merge_Connection_Line_16_n_i32
        Else
            Return My.Resources.HyDrawCAD_900
        End If
    End Function


    ''' <summary>
    ''' Computes the swatch colour for a connection type as an OLE integer, and reports through
    ''' IsDashLine whether its pattern is anything other than Continuous. ReturnVal starts at 255,
    ''' which is red in OLE's 0x00BBGGRR order, and that is what any exception returns.
    ''' </summary>
    Private Function GetLineColor(ByVal LineName As String, ByRef IsDashLine As Boolean) As Integer
        Dim ReturnVal As Integer = 255
        Try
            IsDashLine = False
            Dim _ConfigHandler As New HyDrawCAD900_Utility.ConnectionConfig
            Dim oConnections As HyDrawCAD900_Utility.ConnectionConfig.Connections = _ConfigHandler.ConnectionLines
            Dim LineColor As String
            Dim linePattern As String
            If oConnections Is Nothing Then
                ' With no configuration, LineColor becomes "-1" and linePattern stays Nothing, so
                ' the pattern test below throws and the method returns 255 with IsDashLine left
                ' False.
                LineColor = -1
            Else
                LineColor = oConnections.ConnectionType(LineName).ConnectionLineColor()
                linePattern = oConnections.ConnectionType(LineName).LinePattern
            End If
            ' BYLAYER is matched case-insensitively; the layer's colour comes back as an Integer,
            ' is held in the String LineColor, and is parsed again below.
            If LineColor.ToUpper = "BYLAYER" Then
                ' The layer colour is read from the active document.
                LineColor = GetColorByLayer(oConnections.ConnectionType(LineName).Layer())
            End If
            ' A BYLAYER pattern is replaced by the linetype name of the entry's layer, so the dash
            ' test below sees a real linetype.
            If linePattern.ToUpper = "BYLAYER" Then
                linePattern = GetLinePatternByLayer(oConnections.ConnectionType(LineName).Layer)
            End If
            ' TryParse writes 0 into ReturnVal when the text is not an integer, so a colour string
            ' such as "12ab" gives 0 (black), not the 255 default.
            Integer.TryParse(LineColor, ReturnVal)
            ' Any name but Continuous counts as dashed, in any letter case; for example "Hidden"
            ' gives True. The String.Empty that GetLinePatternByLayer returns with no active
            ' document also counts as dashed.
            If linePattern.ToUpper <> "CONTINUOUS" Then
                IsDashLine = True
            End If
        Catch ex As System.Exception
        End Try
        Return ReturnVal
    End Function


    ''' <summary>
    ''' Scans the layer table for the first name that matches case-insensitively and converts that
    ''' layer's colour to OLE. If no layer matches, or the read fails, the default Color value is
    ''' converted instead.
    ''' </summary>
    Private Function GetColorByLayer(ByVal LayerName As String) As Integer

        Dim ltr As LayerTableRecord
        Dim workingColor As System.Drawing.Color
        ' Refreshes the acDoc field so the layer is read from the active document.
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        ' StartTransaction sits outside the Try, so with no active document the exception reaches
        ' the caller; GetLineColor catches it and returns 255.
        Dim wi As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try


            Dim lt As LayerTable = wi.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            For Each ltId As ObjectId In lt
                ltr = wi.GetObject(ltId, OpenMode.ForRead)
                If ltr.Name.ToUpper = LayerName.ToUpper Then
                    workingColor = ltr.Color.ColorValue
                    Exit For
                End If
            Next
            ' Committing a read-only transaction only ends it; Finally disposes the transaction on
            ' every path.
            wi.Commit()
        Catch
            wi.Abort()
        Finally
            wi.Dispose()
        End Try
        Return System.Drawing.ColorTranslator.ToOle(workingColor)
    End Function
    ''' <summary>
    ''' Loads Line-Dash.ico from the application folder, paints a colour band on a Bitmap copy and
    ''' returns the Bitmap. Image.FromFile throws if the file is missing.
    ''' </summary>
    Private Function GetButtonImageforDASH(ByVal ColorNumber As Integer) As Bitmap
        Dim cg As Graphics
        Dim myImgeGraphics As Image = Nothing
        Dim DrawingImage As Bitmap
        Dim myColor As System.Drawing.SolidBrush
        Dim oUtility As New HyDrawCAD900_Utility.CUtility
        Dim strIcon As String = My.Application.Info.DirectoryPath & "\" & "Line-Dash.ico"

        Dim rect As New Rectangle
        myImgeGraphics = Image.FromFile(strIcon)

        myImgeGraphics.HorizontalResolution.Equals(256.0F)
        myImgeGraphics.VerticalResolution.Equals(256.0F)

        DrawingImage = New Bitmap(myImgeGraphics)

        myColor = New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        cg = Graphics.FromImage(DrawingImage)

        ' The band starts one pixel left of the edge at row 10 and is 18 by 8 pixels; anything
        ' outside the bitmap is clipped.
        cg.FillRectangle(myColor, -1, 10, 18, 8) '' Upper rectangle
        cg.Save()
        Return DrawingImage
    End Function
    ''' <summary>
    ''' Does the same as GetButtonImageforDASH, but uses the solid Line.ico template.
    ''' </summary>
    Private Function GetButtonImage(ByVal ColorNumber As Integer) As Bitmap
        Dim cg As Graphics
        Dim myImgeGraphics As Image = Nothing
        Dim DrawingImage As Bitmap
        Dim myColor As System.Drawing.SolidBrush
        Dim oUtility As New HyDrawCAD900_Utility.CUtility
        Dim strIcon As String = My.Application.Info.DirectoryPath & "\" & "Line.ico"

        Dim rect As New Rectangle
        myImgeGraphics = Image.FromFile(strIcon)

        myImgeGraphics.HorizontalResolution.Equals(256.0F)
        myImgeGraphics.VerticalResolution.Equals(256.0F)

        DrawingImage = New Bitmap(myImgeGraphics)

        myColor = New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        cg = Graphics.FromImage(DrawingImage)

        cg.FillRectangle(myColor, -1, 10, 18, 8) '' Upper rectangle
        cg.Save()
        Return DrawingImage
    End Function

    ''' <summary>
    ''' Returns the linetype name of the named layer, matched case-insensitively. It returns
    ''' "Continuous" when no layer matches and String.Empty when no document is active.
    ''' </summary>
    Private Function GetLinePatternByLayer(ByVal LayerName As String) As String
        If AcApp.DocumentManager.MdiActiveDocument Is Nothing Then
            Return String.Empty
        End If
        Dim LinePattern As String = "Continuous"
        Dim workingColor As System.Drawing.Color = Color.Red
        ' Refreshes the acDoc field as a side effect.
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        Dim wi As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim lt As LayerTable = wi.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            For Each ltId As ObjectId In lt
                Dim ltr As LayerTableRecord = wi.GetObject(ltId, OpenMode.ForRead)
                If ltr.Name.ToUpper = LayerName.ToUpper Then
                    ' The layer holds only a linetype id; opening that record gives the Name that
                    ' is used as the pattern.
                    Dim PLinetyperecord As LinetypeTableRecord = CType(wi.GetObject(ltr.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
                    LinePattern = PLinetyperecord.Name
                    Exit For
                End If
            Next
            wi.Commit()
        Catch
            wi.Abort()
        Finally
            wi.Dispose()
        End Try
        Return LinePattern
    End Function


    ''' <summary>
    ''' Builds the submenu icon for a solid line: it copies Line.ico into a Bitmap, paints a band in
    ''' the given OLE colour, releases its drawing objects and converts the result with ToOwnedIcon.
    ''' ColorNumber is a decimal string that is converted to Integer implicitly, so a non-numeric
    ''' value throws.
    ''' </summary>
    Private Function GetLineIcon(ByVal ColorNumber As String) As System.Drawing.Icon
        Dim cg As Graphics
        Dim myImgeGraphics As Image = Nothing
        Dim DrawingImage As Bitmap
        Dim myColor As System.Drawing.SolidBrush
        Dim strIcon As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Line.ico")
        myImgeGraphics = Image.FromFile(strIcon)
        myImgeGraphics.HorizontalResolution.Equals(256.0F)
        myImgeGraphics.VerticalResolution.Equals(256.0F)
        ' New Bitmap(image) makes a separate 32-bit ARGB copy that Graphics.FromImage can draw on,
        ' which lets the file image be disposed below.
        DrawingImage = New Bitmap(myImgeGraphics)
        myColor = New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        cg = Graphics.FromImage(DrawingImage)
        cg.FillRectangle(myColor, -1, 10, 18, 8) '' Upper rectangle
        cg.Save()
        cg.Dispose()
        myColor.Dispose()
        ' Image.FromFile keeps the file locked until the image is disposed, so disposing it here
        ' releases Line.ico.
        myImgeGraphics.Dispose()
        ' The returned Icon owns a copy of the HICON made by GetHicon; the original handle is
        ' destroyed.
        Return ToOwnedIcon(DrawingImage)
    End Function
    ''' <summary>
    ''' This is the dashed counterpart of GetLineIcon, built from the Line-Dash.ico template with
    ''' the same band and cleanup.
    ''' </summary>
    Private Function GetLineDASHIcon(ByVal ColorNumber As String) As System.Drawing.Icon
        Dim cg As Graphics
        Dim myImgeGraphics As Image = Nothing
        Dim DrawingImage As Bitmap
        Dim myColor As System.Drawing.SolidBrush
        Dim strIcon As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Line-Dash.ico")
        myImgeGraphics = Image.FromFile(strIcon)
        myImgeGraphics.HorizontalResolution.Equals(256.0F)
        myImgeGraphics.VerticalResolution.Equals(256.0F)
        DrawingImage = New Bitmap(myImgeGraphics)
        myColor = New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        cg = Graphics.FromImage(DrawingImage)
        cg.FillRectangle(myColor, -1, 10, 18, 8) '' Upper rectangle
        cg.Save()
        cg.Dispose()
        myColor.Dispose()
        myImgeGraphics.Dispose()
        Return ToOwnedIcon(DrawingImage)
    End Function

    ''' <summary>
    ''' Bitmap.GetHicon makes an unmanaged HICON that .NET does not free, so it has to be released
    ''' through this Win32 call.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Returns an Icon owning a copy of the bitmap's HICON, then releases the HICON and the bitmap.
    ''' </summary>
    Friend Shared Function ToOwnedIcon(ByVal DrawingImage As Bitmap) As System.Drawing.Icon
        Dim hIcon As IntPtr = DrawingImage.GetHicon
        Try
            ' Clone runs inside the Try, so the copy exists before Finally destroys the original
            ' handle.
            Return CType(Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
        Finally
            DestroyIcon(hIcon)
            DrawingImage.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Each handler re-reads the active document and queues a command. The trailing space acts as
    ''' Enter, and the flags activate the document, do not wrap up an inactive one, and echo the
    ''' command. The command runs after the handler returns.
    ''' </summary>
    Public Sub RotateRight(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("RotateRight ", True, False, True)
    End Sub

    Public Sub RotateLeft(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("RotateLeft ", True, False, True)
    End Sub

    Public Sub FlipVertical(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("FlipVertical ", True, False, True)
    End Sub

    Public Sub FlipHorizontal(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("FlipHorizontal ", True, False, True)
    End Sub

    Public Sub [Delete](ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("DeleteSymbol ", True, False, True)
    End Sub

    ''' <summary>
    ''' GetSelected stores the pickfirst set in ImpliedSelectedObjIDs before the MoveSymbol command
    ''' is queued.
    ''' </summary>
    Public Sub Move(ByVal sender As Object, ByVal e As EventArgs)
        GetSelected()
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MoveSymbol ", True, False, True)
    End Sub

    ''' <summary>
    ''' As in Move, the pickfirst set is stored first, and then StretchCon is queued.
    ''' </summary>
    Sub StretchConn(ByVal sender As Object, ByVal e As EventArgs)
        GetSelected()
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("StretchCon ", True, False, True)
    End Sub

    Sub MatchConn(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MatchConProp ", True, False, True)
    End Sub

    Sub JoinConn(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MergeConnections ", True, False, True)
    End Sub

    ''' <summary>
    ''' Queues ConvertToHydraw in the same way as the other handlers.
    ''' </summary>
    Sub ConvToHydraw(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("ConvertToHydraw ", True, False, True)
    End Sub

    Sub ConnLine(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is the MenuItem that was clicked, read late-bound. Its Text is the
        ' ConnectionTypeName caption; ChangeConLine receives the InternalName it stands for.
        ChangeConLine(New HyDrawCAD900_Utility.ConnectionConfig().ConnectionLines.InternalNameByName(sender.Text))
    End Sub

    ''' <summary>
    ''' Reads the pickfirst set with SelectImplied and overwrites ImpliedSelectedObjIDs only when
    ''' the status is OK. With nothing preselected, the earlier value is kept, and any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub GetSelected()
        Dim SelectedIDs() As ObjectId
        Try
            Dim oSelection As PromptSelectionResult = AcApp.DocumentManager.MdiActiveDocument.Editor.SelectImplied
            If oSelection.Status = PromptStatus.OK Then
                ImpliedSelectedObjIDs = oSelection.Value.GetObjectIds
                AcApp.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(SelectedIDs)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Applies one connection type to every entity that getActiveSelection returns, using a single
    ''' ConnectionProperties bound to the active document. GetSelected first refreshes
    ''' ImpliedSelectedObjIDs, and an empty collection leaves the loop with nothing to update.
    ''' </summary>
    Public Sub ChangeConLine(ByVal oConType As String)
        acDoc = AcApp.DocumentManager.MdiActiveDocument
        Dim objID As ObjectId
        Dim oUti As New HyDrawCommands
        GetSelected()
        Dim oSelection As ObjectIdCollection = oUti.getActiveSelection(False, True)
        Dim ConnProp As New ConnectionProperties(acDoc)
        ' There is no Try here, so an exception from UpadateConnectionType stops the remaining
        ' updates and passes up to the menu click.
        For Each objID In oSelection
            ConnProp.UpadateConnectionType(objID, oConType)
        Next
        ConnProp = Nothing
        oUti = Nothing
    End Sub

End Class
