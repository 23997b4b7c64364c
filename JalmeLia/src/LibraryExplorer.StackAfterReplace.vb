' Keeps a stack of symbols consistent after one stacked symbol is swapped for a newly inserted
' one, and adds Enter-key and tooltip handlers for the explorer's search controls.
' AdjustStackAfterRelaceSymbol runs first: it checks whether the symbol held in
' ReplaceSymbolObjectId belongs to a stack, moves stack membership in the "StackData" xdata from
' that symbol to the new one, and shifts the new symbol along Y or X to line up with the symbol it
' replaces. It then passes both extents to MoveStackedSymbolAfterReplace, which walks the stack
' from the new symbol's position and shifts the other members so they butt against it. Every move
' is a pure translation built as a 4x4 matrix and applied inside the caller's transaction. The
' rule used is chosen from the stack option and from the rotation and flip values in the
' "FlipAndRotate" xdata of the first stack member.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Security.Cryptography
Imports Exception
Imports System.Dynamic
Imports System.Data.SqlClient
Imports System.Drawing.Printing

Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports DataTable = System.Data.DataTable
Imports Microsoft.VisualBasic.FileIO
Imports OfficeOpenXml
Imports VESTDataGridViewAutoFilter
Imports Utility = HyDrawCAD_SqlLite.Utility.Utility
Imports ES = HyDrawCAD_Sqlite.Utility.EncodeDecodeString
Imports HyDrawCAD_ObjectsManager_library
Imports HyDrawCAD_PropertyManager.IEnumerableExtension
Imports CommonFunctions.EnumExtension
Imports HyDrawCAD_CommonFunction
Imports Excel = Microsoft.Office.Interop.Excel
Imports HyDrawCAD_SymbolEditor
Imports EPDM.Interop.epdm
Imports System.Web.UI
Imports System.Runtime.Remoting.Channels
Imports HyDrawLibraryManager.Utility
Imports VestLocalization.Localization
Imports HyDraw.Utility.UnitConversion.ObjectExtension
Imports VestLocalization
Imports HyDrawCAD_ADDSymbol

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Uses the class field ReplaceSymbolObjectId as the old symbol and SymbolObjId as its
    ''' replacement, and does nothing unless the old symbol is reported as stacked. All changes go
    ''' through oTrans, so the caller must commit the transaction for them to stay.
    ''' </summary>
    Private Sub AdjustStackAfterRelaceSymbol(ByVal SymbolObjId As ObjectId, ByVal oTrans As Transaction)
        Dim StackOption As Integer
        Dim CommonObj As New CCommand()
        Dim IsSymbolStacked As Boolean = False
        Dim ReplaceBlock As BlockReference
        Dim InsertBlock As BlockReference

        Dim SymbolStackData As New ResultBuffer()
        Dim RegAppName As String = "StackData"
        Dim StackReplaceObjIds As New ObjectIdCollection()
        ' StackReplaceObjIds and StackOption are what every later step reads.
        ' StackReplaceObjIds(0) is indexed further down without a count check, so the stacked case
        ' expects at least one id here.
        IsSymbolStacked = CommonObj.IsStackedSymbols(ReplaceSymbolObjectId, StackReplaceObjIds, StackOption)
        If IsSymbolStacked Then

            Dim count As Integer = 0
            Dim TopEndPoint As Point3d
            Dim BottomEndPoint As Point3d
            Dim InsertSymbolTopEndPoint As Point3d
            Dim InsertSymbolBottomEndPoint As Point3d
            Dim TransMatrix1, TransMatrix2 As Matrix3d
            Dim MoveinBetweenSymbolLength1, MoveinBetweenSymbolLength2, MoveinBetweenSymbolLength3 As Matrix3d

            ReplaceBlock = oTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)
            SymbolStackData = ReplaceBlock.GetXDataForApplication(RegAppName)
            ' Removal from the stack xdata runs before the new symbol is added, and the same id
            ' collection is passed to both calls.
            CommonObj.RemoveSymbolFromStackXData(ReplaceSymbolObjectId, oTrans, StackReplaceObjIds)

            CommonObj.AddSymbolToStackXData(StackReplaceObjIds, SymbolObjId, oTrans)

            ' The new symbol is opened for write because it is the one moved below; the old symbol
            ' is only read for its extents.
            InsertBlock = oTrans.GetObject(SymbolObjId, OpenMode.ForWrite)
            Dim RplblockRef As BlockReference = oTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)
            ' Both extents come from GeometryExtentsBestFit, so Top and Bottom mean the max and
            ' min corners of each symbol's geometry box, not its insertion point.
            BottomEndPoint = RplblockRef.GeometryExtentsBestFit().MinPoint
            TopEndPoint = RplblockRef.GeometryExtentsBestFit().MaxPoint
            InsertSymbolBottomEndPoint = InsertBlock.GeometryExtentsBestFit().MinPoint
            InsertSymbolTopEndPoint = InsertBlock.GeometryExtentsBestFit().MaxPoint
            ' In the 16-value Matrix3d form, the fourth value is the X offset and the eighth is
            ' the Y offset, so each of these matrices is a pure translation. TransMatrix1 moves by
            ' old top Y minus new top Y, which lines the tops up: an old top at 10 and a new top
            ' at 12 give -2, landing the new top at 10. TransMatrix2 is the same offset with the
            ' sign reversed.
            TransMatrix1 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, TopEndPoint.Y - InsertSymbolTopEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
            TransMatrix2 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, InsertSymbolTopEndPoint.Y - TopEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
            MoveinBetweenSymbolLength1 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, BottomEndPoint.Y - InsertSymbolBottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
            MoveinBetweenSymbolLength2 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, TopEndPoint.Y - BottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
            MoveinBetweenSymbolLength3 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, InsertSymbolBottomEndPoint.Y - BottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})

            ' Flip and rotation state is taken from the first id in the stack, not from the
            ' replaced or the new symbol.
            Dim InsertBlockRef = oTrans.GetObject(StackReplaceObjIds(0), OpenMode.ForRead)

            Dim oResbuf = InsertBlockRef.GetXDataForApplication("FlipAndRotate")
            Dim Dblflip As Boolean
            Dim DblRot As Boolean
            Dim BlnRot As Boolean
            Dim Rotationangle As Integer = 0
            Dim i As Integer = 0
            If oResbuf IsNot Nothing Then
                Rotationangle = 0
                ' 1040 is the real-number xdata group and 1070 the 16-bit integer group. The first
                ' three reals fill Dblflip, DblRot and BlnRot in that order, with any nonzero real
                ' read as True, and any further reals are ignored. If several integers occur, the
                ' last one becomes the rotation count.
                For Each TypedValue In oResbuf
                    If TypedValue.TypeCode = 1040 Then
                        If i = 0 Then
                            Dblflip = TypedValue.Value
                        ElseIf i = 1 Then
                            DblRot = TypedValue.Value
                        ElseIf i = 2 Then
                            BlnRot = TypedValue.Value
                        End If
                        i = i + 1
                    ElseIf TypedValue.TypeCode = 1070 Then
                        Rotationangle = TypedValue.Value
                    End If
                Next
            End If
            ' With no FlipAndRotate xdata, or a count not above zero, the flip-driven branch below
            ' is used instead.
            If Rotationangle > 0 Then
                ' And binds tighter than Or in Visual Basic, so this reads as (option 1 with an
                ' even rotation count) or option 3. For example, a count of 2 with option 1 enters
                ' here, while a count of 1 with option 1 falls through to the alignment of
                ' bottoms.
                If StackOption = 1 And Rotationangle Mod 2 = 0 Or StackOption = 3 Then
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, TransMatrix2, oTrans, False)
                ElseIf StackOption = 2 And Rotationangle Mod 2 = 0 Or StackOption = 4 Then
                    ' Option 2 with an even count, or option 4, lines the tops up through
                    ' TransMatrix1.
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, TransMatrix1, oTrans, False)
                ElseIf StackOption = 1 Or StackOption = 2 Or StackOption = 3 Or StackOption = 4 Then
                    ' The remaining options 1 to 4, meaning 1 or 2 with an odd count, line up the
                    ' bottoms: an old bottom at 3 and a new bottom at 5 move the new symbol by -2.
                    ' Any other option value leaves the new symbol where it is.
                    Dim MoveMatrix As Matrix3d() = {New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, BottomEndPoint.Y - InsertSymbolBottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})}
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, MoveMatrix(0), oTrans, False)
                End If
            Else
                ' DblRot, the second real in the xdata, decides between the two top-stack moves
                ' when there is no rotation count.
                If StackOption = 1 And DblRot Then
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, TransMatrix2, oTrans, False)
                ElseIf StackOption = 1 Then
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, TransMatrix1, oTrans, False)
                    ' After the tops are lined up, the new symbol is shifted right by the old
                    ' symbol's width: old extents running from X 5 to X 9 give +4.
                    Dim MoveMatrix1 As Matrix3d() = {New Matrix3d(New Double() {1.0, 0.0, 0.0, TopEndPoint.X - BottomEndPoint.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})}
                    CommonObj.MoveSelectedSymbolPart(SymbolObjId, MoveMatrix1(0), oTrans, False)
                ElseIf StackOption = 2 Then
                    If TopEndPoint.Y > BottomEndPoint.Y Then
                        ' The bottoms are lined up only when the old symbol has positive height
                        ' and the new one is taller than 0.1 units; a flatter new symbol is left
                        ' in place.
                        If InsertSymbolTopEndPoint.Y - InsertSymbolBottomEndPoint.Y > 0.1 Then
                            Dim MoveMatrix As Matrix3d() = {New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, BottomEndPoint.Y - InsertSymbolBottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})}
                            CommonObj.MoveSelectedSymbolPart(SymbolObjId, MoveMatrix(0), oTrans, False)
                        End If
                    Else
                        If TopEndPoint.Y - BottomEndPoint.Y > 0.1 Then
                            Dim MoveMatrix As Matrix3d() = {New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, InsertSymbolTopEndPoint.Y - InsertSymbolBottomEndPoint.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})}
                            CommonObj.MoveSelectedSymbolPart(SymbolObjId, MoveMatrix(0), oTrans, False)
                        End If
                    End If
                End If
            End If
            ' Extents are read again here so the neighbour pass sees the new symbol where the
            ' moves above put it. DblRot is passed as Flip and BlnRot as Rotate.
            MoveStackedSymbolAfterReplace(SymbolObjId, oTrans, RplblockRef.GeometryExtentsBestFit(), InsertBlock.GeometryExtentsBestFit(), StackOption, CommonObj, Rotationangle, DblRot, BlnRot)
        End If
    End Sub

    ''' <summary>
    ''' Shifts the other stack members around the new symbol. ReplacedGeometryExtn is the old
    ''' symbol's box and InsertedGeometryExtn is the new symbol's box after its own move;
    ''' CountRotation, IsStackOption and Flip choose the branch much as in the caller.
    ''' </summary>
    Private Sub MoveStackedSymbolAfterReplace(ByVal SymbolObjId As ObjectId, ByVal oTrans As Transaction, ByVal ReplacedGeometryExtn As Extents3d, ByVal InsertedGeometryExtn As Extents3d, ByVal IsStackOption As Integer, ByVal Commonobj As CCommand, ByVal CountRotation As Integer, ByVal Flip As Boolean, ByVal Rotate As Boolean)
        'Rotate and flip
        Dim blockInsertedMinPt = InsertedGeometryExtn.MinPoint
        Dim blockReplacedMinPt = ReplacedGeometryExtn.MinPoint
        Dim blockReplacedMaxPt = ReplacedGeometryExtn.MaxPoint
        Dim blockInsertedMaxPt = InsertedGeometryExtn.MaxPoint
        Dim StackReplaceObjIds As New ObjectIdCollection()
        Dim IsStacked As Integer
        Dim blockInsertedMinPt2 As Point3d
        Dim blockReplacedMaxPt2 As Point3d
        ' The stack is requested again from ReplaceSymbolObjectId after the xdata swap, and the
        ' new symbol must appear in the returned list for the index search below to find it.
        Dim IsSymbolStacked As Boolean = Commonobj.IsStackedSymbols(ReplaceSymbolObjectId, StackReplaceObjIds, IsStacked)
        Dim TransMatrix5 As Matrix3d

        ' TransMatrix3 is an X offset equal to the old width minus the new width: an old box of
        ' 0..4 and a new box of 0..6 give 4 - 6 = -2. TransMatrix4 is the opposite offset, +2 for
        ' the same boxes.
        Dim TransMatrix3 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockReplacedMaxPt.X - blockInsertedMaxPt.X + blockInsertedMinPt.X - blockReplacedMinPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
        Dim TransMatrix4 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockInsertedMaxPt.X - blockReplacedMaxPt.X + blockReplacedMinPt.X - blockInsertedMinPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
        Dim SymbolIndex As Integer
        Dim IsSymbolFound As Boolean = False
        Dim replacedBlockMinPt As Point3d
        Dim replacedBlockMaxPt As Point3d
        Dim insertedblockMinPt As Point3d
        Dim insertedblockMaxPt As Point3d
        Dim i As Integer = 0, j As Integer = 0, k As Integer = 0
        Dim StackIndex As Integer
        Dim blockref1 As BlockReference
        Dim TransMatrix1, TransMatrix2 As Matrix3d
        Dim c As Integer
        ' Finds the new symbol's position in the stack. If the symbol is absent, SymbolIndex keeps
        ' its default of 0.
        For Each ObjId In StackReplaceObjIds
            Dim SymbolFound As Boolean = ObjId.Equals(SymbolObjId)
            If SymbolFound Then
                SymbolIndex = c
                Exit For
            End If
            c = c + 1
        Next
        replacedBlockMinPt = New Point3d()
        replacedBlockMaxPt = New Point3d()
        insertedblockMinPt = InsertedGeometryExtn.MinPoint
        insertedblockMaxPt = InsertedGeometryExtn.MaxPoint
        If CountRotation > 0 Then
            If (IsStackOption = 1 And CountRotation Mod 2 = 0) Or IsStackOption = 3 Then
                ' Walks from just before the new symbol back to the first member, so nothing moves
                ' when SymbolIndex is 0. Each member's bottom is set onto the current anchor,
                ' which starts at the new symbol's top.
                For i = SymbolIndex - 1 To 0 Step -1
                    Dim blockRef As BlockReference = oTrans.GetObject(StackReplaceObjIds(i), OpenMode.ForRead)
                    replacedBlockMinPt = blockRef.GeometryExtentsBestFit().MinPoint
                    ' An anchor top of 10 and a member bottom of 7 give a shift of +3.
                    TransMatrix1 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, insertedblockMaxPt.Y - replacedBlockMinPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(i), TransMatrix1, oTrans, False)
                    replacedBlockMaxPt = blockRef.GeometryExtentsBestFit().MaxPoint
                    ' The moved member's new top becomes the anchor for the next member, so the
                    ' members chain one above another. This relies on the re-read extents
                    ' reflecting the move just made.
                    insertedblockMaxPt = replacedBlockMaxPt
                Next
            ElseIf (IsStackOption = 2 And CountRotation Mod 2 = 0) Or IsStackOption = 4 Then
                ' Runs the same backward walk in the other direction: each member's top is set
                ' onto the anchor, which starts at the new symbol's bottom, and the member's new
                ' bottom becomes the next anchor.
                For j = SymbolIndex - 1 To 0 Step -1
                    Dim blockRef As BlockReference = oTrans.GetObject(StackReplaceObjIds(j), OpenMode.ForRead)
                    replacedBlockMaxPt = blockRef.GeometryExtentsBestFit().MaxPoint
                    TransMatrix2 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, blockInsertedMinPt.Y - replacedBlockMaxPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(j), TransMatrix2, oTrans, False)
                    replacedBlockMinPt = blockRef.GeometryExtentsBestFit().MinPoint
                    blockInsertedMinPt = replacedBlockMinPt
                Next
            ElseIf IsStackOption = 1 Then 'Top Flip x
                ' Here the new symbol itself, at SymbolIndex, and every member after it are moved
                ' in X only.
                For k = SymbolIndex To StackReplaceObjIds.Count - 1
                    If k = SymbolIndex Then
                        ' The new symbol is shifted so its right edge matches the old right edge,
                        ' and the later members are moved by TransMatrix3, the width difference.
                        TransMatrix5 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockReplacedMaxPt.X - blockInsertedMaxPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix5, oTrans, False)
                    Else
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix3, oTrans, False)
                    End If
                Next
            ElseIf IsStackOption = 2 Then 'Bottom Flip x
                For k = SymbolIndex To StackReplaceObjIds.Count - 1
                    If k = SymbolIndex Then
                        ' Mirrors the option 1 case: the new symbol's left edge is matched to the
                        ' old one, and the later members get TransMatrix4.
                        TransMatrix5 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockReplacedMinPt.X - blockInsertedMinPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix5, oTrans, False)
                    Else
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix4, oTrans, False)
                    End If
                Next
            End If
        Else
            ' With no rotation count, the Flip value selects the same backward chaining used above
            ' for even rotations.
            If IsStackOption = 1 And Flip Then
                For i = SymbolIndex - 1 To 0 Step -1
                    Dim blockRef As BlockReference = oTrans.GetObject(StackReplaceObjIds(i), OpenMode.ForRead)
                    replacedBlockMinPt = blockRef.GeometryExtentsBestFit().MinPoint
                    TransMatrix1 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, insertedblockMaxPt.Y - replacedBlockMinPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(i), TransMatrix1, oTrans, False)
                    replacedBlockMaxPt = blockRef.GeometryExtentsBestFit().MaxPoint
                    insertedblockMaxPt = replacedBlockMaxPt
                Next
            ElseIf IsStackOption = 2 And Flip Then
                For j = SymbolIndex - 1 To 0 Step -1
                    Dim blockRef As BlockReference = oTrans.GetObject(StackReplaceObjIds(j), OpenMode.ForRead)
                    replacedBlockMaxPt = blockRef.GeometryExtentsBestFit().MaxPoint
                    TransMatrix2 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, blockInsertedMinPt.Y - replacedBlockMaxPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(j), TransMatrix2, oTrans, False)
                    replacedBlockMinPt = blockRef.GeometryExtentsBestFit().MinPoint
                    blockInsertedMinPt = replacedBlockMinPt
                Next
            ElseIf IsStackOption = 1 Then 'Top Flip x
                ' Members after the new symbol are chained downward: each top goes onto the
                ' anchor, which starts at the new symbol's bottom, and each new bottom becomes the
                ' next anchor.
                For k = SymbolIndex + 1 To StackReplaceObjIds.Count - 1
                    blockref1 = oTrans.GetObject(StackReplaceObjIds(k), OpenMode.ForRead)
                    replacedBlockMaxPt = blockref1.GeometryExtentsBestFit().MaxPoint
                    TransMatrix1 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, insertedblockMinPt.Y - replacedBlockMaxPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix1, oTrans, False)
                    replacedBlockMinPt = blockref1.GeometryExtentsBestFit().MinPoint
                    insertedblockMinPt = replacedBlockMinPt
                Next
            ElseIf IsStackOption = 2 Then 'Bottom Flip x
                ' Members after the new symbol are chained upward: each bottom goes onto the
                ' anchor, which starts at the new symbol's top, and each new top becomes the next
                ' anchor.
                For k = SymbolIndex + 1 To StackReplaceObjIds.Count - 1
                    blockref1 = oTrans.GetObject(StackReplaceObjIds(k), OpenMode.ForRead)
                    replacedBlockMinPt = blockref1.GeometryExtentsBestFit().MinPoint
                    TransMatrix2 = New Matrix3d(New Double() {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, blockInsertedMaxPt.Y - replacedBlockMinPt.Y, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                    Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix2, oTrans, False)
                    replacedBlockMaxPt = blockref1.GeometryExtentsBestFit().MaxPoint
                    blockInsertedMaxPt = replacedBlockMaxPt
                Next
            ElseIf IsStackOption = 3 Then 'Left flip y
                For k = SymbolIndex To StackReplaceObjIds.Count - 1
                    If k = SymbolIndex Then
                        ' Uses the same X handling as option 1 with an odd rotation count: right
                        ' edges are matched for the new symbol, and the width difference is
                        ' applied to the rest.
                        Dim TransMatrix6 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockReplacedMaxPt.X - blockInsertedMaxPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix6, oTrans, False)
                    Else
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix3, oTrans, False)
                    End If
                Next
            ElseIf IsStackOption = 4 Then 'Right Flip y
                For k = SymbolIndex To StackReplaceObjIds.Count - 1
                    If k = SymbolIndex Then
                        ' Left edges are matched for the new symbol, and TransMatrix4 is applied
                        ' to the members after it.
                        Dim TransMatrix6 = New Matrix3d(New Double() {1.0, 0.0, 0.0, blockReplacedMinPt.X - blockInsertedMinPt.X, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0})
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix6, oTrans, False)
                    Else
                        Commonobj.MoveSelectedSymbolPart(StackReplaceObjIds(k), TransMatrix4, oTrans, False)
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in the model code box runs the same search as clicking BtnSearch.
    ''' </summary>
    Private Sub TextModelCode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextModelCode.KeyUp
        If e.KeyCode = Keys.Enter Then
            BtnSearch.PerformClick()
        End If
    End Sub

    Private Sub CombCompGroup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CombCompGroup.KeyUp
    End Sub

    Private Sub CombCompType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CombCompType.KeyUp
    End Sub

    Private Sub cmbApplication_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbApplication.KeyUp
    End Sub

    ''' <summary>
    ''' Enter in the parameter box also runs the BtnSearch search.
    ''' </summary>
    Private Sub TextParameter1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextParameterTest.KeyUp
        If e.KeyCode = Keys.Enter Then
            BtnSearch.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Enter here triggers the sub-system search button.
    ''' </summary>
    Private Sub TextStackParameter5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            BtnSearchSubSystem.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the sub-system model code box runs the sub-system search.
    ''' </summary>
    Private Sub TxtSubSystemModelCode_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSubSystemModelCode.KeyUp
        If e.KeyCode = Keys.Enter Then
            BtnSearchSubSystem.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the stack category box runs the sub-system search as well.
    ''' </summary>
    Private Sub CombStackCategory_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CombStackCategory.KeyUp
        If e.KeyCode = Keys.Enter Then
            BtnSearchSubSystem.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' The KeyEventArgs is passed on as the click handler's event argument, so Enter behaves like a
    ''' click on the search picture box.
    ''' </summary>
    Private Sub TextBoxSearchSymbolKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = Keys.Enter) Then
            PictBoxSearchSymbol_Click(sender, e)
        End If
    End Sub

    Private Sub CheckedComboBoxManufacturer_MouseHover(sender As Object, e As EventArgs) Handles CheckedComboBoxManufacturer.MouseHover
        ' The tooltip repeats the box's current text, so a selection wider than the box can be
        ' read in full.
        ToolTip1.SetToolTip(CheckedComboBoxManufacturer, CheckedComboBoxManufacturer.Text)
        ' ShowAlways lets the tooltip appear even when the containing form is not active.
        ToolTip1.ShowAlways = True
    End Sub

    Private Sub CombStackManufacturer_MouseHover(sender As Object, e As EventArgs) Handles CombStackManufacturer.MouseHover
        ToolTip1.SetToolTip(CombStackManufacturer, CombStackManufacturer.Text)
        ToolTip1.ShowAlways = True
    End Sub

End Class
