' Defines the drawing program's commands, each registered with CommandMethod. Most commands create
' one helper object, call one method on it and drop the reference. The symbol-editing commands
' share one flow: set the acdoc field to the active document, filter the pre-selected objects
' through getActiveSelection, highlight the target, call the edit routine, then unhighlight.
' Highlight, UnHighlight, AddXData and AddXDataApp all lock and use acdoc, so a command must set
' that field before calling them. The two purge commands empty a stored Xrecord and strip one
' application's XData from every symbol, all in one outer transaction.
#Region "NameSpaces"
Imports System.Data.OleDb
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports VestLocalization
Imports HyDrawCAD_CommonFunction
#End Region

''' <summary>
''' Every command is an instance method, so the class keeps one acdoc field across calls; commands
''' that run with CommandFlags.Session lock the document themselves through the helpers below before
''' they write.
''' </summary>
Public Class HyDrawCommands
#Region "Declarations"
    ''' <summary>
    ''' Document that the helper methods lock and read; commands reassign it at their start, and
    ''' getActiveSelection only fills it when it is still Nothing, so a helper called without that
    ''' step can work on an earlier document.
    ''' </summary>
    Dim acdoc As Document
    ''' <summary>
    ''' Message box caption used only by FPTSubscriptionInfo's subscription messages.
    ''' </summary>
    Const FPtMsgCaption As String = "ComponentData.example Data Service"
    ''' <summary>
    ''' Caption for all other message boxes, including error reports from the web-page, manual and
    ''' purge commands.
    ''' </summary>
    Const HyDrawMsgCaption As String = "HyDraw CAD900"
    Dim oConn As OleDbConnection
#End Region

    <CommandMethod("FPTGetStock")>
    Sub FPTGetStock()

    End Sub
    ''' <summary>
    ''' Opens the settings form at its ERP data section; unlike ShowOptions and
    ''' ConfigureConnectionLine, an OK result does not refresh the ribbon.
    ''' </summary>
    <CommandMethod("ERPSetting")>
    Public Sub ERPSetting()
        Dim st As New HyDrawCAD_Settings.CSettings
        If st.showOptions(ESettingFormSection.ERPDataSetting) = Windows.Forms.DialogResult.OK Then

        End If
        st = Nothing
    End Sub
    <CommandMethod("ERPInterface")>
    Public Sub ERPInterface()
        ' RefreshERPproperties does all the work; nothing here catches its exceptions.
        Dim eRP As New HyDrawCAD_ERPInterface.clsERPInterface
        eRP.RefreshERPproperties()
        eRP = Nothing
    End Sub
    <CommandMethod("CC1")>
    Public Sub CustomCommand1()
        ' Show opens the form modelessly, so the command returns at once; setting the local to
        ' Nothing does not close the form.
        Dim fqmset As New FQMSettings
        fqmset.Show()
        fqmset = Nothing
    End Sub
    <CommandMethod("CC2")>
    Public Sub CustomCommand2()

    End Sub
    <CommandMethod("CC3")>
    Public Sub CustomCommand3()
        ' Same pattern as the other web-page commands: ResManager supplies the localized error
        ' prefix, and any exception from the shell launch is shown with its message.
        Dim resMan As ResManager = New ResManager
        Try

            Process.Start("https://www.blockdesign-partner.example/")
        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInWebPage") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try
    End Sub
    <CommandMethod("CC4")>
    Public Sub CustomCommand4()
        ' ShowDialog blocks until the about form closes, unlike CustomCommand1's modeless form.
        Dim m_ralvoVik As New FAbout_ralvoVik
        m_ralvoVik.ShowDialog()
        m_ralvoVik = Nothing
    End Sub
    <CommandMethod("CC5")>
    Public Sub CustomCommand5()

    End Sub
    <CommandMethod("FPTCC1")>
    Public Sub FPTCustomCommand1()

    End Sub
    <CommandMethod("FPTCC2")>
    Public Sub FPTCustomCommand2()

    End Sub
    <CommandMethod("FPTCC3")>
    Public Sub FPTCustomCommand3()

    End Sub

    ''' <summary>
    ''' Removes stored data in two stages inside one outer transaction: first the CalneVelProperties
    ''' Xrecord in the named objects dictionary's extension dictionary is emptied, then every symbol
    ''' block reference carrying QMProperties XData loses that XData.
    ''' </summary>
    <CommandMethod("ralvoVikPurgeData")>
    Public Sub ralvoVikPurgePriceData()
        ' acdoc must be set here because AddXData, called in the loop below, locks and opens
        ' transactions on it.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim ResMan As New ResManager
        Try
            ' Key of the Xrecord under the named objects dictionary's extension dictionary.
            Dim strDictName As String = "CalneVelProperties"
            ' Registered application name of the XData group removed from each symbol.
            Dim strXDataName As String = "QMProperties"




            ' Nothing is changed unless the user clicks OK; Cancel ends the command silently.
            If MsgBox("ralvoVikManifolds data will be permanently deleted." & Environment.NewLine & _
               "Click OK to continue." & Environment.NewLine, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Purge ralvoVikManifolds Data") = MsgBoxResult.Ok Then

                ' All reads and the Xrecord change happen in this transaction; AddXData's own
                ' transactions start while it is open and therefore nest inside it.
                Using trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
                    Try
                        ' The named objects dictionary is opened for write because its extension
                        ' dictionary is reached through it.
                        Dim objId As ObjectId = acdoc.Database.NamedObjectsDictionaryId
                        Dim obj As DBObject = objId.GetObject(OpenMode.ForWrite)
                        Dim EextensionDictId As ObjectId = obj.ExtensionDictionary
                        ' A drawing whose named objects dictionary has no extension dictionary
                        ' skips the Xrecord step and goes straight to the symbols.
                        If EextensionDictId.IsNull = False Then
                            ' The CalneVelProperties Xrecord is kept, but its data is replaced
                            ' by an empty buffer, so later readers find the entry with no
                            ' values.
                            Dim ExtensionDict As DBDictionary = CType(obj.ExtensionDictionary.GetObject(OpenMode.ForWrite), DBDictionary)
                            ' GetAt throws an AutoCAD exception when the key is absent, which the
                            ' inner Catch turns into an abort and a message, so no symbol is
                            ' changed in that case.
                            Dim DictId As ObjectId = ExtensionDict.GetAt(strDictName)
                            Dim DictEntry As Xrecord = DictId.GetObject(OpenMode.ForWrite)
                            Dim QMDictResult As ResultBuffer = DictEntry.Data
                            ' An Xrecord whose Data is already Nothing is left as it is.
                            If Not QMDictResult Is Nothing Then
                                DictEntry.Data = New ResultBuffer
                            End If
                        End If
                        ' Gathers every symbol in the drawing; the four True flags are passed
                        ' through to CCommand unchanged.
                        Dim SecectedObject As ObjectIdCollection = CCommand.SelectAllSymbols(acdoc, True, True, True, True)
                        ' A Nothing result ends the command before the commit and without the
                        ' success message.
                        If SecectedObject Is Nothing = True Then Exit Sub
                        If SecectedObject.Count > 0 Then


                            For Each item As ObjectId In SecectedObject
                                Dim ent As Entity


                                Dim objectid As ObjectId = item
                                ' Opened for read first so that only entities that actually carry
                                ' the XData are upgraded.
                                ent = trans.GetObject(objectid, OpenMode.ForRead)


                                If TypeOf ent Is BlockReference Then
                                    Dim qProp As ResultBuffer
                                    ' Returns Nothing when the entity has no XData under
                                    ' strXDataName, which leaves that entity untouched.
                                    qProp = ent.GetXDataForApplication(strXDataName)
                                    If Not qProp Is Nothing Then

                                        ' Upgrades the entity to write in the outer transaction
                                        ' before AddXData opens the same id again inside its
                                        ' nested transaction.
                                        ent.UpgradeOpen()


                                        ' A buffer holding only the 1001 application-name group,
                                        ' when assigned as XData, removes that application's XData
                                        ' from the entity while leaving other applications' groups
                                        ' in place.
                                        qProp = New ResultBuffer
                                        qProp.Add(New TypedValue(1001, strXDataName))
                                        ' AddXData takes the first value of this buffer as the
                                        ' application name, so the 1001 entry must stay first.
                                        AddXData(objectid, qProp)


                                        qProp = Nothing

                                    End If
                                End If
                            Next
                        End If
                        ' Commits the Xrecord change and, because they are nested inside this
                        ' transaction, the XData changes made by each AddXData call.
                        trans.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' Aborting the outer transaction also discards the XData changes that the
                        ' nested AddXData transactions had committed.
                        trans.Abort()
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
                        Exit Sub
                    End Try
                End Using

                ' Reached only after a successful commit, because both the abort path and the
                ' empty-selection path leave earlier.
                MsgBox("ralvoVikManifolds data deleted successfully.", MsgBoxStyle.Information, HyDrawMsgCaption)
            End If

        Catch ex As System.Exception

        Finally
            ResMan = Nothing
        End Try
    End Sub

    <CommandMethod("ConvertToHydraw", CommandFlags.Session)>
    Sub ConvertToHydraw()
        ' With CommandFlags.Session the command can run with no drawing open, so the conversion
        ' only starts when there is an active document.
        If Application.DocumentManager.MdiActiveDocument Is Nothing = False Then
            Dim m_Convert As New HyDrawCAD_ConvertToHydraw.ClsConvertToHydraw
            If m_Convert Is Nothing = True Then Exit Sub
            m_Convert.ConvertToHydraw()
            m_Convert = Nothing
        End If
    End Sub

    <CommandMethod("UserManual")>
    Sub HyDrawUserManual()
        Dim resMan As ResManager = New ResManager
        Try

            ' The manual is looked up one folder above the assembly's folder: with the assembly in
            ' C:\App\bin the path checked is C:\App\help\UserManual.pdf.
            Dim DirInfo As New DirectoryInfo(My.Application.Info.DirectoryPath)
            If File.Exists(DirInfo.Parent.FullName & "\help\UserManual.pdf") Then
                ' Process.Start hands the PDF to the program associated with that file type; a
                ' launch failure lands in the Catch below.
                Process.Start(DirInfo.Parent.FullName & "\help\UserManual.pdf")
            Else
                ' Missing file gives a localized notice rather than an exception.
                MsgBox(resMan.GetString("UserManualNotFound"), MsgBoxStyle.OkOnly, HyDrawMsgCaption)
            End If
            DirInfo = Nothing
        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInUserManual") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try
    End Sub
    <CommandMethod("LicenseInfo")>
    Public Sub ShowLicenseInformation()
        Dim licInfo As New FLicenseInfo

        ' ShowModalDialog shows the form as modal to the AutoCAD main window instead of a
        ' free-standing dialog.
        Application.ShowModalDialog(licInfo)
        licInfo = Nothing
    End Sub

    <CommandMethod("FPTContact")>
    Sub FPTContactInfo()
        Dim resMan As ResManager = New ResManager
        Try
            ' Launch failures are reported with the localized web-page error prefix.
            Process.Start("http://www.componentdata.example/Contact-Us.asp")

        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInWebPage") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try

    End Sub

    <CommandMethod("FPTDataSetting")>
    Sub FPTDataAcessSettings()
        ' Passed as the second argument of ManufacturerNames; kept as a constant so every call of
        ' this command uses the same value.
        Const Internet As Boolean = False

        ' The license object is used only to read the serial number and is dropped before the
        ' settings form opens.
        Dim licCheck As New HyDrawCAD900_LicenseCheck.CLicenseCheck
        Dim serialNumber As String = licCheck.LicenseSerialNumber
        licCheck = Nothing
        Try
            Dim setting As New HyDrawCAD_DataInterface.ManufacturerNames(serialNumber, Internet)
            setting.ShowSettingsOption()
            setting = Nothing
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    <CommandMethod("FPTCompData")>
    Public Sub FPTViewCompoentData()
        Dim resMan As ResManager = New ResManager
        Try
            Process.Start("http://www.componentdata.example/ComponentData.asp")

        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInWebPage") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks the online subscription for the installed license serial number and shows either the
    ''' subscription details or one of two localized messages.
    ''' </summary>
    <CommandMethod("FTPSubsInfo")>
    Sub FPTSubscriptionInfo()
        Dim resMan As New ResManager
        Try
            ' Read back after ValidateVESTOnlineDataUser together with msgRecieved, ValidFrom and
            ' expiryD, and used only when the check reports an invalid license.
            Dim LostCon As Boolean = False
            Dim licCheck As New HyDrawCAD900_LicenseCheck.CLicenseCheck
            Dim serialNumber As String = licCheck.LicenseSerialNumber
            licCheck = Nothing

            Dim validateUser As New HyDrawCAD_DataInterface.HyDrawComponentDataService
            Dim msgRecieved As Boolean = False

            Dim validLic As Boolean
            Dim expiryD As Date
            Dim ValidFrom As Date
            ' The returned Boolean decides validity, while msgRecieved, ValidFrom, expiryD and
            ' LostCon are read back from the variables passed in.
            validLic = validateUser.ValidateVESTOnlineDataUser(serialNumber, msgRecieved, ValidFrom, expiryD, LostCon)
            validateUser = Nothing
            ' When msgRecieved is True the command ends with nothing further shown from this
            ' method.
            If msgRecieved = True Then
                Exit Sub
            Else
                If validLic = True Then

                    Dim mUtility As New HyDrawCAD900_Utility.CUtility

                    ' Subscription dates, serial number and product version are passed to the
                    ' details form, which ShowModalDialog then displays.
                    Dim subsDetails As New HyDrawCAD_DataInterface.SubscriptionDetails(ValidFrom, expiryD, serialNumber, mUtility.ProductVersion)
                    Application.ShowModalDialog(subsDetails)
                    subsDetails = Nothing
                    mUtility = Nothing

                Else
                    ' Outcome for an invalid license depends on LostCon: False gives
                    ' NotSubscribed, True gives SubscriptionExpired; for example validLic False
                    ' with LostCon True shows SubscriptionExpired.
                    If LostCon = False Then
                        MsgBox(resMan.GetString("NotSubscribed"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                    Else
                        If LostCon = True Then
                            MsgBox(resMan.GetString("SubscriptionExpired"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                        End If
                    End If

                End If
            End If


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions reach this message; other exception types are not
            ' caught by this handler.
            MsgBox(resMan.GetString("FollowingErrorInAuthantication") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)
        Finally
            resMan = Nothing
        End Try
    End Sub
    <CommandMethod("FPTTerms")>
    Sub FPTTermsNConditions()
        Dim resMan As ResManager = New ResManager
        Try
            ' Launch failures are reported with the localized web-page error prefix.
            Process.Start("http://www.componentdata.example/Terms-and-Conditions-Disclaimer.asp")
        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInWebPage") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try

    End Sub


    <CommandMethod("DeleteCon")>
    Public Sub DeleteConnection()
    End Sub

    <CommandMethod("CreateStack")>
    Public Sub CreateStack()
        ' StackSymbols does all the work; this command neither sets acdoc nor reads the selection.
        Dim autoStack As New HyDrawCAD_AutoStack.AutoStack
        autoStack.StackSymbols()
        autoStack = Nothing
    End Sub

    <CommandMethod("Envelope")>
    Public Sub DrawEnvelope()
        ' DrawSmartEnvelope is called on a CCommand made with the parameterless constructor, not
        ' the document-taking one used by the editing commands.
        Dim commom As New HyDrawCAD_CommonFunction.CCommand
        commom.DrawSmartEnvelope()
        commom = Nothing


    End Sub

    <CommandMethod("ExportToMDTools")>
    Public Sub ExportToMDTools()
        Dim m_ExportMDTools As New HyDrawCAD_ExportToMDTools.ClsExportToMDTools
        m_ExportMDTools.LoadExportTOMDTools()
        m_ExportMDTools = Nothing
    End Sub
    ''' <summary>
    ''' Loads one fixed drawing file into a side database, inserts it into dwgdb as a block
    ''' definition named with a new GUID, and returns a BlockReference to it at the origin. The
    ''' reference is not appended to any space, so the caller must add it and register it with tr.
    ''' </summary>
    Private Shared Function InsertFile(ByVal oCount As Integer, ByVal dwgdb As Database, ByVal tr As Transaction) As BlockReference
        Dim ent As BlockReference
        ' The side database is created empty and with no document, so ReadDwgFile can fill it; the
        ' Using disposes it after the insert, which leaves only the copied definition in dwgdb.
        Using OpenDB As New Database(False, True)
            Dim blockTable As BlockTable = CType(tr.GetObject(dwgdb.BlockTableId, OpenMode.ForWrite, False), BlockTable)

            ' A fresh GUID string is used as the block name, so the Has check finds an existing
            ' block only if a block with that exact name is already present.
            Dim strBlock As String = Guid.NewGuid.ToString



            Dim strFileName As String = "C:\VEST\HyDraw Library 2015\Symbol Library\Hydraulic Symbols\Symbols\003\003dwg\00013003.dwg"
            Dim bloc As ObjectId
            If blockTable.Has(strBlock) = False Then
                If File.Exists(strFileName) Then
                    ' The file is opened with FileShare.Read, with code-page conversion allowed
                    ' and no password.
                    OpenDB.ReadDwgFile(strFileName, FileShare.Read, True, vbNullString)
                    ' Copies the whole side database into dwgdb as one block table record; its
                    ' ObjectId is kept so the record can be renamed right after.
                    bloc = dwgdb.Insert(String.Empty, OpenDB, True)
                    Dim blocTR As BlockTableRecord = CType(tr.GetObject(bloc, OpenMode.ForWrite, False, False), BlockTableRecord)
                    blocTR.Name = strBlock

                Else
                    ' oCount appears only in this message, which names the missing file and the
                    ' library item number.
                    Throw New System.Exception(String.Format("File {0} is not found for library item {1}", strFileName, oCount))
                End If
            Else
                bloc = blockTable(strBlock)

            End If

            Dim pnt As New Autodesk.AutoCAD.Geometry.Point3d(0.0, 0.0, 0.0)

            ' The reference is placed at the origin, has no scale or rotation set, and uses bloc
            ' from either branch above.
            ent = New BlockReference(pnt, bloc)

        End Using
        Return ent
    End Function

#Region "Settings"

    <CommandMethod("HyDrawOptions")>
    Public Sub ShowOptions()


        ' On OK the ribbon is rebuilt so changed options show up at once; any other result leaves
        ' it as it was.
        Dim st As New HyDrawCAD_Settings.CSettings
        If st.showOptions(ESettingFormSection.HydrawSettings) = Windows.Forms.DialogResult.OK Then
            Dim r As New clsRibbonMenu
            r.RefreshRibbonMenu()
            r = Nothing
        End If
        st = Nothing
    End Sub

    <CommandMethod("ConfigCon")>
    Public Sub ConfigureConnectionLine()
        Dim st As New HyDrawCAD_Settings.CSettings
        ' Same flow as ShowOptions, but the settings form opens at the connection line section.
        If st.showOptions(ESettingFormSection.ConnectionLineSetting) = Windows.Forms.DialogResult.OK Then
            Dim r As New clsRibbonMenu
            r.RefreshRibbonMenu()
            r = Nothing
        End If
        st = Nothing
    End Sub
#End Region


#Region "TitleBlock"
    <CommandMethod("InsertTitleBlock")>
    Public Sub InsertTitleBlock()
        ' Insertion and editing use separate instances of the same title block class; no state
        ' passes between the two commands here.
        Dim clsTitle As New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock
        clsTitle.ClsInsertTitleBlock()
        clsTitle = Nothing
    End Sub

    <CommandMethod("EditTitleBlock")>
    Public Sub EditTitleBlock()
        Dim clsTitle As New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock
        clsTitle.ClsEditTitleBlock()
        clsTitle = Nothing
    End Sub
#End Region

#Region "Unit Converter"

    <CommandMethod("HyDrawUnit")>
    Public Sub UnitConveter()
        Dim m_Unit As New HyDraw_UnitConverter.HyDrawUnit
        m_Unit.HyDrawUnit()
        m_Unit = Nothing
    End Sub

#End Region

#Region "Purge"
    <CommandMethod("PurgePrice")>
    Sub PurgePriceData()
        ' Price removal is handled entirely by RemovePriceInfo, unlike the two purge commands in
        ' this class that edit the drawing themselves.
        Dim m_Purge As New HyDrawCAD_RemovePrice.RemovePriceInfo
        m_Purge.RemovePriceInfo()
        m_Purge = Nothing
    End Sub


#End Region

#Region "Collate"

    <CommandMethod("CollateCADFiles")>
    Public Sub CollateCADFiles()
        ' Both collate commands create a new CollateDocuments each time, so nothing carries over
        ' from one run to the next.
        Dim m_Collate As New HyDrawCAD_Collate.CollateDocuments
        m_Collate.CollateCADFiles()
        m_Collate = Nothing
    End Sub

    <CommandMethod("CollateDocs")>
    Public Sub CollateDocuments()
        Dim m_Collate As New HyDrawCAD_Collate.CollateDocuments
        m_Collate.CollateDocuments()
        m_Collate = Nothing
    End Sub
#End Region


#Region "ChangeTextHeight"
    <CommandMethod("ChangeTextHeight")>
    Public Sub ChangeTextHeight()
        Dim m_Scale As New HyDrawCAD_ChangeTextHeight.ChangeTextHeight
        m_Scale.ChangeTextHeight()
        m_Scale = Nothing
    End Sub
#End Region
#Region "Rotate Property Text"
    <CommandMethod("RotatePropText")>
    Public Sub RotatePropertyText()
        Dim m_Rotate As New HyDrawCAD_RotateDisplayText.clsRotateDisplayText
        m_Rotate.RotateDisplayText()
        m_Rotate = Nothing

    End Sub
#End Region

#Region "ShowHideProperties"

    <CommandMethod("ShowHideProps")>
    Public Sub ShowHideProperties()
        Dim m_prop As New HyDrawCAD_ShowHideProperties.ShowProproperty
        m_prop.ShowHidePropertyDialog()
        m_prop = Nothing
    End Sub

#End Region
#Region "AddNewDisplayFormat"
    <CommandMethod("AddNewDispProps")>
    Public Sub AddNewDisplayFormat()
        Dim newDispFormat As New HyDraw_AddNewDisplayFormat.ClsAddProperty
        newDispFormat.AddNewDisplayFormat()
        newDispFormat = Nothing
    End Sub

#End Region

#Region "ShowSolenoidInformation"
    ''''' SHOW THE COIL INFORMATION
    <CommandMethod("SolenoidInfo", CommandFlags.Session)>
    Public Sub ShowSolenoidInformation()
        ' acdoc is set before getActiveSelection because that method only fills the field when it
        ' is Nothing.
        acdoc = Application.DocumentManager.MdiActiveDocument

        Dim objCommon As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        ' With (False, False) only non-port symbols and envelopes from the pre-selection are kept;
        ' connectors and port symbols are left out.
        Dim SelectedID As ObjectIdCollection = getActiveSelection(False, False)
        Dim IsSymbolVisible As Boolean = False
        Dim IsInsertPort As Boolean = False

        ' Only the first kept id is shown, highlighted for as long as ShowSolenoidInfo runs; with
        ' no pre-selection the overload without arguments is called.
        If SelectedID.Count > 0 Then

            Highlight(SelectedID(0))
            Dim objInfo As New HyDrawCAD_SolenoidInfo.SolenoidInfo
            objInfo.ShowSolenoidInfo(SelectedID(0))
            objInfo = Nothing
            UnHighlight(SelectedID(0))

        Else
            Dim objInfo As New HyDrawCAD_SolenoidInfo.SolenoidInfo
            objInfo.ShowSolenoidInfo()
            objInfo = Nothing

        End If

    End Sub
#End Region

#Region "Solenoid Activation"
    <CommandMethod("SolenoidList")> _
    Public Sub ShowSolenoidList()
        Dim objList As New HyDrawCAD_SolenoidActuationChart.ActuationChart
        objList.SolenoidActuationChart()
        objList = Nothing

    End Sub

#End Region
#Region "Copy Properites"
    <CommandMethod("CopyProps")>
    Public Sub CopyProperties()
        Dim m_Copy As New HyDrawCAD_CopyProperties.ClsCopyProperty
        m_Copy.CopyProperties()
        m_Copy = Nothing
    End Sub
#End Region

#Region "RefreshProperty"

    <CommandMethod("RefreshProps")>
    Public Sub RefreshProperties()
        Dim m_Refresh As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        m_Refresh.RefreshProperties()
        m_Refresh = Nothing
    End Sub
    <CommandMethod("UpdateProps")>
    Public Sub UpdateProperties()
        ' UpdateProps and PurgeProps call other methods on the same clsRefreshProperties type as
        ' RefreshProps, each on a new instance.
        Dim m_Update As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        m_Update.UpdateProperties()
        m_Update = Nothing
    End Sub
    <CommandMethod("PurgeProps")>
    Public Sub PurgeProperties()
        Dim m_Purge As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        m_Purge.HyDrawPurgeProperties()
        m_Purge = Nothing
    End Sub
#End Region
#Region "EditPortName"

    <CommandMethod("EditPortName", CommandFlags.Session)>
    Public Sub EditPortName()
        ' Set first because Highlight and UnHighlight lock acdoc.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim m_PortName As New HyDrawCAD_EditSymbolPortName.EditSymbolPort
        Dim SelectedID As ObjectIdCollection = getActiveSelection(False, False)

        ' Exactly one pre-selected symbol is edited directly; zero or several fall back to the
        ' overload without arguments.
        If SelectedID.Count = 1 Then

            Highlight(SelectedID(0))
            ' UpdateScreen makes the highlight visible before EditPortName takes over the editor.
            acdoc.Editor.UpdateScreen()
            m_PortName.EditPortName(SelectedID(0))
            UnHighlight(SelectedID(0))
        Else
            m_PortName.EditPortName()
        End If

        m_PortName = Nothing

    End Sub
#End Region

#Region "Align Ports name"
    <CommandMethod("AlignSymPorts")>
    Public Sub AlignSymbolPorts()
        Dim m_Align As New HyDrawCAD_AlignSymbols.AlignSymbols
        m_Align.AlignSymbolPorts()
        m_Align = Nothing
    End Sub
    <CommandMethod("AlignExtPortNames")>
    Public Sub AlignSystemPortNames()
        Dim m_Align As New HyDrawCAD_AlignSymbols.AlignSymbols
        m_Align.AlignSystemPortNames()
        m_Align = Nothing
    End Sub

    <CommandMethod("AlignSymbols")>
    Public Sub AlignSymbols()
        Dim m_Align As New HyDrawCAD_AlignSymbols.AlignSymbols
        m_Align.AlignSymbol()
        m_Align = Nothing
    End Sub
#End Region

#Region "AutoRename"

    <CommandMethod("AssignItemID")>
    Public Sub ReAssignItemID()
        ' The item and hose numbering commands use two different AutoRename types.
        Dim numberID As New HyDrawCAD_ReAssignItemID.AutoRename
        numberID.ReAssignItemID()
        numberID = Nothing
    End Sub
    <CommandMethod("AssignHoseID")>
    Public Sub ReAssignHoseID()
        Dim numberID As New HyDrawCAD_ReAssignHoseID.AutoRename
        numberID.ReAssignHoseID()
        numberID = Nothing
    End Sub
#End Region

#Region "Design Note"

    <CommandMethod("ShowHideDesignNotes")>
    Public Sub ShowHideDesignNotes()
        Dim designNote As New HyDrawCAD_DesignNote.ClsDesignNote
        designNote.ShowHideDesignNotes()
        designNote = Nothing
    End Sub


#End Region

#Region "Update Balloon"
    <CommandMethod("UpdateBalloon")>
    Public Sub UpdateBalloon()
        ' Uses the same AutoRename type as AssignItemID but calls UpdateItemIDBalloon.
        Dim r As New HyDrawCAD_ReAssignItemID.AutoRename
        r.UpdateItemIDBalloon()
        r = Nothing
    End Sub
#End Region

#Region "Insert From Part List"
    <CommandMethod("InsertFromPartsList")>
    Public Sub InsertSymbolPartsList()
        ' The list commands set acdoc even though the list object is created without it, which
        ' keeps the field current for later helper calls.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim InsertSymbol As New HyDrawCAD_PartsList.PartsList
        InsertSymbol.InsertFromPartList()
        InsertSymbol = Nothing
    End Sub

#End Region

#Region "CreatePartsList"
    <CommandMethod("PartsList")>
    Public Sub CreatePartsList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim m_PartList As New HyDrawCAD_PartsList.PartsList
        m_PartList.CreatePartList()
        m_PartList = Nothing
    End Sub

#End Region

#Region "Hoselist"
    <CommandMethod("HosesList")>
    Public Sub CreateHosesList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim m_hose As New HyDrawCAD_HoseList.HoseList
        m_hose.CreateHoseList()
        m_hose = Nothing
    End Sub

#End Region

#Region "DESIGN NOTE LIST"

    <CommandMethod("DesignNoteList")>
    Public Sub CreateDesignNoteList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim MDesignNote As New HyDrawCAD_DesignNoteList.DesignNoteList
        MDesignNote.DesignNoteList()
        MDesignNote = Nothing
    End Sub
#End Region


#Region "PortList"

    <CommandMethod("PortsList")>
    Public Sub CreatePortsList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim m_Port As New HyDrawCAD_PortList.PortList
        m_Port.CreatePortList()
        m_Port = Nothing
    End Sub


#End Region


#Region "CNet List"
    <CommandMethod("NetList")>
    Public Sub CreateNetList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim m_Net As New HyDrawCAD_NetList.CNetList
        m_Net.ShowNetList()
        m_Net = Nothing
    End Sub

#End Region

#Region "Show Hide PortName"

    <CommandMethod("ShowHidePortName", CommandFlags.Session)>
    Sub ShowHidePortName()
        ' Toggles port name display on the pre-selected symbols, or prompts for symbols when none
        ' are pre-selected; the current visibility of the first symbol picks the default keyword.
        acdoc = Application.DocumentManager.MdiActiveDocument

        Dim objCommon As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(False, False)
        Dim IsSymbolVisible As Boolean = False
        Dim IsInsertPort As Boolean = False

        ' getActiveSelection never returns Nothing, but SelectedID is checked anyway before Count
        ' is read.
        If SelectedID Is Nothing = False Then
            If SelectedID.Count > 0 Then

                Highlight(SelectedID(0))
                ' Only the first symbol's visibility is read, while the chosen option is applied
                ' to every id in SelectedID.
                IsSymbolVisible = objCommon.IsPortNameVisible(SelectedID(0))

                If getPortNameShowHideoption(IsSymbolVisible, IsInsertPort) = True Then objCommon.ShowHidePortName(SelectedID, IsInsertPort)
                UnHighlight(SelectedID(0))
                acdoc.Editor.UpdateScreen()
            Else

                Dim resMan As New ResManager

                ' Without a pre-selection the user picks symbols here; the first flag True and the
                ' other three False are passed through to CCommand unchanged.
                SelectedID = CCommand.SelectSymbolsPortConnectionLines(acdoc, True, False, False, False, resMan.GetString("SelectSymbols"))
                resMan = Nothing

                If SelectedID Is Nothing = False Then
                    If SelectedID.Count > 0 Then


                        Highlight(SelectedID(0))
                        IsSymbolVisible = objCommon.IsPortNameVisible(SelectedID(0))

                        ' Same steps as the pre-selection branch, run on the symbols just picked.
                        If getPortNameShowHideoption(IsSymbolVisible, IsInsertPort) = True Then objCommon.ShowHidePortName(SelectedID, IsInsertPort)
                        UnHighlight(SelectedID(0))
                        acdoc.Editor.UpdateScreen()
                    End If
                End If

            End If
        End If

    End Sub
#End Region

#Region "DeleteSymbol"

    <CommandMethod("DeleteSymbol", CommandFlags.Session)>
    Public Sub DeleteSymbol()
        acdoc = Application.DocumentManager.MdiActiveDocument

        ' (True, True) keeps port symbols and connector polylines as well, so all of them can be
        ' deleted together.
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, True)
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)


        ' Any pre-selection is deleted as a whole; without one, DeleteSymbol runs with no
        ' arguments.
        If SelectedID.Count > 0 Then
            objEdit.DeleteSymbol(SelectedID)
        Else
            objEdit.DeleteSymbol()
        End If

        objEdit = Nothing

    End Sub

#End Region

#Region "MoveSymbol"

    <CommandMethod("MoveSymbol", CommandFlags.Session)>
    Public Sub MoveSymbol()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, True)

        ' Only a single pre-selected object is moved directly; when several were pre-selected they
        ' are ignored and the user is asked to pick one symbol.
        If SelectedID.Count = 1 Then
            Highlight(SelectedID(0))
            objEdit.MoveSymbol(SelectedID(0))
            UnHighlight(SelectedID(0))
        Else
            Dim SymbolID As ObjectId
            Dim resMan As New ResManager
            ' The localized prompt text is passed as the third argument; SymbolID is used only
            ' when SelectASymbol returns True.
            If CCommand.SelectASymbol(acdoc, SymbolID, resMan.GetString("SelectSymboltoMove"), True, True) Then
                Highlight(SymbolID)
                objEdit.MoveSymbol(SymbolID)
                UnHighlight(SymbolID)
            End If
            resMan = Nothing
        End If
        objEdit = Nothing

    End Sub

#End Region

#Region "Flip Vertical"

    <CommandMethod("FlipVertical", CommandFlags.Session)>
    Public Sub FlipVertical()
        acdoc = Application.DocumentManager.MdiActiveDocument

        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)

        ' Pre-selected symbols are mirrored at once; otherwise SelectSymbols prompts and
        ' MirrorSymbols receives SelectedID afterwards.
        If SelectedID.Count > 0 Then

            ' The vertical flip passes False as MirrorSymbols' second argument; FlipHorizontal
            ' passes True.
            objEdit.MirrorSymbols(SelectedID, False)

        Else
            If CCommand.SelectSymbols(acdoc, SelectedID, True) Then
                objEdit.MirrorSymbols(SelectedID, False)
            End If
        End If


    End Sub

#End Region

#Region "Flip Horizontal"

    <CommandMethod("FlipHorizontal", CommandFlags.Session)>
    Public Sub FlipHorizontal()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)
        If SelectedID.Count > 0 Then

            objEdit.MirrorSymbols(SelectedID, True)

        Else
            If CCommand.SelectSymbols(acdoc, SelectedID, True) Then
                objEdit.MirrorSymbols(SelectedID, True)
            End If
        End If

    End Sub

#End Region

#Region "InsertGaugePort"

    <CommandMethod("InsertGaugePort", CommandFlags.Session)>
    Public Sub InsertGaugePort()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objGaugePort As New HyDrawCAD_GaugePort.EditSymbolPort
        objGaugePort.InsertGaugePort()
        objGaugePort = Nothing
    End Sub

#End Region

#Region "InsertSymPort"

    <CommandMethod("InsertSymPort", CommandFlags.Session)>
    Public Sub InsertPort()

        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)

        ' Same single-symbol rule as MoveSymbol, but (True, False) keeps port symbols while
        ' leaving connectors out.
        If SelectedID.Count = 1 Then

            Highlight(SelectedID(0))
            objEdit.InsertPort(SelectedID(0))
            UnHighlight(SelectedID(0))
        Else
            Dim SymbolID As ObjectId
            Dim resMan As New ResManager
            If CCommand.SelectASymbol(acdoc, SymbolID, resMan.GetString("SelectSymbolToInsertPort"), True, False) Then
                Highlight(SymbolID)
                objEdit.InsertPort(SymbolID)
                UnHighlight(SymbolID)
            End If
            resMan = Nothing
        End If

        objEdit = Nothing

    End Sub

#End Region

#Region "EditSymbol"

    <CommandMethod("EditSymbol", CommandFlags.Session)>
    Public Sub EditSymbol()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)

        ' Unlike MoveSymbol and InsertPort, the symbol is not highlighted while EditSymbolInPlace
        ' runs.
        If SelectedID.Count = 1 Then
            objEdit.EditSymbolInPlace(SelectedID(0))
        Else
            Dim SymbolID As ObjectId
            Dim resMan As New ResManager
            If CCommand.SelectASymbol(acdoc, SymbolID, resMan.GetString("SelectSymbolToEdit"), True, False) Then
                objEdit.EditSymbolInPlace(SymbolID)
            End If
            resMan = Nothing
        End If

    End Sub
#End Region

#Region "Rotate Left/Right"

    <CommandMethod("RotateLeft", CommandFlags.Session)>
    Public Sub RotateLeft()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)
        If SelectedID.Count > 0 Then
            ' RotateLeft passes 90 and RotateRight passes -90; otherwise the two commands are
            ' identical.
            objEdit.RotateSymbols(SelectedID, 90)
        Else
            If CCommand.SelectSymbols(acdoc, SelectedID, True) Then
                objEdit.RotateSymbols(SelectedID, 90)
            End If
        End If

    End Sub

    <CommandMethod("RotateRight", CommandFlags.Session)>
    Public Sub RotateRight()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objEdit As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim SelectedID As ObjectIdCollection = getActiveSelection(True, False)
        If SelectedID.Count > 0 Then
            objEdit.RotateSymbols(SelectedID, -90)
        Else
            If CCommand.SelectSymbols(acdoc, SelectedID, True) Then
                objEdit.RotateSymbols(SelectedID, -90)
            End If
        End If

    End Sub
#End Region

#Region "SelectWindow"

#End Region

#Region "Insert Terminator"

    <CommandMethod("InsertTerminator")>
    Sub InsertTerminator()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim objcmd As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        ' Called on a CCommand built with acdoc; no selection is read by this command.
        objcmd.InsertTermininator()
        objcmd = Nothing
    End Sub

#End Region

#Region "Quick Check Design"
    <CommandMethod("QMDesignStatus")>
    Public Sub QMCheckDesign()
        ' CheckDesignStatus and the submit command below each open their own login form interface
        ' from different libraries.
        Dim checkDesign As New HyDrawCAD_CheckDesignStatus.DesignJobs.LoginFormInterface
        checkDesign.ShowLoginForm()
        checkDesign = Nothing
    End Sub

#End Region

#Region "Submit Design Request"
    <CommandMethod("QMSubmitDesign")>
    Public Sub QMSubmitDesign()
        Dim submitdesign As New HyDrawCAD_CalneVelInterface.LoginFormInterface
        submitdesign.ShowLoginForm()
        submitdesign = Nothing
    End Sub
#End Region

#Region "Purge CalneVel Data"
    <CommandMethod("QMPurgeData")>
    Sub QMPurgePriceData()
        ' acdoc must be set here because AddXData, called in the loop, locks and uses it.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim ResMan As New ResManager
        Try
            Dim strDictName As String = "CalneVelProperties"
            Dim strXDataName As String = "QMProperties"




            ' Does the same work as ralvoVikPurgePriceData, with localized prompt and message
            ' strings.
            If MsgBox(ResMan.GetString("CalneVelDataPurge") & Environment.NewLine & _
               ResMan.GetString("ClickOKToContinue") & Environment.NewLine, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, ResMan.GetString("MsgQMCaption")) = MsgBoxResult.Ok Then

                ' As in the other purge command, AddXData's transactions nest inside this one, so
                ' an abort here undoes them too.
                Using trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
                    Try
                        Dim objId As ObjectId = acdoc.Database.NamedObjectsDictionaryId
                        Dim obj As DBObject = objId.GetObject(OpenMode.ForWrite)
                        Dim EextensionDictId As ObjectId = obj.ExtensionDictionary
                        If EextensionDictId.IsNull = False Then
                            Dim ExtensionDict As DBDictionary = CType(obj.ExtensionDictionary.GetObject(OpenMode.ForWrite), DBDictionary)
                            Dim DictId As ObjectId = ExtensionDict.GetAt(strDictName)
                            Dim DictEntry As Xrecord = DictId.GetObject(OpenMode.ForWrite)
                            Dim QMDictResult As ResultBuffer = DictEntry.Data
                            If Not QMDictResult Is Nothing Then
                                DictEntry.Data = New ResultBuffer
                            End If
                        End If
                        Dim SecectedObject As ObjectIdCollection = CCommand.SelectAllSymbols(acdoc, True, True, True, True)
                        ' A Nothing result ends the command before the commit and with no success
                        ' message.
                        If SecectedObject Is Nothing = True Then Exit Sub
                        If SecectedObject.Count > 0 Then


                            For Each item As ObjectId In SecectedObject
                                Dim ent As Entity


                                Dim objectid As ObjectId = item
                                ent = trans.GetObject(objectid, OpenMode.ForRead)


                                If TypeOf ent Is BlockReference Then
                                    Dim qProp As ResultBuffer
                                    qProp = ent.GetXDataForApplication(strXDataName)
                                    If Not qProp Is Nothing Then

                                        ent.UpgradeOpen()


                                        qProp = New ResultBuffer
                                        qProp.Add(New TypedValue(1001, strXDataName))
                                        ' The buffer holds only the 1001 application-name group,
                                        ' so assigning it removes the QMProperties XData from the
                                        ' symbol.
                                        AddXData(objectid, qProp)


                                        qProp = Nothing

                                    End If
                                End If
                            Next
                        End If
                        trans.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        trans.Abort()
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
                        Exit Sub
                    End Try
                End Using

                ' Reached only after the commit; the text comes from the QMDataPurgeSuccessfully
                ' resource.
                MsgBox(ResMan.GetString("QMDataPurgeSuccessfully"), MsgBoxStyle.Information, HyDrawMsgCaption)
            End If

        Catch ex As System.Exception

        Finally
            ResMan = Nothing
        End Try
    End Sub

#End Region

#Region "CalneVel  Internet Connection Setting"

    <CommandMethod("InternetSettings")>
    Public Sub QMConnectioSettings()
        Dim setting As New HyDrawCAD_Settings.CSettings
        ' The dialog result is not checked; whatever the form saves is the only effect.
        setting.showOptions(ESettingFormSection.QMConnection)
        setting = Nothing
    End Sub

#End Region

#Region "Goto CalneVel Web Page"
    <CommandMethod("QMHome")>
    Public Sub QMGotoWebSite()
        Dim resMan As ResManager = New ResManager
        Try

            ' Launch failures are reported with the localized web-page error prefix.
            Process.Start("http://www.hydraulic-blocks.example/")
        Catch ex As System.Exception
            MsgBox(resMan.GetString("FollowingErrorInWebPage") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            resMan = Nothing
        End Try
    End Sub

#End Region

#Region "AddXData"

    ''' <summary>
    ''' Replaces an entity's XData with BufferIn. BufferIn must hold at least one value, and its
    ''' first value is taken as the registered application name, which AddXDataApp creates if
    ''' missing.
    ''' </summary>
    Public Sub AddXData(ByVal EntityID As ObjectId, ByVal BufferIn As ResultBuffer)
        ' AutoCAD rejects XData whose application name is not in the RegAppTable, so the name is
        ' registered before the assignment.
        AddXDataApp(CStr(BufferIn.AsArray()(0).Value))
        ' ProtectedAutoWrite lets this work from Session-flag commands, which run outside the
        ' document's own lock.
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, vbFalse)
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity = trans.GetObject(EntityID, OpenMode.ForWrite)
            ' Assigning XData replaces the group of each application named in BufferIn; groups of
            ' other applications are kept.
            ent.XData = BufferIn
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' A failure only aborts this transaction; the caller is not told that the XData was
            ' not written.
            trans.Abort()
        Finally
            trans.Dispose()
            docLock.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Adds AppName to the drawing's RegAppTable unless it is already there, in its own locked
    ''' transaction.
    ''' </summary>
    Private Sub AddXDataApp(ByVal AppName As String)
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, vbFalse)
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim regTab As RegAppTable = CType(acdoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite), RegAppTable)
            If regTab.Has(AppName) = False Then
                Dim regApp As New RegAppTableRecord With {
                    .Name = AppName
                }
                regTab.Add(regApp)
                ' The new record must be registered with the transaction so it is committed along
                ' with the table change.
                trans.AddNewlyCreatedDBObject(regApp, True)
            End If
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
            docLock.Dispose()
        End Try

    End Sub


#End Region

#Region "GetActive Selection"

    ''' <summary>
    ''' Same filtering as getActiveSelection but without the IsValidSymbol check on block
    ''' references, and ImpliedSelectedObjIDs and the editor's implied selection are left as they
    ''' are.
    ''' </summary>
    Public Function getActiveSelectionForInsertSymPort(ByVal includePorts As Boolean, ByVal includeCon As Boolean) As ObjectIdCollection
        Dim ObjectIDCol As New ObjectIdCollection
        If acdoc Is Nothing = True Then acdoc = Application.DocumentManager.MdiActiveDocument
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try

            If ImpliedSelectedObjIDs Is Nothing = False Then
                Dim SymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
                Try


                    For Each objectID As ObjectId In ImpliedSelectedObjIDs

                        Dim ent As Entity = trans.GetObject(objectID, OpenMode.ForRead)
                        If TypeOf ent Is BlockReference Then
                            ' A block reference is kept when ports are requested or when it is not
                            ' a port symbol.
                            If includePorts Or (SymbolProperty.IsPortSymbol(ent) = False) Then ObjectIDCol.Add(objectID)

                        ElseIf TypeOf ent Is Polyline Then
                            If includeCon Then
                                If SymbolProperty.IsHyDrawConnector(ent) Then ObjectIDCol.Add(objectID)
                            End If
                            ' Envelope polylines are kept whatever includeCon says.
                            If SymbolProperty.IsEnvelope(ent) Then ObjectIDCol.Add(objectID)

                        End If

                    Next

                    SymbolProperty = Nothing

                    trans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    trans.Abort()
                Finally
                    trans.Dispose()
                End Try

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try


        Return ObjectIDCol
    End Function

    ''' <summary>
    ''' Turns the ids in ImpliedSelectedObjIDs into the objects a command may act on. Block
    ''' references must pass IsValidSymbol, and port symbols are kept only when includePorts is
    ''' True; polylines are kept when they are envelopes, or connectors with includeCon True.
    ''' Example: a pre-selection of a symbol, a port symbol, a connector and an envelope gives the
    ''' symbol and the envelope with (False, False), and all four with (True, True). The result is
    ''' never Nothing; with no pre-selection it is empty.
    ''' </summary>
    Public Function getActiveSelection(ByVal includePorts As Boolean, ByVal includeCon As Boolean) As ObjectIdCollection
        Dim dummyObj() As ObjectId
        Dim ObjectIDCol As New ObjectIdCollection
        ' When acdoc is still Nothing it takes the active document, which makes it safe to call
        ' the method before any command has set the field.
        If acdoc Is Nothing = True Then acdoc = Application.DocumentManager.MdiActiveDocument
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try

            ' With no stored pre-selection the loop is skipped and the empty collection is
            ' returned.
            If ImpliedSelectedObjIDs Is Nothing = False Then
                Dim SymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
                Try


                    For Each objectID As ObjectId In ImpliedSelectedObjIDs

                        ' Each id is opened for read only; nothing is changed, and the commit just
                        ' closes the transaction.
                        Dim ent As Entity = trans.GetObject(objectID, OpenMode.ForRead)
                        If TypeOf ent Is BlockReference Then
                            If SymbolProperty.IsValidSymbol(ent) Then
                                If includePorts Or (SymbolProperty.IsPortSymbol(ent) = False) Then ObjectIDCol.Add(objectID)
                            End If

                        ElseIf TypeOf ent Is Polyline Then
                            If includeCon Then
                                If SymbolProperty.IsHyDrawConnector(ent) Then ObjectIDCol.Add(objectID)
                            End If
                            If SymbolProperty.IsEnvelope(ent) Then ObjectIDCol.Add(objectID)

                        End If

                    Next

                    SymbolProperty = Nothing

                    trans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    trans.Abort()
                Finally
                    trans.Dispose()
                End Try

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

        ' The stored pre-selection is consumed here, so a second call, or the next command, does
        ' not see the same ids again.
        ImpliedSelectedObjIDs = Nothing

        ' Resets the editor's implied selection using dummyObj, which is declared but never
        ' assigned in this method.
        acdoc.Editor.SetImpliedSelection(dummyObj)

        Return ObjectIDCol
    End Function

#End Region

#Region "UnHighlight Enitity"

    ''' <summary>
    ''' Removes the highlight from every id in HighlightedobjIdCol; unlike UnHighlight it takes no
    ''' document lock and needs acdoc already set.
    ''' </summary>
    Sub UnHighlightedEntity()
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try

            If HighlightedobjIdCol Is Nothing = False Then
                For Each objectID As ObjectId In HighlightedobjIdCol

                    Dim ent As Entity = trans.GetObject(objectID, OpenMode.ForRead)

                    ent.Unhighlight()


                Next
            End If
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

    End Sub

#End Region
#Region "Get meme:Port name Visible or hide"
    ''' <summary>
    ''' Asks the user for the show or hide keyword, offering the opposite of the current state as
    ''' the default. It returns True when a keyword was chosen and sets ShowHide False for the hide
    ''' keyword and True otherwise; for example, with PortVisible True the default is hide, and
    ''' choosing it gives ShowHide False with True returned. On cancel it returns False and ShowHide
    ''' is left as it was.
    ''' </summary>
    Private Function getPortNameShowHideoption(ByVal PortVisible As Boolean, ByRef ShowHide As Boolean) As Boolean
        Dim resMan As New ResManager
        Dim PromptOpt As New PromptKeywordOptions(resMan.GetString("EnterOption"))
        ' Keywords come from the resource strings, so the comparison below must use the same
        ' resource keys.
        PromptOpt.Keywords.Add(resMan.GetString("PromptOptionShow"))
        PromptOpt.Keywords.Add(resMan.GetString("PromptOptionHide"))
        If PortVisible Then
            PromptOpt.Keywords.Default = resMan.GetString("PromptOptionHide")
        Else
            PromptOpt.Keywords.Default = resMan.GetString("PromptOptionShow")
        End If
        ' Prompts in the active document's editor directly, not through acdoc.
        Dim PromptRes As PromptResult = Application.DocumentManager.MdiActiveDocument.Editor.GetKeywords(PromptOpt)
        If PromptRes.Status = PromptStatus.OK Then
            If PromptRes.StringResult = resMan.GetString("PromptOptionHide") Then
                ShowHide = False
            Else
                ShowHide = True
            End If

            Return True
        End If
        Return False
    End Function
#End Region

#Region "HighLight"
    ''' <summary>
    ''' Clears the highlight on one entity; the document lock is taken because the calling commands
    ''' run with CommandFlags.Session.
    ''' </summary>
    Private Sub UnHighlight(ByVal SymbolID As ObjectId)
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, vbFalse)
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            ' Read access is enough, because highlighting only changes the display and not the
            ' database.
            ent = trans.GetObject(SymbolID, OpenMode.ForRead)

            ent.Unhighlight()


            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
            docLock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of UnHighlight and used in pairs with it around each edit call, so the two must
    ''' keep the same locking and transaction steps.
    ''' </summary>
    Private Sub Highlight(ByVal SymbolID As ObjectId)
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, vbFalse)
        Dim trans As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            ent = trans.GetObject(SymbolID, OpenMode.ForRead)

            ent.Highlight()


            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
            docLock.Dispose()
        End Try
    End Sub

#End Region


End Class
