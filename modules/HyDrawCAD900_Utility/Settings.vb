Namespace HyDrawCAD900_Utility
    ''' <summary>
    ''' A drawing's HyDraw settings. CUtility.ReadData/SaveData keep them in the drawing (an Xrecord of
    ''' the named objects dictionary) and, for no drawing, as the program defaults in the registry.
    ''' </summary>
    Public Class Settings
        Public Enum EnumUnitType
            Metric = 0
            Imperial = 1
            ImperialUnit = 1
            ImperialUnitType = 1
            UnitEnglish = 1
            [IN] = 1
            US = 1
        End Enum

        Public Property Application As String = "Hydraulic"
        Public Property DrawingUnit As EnumUnitType = EnumUnitType.Metric
        Public Property DisplayTextSizeIN As Double = 0.1
        Public Property DisplayTextSizeMM As Double = 2.5
        Public Property BalloonType As Integer
        Public Property AccessoryBalloonType As Integer
        Public Property HoseBalloonType As Integer
        Public Property SubSystemBalloonType As Integer
        ''' <summary>0 = connections join symbol ports automatically.</summary>
        Public Property IsManualConnection As Integer
        Public Property PropertyManagerLoadAtStartup As Boolean
        Public Property ExplorerLoadAtStartup As Boolean
        Public Property AutomaticNumbering As Boolean = True
        Public Property ChangeSymbolColor As Boolean
        ''' <summary>Port symbol shapes offered by the explorer, separated by ";".</summary>
        Public Property PortSymbol As String = "Circle;DoubleLine;Oval;Rectangle;Square"
        Public Property DefaultPortType As String = ""
        Public Property JumperOnIntersection As Boolean
        Public Property JumperRadius As Double = 1.5
        Public Property ConnectorSize As Double = 1
        Public Property LastItemIDUsed As Integer
    End Class
End Namespace
