Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD

''' <summary>The commands of HyDrawCommands, each run by name in the host on a drawing of its own (Host001.vb).</summary>
Public Class Commands001Tests

    <Fact>
    Public Sub MoveSymbolMovesThePreselectedSymbolToTheGivenPoint()
        Using c As New Circuit
            Preselect(c.Sym1)
            Run("MoveSymbol", "100,50")
            Assert.Equal(New Point3d(100, 50, 0), c.Get(Of BlockReference)(c.Sym1).Position)
        End Using
    End Sub

    <Theory>
    <InlineData("RotateLeft", 90)>
    <InlineData("RotateRight", 270)>
    Public Sub RotateCommandsTurnThePreselectedSymbols(cmd As String, degrees As Integer)
        Using c As New Circuit
            Preselect(c.Sym1, c.Sym2)
            Run(cmd)
            For Each id In {c.Sym1, c.Sym2}
                Assert.Equal(degrees * Math.PI / 180, c.Get(Of BlockReference)(id).Rotation, 6)
            Next
        End Using
    End Sub

    <Theory>
    <InlineData("FlipHorizontal", -1, 1)>
    <InlineData("FlipVertical", 1, -1)>
    Public Sub FlipCommandsMirrorTheSymbolsPickedAtThePrompt(cmd As String, x As Integer, y As Integer)
        Using c As New Circuit
            Run(cmd, c.Answer("{S1}"), "")
            Dim m = c.Get(Of BlockReference)(c.Sym1).BlockTransform
            Assert.True(Circuit.Near(New Vector3d(x, 0, 0), Vector3d.XAxis.TransformBy(m)))
            Assert.True(Circuit.Near(New Vector3d(0, y, 0), Vector3d.YAxis.TransformBy(m)))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSymbolErasesThePreselectedSymbolAndConnector()
        Using c As New Circuit
            Preselect(c.Sym2, c.Con)
            Run("DeleteSymbol")
            Assert.True(c.Sym2.IsErased)
            Assert.True(c.Con.IsErased)
            Assert.False(c.Sym1.IsErased)
        End Using
    End Sub

    ''' <summary>
    ''' Commands that hand over to a product module (stand-ins where the module is not this product's); each answer
    ''' is one prompt, the expected text is what the module reports of its work on this drawing.
    ''' </summary>
    <Theory>
    <InlineData("CopyProps", "{S1}|| {S2}||", "to 1 symbols")>
    <InlineData("RefreshProps", "", "Refresh properties: 2 symbols")>
    <InlineData("UpdateProps", "ModelCode|M-7|{S2}||", "ModelCode set to ""M-7"" on 1 of 1 symbols")>
    <InlineData("PurgeProps", "", "Purge properties: 0 texts")>
    <InlineData("ShowHideProps", "{S1}|||Hide", "ITEM# on 1 symbols: hide")>
    <InlineData("AddNewDispProps", "{S1}||", "1 (SOLVALVE)")>
    <InlineData("RotatePropText", "{T1}||90", "1 texts turned to 90 degrees")>
    <InlineData("ChangeTextHeight", "{T1} {T2}||5", "2 texts set to 5")>
    <InlineData("PartsList", "0,100", "Parts list: 2 parts, 2 symbols")>
    <InlineData("InsertFromPartsList", "1|100,100", "SOLVALVE inserted as item 3")>
    <InlineData("HosesList", "0,150", "Hose list: 1 hoses, total length 60")>
    <InlineData("DesignNoteList", "0,200", "Design note list: 1 notes")>
    <InlineData("PortsList", "0,250", "Port list: 2 ports")>
    <InlineData("NetList", "", "Net list: 1 nets, 1 connectors")>
    <InlineData("SolenoidList", "0,300", "Solenoid actuation chart: 2 solenoid symbols")>
    <InlineData("AssignItemID", "5", "Assign item ID: 2 symbols numbered")>
    <InlineData("AssignHoseID", "H", "1 connectors numbered H1 to H1")>
    <InlineData("UpdateBalloon", "", "Update balloons:")>
    <InlineData("AlignSymPorts", "{P} {P2}||", "Align: 1 objects aligned horizontal")>
    <InlineData("AlignExtPortNames", "{T1} {T2}||", "Align: 1 objects aligned vertical")>
    <InlineData("AlignSymbols", "Horizontal|{S1} {S2}||", "Align: 1 objects aligned horizontal")>
    <InlineData("CreateStack", "{S1} {S2}||30", "Stack: 2 symbols stacked")>
    <InlineData("InsertTitleBlock", "0,-100|Pump unit", "Title block")>
    <InlineData("HyDrawUnit", "Bar|10", "10 bar = 145.038 psi")>
    <InlineData("PurgePrice", "", "Purge price: 1 price values removed from 1 objects")>
    <InlineData("ConvertToHydraw", "{L}||Pressure", "Convert to HyDraw: 1 objects made Pressure connections")>
    <InlineData("QMSubmitDesign", "hy", "Submit design: 2 symbols and 1 connections submitted by hy")>
    <InlineData("QMDesignStatus", "hy", "Design status: no design of this drawing has been submitted")>
    <InlineData("InsertGaugePort", "{C}||5,15", "Gauge port G1")>
    Public Sub CommandRunsItsModule(cmd As String, answers As String, expected As String)
        Using c As New Circuit
            Dim out = Run(cmd, c.Answer(answers).Split("|"c))
            Assert.Contains(expected, out)
        End Using
    End Sub

End Class
