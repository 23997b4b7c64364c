Namespace HyDrawCAD_CommonFunction
    ''' <summary>The page of the HyDraw options dialog (HyDrawCAD_Settings.CSettings.showOptions).</summary>
    Public Enum ESettingFormSection
        HydrawSettings = 0
        ConnectionLineSetting = 1
        ERPDataSetting = 2
        QMConnection = 3
    End Enum
End Namespace
