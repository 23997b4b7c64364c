' Shared helpers for a symbol-library add-in inside AutoCAD: library lookups over the global
' oLibList, image cropping, per-document state in UserData and in xrecords under the named objects
' dictionary's extension dictionary, inch scaling of entities, item-ID insertion, block-editor
' colors and ribbon combos. An edit session starts in OpenSymbolInBlockEditor, which recolors the
' block editor, turns on both solenoid layers and writes the AddEditType xrecord. GetEditXData and
' GetOriginalDrawingUnits read that record back by fixed slot, and SendCommand or
' SendInteropCommand restore the colors and delete it. ChangeBlockEditorColor must run before
' ChangeBlockEditorColorToOriginalValue, because the two share the BE color fields.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports acaplmgd = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol


Module PublicModule

    Public VisIWin32Window As NativeWindow

    ''' <summary>
    ''' Standard Win32 values for the user32 declarations below: GWL_STYLE is the SetWindowLong
    ''' index, WS_CHILD and WS_VISIBLE are style bits, and SW_SHOWNORMAL is a ShowWindow command.
    ''' </summary>
    Public Const GWL_STYLE As Short = -16
    Public Const WS_CHILD As Integer = &H40000000
    Public Const WS_VISIBLE As Integer = &H10000000
    Public Const SW_SHOWNORMAL As Integer = 1

    Public Const IsDWGVersion As Boolean = True
    Public isMiddlechecked As Boolean
    ''' <summary>
    ''' Global library list read by every library-name lookup below. The lookups index it from 1
    ''' through getCount with a Short index, so it must be assigned before any of them runs;
    ''' otherwise calling getCount on Nothing throws.
    ''' </summary>
    Public oLibList As CLibraryList
    ''' <summary>
    ''' Values run from 1 to 5. AddExtensionData stores the chosen value as an integer in slot 1 of
    ''' the AddEditType xrecord and GetEditXData converts it back, so the existing numbers must not
    ''' change or saved edit records would decode to another mode.
    ''' </summary>
    Public Enum EditMode
        IsEditMaster = 1
        IsAddMaster
        IsEditSymbol
        IsBuildSymbol
        None
    End Enum

    ''' <summary>
    ''' Values run from 1 to 4. Slot 7 of the AddEditType xrecord holds 3 for master edits and 1
    ''' otherwise, and GetEditXData turns these into IsLibraryEditor or IsSymbolEditor, so these
    ''' numbers are part of the stored format.
    ''' </summary>
    Public Enum EditorType
        IsSymbolEditor = 1
        IsBlockEditor
        IsLibraryEditor
        None
    End Enum

    Public ReadOnly gridSpaceInSymbolEditor As Object = New Point2d(0.5, 0.5)
    ''' <summary>
    ''' Block-editor background, crosshair and grid colors captured by ChangeBlockEditorColor and
    ''' written back by ChangeBlockEditorColorToOriginalValue. They stay 0 until the capture has
    ''' run.
    ''' </summary>
    Public BEBackColor, BECrossHairColor, BEMajorGridColor, BEMinorGridColor As UInteger
    Public PropertyManagerVisible As Boolean = False

    ''' <summary>
    ''' Key of the edit-session xrecord in the named objects dictionary's extension dictionary. Its
    ''' slots by position are: 0 path or block name, 1 EditMode, 2 grid spacing X as text, 3 library
    ''' type, 4 searched flag as text, 5 LTSCALE as text, 6 snap spacing X as text, 7 editor type.
    ''' The readers below index these positions directly, so the order is fixed.
    ''' </summary>
    Public Const EditXRecordName As String = "AddEditType"
    ''' <summary>
    ''' Key of the xrecord whose element count GetNestedBlockListCount returns; its entries are only
    ''' counted in this module.
    ''' </summary>
    Public Const NestedBlockXRecordName As String = "NestedBlockList"

    ''' <summary>
    ''' Win32 window-parenting and style calls that take window handles as 32-bit Integer values.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SetParent", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function SetParent(
    ByVal hWndChild As Integer,
    ByVal hWndNewParent As Integer
    ) As Integer
    End Function

    <DllImport("user32", EntryPoint:="SetWindowLongA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function SetWindowLong(
    ByVal hwnd As Integer,
    ByVal nIndex As Integer,
    ByVal dwNewLong As Integer
    ) As Integer
    End Function

    <DllImport("user32", EntryPoint:="ShowWindow", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Function ShowWindow(
    ByVal hwnd As Integer,
    ByVal nCmdShow As Integer
    ) As Integer
    End Function

    ''' <summary>
    ''' Native environment-variable accessors wrapped by GetEnv and SetEnv below.
    ''' </summary>
    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, SetLastError:=True, EntryPoint:="acedGetEnv")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedGetEnv(ByVal envName As String, ByVal returnValue As String) As Integer
    End Function
    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, SetLastError:=True, EntryPoint:="acedSetEnv")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedSetEnv(ByVal envName As String, ByVal newValue As String) As Integer
    End Function

    ''' <summary>
    ''' The color structures are passed ByRef to native code, so their field order and packing must
    ''' match the native layout exactly.
    ''' </summary>
    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="?acedGetCurrentColors@@YA_NPEAUAcColorSettings@@@Z")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedGetCurrentColors(ByRef pColorSettings As AcColorSettings) As Boolean
    End Function

    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="?acedSetCurrentColors@@YA_NPEAUAcColorSettings@@@Z")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedSetCurrentColors(ByRef pColorSettings As AcColorSettings) As Boolean
    End Function

    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="?acedGetCurrentColorsEx2@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@@Z")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedGetCurrentColorsEx2(ByRef acColSettings As AcColorSettings, ByRef acColSettingsEx As AcColorSettingsEx, ByRef pColorSettings As AcColorSettingsEx2) As Boolean
    End Function

    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="?acedSetCurrentColorsEx2@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@@Z")>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Private Function acedSetCurrentColorsEx2(ByRef acColSettings As AcColorSettings, ByRef acColSettingsEx As AcColorSettingsEx, ByRef pColorSettings As AcColorSettingsEx2) As Boolean
    End Function


    ''' <summary>
    ''' Wraps the text in single quotes without escaping anything. For example, abc gives 'abc', and
    ''' a'b gives 'a'b'.
    ''' </summary>
    Public Function AddQuotes(ByVal oStr As String) As String

        Return "'" & oStr & "'"

    End Function


    ''' <summary>
    ''' Linear, case-insensitive scan of oLibList in which the first match fills all three results.
    ''' The second argument receives the library name as spelled in the list, the third receives its
    ''' database path, and the return value is the database name. With no match all three are empty
    ''' strings, never Nothing.
    ''' </summary>
    Public Function GetDatabaseNamebyLibraryName(ByVal LibraryName As String, ByRef DataLibrary As String, ByRef DatabasePath As String) As String

        Dim DatabaseName As String = ""
        Dim oloop As Integer
        Dim strDataBaseName As String = ""
        Dim strDataLibrary As String
        Dim strDataBasePath As String = ""

        strDataLibrary = ""
        strDataBasePath = ""

        ' Count is read once; getCount and the Get accessors take 1-based Short indexes.
        Dim lCount As Integer = oLibList.getCount()

        For oloop = 1 To lCount
            If UCase(LibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop))) Then
                strDataBaseName = oLibList.GetDataBaseName(CShort(oloop))
                strDataLibrary = oLibList.GetLibraryName(CShort(oloop))
                strDataBasePath = oLibList.GetDataBasePath(CShort(oloop))
                Exit For
            End If
        Next

        DatabaseName = strDataBaseName
        DataLibrary = strDataLibrary
        DatabasePath = strDataBasePath

        Return DatabaseName
    End Function

    ''' <summary>
    ''' Same case-insensitive scan as above, returning the first match's database path or
    ''' String.Empty.
    ''' </summary>
    Public Function GetDataBasePathByLibraryName(ByVal strLibraryName As String) As String
        Dim oloop As Integer

        For oloop = 1 To oLibList.getCount()
            If UCase(strLibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop))) Then
                Return oLibList.GetDataBasePath(CShort(oloop))
            End If
        Next

        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the first match's symbol library path, or String.Empty when no library name matches.
    ''' </summary>
    Public Function GetSymbolLibraryPathByLibraryName(ByVal strLibraryName As String) As String
        Dim oloop As Integer

        For oloop = 1 To oLibList.getCount()
            If UCase(strLibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop))) Then
                Return oLibList.GetSymbolLibraryPath(CShort(oloop))
            End If
        Next

        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the library name as spelled in oLibList, so Valves and VALVES both give the listed
    ''' spelling. Returns String.Empty when the name is absent.
    ''' </summary>
    Public Function GetDataLibraryByLibraryName(ByVal strLibraryName As String) As String
        Dim oloop As Integer

        For oloop = 1 To oLibList.getCount()
            If UCase(strLibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop))) Then
                Return oLibList.GetLibraryName(CShort(oloop))
            End If
        Next

        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the first match's library ID. Unlike the sibling lookups, a miss returns Nothing
    ''' rather than an empty string.
    ''' </summary>
    Public Function GetLibraryIDByLibraryName(ByVal strLibraryName As String) As String
        Dim oloop As Integer

        For oloop = 1 To oLibList.getCount()
            If UCase(strLibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop))) Then
                Return oLibList.GetLibraryID(CShort(oloop))
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as GetDatabaseNamebyLibraryName with a Short counter.
    ''' SetApplicationAndComponentType calls it with Subsystems and uses the returned database name
    ''' as the subsystem data file name.
    ''' </summary>
    Private Function GetDatabaseNamebyLibraryNameSubSystem(ByVal LibraryName As String, ByRef DataLibrary As String, ByRef DatabasePath As String) As String

        Dim DatabaseName As String
        Dim oloop As Short
        Dim strDataBaseName As String = String.Empty
        Dim strDataLibrary As String
        Dim strDataBasePath As String = String.Empty

        strDataLibrary = String.Empty
        strDataBasePath = String.Empty

        Dim lCount As Short = oLibList.getCount()

        For oloop = 1 To lCount
            Dim res As Boolean = UCase(LibraryName) = UCase(oLibList.GetLibraryName(CShort(oloop)))
            If res Then
                strDataBaseName = oLibList.GetDataBaseName(CShort(oloop))
                strDataLibrary = oLibList.GetLibraryName(CShort(oloop))
                strDataBasePath = oLibList.GetDataBasePath(CShort(oloop))
                Exit For
            End If
        Next

        DatabaseName = strDataBaseName
        DataLibrary = strDataLibrary
        DatabasePath = strDataBasePath

        ' Resets any pending VB Err state before returning, so a caller checking Err.Number
        ' afterwards sees 0.
        If Not Err.Number = 0 Then
            Err.Clear()
        End If
        Return DatabaseName

    End Function

    ''' <summary>
    ''' Builds a Jet 4.0 OLE DB connection string by plain concatenation; no quoting is added around
    ''' the path. For example, lib.mdb gives Provider=Microsoft.Jet.OLEDB.4.0;Data Source=lib.mdb;
    ''' </summary>
    Public Function GetAccessConnectionStringOleDb(ByVal LibraryPath As String) As String
        Dim strAccessConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & LibraryPath & ";"
        Return strAccessConn
    End Function

    ''' <summary>
    ''' Crops a copy of the image to its non-white area, using GetNonWhitePixel for each of the four
    ''' edges. Example: on a 10x10 image whose non-white pixels span columns 2 to 6 and rows 3 to 7,
    ''' the edges are left 1, top 2, right 7 and bottom 8. The rectangle is therefore (1,2) sized
    ''' 6x6, keeping one white row above and one white column left of the content.
    ''' </summary>
    Public Function RemoveWhiteSpaceFromImage(ByVal myImage As System.Drawing.Image) As Bitmap

        Dim imageHeight As Integer, imageBottom As Integer, imageWidth As Integer, imageLeft As Integer
        Dim objSmallBmp As Bitmap


        Dim objBmp As System.Drawing.Bitmap


        'Create bitmap from image

        objBmp = New Bitmap(myImage)

        'Get image dimentions
        imageBottom = GetNonWhitePixel(objBmp, 3)
        imageLeft = GetNonWhitePixel(objBmp, 2)
        imageHeight = GetNonWhitePixel(objBmp, 1)
        imageWidth = GetNonWhitePixel(objBmp, 4)

        Try ' Crop image to show non white pixel
            Dim objRect As System.Drawing.Rectangle
            ' Width and height are the exclusive right and bottom edges minus left and top. An
            ' all-white image makes all four edges 0 and so gives a zero-size rectangle. Any
            ' exception from Clone falls to the Catch, which returns the uncropped copy.
            objRect = New System.Drawing.Rectangle(imageLeft, imageHeight, imageWidth - imageLeft, imageBottom - imageHeight)
            objSmallBmp = objBmp.Clone(objRect, objBmp.PixelFormat)

            Return objSmallBmp
        Catch ex As Exception 'On error show whole image
            Return objBmp
        End Try


    End Function

    ''' <summary>
    ''' Scans pixel by pixel with GetPixel for the first non-white pixel from one side: 1 top, 2
    ''' left, 3 bottom, 4 right. Top and left return one less than the first content row or column,
    ''' clamped at 0. Bottom and right return one past the last content row or column, so they act
    ''' as exclusive edges. Any other iPixelType, or an all-white image, returns 0.
    ''' </summary>
    Public Function GetNonWhitePixel(ByVal objBmp As Bitmap, ByVal iPixelType As Integer) As Integer
        Dim objColor As Color

        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iRight As Integer
        Dim iBottom As Integer

        Select Case iPixelType
            Case 1 'Find first non-empty pixel from top
                For iTop = 0 To objBmp.Height - 1
                    For iLeft = 0 To objBmp.Width - 1
                        objColor = objBmp.GetPixel(iLeft, iTop)
                        ' Each Hex part is at most two digits and the three parts must total six,
                        ' so only R, G and B all at 255 match. Alpha is ignored, so a fully
                        ' transparent white pixel also counts as white.
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            ' When content starts at row 0 there is no white row to keep, so 0 is
                            ' returned rather than -1.
                            If iTop = 0 Then
                                Return iTop 'If top-most pixel is found then bottom of image=0
                            Else
                                Return iTop - 1
                            End If
                        End If
                    Next iLeft
                Next iTop
            Case 2 'Find first non-empty pixel from left
                For iLeft = 0 To objBmp.Width - 1
                    For iTop = 0 To objBmp.Height - 1
                        objColor = objBmp.GetPixel(iLeft, iTop)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            If iLeft = 0 Then
                                Return iLeft 'If left-most pixel is found then rightside of image=0
                            Else
                                Return iLeft - 1
                            End If
                        End If
                    Next iTop
                Next iLeft
            Case 3 'Find first non-empty pixel from bottom
                For iBottom = objBmp.Height - 1 To 0 Step -1
                    For iRight = 0 To objBmp.Width - 1
                        objColor = objBmp.GetPixel(iRight, iBottom)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            If iBottom = objBmp.Height - 1 Then
                                ' Height equals iBottom + 1 here, so this branch gives the same
                                ' exclusive edge as the Else branch.
                                Return objBmp.Height 'If bottom-most pixel is found then bottom of image=0
                            Else
                                Return iBottom + 1
                            End If
                        End If
                    Next iRight
                Next iBottom
            Case 4 'Find first non-empty pixel from right
                For iRight = objBmp.Width - 1 To 0 Step -1
                    For iBottom = 0 To objBmp.Height - 1
                        objColor = objBmp.GetPixel(iRight, iBottom)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            If iRight = objBmp.Width - 1 Then
                                Return objBmp.Width 'If right-most pixel is found then rightside of image=0
                            Else
                                Return iRight + 1
                            End If
                        End If
                    Next iBottom
                Next iRight
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Variant of GetNonWhitePixel that returns the exact index of the first non-white row or
    ''' column, with no margin and no exclusive edge. On the 10x10 example above it gives top 3,
    ''' left 2, bottom 7 and right 6.
    ''' </summary>
    Public Function GetNonWhitePixelold(ByVal objBmp As Bitmap, ByVal iPixelType As Integer) As Integer
        Dim objColor As Color

        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iRight As Integer
        Dim iBottom As Integer

        Select Case iPixelType
            Case 1 'Find first non-empty pixel from top
                For iTop = 0 To objBmp.Height - 1
                    For iLeft = 0 To objBmp.Width - 1
                        objColor = objBmp.GetPixel(iLeft, iTop)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            Return iTop
                        End If
                    Next iLeft
                Next iTop
            Case 2 'Find first non-empty pixel from left
                For iLeft = 0 To objBmp.Width - 1
                    For iTop = 0 To objBmp.Height - 1
                        objColor = objBmp.GetPixel(iLeft, iTop)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            Return iLeft
                        End If
                    Next iTop
                Next iLeft
            Case 3 'Find first non-empty pixel from bottom
                For iBottom = objBmp.Height - 1 To 0 Step -1
                    For iRight = 0 To objBmp.Width - 1
                        objColor = objBmp.GetPixel(iRight, iBottom)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            Return iBottom
                        End If
                    Next iRight
                Next iBottom
            Case 4 'Find first non-empty pixel from right
                For iRight = objBmp.Width - 1 To 0 Step -1
                    For iBottom = 0 To objBmp.Height - 1
                        objColor = objBmp.GetPixel(iRight, iBottom)
                        If Not (Hex(objColor.R) & Hex(objColor.G) & Hex(objColor.B) = "FFFFFF") Then ' Hex color code for "white"
                            Return iRight
                        End If
                    Next iBottom
                Next iRight
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Letters, digits and whitespace pass. Of the other characters, only - . _ &amp; ( ) [ ] { }
    ''' and backspace (ChrW(8)) pass. For example, a and 7 return True, while / and : return False.
    ''' </summary>
    Public Function IsValidCharaterForFolderName(ByVal kChar As Char) As Boolean
        If (Char.IsLetterOrDigit(kChar) = False) And (Char.IsWhiteSpace(kChar) = False) Then
            If Not "-"c = kChar And Not "."c = kChar And Not "_"c = kChar And Not ChrW(8) = kChar And Not "&"c = kChar And Not "("c = kChar _
                And Not ")"c = kChar And Not "["c = kChar And Not "]"c = kChar And Not "{"c = kChar And Not "}"c = kChar Then
                Return False
            End If
        End If
        Return True

    End Function
    ''' <summary>
    ''' Reads an xrecord by name from the extension dictionary of the named objects dictionary of
    ''' the active MDI document, not of any document a caller holds. Returns Nothing when there is
    ''' no active document, no extension dictionary, no record of that name, or any failure inside
    ''' the transaction.
    ''' </summary>
    Public Function ReadDocumentXData(XRecordName As String) As ResultBuffer
        Dim activeDoc As Document = acaplmgd.DocumentManager.MdiActiveDocument
        Dim xrecordBuffer As ResultBuffer = Nothing
        If Not activeDoc Is Nothing Then

            Using acTrans As OpenCloseTransaction = activeDoc.Database.TransactionManager.StartOpenCloseTransaction()
                Try
                    ' The xrecords live in the extension dictionary of the named objects
                    ' dictionary, not in the named objects dictionary itself.
                    Dim namedObjsDict As DBDictionary = acTrans.GetObject(activeDoc.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                    Dim dictId As ObjectId = namedObjsDict.ExtensionDictionary()

                    If Not dictId.IsNull Then
                        Dim assocDict As DBDictionary = acTrans.GetObject(dictId, OpenMode.ForRead)
                        xrecordBuffer = ReadDictionary(acTrans, assocDict, XRecordName)
                    End If
                    acTrans.Commit()

                Catch ex As Exception
                    acTrans.Abort()
                End Try
            End Using
        End If
        Return xrecordBuffer
    End Function

    ''' <summary>
    ''' GetAt throws when the key is missing, and the Xrecord conversion throws when the entry is
    ''' another object type. Both are swallowed and leave the result Nothing. This function neither
    ''' commits nor ends the caller's transaction.
    ''' </summary>
    Public Function ReadDictionary(acTrans As Transaction, DictionaryIn As DBDictionary, XRecordName As String) As ResultBuffer
        Dim resBuff As ResultBuffer = Nothing

        Try
            Dim oXrec As Xrecord = acTrans.GetObject(DictionaryIn.GetAt(XRecordName), OpenMode.ForRead)

            resBuff = oXrec.Data
        Catch ex As Exception
        End Try


        Return resBuff
    End Function


    ''' <summary>
    ''' Shows or hides the two solenoid description layers, ISO_TEX_DES_EU and ISO_TEX_DES_US, by
    ''' setting IsOff to the negation of each flag. The loop stops once both names have been seen;
    ''' if a drawing lacks either layer, nothing changes for it. Any exception aborts the
    ''' transaction, so either both changes persist or neither does.
    ''' </summary>
    Public Sub ChangeSolinoidLayerState(Doc As Document, EULayerVisible As Boolean, USLayerVisible As Boolean)

        Using acTrans As Transaction = Doc.Database.TransactionManager.StartTransaction
            Using dlock = Doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Dim layerCount As Integer = 0

                Try
                    Dim oLayerTable As LayerTable = acTrans.GetObject(Doc.Database.LayerTableId, OpenMode.ForRead)

                    For Each oLayer As ObjectId In oLayerTable
                        Dim oLayerTblReco As LayerTableRecord = acTrans.GetObject(oLayer, OpenMode.ForRead)

                        If oLayerTblReco.Name = "ISO_TEX_DES_EU" Then
                            ' Layers are enumerated ForRead and upgraded only on a name match, so
                            ' unrelated layers are never opened for write.
                            oLayerTblReco.UpgradeOpen()
                            oLayerTblReco.IsOff = Not EULayerVisible
                            oLayerTblReco.DowngradeOpen()
                            layerCount += 1
                        ElseIf oLayerTblReco.Name = "ISO_TEX_DES_US" Then
                            oLayerTblReco.UpgradeOpen()
                            oLayerTblReco.IsOff = Not USLayerVisible
                            oLayerTblReco.DowngradeOpen()
                            layerCount += 1
                        End If
                        If layerCount = 2 Then Exit For
                    Next

                    acTrans.Commit()
                Catch ex As Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Starts a block-editor session for a symbol. With SymbolObjID given, the block record is
    ''' renamed to a fresh GUID and that name is edited. Otherwise the name of blockTableRecord is
    ''' used, or an empty name when both are missing. Before the bedit command is queued, the method
    ''' saves the current block-editor colors, turns both solenoid layers on and checks the nested
    ''' block list; afterwards the display-format and solenoid-info ribbon buttons are shown.
    ''' </summary>
    Public Sub OpenSymbolInBlockEditor(oDocs As Document, editingMode As EditMode, LibraryType As String, Optional SymbolObjID As ObjectId = Nothing, Optional blockTableRecord As BlockTableRecord = Nothing)

        Dim oResManager As New VestLocalization.ResManager

        'Rename Block Name
        Dim blockName As String = String.Empty
        Dim editorName As String = String.Empty

        If Not SymbolObjID = Nothing Then
            Using actrans As Transaction = oDocs.Database.TransactionManager.StartTransaction()
                Try
                    ' Renaming to a new GUID gives a name no existing block record uses, so the
                    ' bedit text below selects exactly this definition. If the transaction fails,
                    ' the name stays empty.
                    Dim symbolbtr As BlockTableRecord = actrans.GetObject(SymbolObjID, OpenMode.ForWrite)
                    symbolbtr.Name = Guid.NewGuid().ToString
                    blockName = symbolbtr.Name
                    actrans.Commit()
                Catch ex As Exception
                    actrans.Abort()
                End Try
            End Using
        Else
            If Not blockTableRecord Is Nothing Then
                blockName = blockTableRecord.Name
            End If
        End If

        Dim nestedBlockCount As Integer
        ' This call must come before any later ChangeBlockEditorColorToOriginalValue, because this
        ' is where the colors to restore are captured into the BE fields.
        ChangeBlockEditorColor()

        ' Both solenoid text layers are made visible while editing; ChangeSolenoidNamingAfterEdit
        ' later turns one of them off again according to the drawing unit.
        ChangeSolinoidLayerState(oDocs, True, True)

        nestedBlockCount = GetNestedBlockListCount(oDocs)

        ' With a non-empty NestedBlockList record, bsave is queued ahead of bedit and no
        ' AddEditType record is written here. Otherwise the edit record is written only in
        ' IsEditSymbol mode, with the block name stored in slot 0.
        If nestedBlockCount > 0 Then
            ' SendStringToExecute queues the text for the command line instead of running it
            ' inline. The trailing space or carriage return ends each command's input.
            oDocs.SendStringToExecute("bsave ", True, False, False)
            oDocs.SendStringToExecute("_-bedit " & blockName & vbCr, True, False, False)
        Else
            oDocs.SendStringToExecute("_-bedit " & blockName & vbCr, True, False, False)

            If editingMode = EditMode.IsEditSymbol Then
                AddExtensionData(oDocs, blockName, EditMode.IsEditSymbol, LibraryType, False)
            End If

        End If


        SetDisplayFormatAndSolenoidButtonVisibility(True, LibraryType, oResManager)

    End Sub

    ''' <summary>
    ''' Activates the first open document tagged with a PrevDoc UserData key, removes the tag so it
    ''' is used only once, and maximizes that document's window. If no document carries the tag,
    ''' nothing changes.
    ''' </summary>
    Public Sub MakePreviousDocumentCurrent()

        Dim docs As DocumentCollection = acaplmgd.DocumentManager

        For Each doc As Document In docs
            If Not doc Is Nothing Then
                If doc.UserData.ContainsKey("PrevDoc") Then

                    docs.MdiActiveDocument = doc
                    docs.CurrentDocument = doc
                    doc.UserData.Remove("PrevDoc")
                    doc.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' UserData is a Hashtable whose Add throws on an existing key, so an existing DrawingUnit
    ''' entry is removed before re-adding. The net effect is an overwrite.
    ''' </summary>
    Sub SetUnitInDrawing(oDoc As Document, DrgUnit As Settings.EnumUnitType)
        If Not oDoc.UserData.ContainsKey("DrawingUnit") Then
            oDoc.UserData.Add("DrawingUnit", DrgUnit)
        Else
            oDoc.UserData.Remove("DrawingUnit")
            oDoc.UserData.Add("DrawingUnit", DrgUnit)
        End If
    End Sub

    ''' <summary>
    ''' Documents on which SetUnitInDrawing was never called report Metric.
    ''' </summary>
    Function GetUnitInDrawing(ByVal oDoc As Document) As Settings.EnumUnitType
        If oDoc.UserData.ContainsKey("DrawingUnit") Then
            Return CType(oDoc.UserData("DrawingUnit"), Settings.EnumUnitType)
        Else
            Return Settings.EnumUnitType.Metric
        End If
    End Function


    ''' <summary>
    ''' Returns the number of TypedValue entries in the active document's NestedBlockList xrecord,
    ''' read through ReadDocumentXData. Returns 0 when the record is absent.
    ''' </summary>
    Public Function GetNestedBlockListCount(oActiveDocument As Document) As Integer
        Dim rbNestedBlockList = ReadDocumentXData(NestedBlockXRecordName)
        If rbNestedBlockList IsNot Nothing Then
            Return rbNestedBlockList.AsArray.Length
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Only names containing _discard or _save do anything; other names are ignored. The method
    ''' first sets solenoid layer visibility by unit and restores the block-editor colors. With
    ''' AfterLibraryEdit, the edit record is deleted, the PrevDoc document is activated, and the
    ''' edited document captured at the start is closed without saving, so Name itself is never
    ''' sent. Otherwise two Ctrl+C characters cancel any running command before Name is queued with
    ''' Enter.
    ''' </summary>
    Public Sub SendCommand(ByVal Name As String, Optional AfterLibraryEdit As Boolean = False)
        Dim oActivedoc As Document = acaplmgd.DocumentManager.MdiActiveDocument
        If Name.Contains("_discard") Or Name.Contains("_save") Then
            ChangeSolenoidNamingAfterEdit(oActivedoc)
            ChangeBlockEditorColorToOriginalValue()
            If AfterLibraryEdit Then
                DeleteExtensionData(oActivedoc)
                MakePreviousDocumentCurrent()
                oActivedoc.CloseAndDiscard()
            Else

                oActivedoc.SendStringToExecute(ChrW(3) & ChrW(3), True, False, False)
                oActivedoc.SendStringToExecute(Name & vbCr, True, False, False)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Records a symbol's modified date and its ribbon-selected component and application types in
    ''' the library database; PORT libraries are skipped entirely. Library details come from the
    ''' Subsystems library for SUBSYSTEM and from LibraryExplorer.oLibraryID otherwise, and row 0
    ''' supplies the names. Any other library type performs the lookups but updates nothing. Every
    ''' exception, including one from a Nothing LibraryTpe, is swallowed.
    ''' </summary>
    Public Sub UpdateComponentTypeAndDateModified(SymbolName As String, LibraryTpe As String)
        Try
            Dim oResManager As New VestLocalization.ResManager
            If LibraryTpe.ToUpperInvariant() <> "PORT" Then
                Dim ApplicationType As String = ""
                Dim CompType As String = ""
                ' If reading the ribbon fails, both strings stay empty, because
                ' GetApplicationAndComponentType only assigns them on success.
                GetApplicationAndComponentType(ApplicationType, CompType, oResManager)
                Dim obj As HyDrawCAD_DataInterface.HyDrawGenData = New HyDrawCAD_DataInterface.HyDrawGenData()
                Dim LibList = obj.GetLibraryDetail(If(LibraryTpe.ToUpperInvariant() = "SUBSYSTEM", obj.GetLibraryID("Subsystems"), LibraryExplorer.oLibraryID))
                obj.Dispose()
                obj = Nothing
                Dim CUtility As CUtility = New CUtility()
                Dim oSL As HyDrawCAD_DataInterface.SymbolLibraryData
                If (LibraryTpe.ToUpperInvariant().Equals("COMPONENT")) Then
                    ' Example: SymbolLibraryPath X, library Valves and database V.mdb give
                    ' X\Valves\MenuData\V.mdb.
                    Dim strLibraryPath As String = CUtility.SymbolLibraryPath & "\" & LibList.Rows(0)("LibraryName") & "\MenuData\" & LibList.Rows(0)("DataBaseName")

                    oSL = New HyDrawCAD_DataInterface.SymbolLibraryData(strLibraryPath)
                    ' The second argument of UpdateDateModified is False for component libraries
                    ' and True for the subsystem path below.
                    oSL.UpdateDateModified(SymbolName, False)
                    oSL.UpdateSymbolPropery(SymbolName, CompType, ApplicationType, False)
                    oSL.Dispose()

                ElseIf (LibraryTpe.ToUpperInvariant().Equals("SUBSYSTEM")) Then
                    ' Subsystem data lives under SubSystemDataPath rather than a per-library
                    ' folder, so only the database name from row 0 is used.
                    Dim strLibraryPath As String = CUtility.SubSystemDataPath & "\MenuData\" & LibList.Rows(0)("DataBaseName")

                    oSL = New HyDrawCAD_DataInterface.SymbolLibraryData(strLibraryPath)
                    oSL.UpdateDateModified(SymbolName, True)
                    oSL.UpdateSymbolPropery(SymbolName, CompType, ApplicationType, False)
                    oSL.Dispose()
                End If

                CUtility = Nothing
                oSL = Nothing

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Collects every model-space entity ID. When a symbol with GPM or PSI unit properties is found
    ''' in a drawing not already marked Imperial, it also scales everything to inches and switches
    ''' the drawing's settings to Imperial. The returned collection is filled whether or not scaling
    ''' happens, but it is empty if the transaction fails before the loop.
    ''' </summary>
    Function GetAllEntitesAndScaleOldSubsys(odoc As Document) As ObjectIdCollection

        Dim oSymbolProp As SymbolProperty = New SymbolProperty(odoc)
        Dim isMetric As Boolean = False
        Dim isImperialSymbol As Boolean = False
        Dim oSettings = CUtility.ReadData(odoc) 'Read data from Document UserData

        ' isMetric is set True when the stored unit is already Imperial. That flag alone turns off
        ' the symbol scan below, so an already-Imperial drawing is never rescaled here.
        If oSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
            isMetric = True
        End If


        Dim gCol As New ObjectIdCollection

        Using obj = odoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Using trans As Transaction = odoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim BlkTables As BlockTable = trans.GetObject(odoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim BlkTableRecord As BlockTableRecord = trans.GetObject(BlkTables(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                    For Each entId As ObjectId In BlkTableRecord
                        Dim oEntity As Entity = trans.GetObject(entId, OpenMode.ForRead)
                        ' Once one matching property is found, isImperialSymbol stays True and the
                        ' remaining entities are only collected, not inspected.
                        If Not isMetric And Not isImperialSymbol Then

                            If TypeOf (oEntity) Is BlockReference Then
                                If oSymbolProp.IsValidSymbol(oEntity) Then
                                    Dim modelProperty As HyDrawSystem.Properties = oSymbolProp.ReadModelProperties(oEntity)
                                    For Each modelProp As HyDrawSystem.PropertySpec In modelProperty
                                        ' Only properties in unit categories 1 or 2 are checked.
                                        ' The name test is case-insensitive through
                                        ' ToUpperInvariant, so gpm and Psi also match.
                                        If modelProp.UnitCategory = 1 Or modelProp.UnitCategory = 2 Then
                                            If (modelProp.Name.ToUpperInvariant().Contains("GPM") Or modelProp.Name.ToUpperInvariant().Contains("PSI")) Then
                                                isImperialSymbol = True
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        End If

                        gCol.Add(entId)
                    Next

                    If isImperialSymbol Then

                        ScaleDownAllEntites(gCol, trans)
                        oSettings.DrawingUnit = Settings.EnumUnitType.Imperial
                        ' The unit is stored twice: in UserData through CUtility.SaveData, and in
                        ' the DrawingUnit xrecord, which AddDrawingUnitXData writes in its own
                        ' inner transaction.
                        CUtility.SaveData(oSettings, odoc) 'Saved data to Document UserData

                        AddDrawingUnitXData(odoc, oSettings.DrawingUnit)
                        ' Grid and snap spacing become a fixed 0.0787 in X and Y, and LTSCALE a
                        ' fixed 0.125; neither is derived from the previous values.
                        Dim GridSpacingP2D As Point2d = New Point2d(0.0787, 0.0787)
                        acaplmgd.SetSystemVariable("GRIDUNIT", GridSpacingP2D)

                        acaplmgd.SetSystemVariable("SNAPUNIT", GridSpacingP2D)

                        ' INSBASE is divided by 25.4 exactly, while the entities were scaled by
                        ' the rounded 0.03937. For example, (254,0,0) becomes (10,0,0).
                        odoc.Database.Ltscale = 0.125
                        odoc.Database.Insbase = (odoc.Database.Insbase / 25.4)

                    End If

                    trans.Commit()

                Catch ex As Exception
                    trans.Abort()
                End Try
            End Using


        End Using


        Return gCol

    End Function


    ''' <summary>
    ''' Collects every model-space entity ID. When IsUserCurrentDrawingImperial is True, it also
    ''' scales each entity about the WCS origin by 0.03937 inside the same transaction. The drawing
    ''' unit saved to UserData follows the flag: Imperial when True, Metric when False. Unlike
    ''' GetAllEntitesAndScaleOldSubsys, no symbol properties are inspected, and grid, snap, LTSCALE
    ''' and INSBASE are left alone.
    ''' </summary>
    Function GetAllEntitesAndScaleSymbols(odoc As Document, IsUserCurrentDrawingImperial As Boolean) As ObjectIdCollection

        Dim ScalingMatrix As Matrix3d = Matrix3d.Scaling(Math.Round(1 / 25.4, 6), New Point3d())
        Dim gCol As New ObjectIdCollection
        Using obj = odoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using trans As Transaction = odoc.Database.TransactionManager.StartTransaction()
                ' Settings are read before the Try, so a failure in CUtility.ReadData is not
                ' caught here.
                Dim oSettings = CUtility.ReadData(odoc) 'Read data from Document UserData
                Try
                    Dim BlkTables As BlockTable = trans.GetObject(odoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim BlkTableRecord As BlockTableRecord = trans.GetObject(BlkTables(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                    For Each entId As ObjectId In BlkTableRecord
                        gCol.Add(entId)
                        If IsUserCurrentDrawingImperial Then
                            Dim oEntity As Entity = trans.GetObject(entId, OpenMode.ForWrite)
                            oEntity.TransformBy(ScalingMatrix)
                            oEntity.DowngradeOpen()

                        End If
                    Next
                    If IsUserCurrentDrawingImperial Then
                        oSettings.DrawingUnit = Settings.EnumUnitType.Imperial
                        CUtility.SaveData(oSettings, odoc) 'Saved data to Document UserData
                    Else
                        oSettings.DrawingUnit = Settings.EnumUnitType.Metric
                        CUtility.SaveData(oSettings, odoc) 'Saved data to Document UserData

                    End If
                    trans.Commit()
                Catch ex As Exception
                    trans.Abort()
                End Try
            End Using
        End Using

        Return gCol
    End Function


    ''' <summary>
    ''' Creates or overwrites the DrawingUnit xrecord, which holds a single 1071 value, CInt of the
    ''' unit, in the named objects dictionary's extension dictionary. That dictionary is created
    ''' first when missing.
    ''' </summary>
    Sub AddDrawingUnitXData(odoc As Document, DrawingUnit As Settings.EnumUnitType)

        Dim XRecordName As String = "DrawingUnit"
        Dim xrecordBuffer As ResultBuffer = Nothing


        Using acTrans As Transaction = odoc.TransactionManager.StartTransaction()
            Try

                Dim nameObjDict As DBObject = acTrans.GetObject(odoc.Database.NamedObjectsDictionaryId, OpenMode.ForRead)

                ' CreateExtensionDictionary needs the owner open for write, hence the upgrade and
                ' downgrade around it.
                If nameObjDict.ExtensionDictionary.IsNull Then
                    nameObjDict.UpgradeOpen()
                    nameObjDict.CreateExtensionDictionary()
                    nameObjDict.DowngradeOpen()
                End If

                Dim assocDict As DBDictionary = acTrans.GetObject(nameObjDict.ExtensionDictionary, OpenMode.ForRead)

                xrecordBuffer = New ResultBuffer From {
                    New TypedValue(1071, CInt(DrawingUnit))
                }

                Dim oXRecord As Xrecord
                Dim objID As ObjectId
                ' GetAt throws for a missing key, so the Catch is the create path: a new Xrecord
                ' is added to the dictionary and registered with the transaction. An existing
                ' record is instead overwritten in place.
                Try
                    objID = assocDict.GetAt(XRecordName)
                    oXRecord = acTrans.GetObject(objID, OpenMode.ForRead)
                    oXRecord.UpgradeOpen()
                    oXRecord.Data = xrecordBuffer
                    oXRecord.DowngradeOpen()

                Catch ex As Exception
                    oXRecord = New Xrecord
                    oXRecord.Data = xrecordBuffer
                    assocDict.UpgradeOpen()
                    assocDict.SetAt(XRecordName, oXRecord)
                    assocDict.DowngradeOpen()
                    acTrans.AddNewlyCreatedDBObject(oXRecord, True)
                End Try

                acTrans.Commit()

            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Scales each entity about the WCS origin by 0.03937 using the caller's transaction.
    ''' Committing or aborting is left to the caller, so an abort there undoes the scaling too.
    ''' </summary>
    Private Sub ScaleDownAllEntites(AllEntites As ObjectIdCollection, acTrans As Transaction)
        Dim ScalingMatrix As Matrix3d = Matrix3d.Scaling(Math.Round(1 / 25.4, 6), New Point3d())
        Dim IDOb As ObjectId
        For Each obj In AllEntites
            IDOb = obj
            Dim oEntity As Entity = acTrans.GetObject(IDOb, OpenMode.ForWrite)
            oEntity.TransformBy(ScalingMatrix)
            oEntity.DowngradeOpen()
        Next

    End Sub


    ''' <summary>
    ''' Works like SendCommand but does not reset the solenoid layers, and names without _discard or
    ''' _save are ignored. In the AfterLibraryEdit case it still queues the cancel and the command,
    ''' then closes doc without saving and activates the PrevDoc document.
    ''' </summary>
    Public Sub SendInteropCommand(doc As Document, Command As String, Optional AfterLibraryEdit As Boolean = False)
        If Command.Contains("_discard") Or Command.Contains("_save") Then
            ChangeBlockEditorColorToOriginalValue()

            If AfterLibraryEdit Then
                DeleteExtensionData(doc)
                doc.SendStringToExecute(ChrW(3) & ChrW(3), True, False, False)
                doc.SendStringToExecute(Command & vbCr, True, False, False)
                doc.CloseAndDiscard()
                MakePreviousDocumentCurrent()
            Else

                doc.SendStringToExecute(ChrW(3) & ChrW(3), True, False, False)
                doc.SendStringToExecute(Command & vbCr, True, False, False)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Marks the document with BEDITCommandSentInternally = True in UserData, then writes the
    ''' eight-slot AddEditType xrecord described at EditXRecordName. Grid spacing, snap spacing and
    ''' LTSCALE are read from system variables at this moment, so the record keeps the drawing's
    ''' values from before editing. SetgridSpacingAndLTS without arguments later reapplies them. Any
    ''' failure aborts and leaves a previous record unchanged.
    ''' </summary>
    Public Sub AddExtensionData(oActiveDocument As Document,
                                dwgFilePath As String,
                                editingMode As EditMode,
                                LibraryType As String,
                                Optional IsSearchedSymbol As Boolean = False)

        Const BEDITCommandSentInternallyKey As String = "BEDITCommandSentInternally"
        ' Remove followed by Add overwrites the flag, since Hashtable.Add throws on an existing
        ' key.
        If oActiveDocument.UserData.ContainsKey(BEDITCommandSentInternallyKey) Then
            oActiveDocument.UserData.Remove(BEDITCommandSentInternallyKey)
        End If
        oActiveDocument.UserData.Add(BEDITCommandSentInternallyKey, True)

        Dim XRecordName As String = EditXRecordName
        Dim xrecordBuffer As ResultBuffer = Nothing

        Using acTrans As Transaction = oActiveDocument.TransactionManager.StartTransaction()

            Using doclock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)


                Try
                    Dim nameObjDict As DBObject = acTrans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                    Dim objID As ObjectId = nameObjDict.ExtensionDictionary
                    If objID.IsNull Then
                        nameObjDict.UpgradeOpen()
                        nameObjDict.CreateExtensionDictionary()
                        nameObjDict.DowngradeOpen()
                    End If

                    ' Numbers are saved as text with ToString and read back later with CDbl or
                    ' CStr; for example, grid spacing 0.5 is stored as 0.5 text. Only the X
                    ' components of grid and snap spacing are kept.
                    Dim LtScale As Double = acaplmgd.GetSystemVariable("LTSCALE")
                    Dim GridSpacing As Point2d = acaplmgd.GetSystemVariable("GRIDUNIT")
                    Dim unitspc As Point2d = acaplmgd.GetSystemVariable("SNAPUNIT")
                    Dim assocDict As DBDictionary = acTrans.GetObject(nameObjDict.ExtensionDictionary, OpenMode.ForRead)
                    xrecordBuffer = New ResultBuffer From {
                        New TypedValue(1000, dwgFilePath),
                        New TypedValue(1071, CInt(editingMode)),
                        New TypedValue(1002, GridSpacing.X.ToString()),
                        New TypedValue(1001, LibraryType),
                        New TypedValue(1001, IsSearchedSymbol.ToString),
                        New TypedValue(1001, LtScale.ToString),
                        New TypedValue(1002, unitspc.X.ToString())
                    }

                    ' Slot 7 holds 3 for IsEditMaster or IsAddMaster and 1 for every other mode.
                    ' GetEditXData reads it as EditorType, giving IsLibraryEditor or
                    ' IsSymbolEditor.
                    If editingMode = EditMode.IsEditMaster Or editingMode = EditMode.IsAddMaster Then
                        xrecordBuffer.Add(New TypedValue(1071, 3))
                    Else
                        xrecordBuffer.Add(New TypedValue(1071, 1))
                    End If

                    ' For an existing record, the data is replaced in place. For a missing record,
                    ' GetAt throws and the Catch creates and registers a new one.
                    Try
                        objID = assocDict.GetAt(XRecordName)

                        Dim xRec As Xrecord = acTrans.GetObject(objID, OpenMode.ForRead)
                        xRec.UpgradeOpen()
                        xRec.Data = xrecordBuffer
                        xRec.DowngradeOpen()
                        xRec.Dispose()

                    Catch ex As Exception
                        Dim xRec As Xrecord = New Xrecord
                        xRec.Data = xrecordBuffer
                        assocDict.UpgradeOpen()
                        assocDict.SetAt(XRecordName, xRec)
                        assocDict.DowngradeOpen()
                        acTrans.AddNewlyCreatedDBObject(xRec, True)
                        xRec.Dispose()
                    End Try

                    acTrans.Commit()

                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Erases the AddEditType xrecord and removes its dictionary entry in one transaction. If the
    ''' extension dictionary or the record is missing, the resulting exception aborts the
    ''' transaction and the drawing is left unchanged.
    ''' </summary>
    Public Sub DeleteExtensionData(oActiveDocument As Document)

        Dim XRecordName As String = EditXRecordName
        Dim xrecordBuffer As ResultBuffer = Nothing
        Using acTrans As OpenCloseTransaction = oActiveDocument.TransactionManager.StartOpenCloseTransaction()

            Using doclock = oActiveDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try

                    Dim nameObjDict As DBObject = acTrans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)

                    Dim assocDict As DBDictionary = acTrans.GetObject(nameObjDict.ExtensionDictionary, OpenMode.ForRead)

                    xrecordBuffer = New ResultBuffer

                    Dim objID As ObjectId = assocDict.GetAt(XRecordName)

                    Dim xRec As Xrecord = acTrans.GetObject(objID, OpenMode.ForRead)
                    xRec.UpgradeOpen()
                    xRec.Erase()
                    xRec.Dispose()

                    assocDict.UpgradeOpen()
                    assocDict.Remove(objID)
                    assocDict.DowngradeOpen()
                    acTrans.Commit()
                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Moves the given entities into a new block named with a fresh GUID, which is returned through
    ''' BlkName, and replaces them with one reference in model space. The entities are deep-cloned
    ''' into the definition, an item ID is optionally added, the base point is set to pt, a
    ''' reference is placed at (0,0,0), and the originals are erased. Returns the new record's ID,
    ''' or ObjectId.Null if the transaction fails before the record is added.
    ''' </summary>
    Public Function CreateBlk(ids As ObjectIdCollection, doc As Document, pt As Point3d, InsertItemID As Boolean, Optional ByRef BlkName As String = "") As ObjectId
        Dim bId As ObjectId

        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        ' The lock is taken without Using and released in the Finally, so it is held for the whole
        ' transaction, including the abort path.
        Dim lockingHandle = doc.LockDocument()


        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try

                ' Model space is opened for write because the new reference is appended to it
                ' below.
                Dim btab As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(btab(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim newbtr As New BlockTableRecord()

                BlkName = System.Guid.NewGuid.ToString()

                newbtr.Name = BlkName
                ' The block table is upgraded so the record can be added. The new record must be
                ' registered with AddNewlyCreatedDBObject so the commit keeps it.
                btab.UpgradeOpen()
                Dim oId As ObjectId = btab.Add(newbtr)
                tr.AddNewlyCreatedDBObject(newbtr, True)
                bId = btab(BlkName)

                Dim idMapping As IdMapping = New IdMapping()
                ' DeepCloneObjects copies the entities into the new block record; the originals
                ' stay in model space until the erase loop below.
                db.DeepCloneObjects(ids, bId, idMapping, False)

                ' The item ID is added after cloning, so InsertItemIDObject measures the cloned
                ' entities.
                If (InsertItemID) Then
                    InsertItemIDObject(doc, tr, newbtr, New ObjectIdCollection())
                End If

                ' Origin starts at (0,0,0), so displacing it by the vector from the origin to pt
                ' makes the base point equal pt. With the reference at (0,0,0), the geometry
                ' appears shifted by -pt: with pt (10,5,0), an entity at (12,5,0) shows at
                ' (2,0,0).
                newbtr.Origin = newbtr.Origin.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(pt)))
                Dim bref As BlockReference = New BlockReference(New Point3d(0, 0, 0), newbtr.ObjectId)
                bref.ScaleFactors = New Scale3d(1.0, 1.0, 1.0)
                btr.AppendEntity(bref)

                tr.AddNewlyCreatedDBObject(bref, True)

                ' Originals are erased only after cloning and insertion have succeeded in this
                ' transaction; an abort restores them.
                For Each item In ids
                    Dim OGObjID As ObjectId = item
                    Dim oEnt As Entity = tr.GetObject(OGObjID, OpenMode.ForWrite)
                    oEnt.Erase()

                Next

                tr.Commit()
            Catch ex As System.Exception
                tr.Abort()
            Finally
                lockingHandle.Dispose()

            End Try
        End Using

        Return bId
    End Function
    ''' <summary>
    ''' Adds an item-ID symbol to a new block definition that has no ITEM# attribute definition. It
    ''' scans the definition, remembering any ITEM# attribute and growing a bounding box over
    ''' visible non-attribute entities, then inserts the item ID at the box's bottom-right corner
    ''' (max X, min Y). Example: extents (0,0)-(4,2) and (3,-1)-(6,1) give the insertion point
    ''' (6,-1,0). With no visible entities the arrays stay 0 and the item ID goes to the origin.
    ''' Exceptions propagate to CreateBlk, which aborts.
    ''' </summary>
    Private Sub InsertItemIDObject(doc As Document, otrans As Transaction, btr As BlockTableRecord, ByRef ids As ObjectIdCollection)
        Dim MSpaceId As ObjectId = btr.ObjectId
        Dim BtrEnum As BlockTableRecordEnumerator = btr.GetEnumerator
        Dim eRet As Entity
        Dim getExtents As Boolean
        'Create the two dimensions (min and max)
        Dim newMin(1) As Double  'Hold the running min values
        Dim lastMax(1) As Double  'Hold the running max values
        Dim ItemObjID As ObjectId
        'ItemID Location 
        Dim insertionPoint As Point3d
        getExtents = True
        BtrEnum = btr.GetEnumerator
        While BtrEnum.MoveNext()
            eRet = otrans.GetObject(BtrEnum.Current, OpenMode.ForRead)

            If (TypeOf eRet Is AttributeDefinition) Then

                Dim attref As AttributeDefinition = CType(eRet, AttributeDefinition)
                ' Only the tag text ITEM# counts, and the last matching attribute definition wins,
                ' since the loop keeps going.
                If (attref.Tag = "ITEM#") Then
                    ItemObjID = attref.ObjectId
                End If
            ElseIf eRet.Visible Then

                Dim dwgExt As Extents3d = eRet.GeometricExtents


                ' The first visible entity seeds the box; later ones widen it through the <= and
                ' >= comparisons.
                If (getExtents) Then

                    newMin(0) = dwgExt.MinPoint.X
                    newMin(1) = dwgExt.MinPoint.Y
                    lastMax(0) = dwgExt.MaxPoint.X
                    lastMax(1) = dwgExt.MaxPoint.Y

                    getExtents = False

                Else
                    If dwgExt.MinPoint.X <= newMin(0) Then
                        newMin(0) = dwgExt.MinPoint.X
                    End If

                    If dwgExt.MinPoint.Y <= newMin(1) Then
                        newMin(1) = dwgExt.MinPoint.Y
                    End If

                    If dwgExt.MaxPoint.X >= lastMax(0) Then
                        lastMax(0) = dwgExt.MaxPoint.X
                    End If

                    If dwgExt.MaxPoint.Y >= lastMax(1) Then
                        lastMax(1) = dwgExt.MaxPoint.Y
                    End If
                End If

            End If
        End While

        ' The item-ID scale follows the unit stored in the document's settings, not a caller flag.
        If ItemObjID.IsNull Then

            Dim oSettings = CUtility.ReadData(doc) 'Read data from Document UserData

            Dim IsImperialSymbol As Boolean = False
            If oSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                IsImperialSymbol = True
            End If
            insertionPoint = New Point3d(lastMax(0), newMin(1), 0)
            ' InsertItemID's ByRef argument receives the inserted block's ID. The definition is
            ' therefore rescanned afterwards to find the exploded ITEM# attribute definition and
            ' add its ID to ids.
            Dim bIsIdTrue As Boolean = InsertItemID(otrans, doc, insertionPoint, MSpaceId, ItemObjID, IsImperialSymbol)
            If bIsIdTrue Then
                BtrEnum = btr.GetEnumerator
                While BtrEnum.MoveNext()

                    eRet = otrans.GetObject(BtrEnum.Current, OpenMode.ForRead)
                    If (TypeOf eRet Is AttributeDefinition) Then
                        Dim attref As AttributeDefinition = CType(eRet, AttributeDefinition)
                        If (attref.Tag = "ITEM#") Then
                            ItemObjID = attref.ObjectId
                            ids.Add(ItemObjID)
                            Exit While
                        End If
                    End If

                End While
            End If


        End If
        Return
    End Sub


    ''' <summary>
    ''' Scales a 96-DPI value to the control's horizontal DPI: at 144 DPI the factor is 1.5, so 10
    ''' becomes 15. A Nothing control returns Value unchanged. If creating the Graphics fails, the
    ''' result is 0.
    ''' </summary>
    Function ChangeDimValueAccordingToDPI(Value As Double, oControl As Control) As Double

        Dim xCord As Double
        Try
            If Not oControl Is Nothing Then
                Dim oGraphics As Graphics = oControl.CreateGraphics()
                Dim currDpi As Double = oGraphics.DpiX / 96

                xCord = Value * currDpi

                oGraphics.Dispose()
            Else
                xCord = Value
            End If

        Catch ex As Exception

        End Try
        Return xCord

    End Function
    ''' <summary>
    ''' Inserts ItemID.dwg from the symbol library into the block record btrid and explodes it
    ''' there, leaving its parts in that record. Unlike the public overload, each call brings in a
    ''' new definition through Database.Insert rather than reusing one named ItemID. A missing file
    ''' shows a message titled with the BuildSymbol resource and returns False; any other failure
    ''' also returns False.
    ''' </summary>
    Private Function InsertItemID(
                                acTrans As Transaction,
                                acDoc As Document,
                                Point As Point3d,
                                btrid As ObjectId,
                                ByRef ItemIDObjID As ObjectId,
                                IsImperial As Boolean
                                ) As Boolean

        Dim oPath As New HyDrawCAD2021_Utility.CUtility
        Dim ItemIDDWGFilePath As String = oPath.SymbolLibraryPath & "\Miscellaneous Symbols\dwg\ItemID.dwg"

        If Not File.Exists(ItemIDDWGFilePath) Then
            Dim oResManager = New VestLocalization.ResManager
            MsgBox(oResManager.GetString("ItemIDNotExistInLibrary"), vbOKOnly, oResManager.GetString("BuildSymbol"))
            Return False
        End If


        Try
            Dim blkTable As BlockTable
            blkTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = acTrans.GetObject(btrid, OpenMode.ForWrite)
            ' The side database is read with read sharing. Insert copies its content into acDoc's
            ' database, so tempdb can be disposed right away.
            Using tempdb As New Database(False, True)
                tempdb.ReadDwgFile(ItemIDDWGFilePath, IO.FileShare.Read, True, "")
                ItemIDObjID = acDoc.Database.Insert(String.Empty, tempdb, True)
            End Using
            Dim ItemIDBr As New BlockReference(Point, ItemIDObjID)
            btr.AppendEntity(ItemIDBr)
            acTrans.AddNewlyCreatedDBObject(ItemIDBr, True)
            ' The scale is set before ExplodeToOwnerSpace, so the exploded pieces come out at
            ' 1/25.4 size; for example, 25.4 units wide becomes 1 unit wide. The temporary
            ' reference is erased after exploding.
            If IsImperial Then
                ItemIDBr.ScaleFactors = New Scale3d(1 / 25.4)
            End If
            ItemIDBr.ExplodeToOwnerSpace()
            ItemIDBr.Erase()
            btr.DowngradeOpen()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens the definition of the block reference in objid(0) for write and returns it after the
    ''' transaction commits. Only the first ID is used. An empty array, or an ID that isn't a
    ''' BlockReference, makes the function return Nothing.
    ''' </summary>
    Public Function GetBlockTableRecord(objid As ObjectId(), oDocs As Document) As BlockTableRecord
        Dim bt As BlockTableRecord
        Dim db As Database = oDocs.Database
        Using dlock = oDocs.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Try
                    Dim bref1 As BlockReference =
                        acTrans.GetObject(objid(0), OpenMode.ForRead)
                    bt = acTrans.GetObject(bref1.BlockTableRecord, OpenMode.ForWrite)
                    acTrans.Commit()
                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
        Return bt
    End Function

    ''' <summary>
    ''' Hydraulic gives 1, Pneumatic 2 and Electrical 3; any other text, including Nothing, gives 1.
    ''' </summary>
    Public Function GetApplicationIDFromString(ByVal AppString As String) As Integer
        If AppString = "Hydraulic" Then
            Return 1
        ElseIf AppString = "Pneumatic" Then
            Return 2
        ElseIf AppString = "Electrical" Then
            Return 3
        End If

        Return 1

    End Function

    ''' <summary>
    ''' Fills the ribbon's application and component-type combos from the library entry for a symbol
    ''' file, then shows the panel and enables both combos. The library name is the fifth path
    ''' segment from the end, so ...\Valves\p\q\r\s.dwg gives Valves. The drawing name is the text
    ''' before the first dot of the name CUtility.GetFileName returns. A lookup returning False
    ''' exits with the combos untouched, and every exception, such as one from a path with fewer
    ''' than five segments, is swallowed.
    ''' </summary>
    Public Sub SetApplicationAndComponentType(SymbolFileName As String, LibraryType As String, oResManager As VestLocalization.ResManager)

        Dim filename(), strsplt() As String
        Dim CompName As String
        Dim comtype, apptype As String
        Dim objNodeData As CNodeData
        Dim CUtility As HyDrawCAD2021_Utility.CUtility
        Dim strapptyp, strcomptyp, timestamp As String
        Dim CurrFileName, CurrLibraryPath, DataBaseName, LibraryName, AccessDBPath As String
        Dim SymbolPath As String

        Try
            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            ' Tab identifiers differ between the en-US culture and every other culture; each
            ' ribbon helper below repeats the same lookup.
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If

            ' Panel ID_Type holds both combos. If FindTab, FindPanel or FindItem returns Nothing,
            ' the next member access throws into the empty Catch.
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

            Dim ApplicationType = CType(oRibbonPanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo)

            Dim ComponentType = CType(oRibbonPanel.FindItem("ID_ComponentType"), Autodesk.Windows.RibbonCombo)

            CUtility = New HyDrawCAD2021_Utility.CUtility()
            strapptyp = String.Empty
            comtype = String.Empty
            apptype = String.Empty
            DataBaseName = String.Empty
            CurrLibraryPath = String.Empty
            strcomptyp = String.Empty
            strsplt = SymbolFileName.Split("\"c)
            LibraryName = strsplt(strsplt.Length - 5)
            CurrFileName = CUtility.GetFileName(SymbolFileName)

            filename = CurrFileName.Split("."c)

            objNodeData = New CNodeData

            If CBool(LibraryType.ToUpperInvariant().Equals("COMPONENT")) Then
                ' The returned database name is discarded here. DataBaseName receives the library
                ' name as listed, and CurrLibraryPath receives the database path, which is then
                ' prefixed with SymbolLibraryPath.
                GetDatabaseNamebyLibraryName(LibraryName, DataBaseName, CurrLibraryPath)
                CurrLibraryPath = CUtility.SymbolLibraryPath + CurrLibraryPath
                SymbolPath = CUtility.SymbolLibraryPath + LibraryExplorer.symbolLibPath
                ' The lookup fills four ByRef strings; apptype selects the application item and
                ' strcomptyp the component item.
                If objNodeData.GetSymbolDetailsByDrawingName(CurrLibraryPath, filename(0), comtype, apptype, strcomptyp, strapptyp) = False Then
                    Exit Sub
                End If
            ElseIf CBool(LibraryType.ToUpperInvariant().Equals("SUBSYSTEM")) Then
                ' The Subsystems library's database name is used as the file name under
                ' SubSystemDataPath\MenuData.
                timestamp = GetDatabaseNamebyLibraryNameSubSystem("Subsystems", DataBaseName, CurrLibraryPath)
                CurrLibraryPath = "\MenuData\" + timestamp
                CurrLibraryPath = CUtility.SubSystemDataPath + CurrLibraryPath
                SymbolPath = CUtility.SubSystemDataPath + "\Symbols"

                If objNodeData.GetSymbolDetailsByDrawingName(CurrLibraryPath, filename(0), comtype, apptype, strcomptyp, strapptyp) = False Then
                    Exit Sub
                End If
            End If

            ' Library types other than COMPONENT and SUBSYSTEM skip the lookup, so apptype is
            ' still empty when the combo is populated.
            PopulateComponentType(apptype, ComponentType, LibraryType)

            ' There is no Exit For, so if several items share the text, the last one becomes
            ' Current.
            For Each itm In ApplicationType.Items
                If itm.text = apptype Then
                    ApplicationType.Current = itm
                End If
            Next

            For Each itm In ComponentType.Items
                If itm.text = strcomptyp Then
                    ComponentType.Current = itm
                End If
            Next
            oRibbonPanel.IsVisible = True
            ApplicationType.IsEnabled = True
            ComponentType.IsEnabled = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same panel handling as SetApplicationAndComponentType, but the types come from the caller
    ''' and both combos are disabled, so the values are shown without being editable.
    ''' </summary>
    Public Sub SetApplicationAndComponentTypeForEditInDrawing(LibraryType As String, strCompType As String, strSymbolType As String, oResManager As VestLocalization.ResManager)
        Try
            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

            Dim ApplicationType = CType(oRibbonPanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo)

            Dim ComponentType = CType(oRibbonPanel.FindItem("ID_ComponentType"), Autodesk.Windows.RibbonCombo)

            PopulateComponentType(strSymbolType, ComponentType, LibraryType)

            For Each itm In ApplicationType.Items
                If itm.text = strSymbolType Then
                    ApplicationType.Current = itm
                End If
            Next

            For Each itm In ComponentType.Items
                If itm.text = strCompType Then
                    ComponentType.Current = itm
                End If
            Next
            oRibbonPanel.IsVisible = True
            ApplicationType.IsEnabled = False
            ComponentType.IsEnabled = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the component-type combo for an application: a localized None item first, then one
    ''' button per row using column 1 as both name and text. The second argument to
    ''' GetComponentTypesWithSymbol is False for COMPONENT and True for every other type. The
    ''' combo's Tag records the application string, and None becomes Current. There is no Try here,
    ''' so exceptions reach the callers, each of which swallows them.
    ''' </summary>
    Private Sub PopulateComponentType(ApplicationType As String, CompTypeRibbon As Autodesk.Windows.RibbonCombo, LibraryType As String)

        Dim obj As HyDrawCAD_DataInterface.ComponentData = New HyDrawCAD_DataInterface.ComponentData()
        Dim hgen As HyDrawCAD_DataInterface.HyDrawGenData = New HyDrawCAD_DataInterface.HyDrawGenData
        Dim ApptypeID As Integer = hgen.GetApplicationID(ApplicationType)

        Dim oResManager As New VestLocalization.ResManager
        hgen.Dispose()
        hgen = Nothing
        Dim CompTypesList As Data.DataTable
        If LibraryType.ToUpperInvariant().Equals("COMPONENT") Then
            CompTypesList = obj.GetComponentTypesWithSymbol(ApptypeID, False)
        Else
            CompTypesList = obj.GetComponentTypesWithSymbol(ApptypeID, True)
        End If

        obj.Dispose()
        obj = Nothing
        DirectCast(CompTypeRibbon.Items, System.Collections.ObjectModel.ObservableCollection(Of Object)).Clear()
        ' One tooltip instance, with help disabled, is shared by every button added below.
        Dim ribbon As Autodesk.Windows.RibbonToolTip = GetRibbonToolTip()
        Dim noneItem As Autodesk.Windows.RibbonButton
        Dim noneButton As Autodesk.Windows.RibbonButton = New Autodesk.Windows.RibbonButton With {
            .Name = oResManager.GetString("None"),
            .Text = oResManager.GetString("None"),
            .ToolTip = ribbon
        }

        noneItem = noneButton
        DirectCast(CompTypeRibbon.Items, System.Collections.ObjectModel.ObservableCollection(Of Object)).Add(noneItem)

        For rowIndex = 0 To CompTypesList.Rows.Count - 1

            Dim typeButton As Autodesk.Windows.RibbonButton = New Autodesk.Windows.RibbonButton With {
            .Name = CompTypesList.Rows(rowIndex).Item(1),
            .Text = CompTypesList.Rows(rowIndex).Item(1),
            .ToolTip = ribbon
            }
            Dim typeItem As Autodesk.Windows.RibbonButton = typeButton
            DirectCast(CompTypeRibbon.Items, System.Collections.ObjectModel.ObservableCollection(Of Object)).Add(typeItem)

        Next

        CompTypeRibbon.Tag = ApplicationType

        CompTypeRibbon.Current =
            DirectCast(CompTypeRibbon.Items, System.Collections.ObjectModel.ObservableCollection(Of
                           Object))(0)

    End Sub

    Private Function GetRibbonToolTip() As Autodesk.Windows.RibbonToolTip
        Dim ribbonToolTip As Autodesk.Windows.RibbonToolTip = New Autodesk.Windows.RibbonToolTip With {
            .IsHelpEnabled = False
        }
        Return ribbonToolTip
    End Function


    ''' <summary>
    ''' PORT libraries hide the type panel. Otherwise the combo is rebuilt for the first application
    ''' item, which becomes Current, and the component type is preset from
    ''' LibraryExplorer.ComponentTypeSymbol for COMPONENT or from ComponentTypeSubSystem for other
    ''' types. An empty preset selects item 0, None. A preset matching no item also leaves None,
    ''' because PopulateComponentType made it Current.
    ''' </summary>
    Public Sub SetDefaultApplicationAndComponentType(LibraryType As String, oResManager As VestLocalization.ResManager)
        Try


            If LibraryType.ToUpperInvariant().Equals("PORT") Then

                HideComponentAndApplicationType(oResManager)

            Else
                Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
                Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
                If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                    oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
                Else
                    oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
                End If
                Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

                Dim ApplicationType = CType(oRibbonPanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo)

                Dim ComponentType = CType(oRibbonPanel.FindItem("ID_ComponentType"), Autodesk.Windows.RibbonCombo)

                ' Items(0) is read late-bound through .Text, so an empty application combo throws
                ' into the Catch.
                PopulateComponentType(ApplicationType.Items(0).Text, ComponentType, LibraryType)

                ApplicationType.Current =
                    DirectCast(ApplicationType.Items, System.Collections.ObjectModel.ObservableCollection(Of Object))(0)

                If LibraryType.ToUpperInvariant().Equals("COMPONENT") Then

                    If Not LibraryExplorer.ComponentTypeSymbol = "" Then
                        For Each itm In ComponentType.Items
                            If itm.text = LibraryExplorer.ComponentTypeSymbol Then
                                ComponentType.Current = itm

                            End If

                        Next
                    Else
                        ComponentType.Current =
                        DirectCast(ComponentType.Items, System.Collections.ObjectModel.ObservableCollection(Of Object))(0)

                    End If
                Else
                    If Not LibraryExplorer.ComponentTypeSubSystem = "" Then
                        For Each itm In ComponentType.Items
                            If itm.text = LibraryExplorer.ComponentTypeSubSystem Then
                                ComponentType.Current = itm

                            End If
                        Next
                    Else
                        ComponentType.Current =
                        DirectCast(ComponentType.Items, System.Collections.ObjectModel.ObservableCollection(Of Object))(0)
                    End If

                End If

                oRibbonPanel.IsVisible = True
                ApplicationType.IsEnabled = True
                ComponentType.IsEnabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the type panel and sets both combos' enabled state to isEnabled.
    ''' </summary>
    Public Sub SetComponentAndApplicationTypeState(isEnabled As Boolean, oResManager As VestLocalization.ResManager)

        Try
            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

            Dim ApplicationType = CType(oRibbonPanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo)

            Dim ComponentType = CType(oRibbonPanel.FindItem("ID_ComponentType"), Autodesk.Windows.RibbonCombo)

            oRibbonPanel.IsVisible = True
            ApplicationType.IsEnabled = isEnabled
            ComponentType.IsEnabled = isEnabled
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the type panel; combo contents and selections are left as they are.
    ''' </summary>
    Public Sub HideComponentAndApplicationType(oResManager As VestLocalization.ResManager)

        Try
            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

            oRibbonPanel.IsVisible = False
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' The display-format button follows isVisible. The solenoid info button is hidden for PORT
    ''' libraries whatever isVisible says.
    ''' </summary>
    Public Sub SetDisplayFormatAndSolenoidButtonVisibility(isVisible As Boolean, LibraryType As String, oResManager As VestLocalization.ResManager)

        Try
            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Modify")

            Dim displayFormatButton = CType(oRibbonPanel.FindItem("HyDrawLibraryAddDisplayFormat"), Autodesk.Windows.RibbonButton)
            Dim solInfo = CType(oRibbonPanel.FindItem("SolInfo"), Autodesk.Windows.RibbonButton)
            displayFormatButton.IsVisible = isVisible

            If LibraryType.ToUpperInvariant().Equals("PORT") Then

                solInfo.IsVisible = False

            Else
                solInfo.IsVisible = isVisible

            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the Current text of both combos into the ByRef arguments. If reading fails, for
    ''' example because a combo has no Current item, any argument not yet assigned keeps the
    ''' caller's value.
    ''' </summary>
    Public Sub GetApplicationAndComponentType(ByRef ApplicationType As String, ByRef ComponentType As String, oResManager As VestLocalization.ResManager)

        Try

            Dim ActiveWorkspace As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim oRibbonTabContextual As Autodesk.Windows.RibbonTab
            If (oResManager.GetCurrentCulture().ToString() = "en-US") Then
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                oRibbonTabContextual = ActiveWorkspace.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If
            Dim oRibbonPanel As Autodesk.Windows.RibbonPanel = oRibbonTabContextual.FindPanel("ID_Type")

            Dim oApplTypeCombo = CType(oRibbonPanel.FindItem("ID_Application"), Autodesk.Windows.RibbonCombo)

            Dim oCompTypeCombo = CType(oRibbonPanel.FindItem("ID_ComponentType"), Autodesk.Windows.RibbonCombo)

            ApplicationType = oApplTypeCombo.Current.Text
            ComponentType = oCompTypeCombo.Current.text

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites Key: Hashtable.Add throws on duplicates, so an existing entry is removed first.
    ''' </summary>
    Public Sub AddUserDataInDoc(oDoc As Document, Key As String, Val As Object)
        If oDoc.UserData.ContainsKey(Key) Then
            oDoc.UserData.Remove(Key)
        End If
        oDoc.UserData.Add(Key, Val)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the key is absent, so a stored Nothing and a missing key look the same.
    ''' </summary>
    Public Function GetUserDataFromDoc(oDoc As Document, Key As String) As Object
        If oDoc.UserData.ContainsKey(Key) Then
            Return oDoc.UserData(Key)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True in two cases. If the block editor is open, a message is written to the command
    ''' line. If CheckForActiveCommand is True and CMDACTIVE is non-zero, True is returned silently.
    ''' </summary>
    Public Function CheckAlreadyOpenInBE(Optional CheckForActiveCommand As Boolean = True) As Boolean
        If IsOpenINBE() Then
            Dim oDoc As Document = acaplmgd.DocumentManager.MdiActiveDocument
            oDoc.Editor.WriteMessage("Command not allowed in Block Editor" & vbCrLf)
            Return True
        Else
            If CheckForActiveCommand Then
                ' CMDACTIVE is compared with the text 0 through late-bound conversion, so any
                ' non-zero value returns True.
                If acaplmgd.GetSystemVariable("CMDACTIVE") <> "0" Then
                    Return True
                End If
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' BLOCKEDITOR reads 1 while the block editor is open; the value is compared with the text 1 by
    ''' conversion.
    ''' </summary>
    Public Function IsOpenINBE() As Boolean
        Dim blockEditorState As Integer = acaplmgd.GetSystemVariable("BLOCKEDITOR")
        If blockEditorState = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts an item ID into model space unless one of SelectedEntities is an ITEM# attribute
    ''' definition. The insertion point is the bottom-right corner (max X, min Y) of the model-space
    ''' bounding box from GetBoundingBox, which runs its own transaction and lock inside this one.
    ''' An empty array leads to an insertion; a Nothing array throws and aborts.
    ''' </summary>
    Public Sub CheckAndInsertItemID(acDoc As Document, SelectedEntities As ObjectId(), IsImperial As Boolean)
        Dim isItemIDFound As Boolean = False
        Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    ' Stops at the first ITEM# attribute definition among the given IDs; other
                    ' entities are opened and skipped.
                    For index As Integer = 0 To SelectedEntities.Length - 1
                        Dim oEntity As Entity = acTrans.GetObject(SelectedEntities(index), OpenMode.ForRead)
                        If TypeOf oEntity Is AttributeDefinition Then
                            Dim attDef As AttributeDefinition = CType(oEntity, AttributeDefinition)
                            If attDef.Tag = "ITEM#" Then
                                isItemIDFound = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not isItemIDFound Then
                        ' The arrays start at 0, so with no qualifying entity in model space the
                        ' item ID lands at the origin.
                        Dim minBoundryExt(1) As Double
                        Dim maxBoundryExt(1) As Double
                        GetBoundingBox(acDoc, maxBoundryExt, minBoundryExt)
                        Dim insertionPoint As Point3d = New Point3d(maxBoundryExt(0), minBoundryExt(1), 0)
                        ' EditSymbol is the resource key for the message title if ItemID.dwg is
                        ' missing. The transaction commits whether the insertion returned True or
                        ' False.
                        InsertItemID(acTrans, acDoc, insertionPoint, "EditSymbol", IsImperial)
                    End If

                    acTrans.Commit()
                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Fills the arrays with the minimum and maximum X and Y over visible model-space entities,
    ''' ignoring attribute definitions and references. Both arrays need at least two elements, and
    ''' if nothing qualifies they keep whatever the caller put in. The Finally refreshes the screen
    ''' and disposes the lock and the transaction whether or not the scan succeeded.
    ''' </summary>
    Public Sub GetBoundingBox(acDoc As Document, ByRef maxBoundryExt As Double(), ByRef minBoundryExt As Double())
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim blkTable As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim blkTableRecord As BlockTableRecord = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim blkTableRecordEnum As BlockTableRecordEnumerator = blkTableRecord.GetEnumerator()
            Dim getExtents As Boolean = True

            While blkTableRecordEnum.MoveNext()
                Dim oEntity As Entity = acTrans.GetObject(blkTableRecordEnum.Current, OpenMode.ForRead)
                ' Attributes are excluded, so their text never widens the box that sets the
                ' item-ID insertion point.
                If Not (TypeOf oEntity Is AttributeDefinition Or TypeOf oEntity Is AttributeReference) Then
                    If oEntity.Visible Then
                        Dim dwgExt As Extents3d = oEntity.GeometricExtents
                        If getExtents Then
                            minBoundryExt(0) = dwgExt.MinPoint.X
                            minBoundryExt(1) = dwgExt.MinPoint.Y
                            maxBoundryExt(0) = dwgExt.MaxPoint.X
                            maxBoundryExt(1) = dwgExt.MaxPoint.Y
                            getExtents = False
                        Else
                            If dwgExt.MinPoint.X <= minBoundryExt(0) Then
                                minBoundryExt(0) = dwgExt.MinPoint.X
                            End If

                            If dwgExt.MinPoint.Y <= minBoundryExt(1) Then
                                minBoundryExt(1) = dwgExt.MinPoint.Y
                            End If

                            If dwgExt.MaxPoint.X >= maxBoundryExt(0) Then
                                maxBoundryExt(0) = dwgExt.MaxPoint.X
                            End If

                            If dwgExt.MaxPoint.Y >= maxBoundryExt(1) Then
                                maxBoundryExt(1) = dwgExt.MaxPoint.Y
                            End If
                        End If
                    End If
                End If
            End While

            blkTableRecord.DowngradeOpen()
            blkTableRecord.Dispose()
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Public overload that always targets model space. It reuses a block definition named ItemID
    ''' when one exists; otherwise it inserts ItemID.dwg and renames the new definition to ItemID.
    ''' The reference is scaled by 1/25.4 when isImperial, exploded into model space and erased.
    ''' CalledFrom is the resource key for the missing-file message title. Returns True on success
    ''' and False on a missing file or any exception; the caller owns acTrans.
    ''' </summary>
    Public Function InsertItemID(acTrans As Transaction, acDoc As Document, Point As Point3d, CalledFrom As String, Optional isImperial As Boolean = False) As Boolean
        Dim oResManager As New VestLocalization.ResManager
        Dim oPath As New HyDrawCAD2021_Utility.CUtility
        Dim ItemIDDWGFilePath As String = oPath.SymbolLibraryPath & "\Miscellaneous Symbols\dwg\ItemID.dwg"

        If Not File.Exists(ItemIDDWGFilePath) Then
            MsgBox(oResManager.GetString("ItemIDNotExistInLibrary"), vbOKOnly, oResManager.GetString(CalledFrom))
            Return False
        End If

        Try
            Dim blkTable As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim blkTableRecord As BlockTableRecord = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim ItemIDBlockID As ObjectId = Nothing
            If Not blkTable.Has("ItemID") Then
                Using tempdb As New Database(False, True)
                    tempdb.ReadDwgFile(ItemIDDWGFilePath, IO.FileShare.Read, True, "")
                    ItemIDBlockID = acDoc.Database.Insert(String.Empty, tempdb, True)
                    Dim ItemIDBtr As BlockTableRecord = acTrans.GetObject(ItemIDBlockID, OpenMode.ForWrite)
                    ' Renaming the inserted definition to ItemID makes later calls take the Has
                    ' branch and reuse it.
                    ItemIDBtr.Name = "ItemID"
                    ItemIDBtr.DowngradeOpen()
                    ItemIDBtr.Dispose()
                End Using
            Else
                ItemIDBlockID = blkTable("ItemID")
            End If

            Dim ItemIDBr As New BlockReference(Point, ItemIDBlockID)
            blkTableRecord.AppendEntity(ItemIDBr)
            acTrans.AddNewlyCreatedDBObject(ItemIDBr, True)
            ' The scale is applied before exploding, so the pieces land in model space at 1/25.4
            ' size.
            If isImperial Then
                ItemIDBr.ScaleFactors = New Scale3d(1 / 25.4)
            End If
            ItemIDBr.ExplodeToOwnerSpace()
            ItemIDBr.Erase()
            blkTableRecord.DowngradeOpen()
            blkTableRecord.Dispose()
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the long transaction manager reports a non-null current long transaction
    ''' for the document.
    ''' </summary>
    Public Function IsRefEditMode(acDoc As Document) As Boolean
        Dim longTransId As ObjectId = acaplmgd.LongTransactionManager.CurrentLongTransactionFor(acDoc)
        If Not longTransId = ObjectId.Null Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetGridSpacingOfDrawing(oDocs As Document) As Point2d
        Return acaplmgd.GetSystemVariable("GRIDUNIT")
    End Function

    ''' <summary>
    ''' Restores the grid, snap and LTSCALE values that AddExtensionData saved in the AddEditType
    ''' record. Nothing happens if the grid or snap text is empty, as when there is no record. The
    ''' values are applied as stored, because passing COMPONENT and ToDefault True skips the inch
    ''' conversion in the overload below. CDbl failures are not caught here.
    ''' </summary>
    Public Sub SetgridSpacingAndLTS(oDoc As Document)
        Dim GridSpacing As String = ""
        Dim LTS As Double = 0
        Dim UnitSpacing As String = ""
        GetOriginalDrawingUnits(GridSpacing, LTS, UnitSpacing)
        If Not (GridSpacing = "" OrElse UnitSpacing = "") Then
            SetgridSpacingAndLTS(oDoc, CDbl(GridSpacing), LTS, CDbl(UnitSpacing), "COMPONENT", True)
        End If
    End Sub

    ''' <summary>
    ''' Always turns snap, grid and grid display on; for SUBSYSTEM libraries nothing else changes.
    ''' Otherwise GRIDUNIT, SNAPUNIT and LTSCALE are set. When ToDefault is False and the drawing is
    ''' Imperial, all three are first divided by 25.4, so grid 5, snap 2.5 and LTS 10 become about
    ''' 0.19685, 0.098425 and 0.3937. Exceptions are swallowed.
    ''' </summary>
    Public Sub SetgridSpacingAndLTS(oDoc As Document, gridspc As Double, LTS As Double, UnitSpc As Double, LibraryType As String, ToDefault As Boolean)
        Using docLock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                Dim GridSpacingP2D As Point2d = New Point2d(gridspc, gridspc)
                Dim UnitSpacingP2D As Point2d = New Point2d(UnitSpc, UnitSpc)
                acaplmgd.SetSystemVariable("SNAPMODE", 1)
                acaplmgd.SetSystemVariable("GRIDMODE", 1)
                acaplmgd.SetSystemVariable("GRIDDISPLAY", 1)
                If LibraryType.ToUpperInvariant() <> "SUBSYSTEM" Then
                    If Not ToDefault Then
                        Dim oSettings = CUtility.ReadData(oDoc) 'Read data from Document UserData
                        If oSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                            GridSpacingP2D = New Point2d(GridSpacingP2D.X / 25.4, GridSpacingP2D.Y / 25.4)
                            UnitSpacingP2D = New Point2d(UnitSpacingP2D.X / 25.4, UnitSpacingP2D.Y / 25.4)
                            LTS /= 25.4
                        End If
                        acaplmgd.SetSystemVariable("GRIDUNIT", GridSpacingP2D)
                        acaplmgd.SetSystemVariable("SNAPUNIT", UnitSpacingP2D)
                        oDoc.Database.Ltscale = LTS
                    Else
                        acaplmgd.SetSystemVariable("GRIDUNIT", GridSpacingP2D)
                        acaplmgd.SetSystemVariable("SNAPUNIT", UnitSpacingP2D)
                        oDoc.Database.Ltscale = LTS
                    End If
                End If
            Catch ex As System.Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when the active document has an AddEditType record.
    ''' </summary>
    Public Function IsOpenForEditing() As Boolean
        Dim rbEditData As ResultBuffer = ReadDocumentXData(EditXRecordName)
        If rbEditData IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns slot 3, the library type. The result is empty when there is no record or reading
    ''' fails.
    ''' </summary>
    Public Function GetLibraryModeInEdit() As String
        Dim LibraryMode As String = ""
        Try
            Dim rbEditData As ResultBuffer = ReadDocumentXData(EditXRecordName)
            If rbEditData IsNot Nothing Then
                LibraryMode = CStr(rbEditData.AsArray()(3).Value)
            End If
        Catch ex As System.Exception
        End Try
        Return LibraryMode
    End Function

    ''' <summary>
    ''' Returns slot 1, the EditMode number as text, for example 3 for IsEditSymbol. It also sets
    ''' LibraryType from slot 3 and EditType from slot 7 as text. With no record, or a record too
    ''' short to index, it returns an empty string; with no record the ByRef arguments are
    ''' untouched.
    ''' </summary>
    Public Function ReadEditModeFromXData(ByRef LibraryType As String, ByRef EditType As String) As String
        Try
            Dim rbEditData As ResultBuffer = ReadDocumentXData(EditXRecordName)
            If rbEditData IsNot Nothing Then
                Dim ListOfValues As TypedValue() = rbEditData.AsArray()
                LibraryType = ListOfValues(3).Value.ToString()
                EditType = ListOfValues(7).Value.ToString()
                Return ListOfValues(1).Value.ToString()
            End If
        Catch ex As System.Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Decodes all eight AddEditType slots into the ByRef arguments in slot order. Mode and editor
    ''' type are converted through their text, so 3 becomes EditMode.IsEditSymbol. A failure partway
    ''' leaves the arguments assigned before it set and the rest unchanged; with no record none are
    ''' touched.
    ''' </summary>
    Public Sub GetEditXData(ByRef editingMode As EditMode, ByRef dwgFilePath As String, ByRef GridSpacing As String, ByRef LibraryType As String, ByRef IsSearchedSymbol As String, ByRef LTS As Double, ByRef UnitSpace As String, ByRef EditType As EditorType)
        Dim rbEditData As ResultBuffer = ReadDocumentXData(EditXRecordName)
        Try
            If rbEditData IsNot Nothing Then
                dwgFilePath = CStr(rbEditData.AsArray()(0).Value)
                editingMode = CType(rbEditData.AsArray()(1).Value.ToString(), EditMode)
                GridSpacing = CStr(rbEditData.AsArray()(2).Value)
                LibraryType = CStr(rbEditData.AsArray()(3).Value)
                IsSearchedSymbol = CStr(rbEditData.AsArray()(4).Value)
                LTS = CDbl(rbEditData.AsArray()(5).Value)
                UnitSpace = CStr(rbEditData.AsArray()(6).Value)
                EditType = CType(rbEditData.AsArray()(7).Value.ToString(), EditorType)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads only slots 2, 5 and 6: the grid spacing, LTSCALE and snap spacing captured when
    ''' editing began.
    ''' </summary>
    Public Sub GetOriginalDrawingUnits(ByRef GridSpacing As String, ByRef LTS As Double, ByRef UnitSpacing As String)
        Dim rbEditData As ResultBuffer = ReadDocumentXData(EditXRecordName)
        Try
            If rbEditData IsNot Nothing Then
                GridSpacing = CStr(rbEditData.AsArray()(2).Value)
                LTS = CDbl(rbEditData.AsArray()(5).Value)
                UnitSpacing = CStr(rbEditData.AsArray()(6).Value)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

#Region "Grid Color & Background"
    ''' <summary>
    ''' Sets only the block editor's major and minor grid line colors, without saving the previous
    ''' values. ChangeBlockEditorColorToOriginalValue therefore restores whatever
    ''' ChangeBlockEditorColor last captured, not what this method overwrote.
    ''' </summary>
    Public Sub ChangeGridColor()

        Dim clsettings As AcColorSettings
        Dim pSettings As AcColorSettingsEx
        Dim clrEx2Settings As AcColorSettingsEx2
        acedGetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
        clrEx2Settings.dwBEditGridMajorLines = (&HFBFBFB).ToString()
        clrEx2Settings.dwBEditGridMinorLines = (&H515151).ToString()
        acedSetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
    End Sub
    ''' <summary>
    ''' Captures the block editor's background, crosshair and grid colors into the BE fields, then
    ''' writes new ones. Calling it twice before restoring captures the already-changed colors, so
    ''' the earlier ones are no longer held.
    ''' </summary>
    Public Sub ChangeBlockEditorColor()

        Try
            Dim clsettings As AcColorSettings
            Dim pSettings As AcColorSettingsEx
            Dim clrEx2Settings As AcColorSettingsEx2
            acedGetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
            BEBackColor = clsettings.dwBEditBkColor
            BECrossHairColor = clsettings.dwBEditCrossHairColor
            BEMajorGridColor = clrEx2Settings.dwBEditGridMajorLines
            BEMinorGridColor = clrEx2Settings.dwBEditGridMinorLines
            clsettings.dwBEditBkColor = (&H333333).ToString()
            clsettings.dwBEditCrossHairColor = (&HFFFFFF).ToString()
            clrEx2Settings.dwBEditGridMajorLines = (&H5B5B5B).ToString()
            clrEx2Settings.dwBEditGridMinorLines = (&H515151).ToString()
            acedSetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes the captured crosshair and grid colors back through the color structures, and the
    ''' background through the BEditBackground environment setting as the number's decimal text. If
    ''' ChangeBlockEditorColor never ran, the fields are 0 and those zeros are written.
    ''' </summary>
    Public Sub ChangeBlockEditorColorToOriginalValue()
        Try
            Dim clsettings As AcColorSettings
            Dim pSettings As AcColorSettingsEx
            Dim clrEx2Settings As AcColorSettingsEx2
            acedGetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
            clsettings.dwBEditCrossHairColor = BECrossHairColor
            clrEx2Settings.dwBEditGridMinorLines = BEMinorGridColor
            clrEx2Settings.dwBEditGridMajorLines = BEMajorGridColor
            acedSetCurrentColorsEx2(clsettings, pSettings, clrEx2Settings)
            SetEnv("BEditBackground", BEBackColor)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Passes a 1024-character buffer of null characters to acedGetEnv. A result of -5001 yields
    ''' Nothing; any other result returns the buffer.
    ''' </summary>
    Private Function GetEnv(ByVal envName As String) As String
        Dim returnValue As String = New String(ControlChars.NullChar, 1024)
        Dim i As Integer = acedGetEnv(envName, returnValue)
        If i = -5001 Then Return Nothing
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns newValue when acedSetEnv reports anything other than -5001, and Nothing for -5001.
    ''' </summary>
    Private Function SetEnv(ByVal envName As String, newValue As String) As String
        Dim i As Integer

        i = acedSetEnv(envName, newValue)

        If i = -5001 Then Return Nothing

        Return newValue

    End Function

    ''' <summary>
    ''' Sequential layout with 8-byte packing mirrors the native structure. Every member, Private
    ''' ones included, takes its slot when marshaled, so none may be removed, added or reordered.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8)>
    Public Structure AcColorSettings
        Dim dwGfxModelBkColor As UInteger
        Dim dwGfxLayoutBkColor As UInteger
        Dim dwPaperBkColor As UInteger
        Dim dwParallelBkColor As UInteger
        Dim dwBEditBkColor As UInteger
        Dim dwCmdLineBkColor As UInteger
        Dim dwPlotPrevBkColor As UInteger
        Dim dwSkyGradientZenithColor As UInteger
        Dim dwSkyGradientHorizonColor As UInteger
        Dim dwGroundGradientOriginColor As UInteger
        Dim dwGroundGradientHorizonColor As UInteger
        Dim dwEarthGradientAzimuthColor As UInteger
        Dim dwEarthGradientHorizonColor As UInteger
        Dim dwModelCrossHairColor As UInteger
        Dim dwLayoutCrossHairColor As UInteger
        Dim dwParallelCrossHairColor As UInteger
        Dim dwPerspectiveCrossHairColor As UInteger
        Dim dwBEditCrossHairColor As UInteger
        Dim dwParallelGridMajorLines As UInteger
        Dim dwPerspectiveGridMajorLines As UInteger
        Dim dwParallelGridMinorLines As UInteger
        Dim dwPerspectiveGridMinorLines As UInteger
        Dim dwParallelGridAxisLines As UInteger
        Dim dwPerspectiveGridAxisLines As UInteger
        Dim dwTextForeColor As UInteger
        Dim dwTextBkColor As UInteger
        Dim dwCmdLineForeColor As UInteger
        Dim dwCmdLineTempPromptBkColor As UInteger
        Dim dwCmdLineTempPromptTextColor As UInteger
        Dim dwCmdLineCmdOptKeywordColor As UInteger
        Dim dwCmdLineCmdOptBkColor As UInteger
        Dim dwCmdLineCmdOptHighlightedColor As UInteger
        Dim dwAutoTrackingVecColor As UInteger
        Dim dwLayoutATrackVecColor As UInteger
        Dim dwParallelATrackVecColor As UInteger
        Dim dwPerspectiveATrackVecColor As UInteger
        Dim dwBEditATrackVecColor As UInteger
        Dim dwModelASnapMarkerColor As UInteger
        Dim dwLayoutASnapMarkerColor As UInteger
        Dim dwParallelASnapMarkerColor As UInteger
        Dim dwPerspectiveASnapMarkerColor As UInteger
        Dim dwBEditASnapMarkerColor As UInteger
        Dim dwModelDftingTooltipColor As UInteger
        Dim dwLayoutDftingTooltipColor As UInteger
        Dim dwParallelDftingTooltipColor As UInteger
        Dim dwPerspectiveDftingTooltipColor As UInteger
        Dim dwBEditDftingTooltipColor As UInteger
        Dim dwModelDftingTooltipBkColor As UInteger
        Dim dwLayoutDftingTooltipBkColor As UInteger
        Dim dwParallelDftingTooltipBkColor As UInteger
        Dim dwPerspectiveDftingTooltipBkColor As UInteger
        Dim dwBEditDftingTooltipBkColor As UInteger
        Dim dwModelLightGlyphs As UInteger
        Dim dwLayoutLightGlyphs As UInteger
        Dim dwParallelLightGlyphs As UInteger
        Dim dwPerspectiveLightGlyphs As UInteger
        Dim dwBEditLightGlyphs As UInteger
        Dim dwModelLightHotspot As UInteger
        Dim dwLayoutLightHotspot As UInteger
        Dim dwParallelLightHotspot As UInteger
        Dim dwPerspectiveLightHotspot As UInteger
        Dim dwBEditLightHotspot As UInteger
        Dim dwModelLightFalloff As UInteger
        Dim dwLayoutLightFalloff As UInteger
        Dim dwParallelLightFalloff As UInteger
        Dim dwPerspectiveLightFalloff As UInteger
        Dim dwBEditLightFalloff As UInteger
        Dim dwModelLightStartLimit As UInteger
        Dim dwLayoutLightStartLimit As UInteger
        Dim dwParallelLightStartLimit As UInteger
        Dim dwPerspectiveLightStartLimit As UInteger
        Dim dwBEditLightStartLimit As UInteger
        Dim dwModelLightEndLimit As UInteger
        Dim dwLayoutLightEndLimit As UInteger
        Dim dwParallelLightEndLimit As UInteger
        Dim dwPerspectiveLightEndLimit As UInteger
        Dim dwBEditLightEndLimit As UInteger
        Dim dwModelCameraGlyphs As UInteger
        Dim dwLayoutCameraGlyphs As UInteger
        Dim dwParallelCameraGlyphs As UInteger
        Dim dwPerspectiveCameraGlyphs As UInteger
        Dim dwModelCameraFrustrum As UInteger
        Dim dwLayoutCameraFrustrum As UInteger
        Dim dwParallelCameraFrustrum As UInteger
        Dim dwPerspectiveCameraFrustrum As UInteger
        Dim dwModelCameraClipping As UInteger
        Dim dwLayoutCameraClipping As UInteger
        Dim dwParallelCameraClipping As UInteger
        Dim dwPerspectiveCameraClipping As UInteger
        Private nModelCrosshairUseTInt32XYZ As Integer
        Private nLayoutCrosshairUseTInt32XYZ As Integer
        Private nParallelCrosshairUseTInt32XYZ As Integer
        Private nPerspectiveCrosshairUseTInt32XYZ As Integer
        Private nBEditCrossHairUseTInt32XYZ As Integer
        Private nModelATrackVecUseTInt32XYZ As Integer
        Private nLayoutATrackVecUseTInt32XYZ As Integer
        Private nParallelATrackVecUseTInt32XYZ As Integer
        Private nPerspectiveATrackVecUseTInt32XYZ As Integer
        Private nBEditATrackVecUseTInt32XYZ As Integer
        Private nModelDftingTooltipBkUseTInt32XYZ As Integer
        Private nLayoutDftingTooltipBkUseTInt32XYZ As Integer
        Private nParallelDftingTooltipBkUseTInt32XYZ As Integer
        Private nPerspectiveDftingTooltipBkUseTInt32XYZ As Integer
        Private nBEditDftingTooltipBkUseTInt32XYZ As Integer
        Private nParallelGridMajorLineTInt32XYZ As Integer
        Private nPerspectiveGridMajorLineTInt32XYZ As Integer
        Private nParallelGridMinorLineTInt32XYZ As Integer
        Private nPerspectiveGridMinorLineTInt32XYZ As Integer
        Private nParallelGridAxisLineTInt32XYZ As Integer
        Private nPerspectiveGridAxisLineTInt32XYZ As Integer

    End Structure

    ''' <summary>
    ''' Extension structure passed along with AcColorSettings; the color routines here read it and
    ''' write it back unchanged.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8)>
    Public Structure AcColorSettingsEx
        Public dwModelLightWeb As UInteger
        Public dwLayoutLightWeb As UInteger
        Public dwParallelLightWeb As UInteger
        Public dwPerspectiveLightWeb As UInteger
        Public dwBEditLightWeb As UInteger
        Public dwModelLightWebMissingFile As UInteger
        Public dwLayoutLightWebMissingFile As UInteger
        Public dwParallelLightWebMissingFile As UInteger
        Public dwPerspectiveLightWebMissingFile As UInteger
        Public dwBEditLightWebMissingFile As UInteger
        Public dwModelLightWebShape As UInteger
        Public dwLayoutLightWebShape As UInteger
        Public dwParallelLightWebShape As UInteger
        Public dwPerspectiveLightWebShape As UInteger
        Public dwBEditLightWebShape As UInteger
        Public dwModelLightWebLuxAtDist As UInteger
        Public dwLayoutLightWebLuxAtDist As UInteger
        Public dwParallelLightWebLuxAtDist As UInteger
        Public dwPerspectiveLightWebLuxAtDist As UInteger
        Public dwBEditLightWebLuxAtDist As UInteger
        Public dwBEditUnconstrainedColor As UInteger
        Public dwBEditPartiallyConstrainedColor As UInteger
        Public dwBEditFullyConstrainedColor As UInteger
        Public dwBEditOverConstrainedColor As UInteger
    End Structure

    ''' <summary>
    ''' Second extension structure; of its fields, this module changes only the block-editor grid
    ''' major and minor line colors.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8)>
    Public Structure AcColorSettingsEx2
        Public dw2DModelGridMajorLines As UInteger
        Public dwLayoutGridMajorLines As UInteger
        Public dwBEditGridMajorLines As UInteger
        Public dw2DModelGridMinorLines As UInteger
        Public dwLayoutGridMinorLines As UInteger
        Public dwBEditGridMinorLines As UInteger
        Public dw2DModelGridAxisLines As UInteger
        Public dwLayoutGridAxisLines As UInteger
        Public dwBEditGridAxisLines As UInteger
        Public dwModelDynamicDimensionLineColor As UInteger
        Public dwLayoutDynamicDimensionLineColor As UInteger
        Public dwParallelDynamicDimensionLineColor As UInteger
        Public dwPerspectiveDynamicDimensionLineColor As UInteger
        Public dwBEditDynamicDimensionLineColor As UInteger
        Public dwModelDftingTooltipContourColor As UInteger
        Public dwLayoutDftingTooltipContourColor As UInteger
        Public dwParallelDftingTooltipContourColor As UInteger
        Public dwPerspectiveDftingTooltipContourColor As UInteger
        Public dwBEditDftingTooltipContourColor As UInteger
        Public n2DModelGridMajorLineTintXYZ As Integer
        Public nLayoutGridMajorLineTintXYZ As Integer
        Public nBEditGridMajorLineTintXYZ As Integer
        Public n2DModelGridMinorLineTintXYZ As Integer
        Public nLayoutGridMinorLineTintXYZ As Integer
        Public nBEditGridMinorLineTintXYZ As Integer
        Public n2DModelGridAxisLineTintXYZ As Integer
        Public nLayoutGridAxisLineTintXYZ As Integer
        Public nBEditGridAxisLineTintXYZ As Integer
        Public dwControlVerticesHullColor As UInteger
    End Structure

#End Region

    ''' <summary>
    ''' Moves the given entities so the current INSBASE lands at the origin, then sets INSBASE to
    ''' the origin. For example, INSBASE (10,20,0) moves an entity at (15,25,0) to (5,5,0). Entities
    ''' are opened in the caller's transaction, which must commit. An exception stops the loop, but
    ''' INSBASE is still reset, since that call comes after the Try.
    ''' </summary>
    Public Sub MoveAllEntitytoOrigin(ByVal NewDocument As Document, ByVal acTrans As Transaction, ByVal objidcol As ObjectIdCollection)


        Dim inspnt As Point3d = acaplmgd.GetSystemVariable("INSBASE")
        Dim vec As Matrix3d = Matrix3d.Displacement(inspnt.GetVectorTo(Point3d.Origin))
        Try
            Dim eEntity As Entity
            Dim IDOb As ObjectId
            For Each obj In objidcol
                IDOb = obj
                eEntity = acTrans.GetObject(IDOb, OpenMode.ForWrite)
                ' When INSBASE already is the origin, entities are only opened and released.
                If Not inspnt.IsEqualTo(Point3d.Origin) Then
                    eEntity.TransformBy(vec)
                End If
                eEntity.DowngradeOpen()
                eEntity.Dispose()
            Next

        Catch ex As System.Exception
        End Try
        acaplmgd.SetSystemVariable("INSBASE", Point3d.Origin)
    End Sub


    ''' <summary>
    ''' Sets every model-space entity to a color built from index 7 with ColorMethod.None, recursing
    ''' into block references, then turns off the PORT_SYM layer. There is no Try: an exception
    ''' leaves the Using, which disposes the uncommitted transaction so no change is kept.
    ''' </summary>
    Public Sub ChangeSymbolToNonColor(CurrentDocs As Document)
        Using obj As Transaction = CurrentDocs.Database.TransactionManager.StartTransaction

            Dim BlkTables As BlockTable = obj.GetObject(CurrentDocs.Database.BlockTableId, OpenMode.ForRead)
            Dim BlkTableRecord As BlockTableRecord = obj.GetObject(BlkTables(BlockTableRecord.ModelSpace), OpenMode.ForRead)


            For Each entId As ObjectId In BlkTableRecord
                Dim eEntity As Entity = obj.GetObject(entId, OpenMode.ForWrite)
                eEntity.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)
                If (TypeOf eEntity Is BlockReference) Then
                    ChangeBlockEnityColorToMonoChrome(obj, CType(eEntity, BlockReference))

                End If
                eEntity.DowngradeOpen()
                eEntity.Dispose()
            Next

            Dim oLayerTable As LayerTable = obj.GetObject(CurrentDocs.Database.LayerTableId, OpenMode.ForRead)

            For Each oLayer As ObjectId In oLayerTable
                Dim oLayerTblReco As LayerTableRecord = obj.GetObject(oLayer, OpenMode.ForRead)
                If oLayerTblReco.Name = "PORT_SYM" Then
                    oLayerTblReco.UpgradeOpen()
                    oLayerTblReco.IsOff = True
                    oLayerTblReco.DowngradeOpen()
                End If
                oLayerTblReco.Dispose()
            Next

            BlkTableRecord.Dispose()
            obj.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Recolors the reference, its attribute references and every entity in its block definition,
    ''' recursing into nested references. Because the definition is shared, every other insertion of
    ''' the same block changes too, and a definition reached through several references is recolored
    ''' once per visit.
    ''' </summary>
    Private Sub ChangeBlockEnityColorToMonoChrome(ByVal acTrans As Transaction, ByVal Blkref As BlockReference)

        Blkref.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)

        Dim IDs1 As AttributeCollection = Blkref.AttributeCollection

        Dim oAtr As AttributeReference

        For i As Integer = 0 To IDs1.Count - 1
            oAtr = acTrans.GetObject(IDs1.Item(i), OpenMode.ForWrite)
            oAtr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)

            oAtr.DowngradeOpen()
            oAtr.Dispose()

        Next

        Dim BtbRcdBlk As BlockTableRecord = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForWrite)

        Dim sourceIdEnum As BlockTableRecordEnumerator = BtbRcdBlk.GetEnumerator()
        While (sourceIdEnum.MoveNext())
            Dim oEnt As Entity = acTrans.GetObject(sourceIdEnum.Current, OpenMode.ForWrite)
            oEnt.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)
            If (TypeOf oEnt Is BlockReference) Then
                ChangeBlockEnityColorToMonoChrome(acTrans, CType(oEnt, BlockReference))

            End If
            oEnt.DowngradeOpen()
            oEnt.Dispose()
        End While
        BtbRcdBlk.DowngradeOpen()
        BtbRcdBlk.Dispose()
    End Sub


    ''' <summary>
    ''' Finds the first model-space DBPoint with xdata under InsertionPoint, copies xdata values 1
    ''' and 2 into PDMODE and PDSIZE, erases the point and returns its position; value 0 is the
    ''' application name. Without such a point it returns (0,0,0). A second call after a success
    ''' also returns (0,0,0), because the marker is gone.
    ''' </summary>
    Public Function GetInsertionPointFromDBPoint(ByVal oDoc As Document) As Point3d

        Dim oResBuffer As ResultBuffer = New ResultBuffer
        Dim oInsPoint As Point3d = New Point3d

        Using doclock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim blkTable As BlockTable
                    Dim blkTableRecord As BlockTableRecord
                    blkTable = acTrans.GetObject(oDoc.Database.BlockTableId, OpenMode.ForRead)
                    blkTableRecord = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    For Each objID As ObjectId In blkTableRecord
                        Dim oEntity As Entity = acTrans.GetObject(objID, OpenMode.ForRead)

                        If TypeOf (oEntity) Is DBPoint Then

                            Dim dbpnt As DBPoint = CType(oEntity, DBPoint)
                            oResBuffer = dbpnt.GetXDataForApplication("InsertionPoint")
                            If oResBuffer IsNot Nothing Then
                                Dim ListOfValues = oResBuffer.AsArray()
                                Try
                                    ' A failed conversion is ignored.
                                    oDoc.Database.Pdmode = CInt(ListOfValues(1).Value)
                                    oDoc.Database.Pdsize = CDbl(ListOfValues(2).Value)
                                Catch ex As System.Exception

                                End Try

                                ' The point's position is read before the point is erased.
                                oInsPoint = dbpnt.Position
                                dbpnt.UpgradeOpen()
                                dbpnt.Erase()
                                Exit For
                            End If
                        End If
                    Next
                    acTrans.Commit()
                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using
        Return oInsPoint

    End Function


    Public Sub ClearSelectionInDrawing()
        Dim oDoc As Document = acaplmgd.DocumentManager.MdiActiveDocument
        Dim noSelection As ObjectId() = Nothing
        oDoc.Editor.SetImpliedSelection(noSelection)
    End Sub


    ''' <summary>
    ''' Moves the drawing so the InsertionPoint marker point lands at (0,0,0), and erases the
    ''' marker. Entities met before the marker are collected and moved after the loop; those met
    ''' after it are moved as they come. For example, a marker at (30,10,0) moves an entity at
    ''' (35,12,0) to (5,2,0). With IsNested, the marker's PDMODE and PDSIZE are not applied. Without
    ''' a marker nothing moves.
    ''' </summary>
    Public Sub ChangeInsertionPointInEditSymbol(EditingDocument As Document, IsNested As Boolean)

        Try
            Using DocLock = EditingDocument.LockDocument()

                Using acTrans As Transaction = EditingDocument.Database.TransactionManager.StartTransaction

                    Try
                        Dim oNewInsPoint As Point3d = New Point3d
                        Dim AllEntites As ObjectIdCollection = New ObjectIdCollection
                        Dim IsInsertionPointFound As Boolean = False

                        Dim blkTable As BlockTable = acTrans.GetObject(EditingDocument.Database.BlockTableId, OpenMode.ForRead)
                        Dim blkTableRecord As BlockTableRecord = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                        Dim blkTableRecordEnum As BlockTableRecordEnumerator = blkTableRecord.GetEnumerator()

                        Dim oInsertionPoint As Point3d = New Point3d

                        While blkTableRecordEnum.MoveNext
                            Dim oEntity As Entity = acTrans.GetObject(blkTableRecordEnum.Current, OpenMode.ForRead)
                            ' The marker is a DBPoint carrying xdata under InsertionPoint; other
                            ' DBPoints are handled like any other entity and moved.
                            If TypeOf (oEntity) Is DBPoint AndAlso CType(oEntity, DBPoint).GetXDataForApplication("InsertionPoint") IsNot Nothing Then

                                Dim dbpnt As DBPoint = CType(oEntity, DBPoint)

                                Dim oResBuffer As ResultBuffer = dbpnt.GetXDataForApplication("InsertionPoint")
                                If oResBuffer IsNot Nothing Then
                                    If Not IsNested Then
                                        Dim ListOfValues = oResBuffer.AsArray()
                                        Try
                                            EditingDocument.Database.Pdmode = CInt(ListOfValues(1).Value)
                                            EditingDocument.Database.Pdsize = CDbl(ListOfValues(2).Value)
                                        Catch ex As System.Exception

                                        End Try
                                    End If
                                    IsInsertionPointFound = True
                                    oInsertionPoint = dbpnt.Position
                                    dbpnt.UpgradeOpen()
                                    dbpnt.Erase()

                                End If

                            Else
                                If Not IsInsertionPointFound Then
                                    AllEntites.Add(blkTableRecordEnum.Current)
                                Else
                                    ' oNewInsPoint is always (0,0,0), so when the marker already
                                    ' sits at the origin no displacement is applied.
                                    If oNewInsPoint <> oInsertionPoint Then
                                        Dim vector As Matrix3d = Matrix3d.Displacement(oInsertionPoint.GetVectorTo(oNewInsPoint))
                                        oEntity.UpgradeOpen()
                                        oEntity.TransformBy(vector)
                                        oEntity.DowngradeOpen()
                                    End If
                                End If
                            End If
                        End While
                        If IsInsertionPointFound Then
                            If oNewInsPoint <> oInsertionPoint Then
                                Dim vector As Matrix3d = Matrix3d.Displacement(oInsertionPoint.GetVectorTo(oNewInsPoint))

                                For Each entId As ObjectId In AllEntites
                                    Dim IDOb As ObjectId = entId
                                    Dim oEntity As Entity = acTrans.GetObject(IDOb, OpenMode.ForWrite)
                                    oEntity.TransformBy(vector)
                                    oEntity.DowngradeOpen()
                                Next
                            End If

                        End If

                        acTrans.Commit()

                    Catch ex As System.Exception
                        acTrans.Abort()
                    End Try
                End Using
            End Using
        Catch ex As System.Exception

        End Try

    End Sub
    ''' <summary>
    ''' Selects every entity through Editor.SelectAll. Any status other than OK returns Nothing, so
    ''' callers must handle Nothing.
    ''' </summary>
    Public Function SelectEntities(ByVal oActiveDocument As Document) As ObjectId()

        Dim ed = oActiveDocument.Editor
        Dim SelectedEntites As ObjectId() = Nothing
        Dim selRes As PromptSelectionResult = ed.SelectAll()

        If selRes.Status = PromptStatus.OK Then
            Dim selSet As SelectionSet = selRes.Value
            SelectedEntites = selRes.Value.GetObjectIds()
        End If
        Return SelectedEntites

    End Function

    ''' <summary>
    ''' Calls AddXDataToChildComponent on each selected entity that is a valid symbol or a HyDraw
    ''' connector. All updates share one transaction, so one failure undoes every entity's update. A
    ''' Nothing array throws and aborts.
    ''' </summary>
    Public Sub UpdateHandlesInSelfXdata(oActiveDocument As Document, ByVal SelectedEntities() As ObjectId)
        Dim oSymbProp As SymbolProperty = New SymbolProperty(oActiveDocument)
        Using DocLock = oActiveDocument.LockDocument()

            Using acTrans As Transaction = oActiveDocument.Database.TransactionManager.StartTransaction
                Try

                    For index = 0 To SelectedEntities.Length - 1
                        ' IsValidSymbol is given the ObjectId here, while the connector check
                        ' takes the opened entity.
                        If oSymbProp.IsValidSymbol(SelectedEntities(index)) Then
                            Dim oEntity As Entity = acTrans.GetObject(SelectedEntities(index), OpenMode.ForRead)
                            oEntity.UpgradeOpen()
                            oSymbProp.AddXDataToChildComponent(oEntity)
                            oEntity.DowngradeOpen()
                        Else
                            Dim poEnt As Entity = acTrans.GetObject(SelectedEntities(index), OpenMode.ForRead)
                            If oSymbProp.IsHyDrawConnector(poEnt) Then
                                poEnt.UpgradeOpen()
                                oSymbProp.AddXDataToChildComponent(poEnt)
                                poEnt.DowngradeOpen()
                            End If
                        End If
                    Next

                    acTrans.Commit()

                Catch ex As System.Exception
                    acTrans.Abort()
                End Try
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Runs only when NestedBlockList has exactly one entry. It sets the solenoid layers by the
    ''' drawing unit: Imperial turns ISO_TEX_DES_EU off and ISO_TEX_DES_US on, and Metric does the
    ''' reverse. This replaces the both-visible state that OpenSymbolInBlockEditor set through
    ''' ChangeSolinoidLayerState.
    ''' </summary>
    Public Sub ChangeSolenoidNamingAfterEdit(acDoc As Document)

        'Get from user data setting
        If GetNestedBlockListCount(acDoc) = 1 Then
            Dim oSettings = CUtility.ReadData(acDoc) 'Read data from Document UserData
            Dim IsImperial As Boolean = False
            If oSettings.DrawingUnit = Settings.EnumUnitType.Imperial Then
                IsImperial = True
            End If

            Using docLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

                    Try
                        Dim oLayerTable As LayerTable = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
                        For Each oLayer As ObjectId In oLayerTable
                            ' Every layer is opened for write, not only the two solenoid layers.
                            Dim oLayerTblReco As LayerTableRecord = acTrans.GetObject(oLayer, OpenMode.ForWrite)
                            If oLayerTblReco.Name = "ISO_TEX_DES_EU" Then
                                oLayerTblReco.IsOff = IsImperial

                            ElseIf oLayerTblReco.Name = "ISO_TEX_DES_US" Then
                                oLayerTblReco.IsOff = Not IsImperial

                            End If

                            oLayerTblReco.DowngradeOpen()
                        Next
                        acTrans.Commit()
                    Catch ex As System.Exception
                        acTrans.Abort()
                    End Try

                End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Zooms the document's COM application to the window between the given X,Y corners, with Z set
    ''' to 0 for each. Both arrays need at least two elements.
    ''' </summary>
    Public Sub ZoomToExtents(odoc As Document, minBoundExt As Double(), maxBoundExt As Double())
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = DocumentExtension.GetAcadDocument(odoc)
        Dim minBoundExtD As Double() = {minBoundExt(0), minBoundExt(1), 0.0}
        Dim maxBoundExtD As Double() = {maxBoundExt(0), maxBoundExt(1), 0.0}
        acadDoc.Application.ZoomWindow(minBoundExtD, maxBoundExtD)
    End Sub

    ''' <summary>
    ''' Registers the HyDrawEditLayerData application if needed, then stores each layer's color
    ''' index as text in that layer's xdata; for example, index 1 is stored as 1. Registration must
    ''' precede attaching xdata under that name. ReadLayerColorFromLayerXData reads and clears these
    ''' values.
    ''' </summary>
    Public Sub GenerateLayerXDataForEdit(acDoc As Document)

        Using acTrans As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction

            Try
                Dim oLayerTable As LayerTable
                Dim oRegAppTable As RegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)

                If Not oRegAppTable.Has("HyDrawEditLayerData") Then
                    oRegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)
                    Dim kRegAppTableRecord = New RegAppTableRecord()
                    kRegAppTableRecord.Name = "HyDrawEditLayerData"
                    oRegAppTable.Add(kRegAppTableRecord)
                    acTrans.AddNewlyCreatedDBObject(kRegAppTableRecord, True)
                End If

                oLayerTable = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                For Each oLayer As ObjectId In oLayerTable
                    Dim oLayerTblReco As LayerTableRecord = acTrans.GetObject(oLayer, OpenMode.ForWrite)

                    Dim rbLayerData As ResultBuffer = New ResultBuffer()
                    rbLayerData.Add(New TypedValue(1001, "HyDrawEditLayerData"))
                    ' Only the layer's color index is kept, as text, after the application name
                    ' entry.
                    rbLayerData.Add(New TypedValue(1000, oLayerTblReco.Color.ColorIndex.ToString()))

                    oLayerTblReco.XData = rbLayerData
                Next
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Returns the color index text saved by GenerateLayerXDataForEdit for the named layer. It then
    ''' replaces that xdata with the application name alone, which removes the entry, so a second
    ''' read returns an empty string. Uses the caller's transaction and opens every layer for write.
    ''' </summary>
    Public Function ReadLayerColorFromLayerXData(acDoc As Document, acTrans As Transaction, LayerName As String) As String
        Dim ColorText As String = String.Empty

        Dim oLayerTable As LayerTable = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

        For Each oLayer As ObjectId In oLayerTable
            Dim oLayerTblReco As LayerTableRecord = acTrans.GetObject(oLayer, OpenMode.ForWrite)
            If oLayerTblReco.Name = LayerName Then
                Dim rb As ResultBuffer = oLayerTblReco.GetXDataForApplication("HyDrawEditLayerData")
                If rb IsNot Nothing Then
                    Dim ListOfValues = rb.AsArray()
                    ColorText = ListOfValues(1).Value.ToString()
                    rb = New ResultBuffer
                    rb.Add(New TypedValue(1001, "HyDrawEditLayerData"))
                    oLayerTblReco.XData = rb
                End If
            End If
        Next
        Return ColorText
    End Function

End Module
