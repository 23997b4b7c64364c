' Supplies the images the ribbon shows. GetImage turns a fixed image key into an icon from the
' project resources and falls back to a default icon for any key it does not know.
' GetEmbeddedResourceStream opens an embedded resource of this assembly by matching the end of its
' manifest name. GetConnectionButtonImage builds a connection button bitmap in two steps:
' GetLineColor first resolves the button name to a colour and a dash flag, and that result then
' picks either the dashed or the solid image builder.
#Region "Imports"

Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.IO

#End Region

Partial Public Class clsRibbonMenu
    Implements IExtensionApplication

#Region "Register Hot Key Function"

    ''' <summary>
    ''' Returns the ribbon icon for the given image name.
    ''' </summary>
    Public Function GetImage(imageName As String) As System.Drawing.Icon

        ' The keys are tested top to bottom and the first equal one returns. A key must match the
        ' spelling used here exactly, for example "InsertConnctionPoint" or "DataAcessSettings".
        ' Any other spelling falls through to the default icon at the end of the chain.
        If imageName = "HyDraw" Then

            Return My.Resources.HyDrawCAD_900_Ribbon

        ElseIf imageName = "HyDraw_LI" Then

            Return My.Resources.HyDrawLM

        ElseIf imageName = "Refresh" Then

            Return My.Resources.Refresh_Properties_16_n_i32

        ElseIf imageName = "ShowHideProp" Then

            Return My.Resources.Show_Hide_Properties_16_n_i32

        ElseIf imageName = "ShowHideProp32" Then
            ' The size suffix on a key picks the variant. "ShowHideProp" gives the 16 pixel icon
            ' and "ShowHideProp32" gives the 32 pixel one. "Insert" gives the 32 pixel icon and
            ' "Insert_16" gives the 16 pixel one, so a new size needs its own key.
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
        ElseIf imageName = "PurgeProperty" Then

            Return My.Resources.Purge_Properties_16_n_i32
        ElseIf imageName = "RotateText" Then

            Return My.Resources.Rotate_Text_32_n_i32

        ElseIf imageName = "CADText" Then

            ' "CADText" and "LargeCADText" return the same Text resource, so both ribbon sizes
            ' show one image.
            Return My.Resources.Text

        ElseIf imageName = "LargeCADText" Then

            Return My.Resources.Text
        ElseIf imageName = "QMHome" Then

            Return My.Resources.Go_to_16_n_i32

        ElseIf imageName = "ralvoVikHome" Then

            Return My.Resources.Goto_ralvoVikManifolds_b
        ElseIf imageName = "QMConnectionSettings" Then

            Return My.Resources.Internet_Settings_32_n_i32

        ElseIf imageName = "PurgeQmData" Then

            Return My.Resources.Purge_Data_16_n_i32

        ElseIf imageName = "SubmitToQM" Then

            Return My.Resources.Submit_Circuit_32_n_i32

        ElseIf imageName = "SubmitToQM_16" Then

            Return My.Resources.Submit_Circuit_16_n_i32

        ElseIf imageName = "QMCheckDesign" Then

            ' "QMCheckDesign" shares this resource with "CheckStatus" further down. Replacing the
            ' image here changes both buttons.
            Return My.Resources.Check_Design_Status_16_n_i32

        ElseIf imageName = "StretchConn" Then

            Return My.Resources.Stretch_Connection_32_n_i32
        ElseIf imageName = "StretchConn_16" Then

            Return My.Resources.Stretch_Connection_16

        ElseIf imageName = "AutoConnect" Then

            Return My.Resources.Auto_Connect_32_n_i32
        ElseIf imageName = "DeleteSymbol_16" Then
            Return My.Resources.Delete_Symbol_16_n_i32
        ElseIf imageName = "DeleteSymbol" Then

            Return My.Resources.DeleteSymbol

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

            ' This is the same resource that "QMCheckDesign" returns above.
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
        ElseIf imageName = "ERPInterface" Then
            Return My.Resources.ERPInterface
        ElseIf imageName = "ERPInterface32" Then
            Return My.Resources.ERPInterface32

        ElseIf imageName = "DesignNoteList" Then
            Return My.Resources.DesignNoteList
        ElseIf imageName = "DesignNoteShow" Then
            ' The "DesignNoteShow" key maps to the DesignNote_Hide resource.
            Return My.Resources.DesignNote_Hide
        ElseIf imageName = "InsertGaugePort" Then
            Return My.Resources.Insert_GaugePort

        ElseIf imageName = "HosesList" Then
            Return My.Resources.Hose_List
        ElseIf imageName = "ReassignHoseID" Then
            Return My.Resources.Reassign_Hose_ID
        ElseIf imageName = "InsertTitleBlock" Then
            Return My.Resources.Insert_Title_Block_32_n_i32
        ElseIf imageName = "EditTitleBlock" Then
            Return My.Resources.Edit_Title_Properties_32_n_i32
        ElseIf imageName = "joinConnection" Then
            Return My.Resources.Merge_Connection_Line_32_n_i32
        ElseIf imageName = "ConvertToHyDraw" Then
            Return My.Resources.Convert_to_HyDraw_32_n_i32
        ElseIf imageName = "QMSettings" Then
            Return My.Resources.QMSettings
        Else

            ' Any unmatched key, including an empty string, returns this general icon instead of
            ' Nothing. Callers therefore always receive an image, even for a key that was never
            ' added to the chain.
            Return My.Resources.HyDrawCAD_900

        End If

    End Function

    ''' <summary>
    ''' Opens the embedded resource whose manifest name ends with "." and ImageName. For ImageName
    ''' "c.png" it finds a resource such as "A.B.c.png".
    ''' </summary>
    Protected Shared Function GetEmbeddedResourceStream(ImageName As String) As Stream

        Dim mNames() As String

        ' GetExecutingAssembly is the assembly that contains this code, so only resources embedded
        ' in this add-in are searched.
        mNames = Assembly.GetExecutingAssembly().GetManifestResourceNames()

        ' The first manifest name that ends with "." and ImageName is opened. A name that matches
        ' nothing returns Nothing, and the caller owns any returned stream and must dispose it.
        For Each mName As String In mNames
            ' Both the match and the case are exact, and the leading "." keeps a longer file name
            ' from matching. For ImageName "c.png", "A.B.c.png" matches but "A.Bc.png" and
            ' "A.B.C.png" do not. If two folders hold the same file name, for example "A.X.c.png"
            ' and "A.Y.c.png", whichever comes first in the array is returned.
            If mName.EndsWith("." & ImageName, StringComparison.Ordinal) Then
                Return Assembly.GetExecutingAssembly().GetManifestResourceStream(mName)
            End If
        Next

        ' Only reached when no manifest name ends with the requested suffix.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns Nothing when the button name yields no line colour. Otherwise it returns the image
    ''' built by GetButtonImageforDASH or GetButtonImage for that colour.
    ''' </summary>
    Private Function GetConnectionButtonImage(ButtonName As String) As System.Drawing.Bitmap

        Dim LineColor As Integer
        ' Starts as Nothing so that the -1 colour case returns Nothing without any extra branch.
        Dim ButtonImage As System.Drawing.Bitmap = Nothing
        ' Starts as False, so the solid-line builder is used unless the dash flag reads True after
        ' GetLineColor returns.
        Dim HasDash As Boolean = False

        ' GetLineColor runs before the flag is read, so its dash result must be in place before
        ' the branch below tests it.
        LineColor = GetLineColor(ButtonName, HasDash)

        ' -1 means no colour for this button name, and then neither image builder is called. Any
        ' other value, including 0, counts as a valid colour and is passed on unchanged.
        If LineColor <> -1 Then

            If HasDash Then

                ' A dashed line takes this builder. The same colour value with the flag False
                ' would go to GetButtonImage instead.
                ButtonImage = GetButtonImageforDASH(LineColor)

            Else
                ButtonImage = GetButtonImage(LineColor)

            End If


        End If

        ' The result is either the built bitmap or Nothing from the -1 case, so callers must allow
        ' for Nothing.
        Return ButtonImage

    End Function

#End Region

End Class
