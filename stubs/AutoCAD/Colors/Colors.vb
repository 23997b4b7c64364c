' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.Colors (AutoCAD Color Index colours).
Namespace Autodesk.AutoCAD.Colors
    Public Enum ColorMethod As Short
        ByAci = 195
        ByBlock = 193
        ByColor = 194
        ByLayer = 192
        ByPen = 196
        Foreground = 197
        LayerFrozen = 198
        LayerOff = 199
        None = 200
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Public ReadOnly Property Red As Byte
        Public ReadOnly Property Green As Byte
        Public ReadOnly Property Blue As Byte
        Private Shared ReadOnly aciBase As Integer() = {&H0, &HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
        Private Sub New(method As ColorMethod, index As Short, r As Byte, g As Byte, b As Byte)
            ColorMethod = method : ColorIndex = index : Red = r : Green = g : Blue = b
        End Sub
        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Dim m = method
            If index = 256 Then m = ColorMethod.ByLayer
            If index = 0 Then m = ColorMethod.ByBlock
            If m = ColorMethod.None Then m = ColorMethod.ByAci
            Dim rgb = AciToRgb(index)
            Return New Color(m, index, CByte((rgb >> 16) And 255), CByte((rgb >> 8) And 255), CByte(rgb And 255))
        End Function
        Public Shared Function FromRgb(r As Byte, g As Byte, b As Byte) As Color
            Return New Color(ColorMethod.ByColor, NearestAci(r, g, b), r, g, b)
        End Function
        Public Shared Function FromColor(c As System.Drawing.Color) As Color
            Return FromRgb(c.R, c.G, c.B)
        End Function
        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(Red, Green, Blue)
            End Get
        End Property
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return ColorMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public ReadOnly Property ColorNameForDisplay As String
            Get
                If IsByLayer Then Return "ByLayer"
                If IsByBlock Then Return "ByBlock"
                ' Every colour that is neither ByLayer nor ByBlock shows as its bare index number
                ' here, true colours included, whereas AutoCAD names colours 1 to 7 and shows a
                ' true colour by its red, green and blue values.
                Return ColorIndex.ToString()
            End Get
        End Property
        Friend Shared Function AciToRgb(index As Integer) As Integer
            If index >= 0 AndAlso index <= 9 Then Return aciBase(index)
            If index >= 250 AndAlso index <= 255 Then
                Dim v = CInt(51 + (index - 250) * 40.8)
                Return (v << 16) Or (v << 8) Or v
            End If
            If index < 10 OrElse index > 249 Then Return &HFFFFFF
            Dim hue = ((index - 10) \ 10) * 15.0, vr = (index - 10) Mod 10
            Dim value = {1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3}(vr)
            Dim sat = If(vr Mod 2 = 0, 1.0, 0.5)
            Return HsvToRgb(hue, sat, value)
        End Function
        Private Shared Function HsvToRgb(h As Double, s As Double, v As Double) As Integer
            Dim i = CInt(Math.Floor(h / 60)) Mod 6, f = h / 60 - Math.Floor(h / 60)
            Dim p = v * (1 - s), q = v * (1 - f * s), t = v * (1 - (1 - f) * s)
            Dim r, g, b As Double
            Select Case i
                Case 0 : r = v : g = t : b = p
                Case 1 : r = q : g = v : b = p
                Case 2 : r = p : g = v : b = t
                Case 3 : r = p : g = q : b = v
                Case 4 : r = t : g = p : b = v
                Case Else : r = v : g = p : b = q
            End Select
            Return (CInt(r * 255) << 16) Or (CInt(g * 255) << 8) Or CInt(b * 255)
        End Function
        Private Shared Function NearestAci(r As Byte, g As Byte, b As Byte) As Short
            Dim best As Short = 7, bestD = Double.MaxValue
            For i As Short = 1 To 255
                Dim c = AciToRgb(i)
                Dim d = (((c >> 16) And 255) - CInt(r)) ^ 2 + (((c >> 8) And 255) - CInt(g)) ^ 2 + ((c And 255) - CInt(b)) ^ 2
                If d < bestD Then bestD = d : best = i
            Next
            Return best
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, Color)
            Return o IsNot Nothing AndAlso o.ColorMethod = ColorMethod AndAlso o.ColorIndex = ColorIndex AndAlso o.Red = Red AndAlso o.Green = Green AndAlso o.Blue = Blue
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return ColorIndex
        End Function
        Public Overrides Function ToString() As String
            Return ColorNameForDisplay
        End Function
    End Class

End Namespace
