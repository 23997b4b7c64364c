Namespace HyDrawControls

    ''' <summary>A caption followed by a horizontal separator line.</summary>
    Public Class GroupLine
        Inherits Control
        Private mLineColor As Color = SystemColors.ControlDark
        Private mTextColor As Color = SystemColors.ControlText

        Public Sub New()
            ' ResizeRedraw repaints on every resize, so the line always reaches the new width. The
            ' second flag allows a Transparent BackColor.
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub
        ''' <summary>
        ''' Stored in the control's Text. The Invalidate call makes the new caption appear at once.
        ''' </summary>
        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
                Invalidate()
            End Set
        End Property
        Public Property LineColor As Color
            Get
                Return mLineColor
            End Get
            Set(value As Color)
                mLineColor = value
                Invalidate()
            End Set
        End Property
        Public Property TextColor As Color
            Get
                Return mTextColor
            End Get
            Set(value As Color)
                mTextColor = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' The x-coordinate where the line starts: 0 when there is no caption, so the line
            ' spans the full width.
            Dim w As Integer = 0
            If Not String.IsNullOrEmpty(Text) Then
                TextRenderer.DrawText(e.Graphics, Text, Font, New Point(0, 0), mTextColor)
                ' The line starts 2 pixels after the text. A caption 60 pixels wide starts the
                ' line at x = 62.
                w = TextRenderer.MeasureText(Text, Font).Width + 2
            End If
            Using p As New Pen(mLineColor)
                ' Drawn at the vertical middle using integer division: a height of 17 puts the
                ' line at y = 8.
                e.Graphics.DrawLine(p, w, Height \ 2, Width, Height \ 2)
            End Using
        End Sub
    End Class

End Namespace
