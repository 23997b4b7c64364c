' Inserts or replaces a symbol picked in the library explorer as an AutoCAD command, and handles
' the explorer's search menus, focus help texts, port panel toggling and keys. InsertSymbolSearch
' reads the selected drawing path and the replace fields set elsewhere in the class. It resolves
' the library through GetDatabaseNamebyLibraryName, which also sets the shared symbolLibPath. It
' then configures a CInsertSymbol, inserts the block inside one transaction, writes downloaded
' model properties and item IDs, commits and regenerates the area around the new object. The
' library lookup helpers walk the shared oLibList by a 1-based index and take the first
' case-insensitive match.
#Region "Imports directives"

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Imports Acade = Autodesk.AutoCAD.Interop
Imports System.Text

Imports System.IO
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction
Imports VESTDataGridViewAutoFilter
Imports VestLocalization
Imports System.Globalization
Imports System.Reflection.Emit
Imports Microsoft.VisualBasic.CallType
Imports MetroFramework.Forms
Imports HyDrawCAD_ObjectsManager
Imports Autodesk.Windows
Imports System.Windows.Forms
Imports MetroFramework.Drawing
Imports HyDrawCAD_Exception
Imports HyDrawLibraryManager_Utility
Imports HyDrawCAD_SymbolEditor
Imports Autodesk.AutoCAD
Imports HyDrawCAD_Connections.CCreateConnectors
Imports HyDrawCAD_Connections
Imports HyDrawSystem.Components
Imports HyDrawSystem.Utilities
Imports HyDrawCAD_PropertyManager
Imports System.IO.File
Imports System.Security

#End Region

Partial Public Class LibraryExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Registered as the AutoCAD command FindNInsertSymbol. It takes no arguments; everything comes
    ''' from fields the explorer UI has already filled, and SelectedSymbolName must hold a full
    ''' drawing path.
    ''' </summary>
    <CommandMethod("FindNInsertSymbol")>
    Sub InsertSymbolSearch()
        Dim oLicenseCheck As HyDrawCAD2021_LicenseCheck.CLicenseCheck

        ' Returns before the license check and before any transaction exists, so an empty
        ' selection costs nothing and leaves the document untouched.
        If SelectedSymbolName = String.Empty Then Exit Sub
        oLicenseCheck = New HyDrawCAD2021_LicenseCheck.CLicenseCheck
        ' The license object is released on both outcomes; a failed check ends the command before
        ' a transaction is started.
        If Not oLicenseCheck.CheckLicenseOnCommandRun("") Then
            oLicenseCheck = Nothing
            Exit Sub
        Else
            oLicenseCheck = Nothing
        End If

        ' Provides GetFileName and SymbolLibraryPath, which the path building below relies on.
        oUtility = New HyDrawCAD2021_Utility.CUtility

        ' Declared outside the Try because the view update after the Finally block still uses it.
        ' If no insertion sets it, it keeps the default ObjectId value.
        Dim oObjID As New ObjectId
        Dim oSymbol As New CInsertSymbol

        oActiveDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        ' Every step up to Commit runs inside this one transaction. An Exit Sub inside the Try
        ' skips Commit, and the Finally block then disposes the transaction, which discards its
        ' uncommitted changes in AutoCAD.
        oTrans = oActiveDocument.Database.TransactionManager.StartTransaction()
        Try
            ' Only the non-subsystem branch does any work. When IsSubSystem is True, an empty
            ' transaction is committed and only the view update runs.
            If IsSubSystem = False Then
                Dim strPartFileName As String
                Dim strDatabaseListName As String
                Dim str As String()
                Dim strLibiraryName As String
                Dim strDrawingName As String
                Dim strDrawingFolderPath As String
                Dim strDatabasePath As String
                Dim strPath As String
                Dim strSymbolType As String
                Dim strComponentType As String
                Dim strMsg As String

                strPartFileName = oUtility.GetFileName(SelectedSymbolName)
                strMsg = ""
                strDatabaseListName = ""
                strSymbolType = ""
                strDatabasePath = ""
                strPath = ""
                strComponentType = ""
                ' Splits the full path on backslashes to find the library folder four levels above
                ' the file.
                str = SelectedSymbolName.Split("\")
                ' For "C:\Lib\Hydraulic\A\B\C\sym.dwg" the split has 7 parts, so index 2 gives
                ' "Hydraulic". The path therefore needs at least five segments.
                strLibiraryName = str(str.Length - 5)

                ' Fills strDatabaseListName and strDatabasePath by reference and sets the shared
                ' symbolLibPath, which the next lines read. Its return value is not used. If no
                ' library matches, both outputs come back empty and symbolLibPath keeps its
                ' previous value.
                GetDatabaseNamebyLibraryName(strLibiraryName, strDatabaseListName, strDatabasePath)
                strDrawingName = oUtility.GetFileName(SelectedSymbolName)
                ' str(0) is the text before the first dot: "valve.dwg" gives "valve", and
                ' "a.b.dwg" gives "a". This name is the key for the symbol lookup.
                str = strDrawingName.Split(".")

                ' Both paths are stored relative to SymbolLibraryPath and are joined by plain
                ' concatenation, with no separator added.
                strDatabasePath = oUtility.SymbolLibraryPath & strDatabasePath
                strDrawingFolderPath = oUtility.SymbolLibraryPath & symbolLibPath

                Dim oNodeData As New CNodeData
                ' On a False result the command ends here, and the transaction is disposed without
                ' a commit. strPath, strSymbolType and strComponentType come back through ByRef
                ' arguments.
                If oNodeData.GetSymbolDetailsByDrawingName(strDatabasePath, str(0), strPath, strSymbolType, strComponentType, strMsg) = False Then Exit Sub
                oNodeData = Nothing
                ' A missing component type only raises a warning; insertion still goes ahead with
                ' an empty ComponentType.
                If strComponentType = "" Then
                    MsgBox(resManager.GetString("ComponentTypeIsNotSpecifiedForTheSelectedSymbol"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                End If
                Dim strDrawingFolder As String

                ' Produces <library>\<Path>\<Path>dwg. For example, Path "Valves" gives
                ' "...\Valves\Valvesdwg", with no dot before "dwg".
                strDrawingFolder = strDrawingFolderPath & "\" & strPath & "\" & strPath & "dwg"

                oSymbol.DrawingFolderPath = strDrawingFolder
                oSymbol.DrawingName = strDrawingName
                oSymbol.ComponentType = strComponentType
                oSymbol.AskInsertionPoint = AskForSymbolInsertionPoint

                oSymbol.DataLibrary = strDatabaseListName
                oSymbol.SymbolType = strSymbolType
                ' The command runs in replace mode in two cases. The first is when
                ' TextSymbolReplace holds the old item ID, which is carried over with its assembly
                ' ID. The second is when IsReplaceIncludedInPartList is the string "False", which
                ' clears the item ID.
                Dim isReplaceSymbol As Boolean = False
                If TextSymbolReplace <> String.Empty Then
                    oSymbol.ItemID = TextSymbolReplace
                    oSymbol.AssemblyID = AcceIDSymbolReplace
                    isReplaceSymbol = True
                ElseIf IsReplaceIncludedInPartList = "False" Then
                    oSymbol.ItemID = ""
                    isReplaceSymbol = True
                End If
                ' A replacement is placed at the old symbol's stored position; a fresh insert uses
                ' SymbolInsertionPoint.
                If isReplaceSymbol = True Then
                    oSymbol.InsertPointX = oldPosition.X
                    oSymbol.InsertPointY = oldPosition.Y
                    oSymbol.InsertPointZ = oldPosition.Z
                Else
                    oSymbol.InsertPointX = SymbolInsertionPoint.X
                    oSymbol.InsertPointY = SymbolInsertionPoint.Y
                    oSymbol.InsertPointZ = SymbolInsertionPoint.Z
                End If
                ' A model code is passed to the inserter only for local component data. For online
                ' data the properties are fetched and written after insertion instead.
                If IsLocalComponentData Then
                    oSymbol.ModelCode = SelectedModelCode
                Else
                    oSymbol.ModelCode = String.Empty
                End If

                ' Read before insertion because DrawingUnit and AutomaticNumbering are needed in
                ' the property and numbering steps further down.
                DrawingSettings = HyDrawCAD2021_Utility.CUtility.ReadData(oActiveDocument)

                Dim isEntitiesExploded As Boolean = False

                If isReplaceSymbol Then

                    ' If the replace insert fails, the part-list flag is reset to "True" so the
                    ' next run is not treated as a replacement, and the command ends without a
                    ' commit.
                    If oSymbol.InsertSymbol(oObjID, strMsg, isReplaceSymbol, ReplaceSymbolObjectId) = False Then
                        If IsReplaceIncludedInPartList = "False" Then IsReplaceIncludedInPartList = "True"
                        Exit Sub
                    End If

                    Dim oblockRef As BlockReference
                    ' The old block is opened for read and then upgraded. Its balloons are deleted
                    ' before the block itself is erased, all in oTrans, so nothing is final until
                    ' Commit.
                    oblockRef = oTrans.GetObject(ReplaceSymbolObjectId, OpenMode.ForRead)
                    oblockRef.UpgradeOpen()
                    oSymbolProperty.DeleteAllBalloons(oTrans, oblockRef)
                    oblockRef.Erase()
                    ' The assembly ID is copied to the new symbol only when the old one was not
                    ' blank.
                    If AcceIDSymbolReplace.Trim <> "" Then
                        oSymbolProperty.UpadateAssemblyID(oObjID, AcceIDSymbolReplace)
                    End If


                    ' Connections are rebuilt only when polylines were recorded for the replaced
                    ' symbol. oReplacedSymbol is set before the call that uses it.
                    If Me.polyLineList.Count > 0 Then
                        oReplacedSymbol = True
                        ConnectionReCreation(oTrans, oObjID)
                    End If

                    chkReplaceByModel.Checked = False
                Else
                    ' An empty library mode or "SUBSYSTEM" (in any case) inserts a single block.
                    ' Any other mode inserts the symbol as exploded entities.
                    Dim strLibraryMode As String = GetLibraryModeInEdit()
                    If strLibraryMode = "" Or strLibraryMode.ToUpper.Equals("SUBSYSTEM") Then
                        If IsLocalComponentData Then
                            ' The third argument is False for local component data and True
                            ' otherwise. A failure shows the message, and the code below still
                            ' runs.
                            If oSymbol.InsertSymbol(oObjID, strMsg, False) = False Then

                                MsgBox(strMsg, MsgBoxStyle.OkOnly, MsgCaption)
                            End If
                        Else
                            If oSymbol.InsertSymbol(oObjID, strMsg, True) = False Then
                                MsgBox(strMsg, MsgBoxStyle.OkOnly, MsgCaption)
                            End If
                        End If
                    Else
                        If oSymbol.InsertExplodedSymbol(oObjID, strMsg, True) = False Then
                            MsgBox(strMsg, MsgBoxStyle.OkOnly, MsgCaption)
                        End If
                        ' Set even when the exploded insert reports a failure, so the
                        ' single-entity processing below is skipped in both outcomes.
                        isEntitiesExploded = True

                        SetSymbolColorPerSetting()

                    End If

                End If
                ' Only a block insert leaves one entity at oObjID to attach properties to,
                ' renumber, select and recolour.
                If isEntitiesExploded = False Then

                    Dim oEntity As Entity
                    Dim intAssignItemID As Integer = 0

                    ' oObjID must now refer to the inserted block; if it does not, GetObject
                    ' raises an AutoCAD exception, which the outer Catch turns into an Abort.
                    oEntity = oTrans.GetObject(oObjID, OpenMode.ForRead)
                    Dim oProgressDownload As HyDrawCAD_CommonFunction.CCommand = Nothing
                    ' This inner Try catches every System.Exception, hides the status message and
                    ' shows the error. A failed download or property write therefore does not abort the
                    ' transaction, and the inserted symbol is still committed.
                    Try
                        ' Online data only: model properties are downloaded for SelectedModelCode
                        ' in metric units while a status message is shown.
                        If Not IsLocalComponentData Then
                            oProgressDownload = New HyDrawCAD_CommonFunction.CCommand

                            oProgressDownload.ShowStatusMessage(resManager.GetString("DownloadingModelProperties"))
                            Dim oHydrawComponent As New HyDrawComponentDataService()
                            Dim ModelDatas As ModelData = Nothing
                            ModelDatas = oHydrawComponent.GetModelProperties(HyDrawLicenceSerialNo, (SelectedModelCode),
                                                                             HyDrawSystem.Utilities.EnumUnitType.Metric,
                                                                             IsUserOnlineData)
                            If ModelDatas IsNot Nothing Then
                                ' Converts the downloaded values from metric to the drawing's unit
                                ' before any of them is stored on the entity.
                                ChangePropValueToCurrentUnit(ModelDatas, DrawingSettings.DrawingUnit)
                                oSymbolProperty = New SymbolProperty(oActiveDocument)
                                Dim linkedDocs As LinkedData = Nothing
                                linkedDocs = oHydrawComponent.GetLnkedDocs(HyDrawLicenceSerialNo, (SelectedModelCode), IsUserOnlineData)

                                Dim Propertys As Properties = Nothing
                                Propertys = oSymbolProperty.ReadSymbolProperties(oEntity, "ModelData")
                                ' Existing properties get their values overwritten. A missing
                                ' property is appended with SortKey set to its index; for example,
                                ' item 3 "Pressure" gets SortKey 3. MODELCODEID (case-insensitive)
                                ' is never added as a new entry.
                                For i As Integer = 0 To ModelDatas.Count - 1

                                    If Propertys.PropertyExists(ModelDatas.Item(i).InternalName) Then
                                        Propertys.Item(ModelDatas.Item(i).InternalName).Value = ModelDatas.Item(i).Value
                                    ElseIf ModelDatas.Item(i).InternalName.ToUpper <> "MODELCODEID" Then
                                        Dim oPropertySpec As New PropertySpec
                                        oPropertySpec.InternalName = ModelDatas.Item(i).InternalName
                                        oPropertySpec.Name = ModelDatas.Item(i).Name
                                        oPropertySpec.Datatype = ModelDatas.Item(i).Datatype
                                        oPropertySpec.Value = ModelDatas.Item(i).Value
                                        oPropertySpec.SortKey = i
                                        Propertys.AddProperty(oPropertySpec)
                                        oPropertySpec = Nothing
                                    End If
                                Next
                                ' Saved under the same "ModelData" key they were read from,
                                ' followed by the linked documents from the service.
                                oSymbolProperty.SaveSymbolProperties(oEntity, Propertys, "ModelData")
                                oSymbolProperty.SavelinkedData(oEntity, linkedDocs)
                                Dim oComponent As Component
                                oComponent = New Component
                                ' The component is read back after saving so that the display
                                ' property values are refreshed from the newly written data.
                                oSymbolProperty.ReadData(oEntity, oComponent)

                                oSymbolProperty.UpdateAllDisplayPropertyValue(oComponent, oObjID)
                                ' Flip and rotation are applied after the properties are written.
                                ' The branch without model data applies them too.
                                oSymbol.CAD2021FlipRotate(oSymbol.flipHorz, oSymbol.flipVert, oSymbol.angleR, oTrans, oEntity, oEntity.ObjectId)
                                If isReplaceSymbol = True Then

                                    ' With automatic numbering on, a replacement passes the old
                                    ' item ID and the old block's handle value as a decimal
                                    ' string; a fresh insert passes empty strings.
                                    If DrawingSettings.AutomaticNumbering Then HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, TextSymbolReplace, ReplaceSymbolObjectId.Handle.Value.ToString)
                                Else
                                    If DrawingSettings.AutomaticNumbering Then HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, "", "")
                                End If
                                oComponent = Nothing
                            Else
                                oSymbol.CAD2021FlipRotate(oSymbol.flipHorz, oSymbol.flipVert, oSymbol.angleR, oTrans, oEntity, oEntity.ObjectId)
                                ' When no model data came back, an item ID is assigned only if the
                                ' search criteria or their DisplayProperty is missing, and this
                                ' assignment does not depend on AutomaticNumbering.
                                If SearchCriteriaSettings Is Nothing Then
                                    MsgBox(resManager.GetString("SearchCriteriaInHydrawOptionsIsBlank"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                                    HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, "", "")
                                Else
                                    If SearchCriteriaSettings.DisplayProperty Is Nothing Then
                                        MsgBox(resManager.GetString("SearchCriteriaInHydrawOptionsIsBlank"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                                        HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, "", "")
                                    End If
                                End If
                            End If
                            oHydrawComponent = Nothing
                            ' Hides the status message on the success path; the Catch block hides
                            ' it when any step after its creation throws.
                            oProgressDownload.HideStausMessage()
                            oProgressDownload = Nothing
                        Else
                            ' Local data skips the download entirely and applies the same
                            ' search-criteria rule for item ID assignment.
                            If SearchCriteriaSettings Is Nothing Then
                                MsgBox(resManager.GetString("SearchCriteriaInHydrawOptionsIsBlank"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                                HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, "", "")
                            Else
                                If SearchCriteriaSettings.DisplayProperty Is Nothing Then
                                    MsgBox(resManager.GetString("SearchCriteriaInHydrawOptionsIsBlank"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                                    HyDrawObjectsManager.AssignItemID(oEntity.ObjectId, "", "")
                                End If
                            End If
                        End If
                    Catch ex As System.Exception
                        If Not oProgressDownload Is Nothing Then
                            oProgressDownload.HideStausMessage()
                            oProgressDownload = Nothing
                        End If
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgCaption)
                    End Try

                    ' After a replacement, stacking and orientation are adjusted to the new
                    ' object. If the replace came from the part-list flag, the flag is written to
                    ' the new symbol and then reset to "True" for later runs.
                    If isReplaceSymbol = True Then
                        AdjustStackAfterRelaceSymbol(oObjID, oTrans)
                        GetDWGOrientationForReplace(oTrans, oObjID)
                        If IsReplaceIncludedInPartList = "False" Then
                            oSymbolProperty.SetIncludeInPartList(oObjID, IsReplaceIncludedInPartList)
                            IsReplaceIncludedInPartList = "True"
                        End If

                    End If
                    ' Selection and colour are applied to both fresh and replaced symbols, but not
                    ' to exploded inserts.
                    SelectSymbol(oObjID, oTrans)
                    SetSymbolColorPerSetting(oObjID)
                End If

            End If
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
            oSymbol = Nothing
        End Try
        ' Runs after the transaction has closed. It selects objects crossing the area of oObjID
        ' and regenerates them so the display shows the new symbol.
        Dim oFunction As New CCommand(oActiveDocument)
        Dim ObjectIdCol As ObjectIdCollection

        ' ----- added for updating view -----
        ObjectIdCol = oFunction.SelectPolygonCrossing(oObjID)
        RegenEntity(ObjectIdCol)

        ' ----- end ------
        oFunction = Nothing
    End Sub


    ''' <summary>
    ''' The model-family and model-code menu items act as a pair: the other item is unchecked and
    ''' the search is rerun with null sender and arguments.
    ''' </summary>
    Private Sub toolStripMenuItem1_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ModelFamilyToolStripMenu.Click
        ModelCodeToolStripMenu.Checked = False
        BtnSearch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Mirror of the model-family handler: unchecks the model-family item and reruns the search.
    ''' </summary>
    Private Sub toolStripMenuItem2_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles ModelCodeToolStripMenu.Click
        ModelFamilyToolStripMenu.Checked = False
        BtnSearch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shared by the context menu item and the search button. It drills from the selected base
    ''' model down to its model list, and needs at least one selected row.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) _
        Handles SearchCompModelCodeToolStripMenu.Click, BtnSearchModelCode.Click
        If DGVBaseModels.SelectedRows.Count < 1 Then Exit Sub
        LblHelp.Text = resManager.GetString("PopulatingModelList")
        ' Keeps a copy of the current base search results in ModelFamilyTable before the grid is
        ' repopulated.
        ModelFamilyTable = BaseSearchDataTable.Copy
        Dim oCompData As New ComponentData
        Dim CompType As Integer()
        ' One-element arrays built from the first selected row's component type ID and
        ' manufacturer. Cell 0 supplies the model code that the search matches.
        CompType = {DGVBaseModels.SelectedRows(0).Cells("componenttypeid").Value}
        Dim Manufacturers As String()
        Manufacturers = {DGVBaseModels.SelectedRows(0).Cells("Manufacturer").Value}
        Dim selectedIndex As Integer = DGVBaseModels.SelectedRows(0).Index
        Dim ModelCode As String = DGVBaseModels.SelectedRows(0).Cells(0).Value
        PopulateBaseModels("Model Code", ModelCode, True, CompType, oCompData, Manufacturers, True)
        ' The row index is stored on PanelSearchResult.Tag only when PopulateBaseModels has left
        ' the help label showing InsertStatusMsg.
        If LblHelp.Text = InsertStatusMsg Then PanelSearchResult.Tag = selectedIndex
        If Not oCompData Is Nothing Then
            oCompData.Dispose()
            oCompData = Nothing
        End If
        ' The Back button is shown and tagged "Model" to mark the level the list was drilled down
        ' from.
        BtnBack.Visible = True
        BtnBack.Tag = "Model"

    End Sub

#Region "Text Box Textchanged Events"

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Parameter 1' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextParameter1_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles TextParameterTest.GotFocus
        LblHelp.Text = resManager.GetString("EnterPropertyValueOrRangeSeperatedByHyphenEG101015")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Parameter 2' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextParameter2_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("EnterPropertyValueOrRangeSeperatedByHyphenEG101015")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Parameter 3' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextParameter3_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("EnterPropertyValueOrRangeSeperatedByHyphenEG101015")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Parameter 4' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextParameter4_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("EnterPropertyValueOrRangeSeperatedByHyphenEG101015")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Parameter 5' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextParameter5_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("EnterPropertyValueOrRangeSeperatedByHyphenEG101015")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'ModelCode' Text Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub TextModelCode_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles TextModelCode.GotFocus
        ' The help text depends on the search mode. The part-number text is a fixed literal and is
        ' not taken from resManager.
        If IsModelCodeSearch Then
            LblHelp.Text = resManager.GetString("EnterModelCode")
        Else
            LblHelp.Text = "Enter part Number."
        End If
    End Sub

    '*********************************************************************************************
    '* Description:
    '* Status Bar shows Help Message after loosing the Mouse Cursor focus from control
    '* ModelCode 
    '**************************************************************************************************

    Private Sub TextModelCode_LostFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles TextModelCode.LostFocus
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Component Type' Combo Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub CombCompType_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles CombCompType.GotFocus
        LblHelp.Text = resManager.GetString("SelectComponentType")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* Status Bar shows Help Message after loosing the Mouse Cursor focus from control
    '* Component Type 
    '**************************************************************************************************

    Private Sub CombCompType_LostFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles CombCompType.LostFocus
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Manufacturer' Combo Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub CombManufacturer_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("SelectManufacturer")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* Status Bar shows Help Message after loosing the Mouse Cursor focus from control
    '* Manufacturer 
    '**************************************************************************************************

    Private Sub CombManufacturer_LostFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs)
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* On Mouse Cursor is over the 'Component Group' Combo Box . Show the Help Message in Status Bar
    '* in Tooltip Ballon
    '**************************************************************************************************

    Private Sub CombCompGroup_GotFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles CombCompGroup.GotFocus
        LblHelp.Text = resManager.GetString("SelectComponentGroup")
    End Sub

    '*********************************************************************************************
    '* Description:
    '* Status Bar shows Help Message after loosing the Mouse Cursor focus from control
    '* Component Group 
    '**************************************************************************************************

    Private Sub CombCompGroup_LostFocus(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles CombCompGroup.LostFocus
        LblHelp.Text = resManager.GetString("SpecifySearchCriteriaAndClickSearch")
    End Sub




#End Region


    '*********************************************************************************************
    '* Description:
    '* It handles the Picture Box 'down - arrow key' Click Event
    '  
    '* Input Arguments:- 1) Sender :- Object as Object which raises the event.
    '*                   2) e      :- An EventArgs that contains no event data
    '*
    '* Return Type    :- void  
    '**************************************************************************************************

    Private Sub PictureBoxExpand_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles PictureBoxExpand.Click
        ' Shows the port configuration panel with its clear controls, swaps the arrow icons and
        ' records the visible state in My.Settings.ConfigPortvisible.
        PanelConfigurePort.Visible = True
        ChkClearData.Visible = True
        butPortDataclear.Visible = True
        LblHelp.Text = InsertStatusMsg
        PictureBoxExpand.Visible = False
        PictureBoxCollapse.Visible = True
        My.Settings.ConfigPortvisible = True
    End Sub

    '*********************************************************************************************
    '* Description:
    '* It handles the Picture Box 'Up - arrow key' Click Event
    '  
    '* Input Arguments:- 1) Sender :- Object as Object which raises the event.
    '*                   2) e      :- An EventArgs that contains no event data
    '*
    '* Return Type    :- void  
    '**************************************************************************************************

    Private Sub PictureBoxCollapse_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles PictureBoxCollapse.Click
        ' Reverse of expand: hides the panel and its clear controls, swaps the icons back and
        ' records False in the setting.
        PanelConfigurePort.Visible = False
        butPortDataclear.Visible = False
        ChkClearData.Visible = False
        LblHelp.Text = InsertStatusMsg
        PictureBoxCollapse.Visible = False
        PictureBoxExpand.Visible = True
        My.Settings.ConfigPortvisible = False
    End Sub


    '*********************************************************************************************
    '* Description:
    '* On Key Press Event of Keyboard it handles the 'Tab' and 'Enter' Keys
    '* Input Arguments:- 1) Sender :- Object as Object which raises the event.
    '                    2) e      :- A KeyPressEventArgs that contains the event data
    '*
    '* Return Type    :- void 
    '**************************************************************************************************

    Private Sub HyDrawPropManager_KeyDown(
        ByVal sender As Object,
        ByVal e As KeyEventArgs) _
    Handles Me.KeyDown
        ' Stores the key code because KeyPressEventArgs carries only a character; the KeyPress
        ' handler reads KeyPressed to tell Tab apart from Enter.
        KeyPressed = e.KeyCode
    End Sub

    Private Sub HyDrawPropManager_KeyPress(
   ByVal sender As Object,
   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
Handles Me.KeyPress
        ' On Tab, focus moves to the next control and the key is marked handled so the character
        ' is not processed again.
        If KeyPressed = Keys.Tab Then
            Me.ProcessTabKey(True)
            e.Handled = True
        ElseIf KeyPressed = Keys.Enter Then
            If TabControl1.SelectedIndex = 2 Then
            End If
        End If
    End Sub

    '*********************************************************************************************
    '* Description:
    '* It handles the Propert Manager Resize Event.
    '* Hide the Combo PortType and Combo PortSize when Propert Manager is Resize  
    '*      
    '* Input Arguments:- 1) Sender :- Object as Object which raises the event.
    '                    2) e      :- EventArgs that contains the event data
    '*
    '* Return Type    :- void 
    '**************************************************************************************************

    Private Sub HyDrawPropManager_Resize(
   ByVal sender As System.Object,
   ByVal e As System.EventArgs) _
Handles Me.Resize
        ' Ignored until initialization has finished. After that, any resize hides the port size
        ' and type combo boxes and repaints.
        If isInitialize = False Then Exit Sub

        ComboPortSize.Visible = False
        ComboPortType.Visible = False

        Me.Refresh()
    End Sub

    Private Sub LblParameter1_TextChanged(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles LblParameterTest.TextChanged
        ' The parameter box is cleared in both cases. It is disabled when the label shows the
        ' localized "None" text, and is otherwise enabled and given focus.
        If isInitialize = False Then Exit Sub
        If LblParameterTest.Text = resManager.GetString("None") Then
            TextParameterTest.Text = String.Empty
            TextParameterTest.Enabled = False
            TextParameterTest.Text = String.Empty


        Else
            TextParameterTest.Enabled = True
            TextParameterTest.Focus()
            TextParameterTest.Text = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Same lookup as GetDatabaseNamebyLibraryName, except that it stores the matched symbol
    ''' library path in SubSystemLibPath instead of symbolLibPath. With no match it returns empty
    ''' strings and leaves SubSystemLibPath unchanged.
    ''' </summary>
    Private Shared Function GetDatabaseNamebyLibraryNameSubSystem(
   ByVal LibraryName As String,
   ByRef DataLibrary As String,
   ByRef DatabasePath As String
   ) As String
        Dim strDatabaseName As String
        strDatabaseName = ""
        Dim intTempCount As Int16
        Dim strLibraryName As String
        strLibraryName = ""
        Dim strDatabasePath As String
        strDatabasePath = ""

        ' oLibList is indexed from 1 through getCount inclusive; the first case-insensitive name
        ' match wins and ends the loop.
        For intTempCount = 1 To oLibList.getCount
            If UCase(LibraryName) = UCase(oLibList.GetLibraryName(intTempCount)) Then
                strDatabaseName = oLibList.GetDataBaseName(intTempCount)
                strLibraryName = oLibList.GetLibraryName(intTempCount)
                strDatabasePath = oLibList.GetDataBasePath(intTempCount)
                SubSystemLibPath = oLibList.GetSymbolLibraryPath(intTempCount)
                Exit For
            End If
        Next

        GetDatabaseNamebyLibraryNameSubSystem = strDatabaseName
        DataLibrary = strLibraryName
        DatabasePath = strDatabasePath
        If Err.Number() <> 0 Then
            Err.Clear()
        End If
    End Function
    '*********************************************************************************************
    '* Description:
    '* It returns the Database Name according to Library Name parameter 
    '*      
    '* Input Arguments:   a)LibraryName :- String variable passed in via the Function call 
    '
    '* Output Arguments:  a)DataLibrary :- String variable which conatin the Library Name 
    '*
    '* Return Type     :- A string value which contains the Database Name of the passed in Library
    '*                    Name . If database name not found return nothing.
    '**************************************************************************************************

    Public Shared Function GetDatabaseNamebyLibraryName(
   ByVal LibraryName As String,
   ByRef DataLibrary As String,
   ByRef DatabasePath As String
   ) As String
        Dim strDatabaseName As String
        strDatabaseName = String.Empty
        Dim intTempCount As Int16
        Dim strLibraryName As String
        strLibraryName = ""
        Dim strDatabasePath As String
        strDatabasePath = ""

        ' Walks oLibList from 1 through getCount. The first case-insensitive match fills the
        ' database name, library name and relative database path, and sets the shared
        ' symbolLibPath that InsertSymbolSearch uses to build the drawing folder.
        For intTempCount = 1 To oLibList.getCount
            If UCase(LibraryName) = UCase(oLibList.GetLibraryName(intTempCount)) Then
                strDatabaseName = oLibList.GetDataBaseName(intTempCount)
                strLibraryName = oLibList.GetLibraryName(intTempCount)
                strDatabasePath = oLibList.GetDataBasePath(intTempCount)
                symbolLibPath = oLibList.GetSymbolLibraryPath(intTempCount)
                Exit For
            End If
        Next

        ' With no match, all three results are empty strings and symbolLibPath keeps whatever an
        ' earlier lookup left in it.
        GetDatabaseNamebyLibraryName = strDatabaseName
        DataLibrary = strLibraryName
        DatabasePath = strDatabasePath
        If Err.Number() <> 0 Then
            Err.Clear()
        End If

    End Function
    ''' <summary>
    ''' Returns oLibList's child-library flag for the first library whose name matches
    ''' case-insensitively. The function is typed String, so the no-match result False comes back as
    ''' "False".
    ''' </summary>
    Private Shared Function isChildLibrary(
    ByVal LibraryName As String) As String
        Dim intTempCount As Integer

        For intTempCount = 1 To oLibList.getCount
            If UCase(LibraryName) = UCase(oLibList.GetLibraryName(intTempCount)) Then

                Return oLibList.isChildLibrary(intTempCount)
            End If
        Next
        Return False
    End Function

    '*********************************************************************************************
    '* Description:
    '* It returns the Database Name according to Symbol Folder Name parameter 
    '*      
    '* Input Arguments:   a)SymbolFolderName :- String variable passed in via the Function call 
    '
    '* Output Arguments:  a)DataLibrary :- String variable which conatin the Library Name 
    '*
    '* Return Type     :- A string value which contains the Database Name of the passed in Symbol
    '*                    Folder Name . If database name not found return nothing.
    '**************************************************************************************************

    Private Function GetDatabaseNamebySymbolFolderName(
   ByVal SymbolFolderName As String,
   ByRef DataLibrary As String,
   ByRef DatabasePath As String
   ) As String
        Dim strDatabaseName As String
        strDatabaseName = String.Empty
        Dim intTempCount As Int16
        Dim strLibraryName As String
        strLibraryName = ""
        Dim strDatabasePath As String
        strDatabasePath = ""

        ' Matches on the symbol library path rather than on the library name, again
        ' case-insensitively with the first match winning. It also sets the shared symbolLibPath.
        For intTempCount = 1 To oLibList.getCount
            If UCase(SymbolFolderName) = UCase(oLibList.GetSymbolLibraryPath(intTempCount)) Then
                strDatabaseName = oLibList.GetDataBaseName(intTempCount)
                strLibraryName = oLibList.GetLibraryName(intTempCount)
                strDatabasePath = oLibList.GetDataBasePath(intTempCount)
                symbolLibPath = oLibList.GetSymbolLibraryPath(intTempCount)
                Exit For
            End If
        Next

        GetDatabaseNamebySymbolFolderName = strDatabaseName
        DataLibrary = strLibraryName
        DatabasePath = strDatabasePath

    End Function

    ''' <summary>
    ''' Opens the symbol library database at strDatabasePath, queries it by drawing name and
    ''' disposes it straight after the query. It returns True in every case, including when the
    ''' query yields Nothing, in which case the ByRef outputs are left as passed in.
    ''' </summary>
    Public Function GetSymbolDetailsByDrawingName(ByVal strDatabasePath As String,
                                            ByVal strDrawingName As String,
                                            ByRef strPath As String,
                                            ByRef strSymbolType As String,
                                            ByRef strComponentType As String,
                                            ByRef strMsg As String) As Boolean

        Dim oSymbolLibraryData As SymbolLibraryData
        oSymbolLibraryData = New SymbolLibraryData(strDatabasePath)

        Dim dt As DataTable = oSymbolLibraryData.GetSymbolDetailsByDrawingName(strDrawingName)

        If Not oSymbolLibraryData Is Nothing Then
            oSymbolLibraryData.Dispose()
            oSymbolLibraryData = Nothing
        End If
        If dt Is Nothing Then

        Else
            Dim oHyDrawData As New HyDrawCAD_DataInterface.HyDrawGenData()
            Dim oComponentData As New ComponentData
            ' Each row overwrites all three outputs, so with two matching rows the second row's
            ' values are the ones returned. With zero rows the outputs stay unchanged.
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Each column is read in its own Try, so a missing or unconvertible Path,
                ' ApplicationID or ComponentTypeID blanks only that output and leaves the others
                ' intact.
                Try
                    strPath = dt.Rows(i)("Path")
                Catch ex As System.Exception
                    strPath = ""
                End Try
                Try
                    ' The application ID is turned into its application name, which
                    ' InsertSymbolSearch then uses as the symbol type.
                    strSymbolType = oHyDrawData.GetApplicationName(dt.Rows(i)("ApplicationID"))
                Catch ex As System.Exception
                    strSymbolType = ""
                End Try
                Try
                    strComponentType = oComponentData.GetCompTypeFromCompTypeID(dt.Rows(i)("ComponentTypeID"))
                Catch ex As System.Exception
                    strComponentType = ""
                End Try
            Next
            If Not oComponentData Is Nothing Then
                oComponentData.Dispose()
                oComponentData = Nothing
            End If
            If Not oHyDrawData Is Nothing Then
                oHyDrawData.Dispose()
                oHyDrawData = Nothing
            End If
        End If
        Return True

    End Function
    ''' <summary>
    ''' Creates and loads the search criteria only once; later calls do nothing while
    ''' SearchCriteriaSettings is not Nothing. The insert command checks that same field before it
    ''' assigns item IDs.
    ''' </summary>
    Private Sub ReadSearchCriteria()
        If SearchCriteriaSettings Is Nothing Then
            SearchCriteriaSettings = New HyDrawCAD_Settings.SearchCriteria
            ReadSearchCriteriaXmlFile(SearchCriteriaSettings)
        End If

    End Sub

End Class
