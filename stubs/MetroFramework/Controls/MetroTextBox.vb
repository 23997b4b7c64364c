' Stands in for MetroFramework (MetroModernUI): MetroTextBox, a WinForms text box with a prompt,
' an icon, a clear button (raises ClearClicked) and a custom button (raises ButtonClick).
Imports System.Drawing
Imports System.Windows.Forms

Namespace MetroFramework.Controls

    Public Class MetroTextButton
        Inherits Button

        ''' <summary>
        ''' Style and Theme are only stored in this stub, and nothing reads them. In MetroFramework
        ''' these two choose the colours the control is painted in.
        ''' </summary>
        Public Property Style As MetroColorStyle = MetroColorStyle.Blue
        Public Property Theme As MetroThemeStyle = MetroThemeStyle.Light
        Public Property UseSelectable As Boolean = True
    End Class

    Public Class MetroTextBox
        Inherits Control

        Public Event ButtonClick(sender As Object, e As EventArgs)
        Public Event ClearClicked()

        Private ReadOnly _box As New TextBox With {.BorderStyle = BorderStyle.None}
        Private ReadOnly _prompt As New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly _icon As New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}
        Private ReadOnly _clear As New Label With {.Text = "x", .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
        Private ReadOnly _button As New MetroTextButton With {.Visible = False}
        Private _displayIcon As Boolean
        Private _showClear As Boolean

        Public Sub New()
            BackColor = Color.White
            Controls.AddRange(New Control() {_box, _prompt, _icon, _clear, _button})
            AddHandler _box.TextChanged, Sub(s, e)
                                             OnTextChanged(e)
                                             UpdateParts()
                                         End Sub
            AddHandler _box.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler _box.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _box.GotFocus, Sub(s, e) UpdateParts()
            AddHandler _box.LostFocus, Sub(s, e) UpdateParts()
            AddHandler _prompt.Click, Sub(s, e) _box.Focus()
            AddHandler _button.Click, Sub(s, e) RaiseEvent ButtonClick(Me, e)
            AddHandler _button.VisibleChanged, Sub(s, e) LayoutParts()
            AddHandler _clear.Click, Sub(s, e)
                                         _box.Clear()
                                         _box.Focus()
                                         RaiseEvent ClearClicked()
                                     End Sub
            UpdateParts()
        End Sub

        Public ReadOnly Property CustomButton As MetroTextButton
            Get
                Return _button
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return _box.Text
            End Get
            Set(value As String)
                _box.Text = value
            End Set
        End Property

        Public Property PromptText As String
            Get
                Return _prompt.Text
            End Get
            Set(value As String)
                _prompt.Text = value
            End Set
        End Property

        Public Property WaterMark As String
            Get
                Return PromptText
            End Get
            Set(value As String)
                PromptText = value
            End Set
        End Property

        Public Property WaterMarkColor As Color
            Get
                Return _prompt.ForeColor
            End Get
            Set(value As Color)
                _prompt.ForeColor = value
            End Set
        End Property

        Public Property WaterMarkFont As Font
            Get
                Return _prompt.Font
            End Get
            Set(value As Font)
                _prompt.Font = value
            End Set
        End Property

        Public Property Icon As Image
            Get
                Return _icon.Image
            End Get
            Set(value As Image)
                _icon.Image = value
                UpdateParts()
            End Set
        End Property

        Public Property DisplayIcon As Boolean
            Get
                Return _displayIcon
            End Get
            Set(value As Boolean)
                _displayIcon = value
                UpdateParts()
            End Set
        End Property

        Public Property ShowClearButton As Boolean
            Get
                Return _showClear
            End Get
            Set(value As Boolean)
                _showClear = value
                UpdateParts()
            End Set
        End Property

        ''' <summary>
        ''' This stub only stores UseSelectable. MetroFramework's UseSelectable turns the control's
        ''' Selectable style on or off. Here the control keeps the default style and passes focus to
        ''' the inner box whatever the value.
        ''' </summary>
        Public Property UseSelectable As Boolean = True

        Public Property Lines As String()
            Get
                Return _box.Lines
            End Get
            Set(value As String())
                _box.Lines = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _box.MaxLength
            End Get
            Set(value As Integer)
                _box.MaxLength = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return _box.PasswordChar
            End Get
            Set(value As Char)
                _box.PasswordChar = value
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return _box.ScrollBars
            End Get
            Set(value As ScrollBars)
                _box.ScrollBars = value
            End Set
        End Property

        Public Property SelectedText As String
            Get
                Return _box.SelectedText
            End Get
            Set(value As String)
                _box.SelectedText = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return _box.SelectionLength
            End Get
            Set(value As Integer)
                _box.SelectionLength = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return _box.SelectionStart
            End Get
            Set(value As Integer)
                _box.SelectionStart = value
            End Set
        End Property

        Public Property ShortcutsEnabled As Boolean
            Get
                Return _box.ShortcutsEnabled
            End Get
            Set(value As Boolean)
                _box.ShortcutsEnabled = value
            End Set
        End Property

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            _box.Focus()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutParts()
        End Sub

        ''' <summary>
        ''' The border here is always a one-pixel ControlDark frame, whereas MetroFramework draws it
        ''' in the colours of the current theme and style.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        End Sub

        Private Sub UpdateParts()
            _icon.Visible = _displayIcon AndAlso _icon.Image IsNot Nothing
            _clear.Visible = _showClear AndAlso _box.Text <> ""
            _prompt.Visible = _box.Text = "" AndAlso Not _box.Focused
            LayoutParts()
        End Sub

        Private Sub LayoutParts()
            Dim side As Integer = Math.Max(Height - 4, 1)
            Dim left As Integer = 3
            Dim right As Integer = Width - 2
            If _button.Visible Then
                right -= _button.Width
                _button.Location = New Point(right, (Height - _button.Height) \ 2)
            End If
            If _clear.Visible Then
                right -= side
                _clear.SetBounds(right, 2, side, side)
            End If
            If _icon.Visible Then
                _icon.SetBounds(left, 2, side, side)
                left += side + 2
            End If
            _box.SetBounds(left, (Height - _box.Height) \ 2, Math.Max(right - left, 1), _box.Height)
            _prompt.SetBounds(left, 1, Math.Max(right - left, 1), Math.Max(Height - 2, 1))
            _prompt.BringToFront()
        End Sub

    End Class

End Namespace
