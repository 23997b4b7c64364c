' Shows a library's symbol drawings as preview tiles in a list view inside AutoCAD, and turns
' clicks, drags and context-menu picks on them into events and library edits. Each item carries an
' "@"-separated tag (subfolder, drawing name, relative path, optional folder ID). The display,
' double-click, drop, edit and delete code rebuild the .gif and .dwg paths from that tag under
' TopLevelLibraryPath, which DisplaySymbols sets and so must run first. The SearchedFrom string
' picks the mode (port, component search, subsystem search, subsystem model or plain library), and
' with it the context menu, path rule and delete routine that apply. Dragging an item into the
' drawing goes through a private drop target that raises SymbolDroped with a world point, while
' dropping inside the list reorders the items and raises OrderChanged.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports VestLocalization
Imports Autodesk.AutoCAD.ApplicationServices
Public Class HyDrawSymbolListView
    ''' <summary>
    ''' SymbolSelected is False when nothing is selected or a built-in port shape is picked. In
    ''' library mode DWGSymbolExist is CheckFortheAutocadImage's answer for the selected tag; the
    ''' subsystem, search and delete paths pass True for it.
    ''' </summary>
    Public Event ControlListViewClick(ByVal sender As Object, ByVal SymbolSelected As Boolean, ByVal DWGSymbolExist As Boolean)
    Public Event PortViewClick(ByVal sender As Object, ByVal SymbolSelected As Boolean, ByVal DWGSymbolExist As Boolean)
    Private oDocs As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Raised from OnDropSymbol with the .dwg path rebuilt from the dragged item's tag and the drop
    ''' point converted to world coordinates. It is raised only when that file exists.
    ''' </summary>
    Public Event SymbolDroped(ByVal SymbolFileName As String, ByVal InsPoint As Point3d)
    ''' <summary>
    ''' Raised on a left double-click with the selected item's .dwg path, and only when that file
    ''' exists.
    ''' </summary>
    Public Event SymbolDoubleClick(ByVal SymbolFileName As String)
    ''' <summary>
    ''' Raised by ShowLinkedSymbol with the drawing name, the table of linked models and the current
    ''' ClickedFromList value.
    ''' </summary>
    Public Event SymbolLinkedClick(ByVal SymbolName As String, ByVal TempData As DataTable, ByVal FromList As Boolean)
    ''' <summary>
    ''' Shared across every instance. Through IsContextMenuEnabled, and together with IsOpenINBE, it
    ''' decides whether edit and delete menu items may be enabled.
    ''' </summary>
    Public Shared IsEditEnabled As Boolean = False
    ''' <summary>
    ''' When False, a mouse-up in SEARCHCOMPONENT mode gets an empty context menu. The linked-symbol
    ''' menu item sets it False after running, and EnableContextMenu sets it back to True.
    ''' </summary>
    Public Shared ShowLinkedContextMenu As Boolean = True
    ''' <summary>
    ''' Carries the drawing names in their new list order after a drop inside the list; this class
    ''' always passes False for isSubsystem.
    ''' </summary>
    Public Event OrderChanged(DrawingName As String(), isSubsystem As Boolean)
    Public Event Back()
    Public Event StartDrag()
    Private LockedLayers As Collection
    Private ActiveLayers As Collection
    Private mvarReplaceSymbol As Boolean
    Private mvarExplode As Boolean
    ''' <summary>
    ''' Root that each tag's relative path is appended to. DisplaySymbols sets it, so the
    ''' path-building methods depend on DisplaySymbols having run first.
    ''' </summary>
    Dim TopLevelLibraryPath As String
    ''' <summary>
    ''' Library whose menu data and model links are changed on delete. A value of 0 makes
    ''' CheckFortheAutocadImage answer False outside port mode.
    ''' </summary>
    Dim mvarLibraryID As Integer
    ''' <summary>
    ''' Chooses the online data service over the local component data in ShowLinkedSymbol.
    ''' </summary>
    Private mvarOnline As Boolean = False
    ''' <summary>
    ''' Replaced by a new target on each item drag, with OnDropSymbol attached to its drop event.
    ''' </summary>
    Private mDroptarget As MyDropTarget
    ''' <summary>
    ''' Held as text. The FolderID property converts its integer into this field, and DisplaySymbols
    ''' overwrites it with the fourth tag field whenever a tag has one.
    ''' </summary>
    Dim mvrFolderID As String
    ''' <summary>
    ''' Selects the view's mode. Most checks compare it upper-cased (PORT, SEARCHCOMPONENT,
    ''' SEARCHSUBSYSTEM, SUBSYSTEMMODEL). The Symbols-folder path rule instead uses a case-sensitive
    ''' Contains("SubSystem"), so only values with that exact casing switch to it.
    ''' </summary>
    Public SearchedFrom As String = ""
    ''' <summary>
    ''' Default caption for message boxes, replaced by the localized text in the constructor.
    ''' </summary>
    Private MsgCaption As String = "HyDraw Library Explorer"
    Dim resManager As VestLocalization.ResManager
    ''' <summary>
    ''' Recreated on every mouse-up before its permission flag is read.
    ''' </summary>
    Dim oUtility As HyDrawCAD2021_Utility.CUtility
    Public Event LinkedSymbolSelected(ByVal isSelected As Boolean)
    ''' <summary>
    ''' Shared event: subscribers attach at class level and receive the four values that UpdateImage
    ''' forwards unchanged, whichever instance raises it.
    ''' </summary>
    Public Shared Event EditCommandEnded(ByVal SelectinLV As Boolean, ByVal SelectedDrawing As String, LibraryType As String, ByVal IsSearchedSymbol As Boolean)

    Public Sub ShowHideAddSymbolsMenu(ByVal Show As Boolean)

    End Sub


    ''' <summary>
    ''' Only the items are removed; the image list assigned last stays on the control.
    ''' </summary>
    Public Sub ClearDisplayedItems()
        ListViewExplorer.Items.Clear()
    End Sub
    Public Property ReplaceSymbol() As Boolean
        Get
            Return mvarReplaceSymbol
        End Get
        Set(ByVal value As Boolean)
            mvarReplaceSymbol = value
        End Set
    End Property
    Public Property ExplodeSystem() As Boolean
        Get
            Return mvarExplode
        End Get
        Set(ByVal value As Boolean)
            mvarExplode = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only; the value is read internally by CheckFortheAutocadImage and by the delete
    ''' routines.
    ''' </summary>
    Public WriteOnly Property LibraryID As Integer
        Set(value As Integer)
            mvarLibraryID = value
        End Set
    End Property
    Public WriteOnly Property IsOnline As Boolean
        Set(value As Boolean)
            mvarOnline = value
        End Set
    End Property
    Public WriteOnly Property FolderID As Integer
        Set(value As Integer)
            mvrFolderID = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the tile view in two passes over symbolsNames. The first loads every preview to find
    ''' the largest tile size. The second draws each preview, or the missing-symbol picture, onto a
    ''' bitmap of that size and adds an item tagged with the raw entry. Nothing entries are skipped.
    ''' SelectedSymbolName is matched case-insensitively against the name field to pick the item to
    ''' select when IsSelected is True.
    ''' </summary>
    Public Sub DisplaySymbols(ByVal LibrarayPath As String, ByVal symbolsNames() As String, Optional ByVal IsSelected As Boolean = False, Optional SelectedSymbolName As String = "")
        Dim Imagepath, OutputDWGFileNameSave As String
        Dim ctr As Integer
        Dim fs As IO.FileStream
        Dim img As Image
        Dim bmp As Bitmap
        Dim grph As Graphics
        Dim lvItem As ListViewItem
        Dim myImageList As ImageList
        Dim PictureW, PictureH As Integer
        Dim SymbolFilePath As String
        ' Tiles never shrink below 32 by 32 pixels, even when every preview is smaller or no
        ' preview file exists.
        Dim MaxWidth As Integer = 32
        Dim MaxHeight As Integer = 32
        Dim SelectedIndex As Integer = 0
        ' Stored for later path rebuilding by GetSymbolPath, CheckFortheAutocadImage and the
        ' delete handlers.
        TopLevelLibraryPath = LibrarayPath
        ListViewExplorer.Items.Clear()

        'Update Selected Image
        If symbolsNames.Length = 1 Then
            DisplayMissingImage(symbolsNames(0))
            Exit Sub
        End If
        'calculate width and height 
        myImageList = New ImageList()
        Dim tempWidth As Integer = 0
        Dim tempHeight As Integer = 0
        myImageList.ColorDepth = ColorDepth.Depth32Bit
        ' First pass measures sizes only; every loaded image is disposed once its width and height
        ' are read.
        For ctr = 0 To symbolsNames.Length - 2
            If symbolsNames(ctr) IsNot Nothing Then
                Dim Tempstr() As String = symbolsNames(ctr).Split("@")
                ' SelectedIndex keeps the array position of the last entry whose name matches, and
                ' is used later as the list item index.
                If Tempstr(1).ToUpperInvariant.Equals(SelectedSymbolName.ToUpperInvariant) Then
                    SelectedIndex = ctr
                End If
                ' Subsystem views keep every drawing under the root's Symbols folder and ignore
                ' the relative-path field; every other mode appends field 2, trimmed, to the root.
                If SearchedFrom.Contains("SubSystem") Then
                    SymbolFilePath = TopLevelLibraryPath & "\" & "Symbols"
                Else
                    SymbolFilePath = TopLevelLibraryPath & Tempstr(2).Trim
                End If
                If Tempstr.Length > 3 Then
                    mvrFolderID = Tempstr(3)
                End If
                ' With a subfolder, root Root and tag "Valves@Check@\Hyd" give the preview
                ' Root\Hyd\Valves\Valvesgif\Check.gif. With a blank subfolder the preview is
                ' Root\Hyd\gif\Check.gif. The .dwg path follows the same pattern with dwg.
                If Not Tempstr(0).Trim = String.Empty Then
                    Imagepath = SymbolFilePath & "\" & Tempstr(0) & "\" & Tempstr(0) & "gif\" & Tempstr(1) & ".gif"
                    OutputDWGFileNameSave = SymbolFilePath & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                Else
                    Imagepath = SymbolFilePath & "\" & "gif\" & Tempstr(1) & ".gif"
                    OutputDWGFileNameSave = SymbolFilePath & "\" & "dwg\" & Tempstr(1) & ".dwg"
                End If
                If IO.File.Exists(Imagepath) Then
                    fs = New IO.FileStream(Imagepath, IO.FileMode.Open, IO.FileAccess.Read)
                    ' Either transform may hand back the object it was given. So only intermediate
                    ' images that are not the final img are disposed, and the stream is closed
                    ' once the final image exists.
                    Try
                        Dim srcImg As Image = Image.FromStream(fs)
                        Dim trimmedImg As Image = RemoveWhiteSpaceFromImage(srcImg)
                        img = ScaleImage(trimmedImg)
                        If trimmedImg IsNot img Then trimmedImg.Dispose()
                        If srcImg IsNot img AndAlso srcImg IsNot trimmedImg Then srcImg.Dispose()
                    Finally
                        fs.Close()
                        fs.Dispose()
                    End Try
                    PictureW = img.Width
                    PictureH = img.Height
                    img.Dispose()
                    ' ImageList.ImageSize accepts at most 256 per side, and ScaleImage returns
                    ' oversized images unscaled, so each measurement is capped before it can grow
                    ' the tile. Example: previews of 40x20 and 300x150 are measured as 40x20 and
                    ' 256x150, so tiles become 256x150.
                    If PictureW > 256 Then
                        PictureW = 256
                    End If
                    If PictureH > 256 Then
                        PictureH = 256
                    End If
                    If PictureW > MaxWidth Then
                        MaxWidth = PictureW
                    End If
                    If PictureH > MaxHeight Then
                        MaxHeight = PictureH
                    End If

                End If
            End If
        Next
        ' Every bitmap added below is created at exactly this size; the tile is 10 pixels larger
        ' each way for spacing.
        myImageList.ImageSize = New Size(MaxWidth, MaxHeight)
        ListViewExplorer.View = View.Tile
        ListViewExplorer.TileSize = New Size(MaxWidth + 10, MaxHeight + 10)
        ' Second pass repeats the path logic of the first and now draws each preview onto a
        ' MaxWidth by MaxHeight canvas.
        For ctr = 0 To symbolsNames.Length - 2
            If symbolsNames(ctr) IsNot Nothing Then
                Dim Tempstr() As String = symbolsNames(ctr).Split("@")
                If SearchedFrom.Contains("SubSystem") Then
                    SymbolFilePath = TopLevelLibraryPath & "\" & "Symbols"
                Else
                    SymbolFilePath = TopLevelLibraryPath & Tempstr(2).Trim
                End If
                If Tempstr.Length > 3 Then
                    mvrFolderID = Tempstr(3)
                End If
                If Not Tempstr(0).Trim = String.Empty Then
                    Imagepath = SymbolFilePath & "\" & Tempstr(0) & "\" & Tempstr(0) & "gif\" & Tempstr(1) & ".gif"
                    OutputDWGFileNameSave = SymbolFilePath & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                Else
                    Imagepath = SymbolFilePath & "\" & "gif\" & Tempstr(1) & ".gif"
                    OutputDWGFileNameSave = SymbolFilePath & "\" & "dwg\" & Tempstr(1) & ".dwg"
                End If
                If IO.File.Exists(Imagepath) Then
                    fs = New IO.FileStream(Imagepath, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        Dim srcImg As Image = Image.FromStream(fs)
                        Dim trimmedImg As Image = RemoveWhiteSpaceFromImage(srcImg)
                        img = ScaleImage(trimmedImg)
                        If trimmedImg IsNot img Then trimmedImg.Dispose()
                        If srcImg IsNot img AndAlso srcImg IsNot trimmedImg Then srcImg.Dispose()
                    Finally
                        fs.Close()
                        fs.Dispose()
                    End Try
                    bmp = New Bitmap(MaxWidth, MaxHeight)
                    grph = Graphics.FromImage(bmp)
                    ' Previews that fit are drawn unscaled at the top-left corner. Larger ones are
                    ' shrunk by the smaller of the two ratios so that both sides fit. Example: a
                    ' 300x150 preview on a 256x150 tile gives ratios 0.853 and 1.0, so it is drawn
                    ' at 255x127 (CInt of 256 and 128, each minus one).
                    If img.Width <= MaxWidth And img.Height <= MaxHeight Then
                        grph.DrawImage(img, 0, 0)
                    Else
                        Dim TempScale As Double = (MaxWidth / img.Width)
                        If TempScale > (MaxHeight / img.Height) Then
                            TempScale = (MaxHeight / img.Height)
                        End If
                        grph.DrawImage(img, 0, 0, CInt(img.Width * TempScale) - 1, CInt(img.Height * TempScale) - 1)
                    End If
                    grph.Dispose()
                    myImageList.Images.Add(bmp)
                    img.Dispose()
                    ' The image index is the position just added, so items and images stay paired
                    ' one to one. The tag keeps the whole entry string for later path rebuilding.
                    lvItem = New ListViewItem("", myImageList.Images.Count - 1)
                    lvItem.Tag = symbolsNames(ctr)
                    lvItem.Text = String.Empty
                    ListViewExplorer.Items.Add(lvItem)
                Else
                    ' When no preview file exists, the built-in missing-symbol picture is drawn
                    ' unscaled at the top-left of a tile-sized bitmap. The item is still tagged,
                    ' so it can be dragged, opened or deleted like any other.
                    Dim MissingBMP As Bitmap
                    Dim MissingGraph As Graphics
                    Dim ImageToDisplay As Drawing.Image = My.Resources.MissingSymbol
                    MissingBMP = New Bitmap(MaxWidth, MaxHeight)
                    MissingGraph = Graphics.FromImage(MissingBMP)
                    MissingGraph.DrawImage(ImageToDisplay, New Point(0, 0))
                    MissingGraph.Dispose()
                    myImageList.Images.Add(MissingBMP)
                    lvItem = New ListViewItem("", myImageList.Images.Count - 1)
                    lvItem.Tag = symbolsNames(ctr)
                    lvItem.Text = String.Empty
                    ListViewExplorer.Items.Add(lvItem)

                End If
            End If
        Next
        ' The image list is attached only after all images have been added.
        ListViewExplorer.LargeImageList = myImageList
        ' In port mode, the matched item is moved to the end by removing and re-adding it, and the
        ' last item is then selected. With no name given, the last item is selected as it stands.
        If SearchedFrom = "Port" Then
            If IsSelected = True Then
                ListViewExplorer.Select()
                If Not SelectedSymbolName = "" Then
                    Dim TempItem As ListViewItem = ListViewExplorer.Items(SelectedIndex)
                    ListViewExplorer.Items(SelectedIndex).Remove()
                    ListViewExplorer.Items.Add(TempItem)

                End If
                Dim TotalItem As Integer = ListViewExplorer.Items.Count - 1
                ListViewExplorer.EnsureVisible(TotalItem)
                ListViewExplorer.Items(TotalItem).Selected = True
            End If
        Else
            ' Elsewhere, the last item is selected when no name is given. Otherwise the matched
            ' item is scrolled into view, focused and selected in place. These indexed reads need
            ' at least one item in the list.
            If IsSelected = True Then
                ListViewExplorer.Select()
                If SelectedSymbolName = "" Then
                    Dim TotalItem As Integer = ListViewExplorer.Items.Count - 1
                    ListViewExplorer.EnsureVisible(TotalItem)
                    ListViewExplorer.Items(TotalItem).Selected = True
                Else
                    ListViewExplorer.EnsureVisible(SelectedIndex)

                    ListViewExplorer.Items(SelectedIndex).Focused = True
                    ListViewExplorer.Items(SelectedIndex).Selected = True
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Enlarges an image by the screen DPI factor relative to 96 DPI, read from this control's
    ''' Graphics; for example, at 144 DPI a 32x32 image becomes 48x48. The input is returned
    ''' untouched when either scaled side would exceed 256 or any step throws, so callers must
    ''' handle receiving the same object back.
    ''' </summary>
    Private Function ScaleImage(ByVal sourceImage As Image) As Image
        Try
            'get the display scale
            Dim scaleFactor As Single
            Using screenGraphics As Graphics = CreateGraphics()
                scaleFactor = screenGraphics.DpiX / 96.0F
            End Using
            'determine the scaled bitmap dimensions
            Dim scaledSize = ScaleSize(sourceImage.Size, scaleFactor)
            'define maximum dimensions
            If scaledSize.Width > 256 Or scaledSize.Height > 256 Then
                'cannot enlarge, so return unscaled
                Return sourceImage
            End If
            'create the scaled image
            Dim scaledBitmap = New Bitmap(scaledSize.Width, scaledSize.Height)
            'setup the graphics for drawing
            Using scaledGraphics As Graphics = Graphics.FromImage(scaledBitmap)
                'change the interpolation mode depending on the size/target system
                Dim mode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' At a factor of 2 or more, nearest-neighbour keeps pixel edges sharp; below that,
                ' bicubic smoothing is used.
                If scaleFactor >= 2 Then
                    mode = Drawing2D.InterpolationMode.NearestNeighbor
                End If
                scaledGraphics.InterpolationMode = mode
                'draw the original onto the new bitmap, scaled
                scaledGraphics.DrawImage(sourceImage, New Rectangle(Point.Empty, scaledSize))
            End Using
            'return the new scaled bitmap
            Return scaledBitmap
        Catch ex As Exception
            'error scaling, so return unscaled
            Return sourceImage
        End Try
    End Function

    ''' <summary>
    ''' CInt rounds to the nearest integer with ties to even. For example, 25 x 1.5 = 37.5 gives 38,
    ''' and 35 x 1.25 = 43.75 gives 44.
    ''' </summary>
    Private Function ScaleSize(ByVal originalSize As Size, ByVal scaleFactor As Single) As Size
        'scale the size, casting results as integers
        Dim scaledSize As Size = New Size(CInt(originalSize.Width * scaleFactor), CInt(originalSize.Height * scaleFactor))
        Return scaledSize
    End Function
    ''' <summary>
    ''' Shows a single 32x32 missing-symbol tile in a fresh image list. The item gets no Tag, so
    ''' handlers that rebuild paths from the tag must check for Nothing, as the double-click handler
    ''' does.
    ''' </summary>
    Private Sub DisplayMissingImage(ByVal symbolsNames As String)
        Dim myImageList As ImageList = New ImageList()
        Dim lvItem As ListViewItem
        Dim MissingBMP As Bitmap
        Dim MissingGraph As Graphics
        Dim MissingImage As Drawing.Image
        Dim MaxWidth As Integer = 32
        Dim MaxHeight As Integer = 32
        MissingImage = My.Resources.MissingSymbol
        MissingBMP = New Bitmap(MaxWidth, MaxHeight)
        MissingGraph = Graphics.FromImage(MissingBMP)
        MissingGraph.DrawImage(MissingImage, New Point(0, 0))
        myImageList.Images.Add(MissingBMP)
        lvItem = New ListViewItem("", 0)
        lvItem.Text = String.Empty
        ListViewExplorer.Items.Add(lvItem)
        ListViewExplorer.LargeImageList = myImageList
    End Sub
    ''' <summary>
    ''' Scans a bitmap from the side chosen by iPixelType (1 top, 2 left, 3 bottom, 4 right) for the
    ''' first pixel whose RGB is not pure white. It returns that edge with one pixel of margin. Hex$
    ''' does not pad, so the joined text equals "FFFFFF" only when R, G and B are all 255; alpha is
    ''' ignored. Example: on a 10x10 bitmap whose content spans rows 3 to 6, type 1 returns 2 and
    ''' type 3 returns 7. An all-white bitmap, or any other type, returns 0.
    ''' </summary>
    Public Function GetNonWhitePixel(ByVal objBmp As Bitmap, ByVal iPixelType As Integer) As Integer

        Dim x As Integer
        Dim y As Integer
        Dim clrPix As Color
        Dim iHexPix As String

        Select Case iPixelType

            Case 1 'TopXPixel, top most point where the image starts
                For y = 0 To objBmp.Height - 1
                    For x = 0 To objBmp.Width - 1
                        clrPix = objBmp.GetPixel(x, y)
                        iHexPix = Hex$(clrPix.R) & Hex$(clrPix.G) & Hex$(clrPix.B)
                        If iHexPix <> "FFFFFF" Then
                            ' At the first row or column, the margin is not taken below 0.
                            If (y = 0) Then
                                Return (y)
                            Else
                                Return y - 1
                            End If
                        End If
                    Next x
                Next y
            Case 2 'LeftYPixel, left most point where the image starts
                For x = 0 To objBmp.Width - 1
                    For y = 0 To objBmp.Height - 1
                        clrPix = objBmp.GetPixel(x, y)
                        iHexPix = Hex$(clrPix.R) & Hex$(clrPix.G) & Hex$(clrPix.B)
                        If iHexPix <> "FFFFFF" Then

                            If x = 0 Then
                                Return (x)
                            Else
                                Return (x - 1)
                            End If
                        End If
                    Next y
                Next x
            Case 3 'BottomXPixel, bottom most point where the image starts
                For y = objBmp.Height - 1 To 0 Step -1
                    For x = 0 To objBmp.Width - 1
                        clrPix = objBmp.GetPixel(x, y)
                        iHexPix = Hex$(clrPix.R) & Hex$(clrPix.G) & Hex$(clrPix.B)
                        If iHexPix <> "FFFFFF" Then
                            ' Content touching the last row or column returns Height or Width, one
                            ' past the last index, which matches the +1 margin used otherwise.
                            If y = objBmp.Height - 1 Then
                                Return (objBmp.Height)
                            Else
                                Return (y + 1)
                            End If
                        End If
                    Next x
                Next y
            Case 4 'RightYPixel, right most point where the image starts
                For x = objBmp.Width - 1 To 0 Step -1
                    For y = 0 To objBmp.Height - 1
                        clrPix = objBmp.GetPixel(x, y)
                        iHexPix = Hex$(clrPix.R) & Hex$(clrPix.G) & Hex$(clrPix.B)
                        If iHexPix <> "FFFFFF" Then
                            If x = objBmp.Width - 1 Then
                                Return (objBmp.Width)
                            Else
                                Return (x + 1)
                            End If

                        End If
                    Next y
                Next x
        End Select

        Return (0)
    End Function

    ''' <summary>
    ''' Library-mode click report. Built-in port shapes count as not selected; otherwise
    ''' DWGSymbolExist is CheckFortheAutocadImage's answer for the selected item's tag.
    ''' </summary>
    Private Sub RaiseEventListViewExplorer_Click()

        If ListViewExplorer.SelectedItems.Count = 0 Then
            RaiseEvent ControlListViewClick(Me, False, False)
        Else

            If IsHyDrawPort() Then
                RaiseEvent ControlListViewClick(Me, False, False)
            ElseIf CheckFortheAutocadImage(ListViewExplorer.SelectedItems(0).Tag) Then
                RaiseEvent ControlListViewClick(Me, True, True)
            Else
                RaiseEvent ControlListViewClick(Me, True, False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Subsystem-model click report; a selection also enables the subsystem menu's delete item.
    ''' </summary>
    Private Sub RaiseEventListViewExplorerSubSys_Click()

        If ListViewExplorer.SelectedItems.Count = 0 Then
            RaiseEvent ControlListViewClick(Me, False, False)
        Else
            DeleteSubSysToolStripMenuItem.Enabled = True
            If IsHyDrawPort() Then
                RaiseEvent ControlListViewClick(Me, False, False)
            Else
                RaiseEvent ControlListViewClick(Me, True, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Search-mode click report that also sets the linked-symbol menu. It runs after
    ''' ListViewExplorer_Mouseup's own menu setup, so its Enabled values for Edit and Delete are the
    ''' ones that last.
    ''' </summary>
    Private Sub RaiseEventListViewExpLinkedSysmbol_Click()

        If ListViewExplorer.SelectedItems.Count = 0 Then
            EditToolStripMenuItem.Enabled = False
            LinkedSymbolMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
            RaiseEvent ControlListViewClick(Me, False, False)
        Else

            If SearchedFrom.ToUpperInvariant = "SEARCHSUBSYSTEM" Then
                LinkedSymbolMenuItem.Visible = False
            Else
                LinkedSymbolMenuItem.Visible = True
            End If

            If IsContextMenuEnabled() = True Then
                EditToolStripMenuItem.Enabled = True
                EditSubSysToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            Else
                EditToolStripMenuItem.Enabled = False
                EditSubSysToolStripMenuItem.Enabled = False
                DeleteToolStripMenuItem.Enabled = False
            End If
            LinkedSymbolMenuItem.Enabled = True
            RaiseEvent ControlListViewClick(Me, True, True)
        End If

    End Sub
    ''' <summary>
    ''' Starts an AutoCAD drag of the first selected item. A new MyDropTarget is created for each
    ''' drag, with its drop event routed to OnDropSymbol. The item itself is the drag data, which
    ''' the in-list DragDrop handler also reads back.
    ''' </summary>
    Private Sub ListViewHyDwExplorer_ItemDrag(ByVal sender As Object, _
ByVal e As System.Windows.Forms.ItemDragEventArgs) _
Handles ListViewExplorer.ItemDrag
        RaiseEvent StartDrag()
        mDroptarget = New MyDropTarget()
        AddHandler mDroptarget.SymbolDropedinTheDrawing, AddressOf OnDropSymbol
        Autodesk.AutoCAD.ApplicationServices.Application.DoDragDrop( _
          Me, ListViewExplorer.SelectedItems(0), _
          DragDropEffects.All, mDroptarget)
    End Sub
    ''' <summary>
    ''' Converts the drop's screen point into world coordinates in the viewport under it. It then
    ''' rebuilds the .dwg path from the dropped item's tag and raises SymbolDroped only when that
    ''' file exists. Any exception, such as drag data that is not a ListViewItem, is swallowed and
    ''' nothing is raised.
    ''' </summary>
    Public Sub OnDropSymbol(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Try
            Dim p As System.Windows.Point = New System.Windows.Point(e.X, e.Y)
            Dim pt As Point3d = ed.PointToWorld(p, ed.GetViewportNumber(p))
            Dim lvItem As ListViewItem
            lvItem = e.Data.GetData(GetType(ListViewItem))
            Dim SymbolFilePath As String = GetSymbolPath(lvItem.Tag.ToString())
            If IO.File.Exists(SymbolFilePath) Then
                RaiseEvent SymbolDroped(SymbolFilePath, pt)
            Else
                MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), MsgBoxStyle.OkOnly, MsgCaption)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Right-button double-clicks are ignored. Otherwise the selected item's .dwg path is raised if
    ''' the file exists, or a message is shown if it is absent.
    ''' </summary>
    Private Sub ListViewExplorer_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewExplorer.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Return
        End If
        If ListViewExplorer.SelectedItems.Count > 0 Then
            If ListViewExplorer.SelectedItems(0).Tag IsNot Nothing Then
                Dim SymbolFilePath As String = GetSymbolPath(ListViewExplorer.SelectedItems(0).Tag.ToString())
                If IO.File.Exists(SymbolFilePath) Then
                    RaiseEvent SymbolDoubleClick(SymbolFilePath)
                Else
                    MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), MsgBoxStyle.OkOnly, MsgCaption)
                End If

                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the .dwg path from a tag with the same rules as DisplaySymbols. Example: root Root
    ''' and tag "Valves@Check@\Hyd" give Root\Hyd\Valves\Valvesdwg\Check.dwg, and a blank subfolder
    ''' gives Root\Hyd\dwg\Check.dwg. Unlike DisplaySymbols, field 2 is not trimmed here.
    ''' </summary>
    Private Function GetSymbolPath(ByVal SymbolPathInfo As String) As String
        Dim VarSymbolPath As String = SymbolPathInfo
        Dim SymbolInfoArray() As String = VarSymbolPath.Split("@")
        Dim GIFfilePath As String
        Dim DWGfilePath As String

        Dim tempstr As String
        If SearchedFrom.Contains("SubSystem") Then
            tempstr = TopLevelLibraryPath & "\" & "Symbols"
        Else
            tempstr = TopLevelLibraryPath & SymbolInfoArray(2)
        End If
        If Not SymbolInfoArray(0).Trim = String.Empty Then
            DWGfilePath = tempstr & "\" & SymbolInfoArray(0) & "\" & SymbolInfoArray(0) & "dwg\" & SymbolInfoArray(1) & ".dwg"
            GIFfilePath = tempstr & "\" & SymbolInfoArray(0) & "\" & SymbolInfoArray(0) & "gif\" & SymbolInfoArray(1)
        Else
            DWGfilePath = tempstr & "\" & "dwg\" & SymbolInfoArray(1) & ".dwg"
            GIFfilePath = tempstr & "\" & "gif\" & SymbolInfoArray(1)
        End If

        Return DWGfilePath

    End Function
    ''' <summary>
    ''' Returns the name field of a tag, which is the second "@"-separated part, whether or not the
    ''' subfolder is blank.
    ''' </summary>
    Private Function GetSymbolName(ByVal SymbolPathInfo As String) As String
        Dim VarSymbolPath As String = SymbolPathInfo
        Dim SymbolInfoArray() As String = VarSymbolPath.Split("@")
        Dim SymbolName As String
        If Not SymbolInfoArray(0).Trim = String.Empty Then
            SymbolName = SymbolInfoArray(1)
        Else
            SymbolName = SymbolInfoArray(1)
        End If
        Return SymbolName
    End Function
    ''' <summary>
    ''' True only when IsEditEnabled is set and IsOpenINBE reports False.
    ''' </summary>
    Private Function IsContextMenuEnabled() As Boolean
        If IsEditEnabled Then
            If IsOpenINBE() Then
                Return False
            Else
                Return IsEditEnabled
            End If
        Else
            Return IsEditEnabled
        End If
    End Function
    ''' <summary>
    ''' On each mouse-up, chooses the context menu and its item states for the current mode, then
    ''' raises the matching click report. Menu items are enabled only when the utility grants local
    ''' data permission and IsContextMenuEnabled is True. Without these, the non-search modes get an
    ''' empty menu.
    ''' </summary>
    Private Sub ListViewExplorer_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewExplorer.MouseUp
        oUtility = New HyDrawCAD2021_Utility.CUtility
        If SearchedFrom.ToUpperInvariant = "SEARCHCOMPONENT" Or SearchedFrom.ToUpperInvariant = "SEARCHSUBSYSTEM" Then
            If SearchedFrom.ToUpperInvariant = "SEARCHCOMPONENT" Then
                If ShowLinkedContextMenu = True Then
                    ListViewExplorer.ContextMenuStrip = ContextMenuLinkedSymbol
                Else
                    ListViewExplorer.ContextMenuStrip = New ContextMenuStrip
                End If
            Else
                ListViewExplorer.ContextMenuStrip = ContextMenuLinkedSymbol
            End If
            ' Subsystem search hides the linked item and disables Edit and Delete, but the
            ' selection check below re-enables them whenever an item is selected.
            If oUtility.IsLocalDataPermission = True And IsContextMenuEnabled() Then
                If SearchedFrom.ToUpperInvariant = "SEARCHSUBSYSTEM" Then
                    LinkedSymbolMenuItem.Visible = False
                    EditToolStripMenuItem.Enabled = False
                    DeleteToolStripMenuItem.Enabled = False
                Else
                    LinkedSymbolMenuItem.Visible = True
                    EditToolStripMenuItem.Enabled = True
                    DeleteToolStripMenuItem.Enabled = True
                End If
                If ListViewExplorer.SelectedItems.Count = 0 Then
                    LinkedSymbolMenuItem.Enabled = False
                    EditToolStripMenuItem.Enabled = False
                    DeleteToolStripMenuItem.Enabled = False
                Else
                    LinkedSymbolMenuItem.Enabled = True
                    EditToolStripMenuItem.Enabled = True
                    DeleteToolStripMenuItem.Enabled = True
                End If
            End If
            RaiseEventListViewExpLinkedSysmbol_Click()
        ElseIf SearchedFrom.ToUpperInvariant = "SUBSYSTEMMODEL" Then
            If oUtility.IsLocalDataPermission = True And IsContextMenuEnabled() Then
                ' Subsystem-model menus are assigned only on a right-button release; a left
                ' release leaves whichever menu was attached before.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ListViewExplorer.ContextMenuStrip = ContextMenuSubSys
                    If ListViewExplorer.SelectedItems.Count = 0 Then
                        EditSubSysToolStripMenuItem.Enabled = False
                        DeleteSubSysToolStripMenuItem.Enabled = False
                    Else
                        DeleteSubSysToolStripMenuItem.Enabled = True
                        EditSubSysToolStripMenuItem.Enabled = True
                    End If
                End If
            Else
                ListViewExplorer.ContextMenuStrip = New ContextMenuStrip
            End If
            RaiseEventListViewExplorerSubSys_Click()
        Else
            If oUtility.IsLocalDataPermission = True And IsContextMenuEnabled() Then

                ' Library mode: child libraries may not add or delete, and Edit depends on
                ' CheckFortheAutocadImage for the selected tag.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ListViewExplorer.ContextMenuStrip = ContextMenuLibrary
                    If ListViewExplorer.SelectedItems.Count = 0 Then
                        DeleteSymbolToolStripMenuItem.Enabled = False
                        If LibraryExplorer.ChildLibrary Then
                            AddSymbolToolStripMenuItem.Enabled = False
                        Else
                            AddSymbolToolStripMenuItem.Enabled = True
                        End If

                        EditSymbolToolStripMenuItem.Enabled = False
                        If SearchedFrom.ToUpperInvariant = "PORT" Then
                            BuildNewSymbolToolStripMenuItem.Visible = False
                        End If

                    Else
                        If LibraryExplorer.ChildLibrary Then
                            DeleteSymbolToolStripMenuItem.Enabled = False
                            AddSymbolToolStripMenuItem.Enabled = False

                        Else
                            DeleteSymbolToolStripMenuItem.Enabled = True
                            AddSymbolToolStripMenuItem.Enabled = True
                        End If
                        If CheckFortheAutocadImage(ListViewExplorer.SelectedItems(0).Tag) Then
                            EditSymbolToolStripMenuItem.Enabled = True
                        Else
                            EditSymbolToolStripMenuItem.Enabled = False
                        End If
                        ' Port mode always allows Add and hides Build New. Names containing
                        ' CIRCLE, LINE, RECTANGLE, SQUARE or ELIPSE count as built-in shapes and
                        ' cannot be edited or deleted. The match is a substring test, so "D Line1"
                        ' also qualifies.
                        If SearchedFrom.ToUpperInvariant = "PORT" Then
                            AddSymbolToolStripMenuItem.Enabled = True
                            BuildNewSymbolToolStripMenuItem.Visible = False
                            If ListViewExplorer.SelectedItems(0).Tag IsNot Nothing Then
                                Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                                If Tempstr(1).ToUpperInvariant.Contains("CIRCLE") Or Tempstr(1).ToUpperInvariant.Contains("LINE") Or Tempstr(1).ToUpperInvariant.Contains("RECTANGLE") Or Tempstr(1).ToUpperInvariant.Contains("SQUARE") Or Tempstr(1).ToUpperInvariant.Contains("ELIPSE") Then
                                    EditSymbolToolStripMenuItem.Enabled = False
                                    DeleteSymbolToolStripMenuItem.Enabled = False
                                Else
                                    EditSymbolToolStripMenuItem.Enabled = True
                                    DeleteSymbolToolStripMenuItem.Enabled = True
                                End If
                            End If
                        End If

                    End If
                End If
            Else
                ListViewExplorer.ContextMenuStrip = New ContextMenuStrip
            End If
            RaiseEventListViewExplorer_Click()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same substring test as the port menu: True only in port mode, for a selected item
    ''' whose name field contains one of the built-in shape words. It reads SelectedItems(0), so
    ''' callers first check that something is selected.
    ''' </summary>
    Private Function IsHyDrawPort() As Boolean
        If SearchedFrom.ToUpperInvariant = "PORT" Then
            If Not ListViewExplorer.SelectedItems Is Nothing Then
                If ListViewExplorer.SelectedItems(0).Tag IsNot Nothing Then
                    Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                    If Tempstr(1).ToUpperInvariant.Contains("CIRCLE") Or Tempstr(1).ToUpperInvariant.Contains("LINE") Or Tempstr(1).ToUpperInvariant.Contains("RECTANGLE") Or Tempstr(1).ToUpperInvariant.Contains("SQUARE") Or Tempstr(1).ToUpperInvariant.Contains("ELIPSE") Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Decides whether a symbol counts as having its drawing. Outside port mode, a library ID of 0
    ''' gives False. Otherwise the answer is True, except when the .gif exists, the .dwg does not,
    ''' and the library's menu data still lists the drawing name; that case gives False. Any
    ''' exception also gives False. The base path always appends field 2, even in subsystem modes.
    ''' </summary>
    Private Function CheckFortheAutocadImage(ByVal SymbolPathInfo As String) As Boolean
        Try
            If Not SearchedFrom.ToUpperInvariant() = "PORT" Then
                If mvarLibraryID = 0 Then
                    Return False
                End If
            End If
            Dim DWGPath As String
            Dim GIFPath As String
            Dim MenuXMlPath As String
            Dim VarSymbolPath As String = SymbolPathInfo
            Dim SymbolInfoArray() As String = VarSymbolPath.Split("@")
            Dim tempstr As String = TopLevelLibraryPath & SymbolInfoArray(2)
            If Not SymbolInfoArray(0).Trim = String.Empty Then
                DWGPath = tempstr & "\" & SymbolInfoArray(0) & "\" & SymbolInfoArray(0) & "dwg\" & SymbolInfoArray(1) & ".dwg"
                GIFPath = tempstr & "\" & SymbolInfoArray(0) & "\" & SymbolInfoArray(0) & "gif\" & SymbolInfoArray(1) & ".gif"

            Else
                DWGPath = tempstr & "\" & "dwg\" & SymbolInfoArray(1) & ".dwg"

                GIFPath = tempstr & "\" & "gif\" & SymbolInfoArray(1) & ".gif"
            End If
            If IO.File.Exists(GIFPath) Then
                If IO.File.Exists(DWGPath) = False Then
                    Dim oGenData As New HyDrawCAD_DataInterface.HyDrawGenData
                    Dim libraryDetail As DataTable = oGenData.GetLibraryDetail(mvarLibraryID)
                    If Not oGenData Is Nothing Then
                        oGenData.Dispose()
                        oGenData = Nothing
                    End If

                    ' Checking for the new path(with Menu XMl file)
                    MenuXMlPath = tempstr.Replace("\Symbols", "\MenuData")
                    MenuXMlPath = MenuXMlPath & "\" & libraryDetail.Rows(0).Item(2)

                    Dim MenuData As New HyDrawCAD_DataInterface.SymbolLibraryData(MenuXMlPath)

                    Dim dt As DataTable = MenuData.GetSymbolDetailsByDrawingName(SymbolInfoArray(1))

                    If Not MenuData Is Nothing Then
                        MenuData.Dispose()
                        MenuData = Nothing
                    End If

                    If dt.Rows.Count > 0 Then
                        Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the port palette from the semicolon-separated list in the drawing settings. Each
    ''' known shape adds two fixed entries, and Custom adds one entry per .dwg file in the Custom
    ''' folder. An empty first value falls back to Circle. Errors are shown in a message box.
    ''' </summary>
    Private Sub PopulatePortImages()
        Try
            Dim MyHydrawSetting As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocs)
            Dim PortStrings As New ObjectModel.Collection(Of String)
            Dim PortArray() As String = MyHydrawSetting.PortSymbol.Split(";")

            If String.IsNullOrEmpty(PortArray(0)) Then
                PortArray(0) = "Circle"
            End If
            For index As Integer = 0 To PortArray.Length - 1
                Select Case PortArray(index).ToUpperInvariant
                    Case "Circle".ToUpperInvariant
                        ' These tags have a blank subfolder, so DisplaySymbols resolves them to
                        ' root\Miscellaneous Symbols\gif\<name>.gif and root\Miscellaneous
                        ' Symbols\dwg\<name>.dwg.
                        PortStrings.Add("@00148Circle@\Miscellaneous Symbols")
                        PortStrings.Add("@00148Circle1@\Miscellaneous Symbols")
                    Case "DoubleLine".ToUpperInvariant
                        PortStrings.Add("@00148D Line@\Miscellaneous Symbols")
                        PortStrings.Add("@00148D Line1@\Miscellaneous Symbols")
                    Case "Oval".ToUpperInvariant
                        PortStrings.Add("@00148Elipse@\Miscellaneous Symbols")
                        PortStrings.Add("@00148Elipse1@\Miscellaneous Symbols")
                    Case "Rectangle".ToUpperInvariant
                        PortStrings.Add("@00148Rectangle@\Miscellaneous Symbols")
                        PortStrings.Add("@00148Rectangle1@\Miscellaneous Symbols")
                    Case "Square".ToUpperInvariant
                        PortStrings.Add("@00148Square@\Miscellaneous Symbols")
                        PortStrings.Add("@00148Square1@\Miscellaneous Symbols")
                    Case "Custom".ToUpperInvariant
                        ' Entries built from this directory use "\Miscellaneous Symbols\Custom" as
                        ' field 2, so DisplaySymbols resolves them back to this same dwg folder.
                        ' Example: the file Pump.dwg gives the tag "@Pump@\Miscellaneous
                        ' Symbols\Custom".
                        Dim WildCardString As String = oUtility.SymbolLibraryPath() & "\Miscellaneous Symbols\Custom" & "\dwg"
                        Dim root As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(WildCardString)
                        Dim Folders() As IO.FileInfo = root.GetFiles()
                        For PortCount As Integer = 0 To Folders.Length - 1
                            If Folders(PortCount).Name.Contains(".dwg") Then
                                PortStrings.Add("@" & Folders(PortCount).Name.Replace(Folders(PortCount).Extension, "") & "@" & "\Miscellaneous Symbols\Custom")
                            End If
                        Next
                End Select

            Next
            Dim SymbolArray() As String
            ' ReDim to Count gives Count + 1 slots. The last one stays Nothing, which is the
            ' trailing slot DisplaySymbols never reads.
            ReDim SymbolArray(PortStrings.Count)

            For idx As Integer = 0 To PortStrings.Count - 1
                SymbolArray(idx) = PortStrings(idx)
            Next
            ' Port mode must be set before DisplaySymbols runs, because it drives that method's
            ' path and selection rules.
            SearchedFrom = "Port"
            DisplaySymbols(oUtility.SymbolLibraryPath, SymbolArray) ' This is to add Port Images to the explorer

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
        End Try

    End Sub
    ''' <summary>
    ''' Handles both delete items. Subsystem search hands over to the subsystem delete, and port
    ''' mode deletes only the files. Other modes remove the menu entry and model links, and delete
    ''' the files when the library owns them. Each loop reads SelectedItems(0) afresh, because
    ''' removing an item takes it out of the selection. Afterwards a click report with the new
    ''' selection state is raised.
    ''' </summary>
    Private Sub DeleteSymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click, DeleteSymbolToolStripMenuItem.Click
        Dim itemCount As Integer
        Dim lvDeletedItem As ListViewItem = Nothing
        If SearchedFrom.ToUpperInvariant.Equals("SEARCHSUBSYSTEM") Then
            DeleteSubSysToolStripMenuItem.Enabled = True
            ' The item is enabled first because PerformClick raises Click only for an enabled
            ' item.
            DeleteSubSysToolStripMenuItem.PerformClick()
        Else
            If SearchedFrom.ToUpperInvariant = "PORT" Then
                If ListViewExplorer.SelectedItems.Count > 0 Then
                    If (MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedExternalPort"), MsgBoxStyle.YesNo, resManager.GetString("DeleteSymbol"))) = MsgBoxResult.Yes Then

                        Dim countPorts As Integer = ListViewExplorer.SelectedItems.Count
                        For index As Integer = 0 To countPorts - 1
                            If ListViewExplorer.SelectedItems(0).Tag IsNot Nothing Then
                                lvDeletedItem = ListViewExplorer.SelectedItems(0)
                                Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                                Dim DWGName As String = TopLevelLibraryPath & Tempstr(2) & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                                ' Every "dwg" in the path becomes "gif", which changes both the
                                ' Xdwg folder and the extension: ...\Valvesdwg\Check.dwg becomes
                                ' ...\Valvesgif\Check.gif. The replacement is case-sensitive.
                                Dim GIFName As String = DWGName.Replace("dwg", "gif")
                                Dim SymbolName As String = Tempstr(1)
                                ' File errors are ignored here, and the item is removed from the
                                ' view either way.
                                Try

                                    If IO.File.Exists(DWGName) Then
                                        IO.File.Delete(DWGName)
                                    End If
                                    If IO.File.Exists(GIFName) Then
                                        IO.File.Delete(GIFName)
                                    End If
                                Catch ex As Exception

                                End Try
                                ListViewExplorer.Items.Remove(lvDeletedItem)

                            End If
                        Next

                    End If
                End If
            Else
                If ListViewExplorer.SelectedItems.Count > 0 Then
                    If (MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedSymbol"), MsgBoxStyle.YesNo, resManager.GetString("DeleteSymbol"))) = MsgBoxResult.Yes Then

                        itemCount = ListViewExplorer.SelectedItems.Count
                        For index As Integer = 0 To itemCount - 1
                            lvDeletedItem = ListViewExplorer.SelectedItems(0)
                            Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                            Dim DWGName As String = oUtility.SymbolLibraryPath & Tempstr(2) & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                            Dim GIFName As String = DWGName.Replace("dwg", "gif")
                            Dim SymbolName As String = Tempstr(1)
                            Dim oHyDrawGenData As New HyDrawCAD_DataInterface.HyDrawGenData
                            Dim libraryDetail As DataTable = oHyDrawGenData.GetLibraryDetail(mvarLibraryID)
                            Dim ParentLibID As Integer = oHyDrawGenData.GetParentLibraryID(oHyDrawGenData.GetLibraryName(mvarLibraryID))
                            ' The menu data path is SymbolLibraryPath\<library column
                            ' 1>\MenuData\<library column 2>, taken from the library's first
                            ' detail row.
                            Dim MenuDataPath As String = oUtility.SymbolLibraryPath() & "\" & libraryDetail.Rows(0).Item(1) & "\MenuData\" & libraryDetail.Rows(0).Item(2)
                            Dim MenuData As New HyDrawCAD_DataInterface.SymbolLibraryData(MenuDataPath)

                            MenuData.DeleteSymbolDrawingName(SymbolName) ' Remove the Symbol from the Explorer
                            If Not MenuData Is Nothing Then
                                MenuData.Dispose()
                                MenuData = Nothing
                            End If

                            ' Remove the dependent
                            Dim oCompDB As New HyDrawCAD_DataInterface.ComponentData
                            ' For search results, the family is read from the path. Splitting on
                            ' "\" ends in <family>\<folder>\<sub>\<sub>dwg\<name>.dwg, and the
                            ' fifth part from the end is taken. Example: tag
                            ' "Valves@Check@\FamA\Symbols" gives
                            ' ...\FamA\Symbols\Valves\Valvesdwg\Check.dwg, so the family is FamA.
                            If SearchedFrom.ToUpper.Equals("SEARCHCOMPONENT") Then
                                Dim oSplitArr() As String = DWGName.Split("\")
                                Dim Family As String = oSplitArr(oSplitArr.Length - 5)
                                Dim oSubSplitArr() As String
                                Dim oSymbol As String = ""
                                Dim oLibPath As String = ""
                                SymbolName = oUtility.GetFileName(DWGName)
                                oSubSplitArr = SymbolName.Split(".")

                                ' GetDatabaseNamebyLibraryName fills oSymbol, whose library record
                                ' supplies the ID used to delete the model link.
                                GetDatabaseNamebyLibraryName(Family, oSymbol, oLibPath)

                                Dim dtLibValue As DataTable = oHyDrawGenData.GetLibraryDetails(oSymbol)
                                Dim libID As Integer = dtLibValue.Rows(0).Item("ID")
                                oCompDB.DeleteModelCodeSymbolLink(SymbolName, libID)
                            Else
                                oCompDB.DeleteModelCodeSymbolLink(SymbolName, mvarLibraryID)

                            End If

                            oHyDrawGenData.Dispose()
                            oHyDrawGenData = Nothing
                            If Not oCompDB Is Nothing Then
                                oCompDB.Dispose()
                                oCompDB = Nothing
                            End If
                            ' Files are deleted only for a library with no parent (0) or one that
                            ' is its own parent. Otherwise only the menu entry and model links are
                            ' removed, and the drawing files stay.
                            If ParentLibID = 0 Or ParentLibID = mvarLibraryID Then
                                Try
                                    If IO.File.Exists(DWGName) Then
                                        IO.File.Delete(DWGName)
                                    End If
                                    If IO.File.Exists(GIFName) Then
                                        IO.File.Delete(GIFName)
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
                                End Try
                            End If


                            ListViewExplorer.Items.Remove(lvDeletedItem)

                        Next
                    End If
                End If
            End If
            ' DWGSymbolExist is reported as True whether or not anything remains selected.
            If ListViewExplorer.SelectedItems.Count > 0 Then
                RaiseEvent ControlListViewClick(sender, True, True)
            Else
                RaiseEvent ControlListViewClick(sender, False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when CheckAlreadyOpenInBE reports True. The drawing selection is cleared,
    ''' UpdateImage is subscribed and ImagePopulated is reset before the build starts, so the
    ''' callback is in place when the build code reports back.
    ''' </summary>
    Private Sub BuildNewSymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildNewSymbolToolStripMenuItem.Click
        If CheckAlreadyOpenInBE(True) Then Exit Sub
        ClearSelectionInDrawing()
        Me.AddImagePopulateHandler(True)
        LibraryExplorer.ImagePopulated = False
        Dim oBuildSymbol As New BuildSymbol
        If SearchedFrom.ToUpperInvariant.Equals("PORT") Then
            oBuildSymbol.LibraryType = "PORT"
        Else
            oBuildSymbol.LibraryType = "COMPONENT"
        End If

        oBuildSymbol.BuildNewSymbol()

    End Sub


    ''' <summary>
    ''' Localizes the three context menus and the caption, and scales the menu images for the screen
    ''' DPI. It then subscribes to the explorer's linked-symbol and edit events. Removing each
    ''' handler first stops a repeated subscription of the same delegate from stacking.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        oUtility = New HyDrawCAD2021_Utility.CUtility
        ' Add any initialization after the InitializeComponent() call.
        resManager = New VestLocalization.ResManager
        resManager.UpdateContexControls(ContextMenuLibrary)
        resManager.UpdateContexControls(ContextMenuLinkedSymbol)
        resManager.UpdateContexControls(ContextMenuSubSys)
        MsgCaption = resManager.GetString("HyDrawLibraryExplorer")
        HyDrawCAD2021_Utility.CUtility.SetImageScaling(Me.Controls)
        ' ScaleImage assigns back the original image when scaling fails or would exceed 256
        ' pixels.
        EditToolStripMenuItem.Image = ScaleImage(EditToolStripMenuItem.Image)
        LinkedSymbolMenuItem.Image = ScaleImage(LinkedSymbolMenuItem.Image)
        DeleteSymbolToolStripMenuItem.Image = ScaleImage(DeleteSymbolToolStripMenuItem.Image)
        RemoveHandler LibraryExplorer.ShowLinkedSymbolClicked, AddressOf LinkedSymbolClicked
        RemoveHandler LibraryExplorer.EditLinkedSymbolClicked, AddressOf EditSymbolClicked
        AddHandler LibraryExplorer.ShowLinkedSymbolClicked, AddressOf LinkedSymbolClicked
        AddHandler LibraryExplorer.EditLinkedSymbolClicked, AddressOf EditSymbolClicked

    End Sub
    Private Sub ScaleContextMenuImage(ContextM As ContextMenuStrip)
        For Each imgObj As Image In ContextM.ImageList.Images
            imgObj = ScaleImage(imgObj)
        Next
    End Sub

    Private Sub CommandFailedOrCanceledHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        If e.GlobalCommandName.ToUpperInvariant() = "SAVECHANGES" Or e.GlobalCommandName.ToUpperInvariant() = "_COPY" Then
        End If

    End Sub

    ''' <summary>
    ''' The explorer's show-linked request takes the same path as the menu item but leaves
    ''' ShowLinkedContextMenu unchanged.
    ''' </summary>
    Private Sub LinkedSymbolClicked()
        ShowLinkedSymbol()
    End Sub
    ''' <summary>
    ''' Marks the edit as coming from a search before triggering the edit item. That handler passes
    ''' the flag to EditSymbol and then clears it.
    ''' </summary>
    Private Sub EditSymbolClicked()
        IsSeachedSymbol = True
        EditSymbolToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Sets the shared IsEditEnabled for every instance and allows the linked-symbol context menu
    ''' again.
    ''' </summary>
    Private Sub EnableContextMenu(ByVal isEditMode As Boolean)
        If isEditMode Then
            IsEditEnabled = True
        Else
            IsEditEnabled = False
        End If
        ShowLinkedContextMenu = True
    End Sub
    ''' <summary>
    ''' Adds an existing drawing as a subsystem to the explorer's current library and subsystem
    ''' folder. AddSymbol is constructed with True here, whereas the component add uses False.
    ''' </summary>
    Private Sub AddSubSysToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSubSysToolStripMenuItem.Click

        If CheckAlreadyOpenInBE(True) Then Exit Sub
        RemoveHandler AddSymbol.UpdateImageinLE, AddressOf UpdateImage
        AddHandler AddSymbol.UpdateImageinLE, AddressOf UpdateImage
        LibraryExplorer.ImagePopulated = False
        ClearSelectionInDrawing()
        SetButtonState(False)
        Dim oAddSymbol As New AddSymbol(True)
        oAddSymbol.LibraryID = LibraryExplorer.oLibraryID
        oAddSymbol.FolderID = LibraryExplorer.mvrSubsystemFolderID
        oAddSymbol.AddValidSubsystem(False)
        SetButtonState(True)

    End Sub

    Private Sub SetButtonState(ByVal State As Boolean)

    End Sub

    ''' <summary>
    ''' Builds a new subsystem drawing, with the same block-edit check, selection clearing and
    ''' handler hookup as the symbol build.
    ''' </summary>
    Private Sub BuildNewSubSysToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildNewSubSysToolStripMenuItem.Click
        If CheckAlreadyOpenInBE(True) Then Exit Sub
        ClearSelectionInDrawing()
        AddImagePopulateHandler(True)
        LibraryExplorer.ImagePopulated = False
        Dim newSubSys As New BuildSymbol()
        newSubSys.LibraryType = "SUBSYSTEM"

        newSubSys.BuildNewSymbol()
    End Sub

    ''' <summary>
    ''' Subsystem delete. Port mode deletes files only and returns without a click report. Otherwise
    ''' each selected entry is removed from the subsystem menu data under SubSystemDataPath, and its
    ''' model links for mvarLibraryID are dropped. Files are deleted only when the library has no
    ''' parent or is its own parent, and any delete error is shown.
    ''' </summary>
    Private Sub DeleteSubSysToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSubSysToolStripMenuItem.Click
        Dim itemCount As Integer
        Dim lvDeletedItem As ListViewItem = Nothing
        If SearchedFrom.ToUpperInvariant = "PORT" Then
            If ListViewExplorer.SelectedItems.Count > 0 Then
                If (MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedSubSystem"), MsgBoxStyle.YesNo, resManager.GetString("DeleteSymbol"))) = MsgBoxResult.Yes Then

                    Dim countPorts As Integer = ListViewExplorer.SelectedItems.Count
                    For index As Integer = 0 To countPorts - 1
                        If ListViewExplorer.SelectedItems(0).Tag IsNot Nothing Then
                            lvDeletedItem = ListViewExplorer.SelectedItems(0)
                            Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                            Dim DWGName As String = TopLevelLibraryPath & Tempstr(2) & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                            Dim GIFName As String = DWGName.Replace("dwg", "gif")
                            Dim SymbolName As String = Tempstr(1)
                            Try

                                If IO.File.Exists(DWGName) Then
                                    IO.File.Delete(DWGName)
                                End If
                                If IO.File.Exists(GIFName) Then
                                    IO.File.Delete(GIFName)
                                End If
                            Catch ex As Exception

                            End Try
                            ListViewExplorer.Items.Remove(lvDeletedItem)

                        End If
                    Next

                End If
            End If
            Return
        End If
        If ListViewExplorer.SelectedItems.Count > 0 Then
            If (MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedSubSystem"), MsgBoxStyle.YesNo, resManager.GetString("DeleteSymbol"))) = MsgBoxResult.Yes Then

                itemCount = ListViewExplorer.SelectedItems.Count
                For index As Integer = 0 To itemCount - 1
                    lvDeletedItem = ListViewExplorer.SelectedItems(0)
                    Dim Tempstr() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                    Dim DWGName As String = TopLevelLibraryPath & Tempstr(2) & "\" & Tempstr(0) & "\" & Tempstr(0) & "dwg\" & Tempstr(1) & ".dwg"
                    Dim GIFName As String = DWGName.Replace("dwg", "gif")
                    Dim SymbolName As String = Tempstr(1)
                    Dim oHyDrawGenData As New HyDrawCAD_DataInterface.HyDrawGenData
                    Dim libraryDetail As DataTable = oHyDrawGenData.GetLibraryDetail(mvarLibraryID)
                    Dim ParentLibID As Integer = oHyDrawGenData.GetParentLibraryID(oHyDrawGenData.GetLibraryName(mvarLibraryID))
                    oHyDrawGenData.Dispose()
                    oHyDrawGenData = Nothing
                    Dim MenuDataPath As String = oUtility.SubSystemDataPath() & "\MenuData\" & libraryDetail.Rows(0).Item(2)
                    Dim MenuData As New HyDrawCAD_DataInterface.SymbolLibraryData(MenuDataPath)

                    MenuData.DeleteSymbolDrawingName(SymbolName) ' Remove the Symbol from the Explorer
                    If Not MenuData Is Nothing Then
                        MenuData.Dispose()
                        MenuData = Nothing
                    End If

                    ' Remove the dependent
                    Dim oCompDB As New HyDrawCAD_DataInterface.ComponentData
                    oCompDB.DeleteModelCodeSymbolLink(SymbolName, mvarLibraryID)
                    If Not oCompDB Is Nothing Then
                        oCompDB.Dispose()
                        oCompDB = Nothing
                    End If
                    If ParentLibID = 0 Or ParentLibID = mvarLibraryID Then
                        Try

                            ' There is no existence check here. File.Delete does not fail for a
                            ' missing file in an existing folder, but a locked file raises an
                            ' error that is shown.
                            IO.File.Delete(DWGName)
                            IO.File.Delete(GIFName)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
                        End Try
                    End If


                    ListViewExplorer.Items.Remove(lvDeletedItem)

                Next
            End If
        End If
        If ListViewExplorer.SelectedItems.Count > 0 Then
            RaiseEvent ControlListViewClick(sender, True, True)
        Else
            RaiseEvent ControlListViewClick(sender, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected subsystem drawing for editing when its file exists. It needs a selection,
    ''' because it reads SelectedItems(0) without checking the count.
    ''' </summary>
    Private Sub EditSubSysToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSubSysToolStripMenuItem.Click
        If CheckAlreadyOpenInBE(True) Then Exit Sub
        ' Passing False also hooks the save-changes callback, which only edits use.
        AddImagePopulateHandler(False)
        LibraryExplorer.ImagePopulated = False
        ClearSelectionInDrawing()
        Dim SymbolPath As String = ""
        If Not ListViewExplorer.SelectedItems(0).Tag Is Nothing Then
            Dim TempPath As String = GetSymbolPath(ListViewExplorer.SelectedItems(0).Tag.ToString())
            If IO.File.Exists(TempPath) Then
                SymbolPath = TempPath
                Dim oEditSymbol As New EditSymbol(SymbolPath, False)
                oEditSymbol.LibraryType = "SUBSYSTEM"
                oEditSymbol.EditMasterSymbol()
            Else
                MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), MsgBoxStyle.OkOnly, MsgCaption)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the links are shown, the next mouse-up in component search gets an empty context menu
    ''' until EnableContextMenu runs.
    ''' </summary>
    Private Sub LinkedSymbolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkedSymbolMenuItem.Click
        ShowLinkedSymbol()
        ShowLinkedContextMenu = False
    End Sub
    ''' <summary>
    ''' Keeps only the selected items, leaving the chosen symbol alone in the view.
    ''' </summary>
    Private Sub ClearOtherSymbols()
        For Each eachItem As ListViewItem In ListViewExplorer.Items
            If eachItem.Selected = False Then
                eachItem.Remove()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Component search only. Looks up the models linked to the selected drawing: through the
    ''' online service with mvarLibraryID, or locally with the library named by the path's family
    ''' part. When the lookup reports several models, rows sharing a BaseModel are collapsed.
    ''' SymbolLinkedClick is raised when rows remain. Unselected items are removed first.
    ''' ClickedFromList suppresses the no-links message and is reset on every exit.
    ''' </summary>
    Private Sub ShowLinkedSymbol()
        Try
            If ListViewExplorer.SelectedItems.Count > 0 Then

                Dim DBItemValue() As String = ListViewExplorer.SelectedItems(0).Tag.ToString.Split("@")
                If SearchedFrom.ToUpperInvariant = "SEARCHCOMPONENT" Then
                    Dim SymbolName As String = DBItemValue(1)
                    Dim HasMultFamily As Boolean = False
                    Dim FullSymbolPath As String = TopLevelLibraryPath & DBItemValue(2).Trim() & "\" & DBItemValue(0) & "\" & DBItemValue(0) & "dwg\" & DBItemValue(1) & ".dwg"

                    Dim tempDataTable As DataTable

                    Dim oGenData As New HyDrawCAD_DataInterface.HyDrawGenData
                    ClearOtherSymbols()
                    tempDataTable = Nothing
                    If mvarOnline Then
                        Dim oDataTable As DataTable = oGenData.GetLibraryDetails("Hydraulic Symbols")
                        Dim libID As Integer = oDataTable.Rows(0).Item("ID")
                        Dim oClass As New HyDrawCAD_DataInterface.HyDrawComponentDataService
                        tempDataTable = oClass.GetModelDataLinkedToSymbol(SymbolName, mvarLibraryID)
                        oClass = Nothing
                    Else
                        ' Multi-Model Family
                        Dim FamilyPath() As String = FullSymbolPath.Split("\")
                        ' Uses the same fifth-from-end rule as the delete handler:
                        ' Root\FamA\Symbols\Valves\Valvesdwg\Check.dwg gives FamA.
                        Dim Family As String = FamilyPath(FamilyPath.Length - 5)
                        Dim oGenDt As DataTable = oGenData.GetLibraryDetails(Family)
                        Dim LibValID As Integer = oGenDt.Rows(0).Item("ID")
                        Dim oCompData As New HyDrawCAD_DataInterface.ComponentData
                        tempDataTable = oCompData.GetModelDataLinkedToSymbolMultModelFamily(SymbolName, LibValID, HasMultFamily)
                        If Not oCompData Is Nothing Then
                            oCompData.Dispose()
                            oCompData = Nothing
                        End If
                    End If
                    If HasMultFamily = True Then
                        tempDataTable = DeleteMultipleModelFamily(tempDataTable)
                    End If
                    If tempDataTable.Rows.Count > 0 Then
                        RaiseEvent SymbolLinkedClick(SymbolName, tempDataTable, ClickedFromList)
                    Else
                        If Not ClickedFromList Then
                            MsgBox(resManager.GetString("ThereIsNoOtherModelLinkedToSymbol"), MsgBoxStyle.OkOnly, MsgCaption)
                        End If

                    End If
                    tempDataTable = Nothing

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MsgCaption)
        End Try
        ClickedFromList = False
    End Sub
    ''' <summary>
    ''' Keeps the first row for each BaseModel and copies only four columns. The VB Collection
    ''' compares keys without regard to case, so BaseModel values that differ only in case count as
    ''' one. Example: BaseModel values A, A, B give two rows. Any error, such as a missing column,
    ''' returns the input table unchanged.
    ''' </summary>
    Private Function DeleteMultipleModelFamily(ByRef tempDt As DataTable)
        Dim TempItemCollection As New Microsoft.VisualBasic.Collection
        Dim NewdtModel As New DataTable
        Try
            NewdtModel.Columns.Add("ModelCode")
            NewdtModel.Columns.Add("BaseModel")
            NewdtModel.Columns.Add("Description")
            NewdtModel.Columns.Add("Manufacturer")
            For index As Integer = 0 To tempDt.Rows.Count - 1

                If Not TempItemCollection.Contains(tempDt.Rows(index).Item("BaseModel")) Then
                    TempItemCollection.Add(index, tempDt.Rows(index).Item("BaseModel"), Nothing, Nothing)

                    NewdtModel.Rows.Add(tempDt.Rows(index).Item("ModelCode"), tempDt.Rows(index).Item("BaseModel"), tempDt.Rows(index).Item("Description"), tempDt.Rows(index).Item("Manufacturer"))

                End If
            Next
        Catch ex As Exception
            Return tempDt

        End Try

        Return NewdtModel
    End Function
    ''' <summary>
    ''' Drops onto the list, used for reordering, are accepted only while the list has focus.
    ''' </summary>
    Private Sub ListViewExplorer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewExplorer.GotFocus
        ListViewExplorer.AllowDrop = True
    End Sub

    Private Sub ListViewExplorer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewExplorer.LostFocus
        ListViewExplorer.AllowDrop = False
    End Sub

    ''' <summary>
    ''' Only component search reports selection changes.
    ''' </summary>
    Private Sub ListViewExplorer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewExplorer.SelectedIndexChanged
        If SearchedFrom.ToUpperInvariant() = "SEARCHCOMPONENT" Then
            If ListViewExplorer.SelectedItems.Count > 0 Then
                RaiseEvent LinkedSymbolSelected(True)
            Else
                RaiseEvent LinkedSymbolSelected(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds an existing drawing to the explorer's library and component folder, or adds it as a
    ''' port in port mode.
    ''' </summary>
    Private Sub AddSymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSymbolToolStripMenuItem.Click
        If CheckAlreadyOpenInBE(True) Then Exit Sub
        AddImagePopulateHandler(True)
        LibraryExplorer.ImagePopulated = False
        ClearSelectionInDrawing()
        Dim oAddSymbol As New AddSymbol(False)
        oAddSymbol.LibraryID = LibraryExplorer.oLibraryID
        oAddSymbol.FolderID = LibraryExplorer.mvrComponentFolderID
        If SearchedFrom.ToUpperInvariant.Equals("PORT") Then
            oAddSymbol.AddPort(False)
        Else
            oAddSymbol.AddValidSymbol(False)
        End If
        SetButtonState(True)
    End Sub
    Public Shared AddNewSymbol As Boolean

    Dim oDocsManager As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
    Dim oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document

    ''' <summary>
    ''' Subsystem search passes to the subsystem edit. Otherwise the selected drawing is opened in
    ''' EditSymbol when its file exists, with a PORT or COMPONENT library type, and IsSeachedSymbol
    ''' is cleared afterwards.
    ''' </summary>
    Private Sub EditSymbolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSymbolToolStripMenuItem.Click
        If SearchedFrom.ToUpperInvariant.Equals("SEARCHSUBSYSTEM") Then
            EditSubSysToolStripMenuItem.Enabled = True
            EditSubSysToolStripMenuItem.PerformClick()
        Else
            If CheckAlreadyOpenInBE(True) Then Exit Sub
            AddImagePopulateHandler(False)
            LibraryExplorer.ImagePopulated = False
            ClearSelectionInDrawing()
            Dim SelectedSymbolPath As String = ""


            If ListViewExplorer.SelectedItems.Count > 0 Then
                If Not ListViewExplorer.SelectedItems(0).Tag Is Nothing Then
                    Dim TempPath As String = GetSymbolPath(ListViewExplorer.SelectedItems(0).Tag.ToString())
                    If IO.File.Exists(TempPath) Then
                        SelectedSymbolPath = TempPath
                        Dim oEditSymbol As New EditSymbol(SelectedSymbolPath, IsSeachedSymbol)
                        If SearchedFrom.ToUpperInvariant.Equals("PORT") Then
                            oEditSymbol.LibraryType = "PORT"
                        Else
                            oEditSymbol.LibraryType = "COMPONENT"
                        End If

                        oEditSymbol.EditMasterSymbol()

                    Else
                        MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), MsgBoxStyle.OkOnly, MsgCaption)
                    End If
                End If
            End If
            IsSeachedSymbol = False
        End If
    End Sub
    ''' <summary>
    ''' Removing before adding keeps exactly one UpdateImage subscription per event, however many
    ''' times adds and edits run. The save-changes event is hooked only for edits (False).
    ''' </summary>
    Private Sub AddImagePopulateHandler(ByVal IsAddSymbol As Boolean)
        RemoveHandler AddSymbol.UpdateImageinLE, AddressOf UpdateImage
        AddHandler AddSymbol.UpdateImageinLE, AddressOf UpdateImage
        If Not IsAddSymbol Then
            RemoveHandler SaveChangesInLibrary.UpdateImageInLE, AddressOf UpdateImage
            AddHandler SaveChangesInLibrary.UpdateImageInLE, AddressOf UpdateImage
        End If
    End Sub
    ''' <summary>
    ''' Callback from the add and save code. It forwards the values as the shared EditCommandEnded
    ''' and swallows any exception raised by its handlers.
    ''' </summary>
    Private Sub UpdateImage(ByVal SelectInDrawing As Boolean, ByVal SelectedDrawing As String, ByVal LibraryType As String, ByVal IsSearched As Boolean)
        Try
            SetButtonState(True)
            RaiseEvent EditCommandEnded(SelectInDrawing, SelectedDrawing, LibraryType, IsSearched)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reorders by drop: a clone is inserted at the mark before the original is removed. Example:
    ''' with items A, B, C and A dropped after C, the mark is 2 and after, so the clone goes in at 3
    ''' (A, B, C, A'). Removing the original leaves B, C, A'. The names in the new order are then
    ''' raised. Every item must carry a string tag.
    ''' </summary>
    Private Sub ListViewHyDwExplorer_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewExplorer.DragDrop
        Dim insertIndex As Integer = ListViewExplorer.InsertionMark.Index

        ' A mark index of -1 means the drop is not beside any item, so nothing moves.
        If insertIndex = -1 Then
            Return
        End If

        ' If the insertion mark appears after the item, increment the index. 
        ' This is done to paste after rather than before the target item.
        If ListViewExplorer.InsertionMark.AppearsAfterItem Then
            insertIndex += 1
        End If

        ' Insert the dragged item into the target position.
        Dim lvItem As ListViewItem
        lvItem = e.Data.GetData(GetType(ListViewItem))

        ListViewExplorer.Items.Insert(insertIndex, DirectCast(lvItem.Clone(), ListViewItem))
        ' Delete the dragged item from its original position.
        ListViewExplorer.Items.Remove(lvItem)
        Dim SymName(ListViewExplorer.Items.Count - 1) As String

        Dim Tempstr As String
        Dim SymNameArray() As String
        For index As Integer = 0 To ListViewExplorer.Items.Count - 1
            Tempstr = ListViewExplorer.Items(index).Tag
            SymNameArray = Tempstr.Split("@")
            SymName(index) = SymNameArray(1)
        Next
        RaiseEvent OrderChanged(SymName, False)
    End Sub

    Private Sub ListViewHyDwExplorer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewExplorer.DragEnter
        e.Effect = e.AllowedEffect
    End Sub

    Private Sub ListViewExplorer_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewExplorer.DragLeave
        ' Remove the drag-and-drop insertion mark.
        ListViewExplorer.InsertionMark.Index = -1
    End Sub

    ''' <summary>
    ''' Example: an item rectangle starting at x 100 and 40 wide has its midpoint at 120, so a
    ''' cursor at x 125 puts the mark after that item.
    ''' </summary>
    Private Sub ListViewExplorer_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles ListViewExplorer.DragOver
        Dim targetPoint As Point = ListViewExplorer.PointToClient(New Point(e.X, e.Y))
        Dim targetIndex As Integer = ListViewExplorer.InsertionMark.NearestIndex(targetPoint)


        ' Determine whether the cursor is before or after the midpoint of the item. 
        ' If it is after the midpoint, display the insertion mark on the right-side. 
        ' Otherwise, display the insertion mark on the left-side.
        If targetIndex > -1 Then
            Dim targetBounds As Rectangle = ListViewExplorer.GetItemRect(targetIndex)
            If targetPoint.X > targetBounds.Left + (targetBounds.Width / 2) Then
                ListViewExplorer.InsertionMark.AppearsAfterItem = True
            Else
                ListViewExplorer.InsertionMark.AppearsAfterItem = False
            End If
        End If

        ' Display the insertion mark in the ListView control.
        ListViewExplorer.InsertionMark.Index = targetIndex
    End Sub

    ''' <summary>
    ''' Context-menu edit for a search result. It flags the edit as searched and forwards it to the
    ''' subsystem or symbol edit item.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        IsSeachedSymbol = True
        If SearchedFrom.ToUpperInvariant = "SEARCHSUBSYSTEM" Then
            EditSubSysToolStripMenuItem.PerformClick()
        Else
            EditSymbolToolStripMenuItem.PerformClick()
        End If
    End Sub


    ''' <summary>
    ''' Drop target for drags into the AutoCAD drawing. It refreshes the editor screen, then passes
    ''' the drop arguments on through its event.
    ''' </summary>
    Private Class MyDropTarget
        Inherits DropTarget
        Public Event SymbolDropedinTheDrawing(ByVal e As System.Windows.Forms.DragEventArgs)

        Public Overrides Sub OnDrop(ByVal e As System.Windows.Forms.DragEventArgs)
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()

            RaiseEvent SymbolDropedinTheDrawing(e)
        End Sub
    End Class
    ''' <summary>
    ''' When True, ShowLinkedSymbol raises its results with FromList True and shows no message when
    ''' nothing is linked.
    ''' </summary>
    Private ClickedFromList As Boolean = False
    ''' <summary>
    ''' Passed to EditSymbol's constructor. It is set by the searched-edit entry points and cleared
    ''' after each symbol edit.
    ''' </summary>
    Public IsSeachedSymbol As Boolean = False
End Class
