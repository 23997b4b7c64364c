' Builds a combo box whose drop-down is a separate form holding a checked list, and shows the
' checked entries as one separator-joined string in the combo's text. The combo keeps its native
' list tiny and closed. Opening it positions and sizes the nested Dropdown form under the combo
' and shows it. Dropdown takes a snapshot of the check states when activated, tracks clicks
' through its ItemCheck handler (index 0 acts as an "All" entry), and on deactivation either
' writes the result into the parent's Text or restores the snapshot. The parent's DropDownClosed
' passes through only when Dropdown signals it with its own event-args type.
Namespace VESTCheckComboBox
    Public Class CheckedComboBox
        Inherits ComboBox

        Private components As System.ComponentModel.IContainer = Nothing

        ''' <summary>
        ''' The form that acts as the real drop-down. Most list properties of this combo forward to
        ''' its List, so it must exist before any of them is used.
        ''' </summary>
        Private WithEvents odropdown As Dropdown

        ''' <summary>
        ''' Separates checked entries in the text, ";" by default. Dropdown reads it each time it
        ''' builds or edits the string.
        ''' </summary>
        Private ovalueSeparator As String

        Friend eItemCheck As Object
        ''' <summary>
        ''' RaiseEvent can only run inside this class, and here it runs only through
        ''' RaiseItemCheckEventFromDerivedClass.
        ''' </summary>
        Public Event ItemCheck As ItemCheckEventHandler

        ''' <summary>
        ''' Supplies the localized "All" and "None" texts that are compared against sender and list
        ''' text.
        ''' </summary>
        Dim resManager As New VestLocalization.ResManager

        ''' <summary>
        ''' Keeps the native list closed after a mouse press. The list the user sees is the Dropdown
        ''' form opened from OnDropDown.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Me.DroppedDown = False
        End Sub

        Public Property ValueSeparator() As String
            Get
                Return ovalueSeparator
            End Get
            Set(ByVal value As String)
                ovalueSeparator = value
            End Set
        End Property

        ''' <summary>
        ''' Forwards to the checked list, so an entry toggles on the first click instead of needing
        ''' to be selected first.
        ''' </summary>
        Public Property CheckOnClick() As Boolean
            Get
                Return Me.odropdown.List.CheckOnClick
            End Get
            Set(ByVal value As Boolean)
                Me.odropdown.List.CheckOnClick = value
            End Set
        End Property

        Public Property DisplayMember() As String
            Get
                Return Me.odropdown.List.DisplayMember
            End Get
            Set(ByVal value As String)
                Me.odropdown.List.DisplayMember = value
            End Set
        End Property

        ''' <summary>
        ''' Hides the combo's own Items. Entries added here go into the checked list, not the native
        ''' combo list.
        ''' </summary>
        Public ReadOnly Property Items() As CheckedListBox.ObjectCollection
            Get
                Return Me.odropdown.List.Items
            End Get
        End Property

        Public ReadOnly Property CheckedItems() As CheckedListBox.CheckedItemCollection
            Get
                Return Me.odropdown.List.CheckedItems
            End Get
        End Property

        Public ReadOnly Property CheckedIndices() As CheckedListBox.CheckedIndexCollection
            Get
                Return Me.odropdown.List.CheckedIndices
            End Get
        End Property

        ''' <summary>
        ''' True when the parent's Text differs from what it was when the drop-down was last
        ''' activated.
        ''' </summary>
        Public ReadOnly Property ValueChanged() As Boolean
            Get
                Return Me.odropdown.ValueChanged
            End Get
        End Property

        ''' <summary>
        ''' Lets code outside the class raise ItemCheck. The event is suppressed when the sender's
        ''' text equals the localized "All", so toggling the "All" entry is not reported. sender is
        ''' late-bound, so any object with a Text member is accepted.
        ''' </summary>
        Public Sub RaiseItemCheckEventFromDerivedClass(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
            If Not (sender.Text.Equals(resManager.GetString("All"))) Then
                RaiseEvent ItemCheck(sender, e)
            End If
        End Sub

        '--------------------------------CONSTRUCTOR--------------------------------'
        Public Sub New()


            MyBase.New()
            Me.DrawMode = DrawMode.OwnerDrawVariable
            Me.ValueSeparator = ";"

            ' A one-pixel native drop-down height leaves the built-in list effectively invisible,
            ' so the Dropdown form is what the user sees.
            Me.DropDownHeight = 1
            Me.DropDownStyle = ComboBoxStyle.DropDown

            ' The form is created before CheckOnClick is set because that property forwards to the
            ' form's list. Swapping the two lines would dereference Nothing.
            Me.odropdown = New Dropdown(Me)

            Me.CheckOnClick = True
        End Sub

        '--------------------------------DISPOSE--------------------------------'
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso (Not components Is Nothing) Then
                components.Dispose()
            End If
            ' The drop-down is a separate form, not a child control of the combo, so it is
            ' disposed here explicitly.
            If disposing AndAlso odropdown IsNot Nothing Then
                odropdown.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        '--------------------------------DROPDOWN--------------------------------'
        Protected Overrides Sub OnDropDown(e As EventArgs)
            MyBase.OnDropDown(e)
            Me.DoDropDown()
        End Sub

        Private Sub DoDropDown()
            ' Opening is skipped while the form is already shown, so repeated DropDown events
            ' don't move or resize it.
            If Not Me.odropdown.Visible Then

                Dim pt = Me.RectangleToScreen(Me.ClientRectangle)
                ' Places the form's top-left corner directly under the combo, in screen
                ' coordinates.
                Me.odropdown.Location = New Point(pt.X, pt.Y + Me.Size.Height)
                Dim cnt = Me.odropdown.List.Items.Count

                ' The visible row count is capped using a temporary MaxDropDownItems of 20 and
                ' raised to at least 1; the property is then set to 25, and only the capped count
                ' feeds the sizing. Example: 30 items of height 15 on a 100-px-wide combo give a
                ' 114×302 initial and minimum size and a 114×452 maximum, so the user can drag the
                ' form taller to see every row.
                Me.MaxDropDownItems = 20
                If cnt > Me.MaxDropDownItems Then
                    cnt = Me.MaxDropDownItems
                ElseIf cnt = 0 Then
                    cnt = 1
                End If
                Me.MaxDropDownItems = 25
                Me.odropdown.FormBorderStyle = FormBorderStyle.Sizable
                Me.odropdown.Size = New Drawing.Size(Me.Size.Width + 14, Me.odropdown.List.ItemHeight * cnt + 2)
                Me.odropdown.MaximumSize = New Drawing.Size(Me.Size.Width + 14, Me.odropdown.List.ItemHeight * Me.odropdown.List.Items.Count + 2)
                Me.odropdown.MinimumSize = New Drawing.Size(Me.Size.Width + 14, Me.odropdown.List.ItemHeight * cnt + 2)

                ' Showing it with the combo as owner keeps the form above the combo's window.
                Me.odropdown.Show(Me)
            End If
        End Sub

        'Checkbox'a geri bildirim
        Private Sub CustomCheckedListBoxFocus(sender As Object, e As EventArgs) Handles odropdown.GotFocus
            ' When the form gets focus, it is activated and raised. This lets its OnActivated
            ' snapshot run and puts it above other windows.
            Me.odropdown.Activate()
            Me.odropdown.BringToFront()
            sender.Focus()
            Me.odropdown.Focus()
        End Sub

        ''' <summary>
        ''' Any move of the form snaps it back to a fixed offset from the combo's screen rectangle
        ''' (7 px left, 21 px down), so it cannot be dragged away.
        ''' </summary>
        Private Sub odropdownResize(sender As Object, e As EventArgs) Handles odropdown.LocationChanged
            Dim pt = Me.RectangleToScreen(Me.ClientRectangle)
            Me.odropdown.Location = New Point(pt.X - 7, pt.Y + 21)
        End Sub

        Protected Overrides Sub OnDropDownClosed(e As EventArgs)
            ' Close notifications with any other argument type are dropped. Only the
            ' CCBoxEventArgs sent by CloseDropdown reach the base and raise DropDownClosed.
            If TypeOf e Is Dropdown.CCBoxEventArgs Then
                MyBase.OnDropDownClosed(e)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            ' Marking the key handled before the base call stops typed characters from reaching
            ' the edit box, so Text changes only through the list.
            e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Public Function GetItemChecked(index As Integer) As Boolean
            If index < 0 OrElse index > Me.Items.Count Then
                Throw New ArgumentOutOfRangeException("index", "value out of range")
            End If

            Return Me.odropdown.List.GetItemChecked(index)
        End Function

        Public Sub SetItemChecked(index As Integer, isChecked As Boolean)
            If index < 0 OrElse index > Me.Items.Count Then
                Throw New ArgumentOutOfRangeException("index", "value out of range")
            End If

            Me.odropdown.List.SetItemChecked(index, isChecked)
            ' Unlike CloseDropdown, this writes the plain joined string without substituting the
            ' "All" or "None" labels. An empty checked set leaves Text empty.
            Me.Text = Me.odropdown.GetCheckedItemsStringValue()
        End Sub

        Public Function GetItemCheckState(index As Integer) As CheckState
            If index < 0 OrElse index > Me.Items.Count Then
                Throw New ArgumentOutOfRangeException("index", "value out of range")
            End If

            Return Me.odropdown.List.GetItemCheckState(index)
        End Function

        Public Sub SetItemCheckState(index As Integer, state As CheckState)
            If index < 0 OrElse index > Me.Items.Count Then
                Throw New ArgumentOutOfRangeException("index", "value out of range")
            End If

            Me.odropdown.List.SetItemCheckState(index, state)
            Me.Text = Me.odropdown.GetCheckedItemsStringValue()
        End Sub

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'CheckedComboBox
            '
            Me.ResumeLayout(False)

        End Sub
        '--------------------------------DROPDOWN--------------------------------'
        '------------------------------------------------------------------------'
        'In the dropdown form CustomCheckedListBox used

        Friend Class Dropdown
            Inherits Form

            ''' <summary>
            ''' The combo that owns this form. Its Text and ValueSeparator are read and written
            ''' throughout.
            ''' </summary>
            Private ccbParent As CheckedComboBox
            ''' <summary>
            ''' The parent's Text captured on activation; ValueChanged compares against it.
            ''' </summary>
            Private oldStrValue As String = ""
            ''' <summary>
            ''' The check state of each item at activation. CloseDropdown(False) uses it to undo
            ''' changes.
            ''' </summary>
            Private checkedStateArr As Boolean()

            ''' <summary>
            ''' Set to False on activation and to True on close.
            ''' </summary>
            Private odropdownClosed As Boolean = True
            ''' <summary>
            ''' This separator is used only by CustomCheckedListBox_ASDE, which copies
            ''' ccbParent.ValueSeparator into it on each call.
            ''' </summary>
            Dim separator As String = ";"
            Dim resManager As New VestLocalization.ResManager

            Public ReadOnly Property ValueChanged() As Boolean
                Get
                    Dim newStrValue = Me.ccbParent.Text
                    ' When both strings are non-empty, they are compared with CompareTo. Otherwise
                    ' only the lengths matter: "" then "A" reports a change, and "" then "" does
                    ' not.
                    If oldStrValue.Length > 0 AndAlso newStrValue.Length > 0 Then
                        Return Not (oldStrValue.CompareTo(newStrValue) = 0)
                    Else
                        Return Not (oldStrValue.Length = newStrValue.Length)
                    End If
                End Get
            End Property

            Private WithEvents cclb As CustomCheckedListBox

            Public Property List() As CustomCheckedListBox
                Get
                    Return cclb
                End Get
                Set(ByVal value As CustomCheckedListBox)
                    cclb = value
                End Set
            End Property

            Public Sub New(ByVal ccbParent As CheckedComboBox)
                MyBase.New()
                Me.ccbParent = ccbParent
                InitializeComponent()
                Me.ShowInTaskbar = False

                ' Wired manually after InitializeComponent creates cclb. The handler removes and
                ' re-adds this same delegate while it edits checks, so it does not re-enter
                ' itself.
                AddHandler cclb.ItemCheck, New System.Windows.Forms.ItemCheckEventHandler(AddressOf cclb_ItemCheck)

            End Sub

            Private Sub InitializeComponent()
                cclb = New CustomCheckedListBox
                Me.SuspendLayout()
                '
                'cclb
                '
                cclb.BorderStyle = BorderStyle.None
                cclb.Dock = DockStyle.Fill
                cclb.FormattingEnabled = True
                cclb.Location = New System.Drawing.Point(0, 0)
                cclb.Name = "cclb"
                cclb.Size = New System.Drawing.Size(47, 15)
                cclb.TabIndex = 0
                '
                'Dropdown
                '
                Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
                Me.AutoScaleMode = AutoScaleMode.Font
                Me.BackColor = SystemColors.Menu
                Me.ClientSize = New System.Drawing.Size(47, 16)
                Me.ControlBox = False
                Me.Controls.Add(Me.cclb)
                Me.ForeColor = SystemColors.ControlText
                Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
                Me.MinimizeBox = False
                Me.Name = "ccbParent"
                Me.StartPosition = FormStartPosition.Manual
                Me.ResumeLayout(False)

            End Sub

            '--------------------------------DROPDOWN--------------------------------'
            '------------------------------------------------------------------------'


            Public Function GetCheckedItemsStringValue() As String
                ' Each checked item's display text is appended followed by the separator, then the
                ' last separator is cut off. With "A" and "B" checked and ";", it builds "A;B;"
                ' and returns "A;B". No checked items gives an empty string.
                Dim sb As New System.Text.StringBuilder("")
                For i As Integer = 0 To Me.cclb.CheckedItems.Count - 1
                    sb.Append(Me.cclb.GetItemText(Me.cclb.CheckedItems(i))).Append(Me.ccbParent.ValueSeparator)
                Next

                If (sb.Length > 0) Then
                    sb.Remove(sb.Length - Me.ccbParent.ValueSeparator.Length, Me.ccbParent.ValueSeparator.Length)
                End If

                Return sb.ToString().Trim()
            End Function

            Public Sub CloseDropdown(ByVal enactChanges As Boolean)
                Debug.WriteLine("CloseDropdown")
                ' Commit path: the combo's selection is cleared so its Text can hold the joined
                ' string. A result that begins with the localized "All" collapses to just "All",
                ' and an empty result shows "None".
                If enactChanges Then
                    Me.ccbParent.SelectedIndex = -1

                    Dim str = Me.GetCheckedItemsStringValue()
                    If str.StartsWith(resManager.GetString("All")) Then
                        Me.ccbParent.Text = resManager.GetString("All")
                    Else
                        If String.IsNullOrEmpty(str) Then
                            Me.ccbParent.Text = resManager.GetString("None")
                        Else
                            Me.ccbParent.Text = str
                        End If
                    End If
                Else
                    ' Revert path: restores each item's check state from the snapshot taken in
                    ' OnActivated.
                    For idx = 0 To Me.cclb.Items.Count - 1
                        Me.cclb.SetItemChecked(idx, checkedStateArr(idx))
                    Next
                End If

                odropdownClosed = True

                ' Hide is queued on the parent's UI thread rather than called directly, so it runs
                ' after the current deactivation handling returns.
                Me.ccbParent.BeginInvoke(New System.Action(Sub() Me.Hide()))
                ' The CCBoxEventArgs type is what gets this call past the parent's
                ' OnDropDownClosed filter.
                Me.ccbParent.OnDropDownClosed(New CCBoxEventArgs(Nothing, False))

            End Sub

            Protected Overrides Sub OnActivated(e As EventArgs)
                Debug.WriteLine("OnActivated")
                MyBase.OnActivated(e)
                Me.odropdownClosed = False
                Me.oldStrValue = Me.ccbParent.Text

                ' ReDim to Count - 1 gives one slot per item. With no items it yields an empty
                ' array, so the revert loop does nothing.
                ReDim checkedStateArr(Me.cclb.Items.Count - 1)
                For i As Integer = 0 To Me.cclb.Items.Count - 1
                    Me.checkedStateArr(i) = Me.cclb.GetItemChecked(i)
                Next

                Me.cclb.Focus()
            End Sub

            Protected Overrides Sub OnDeactivate(e As EventArgs)
                Debug.WriteLine("OnDeactivate")
                MyBase.OnDeactivate(e)
                ' Deactivation raised by the framework carries plain EventArgs, so clicking
                ' elsewhere commits. Only a CCBoxEventArgs can ask for a revert, through
                ' AssignValues.
                Dim eccb As CCBoxEventArgs = TryCast(e, CCBoxEventArgs)
                If (eccb IsNot Nothing) Then
                    Me.CloseDropdown(eccb.AssignValues)
                Else
                    Me.CloseDropdown(True)
                End If
            End Sub

            'cclb deki işlemler için
            Private Sub cclb_ItemCheck(sender As Object, e As ItemCheckEventArgs)
                If sender IsNot Nothing Then
                    Try
                        ' ItemCheck fires before the state changes, so e.NewValue is the pending
                        ' state. sender's Text is the list's selected item text, read before any
                        ' edits.
                        Dim currentText As String = sender.text
                        Dim senderNewValue As Integer = e.NewValue


                        ' Index 0 is treated as the "All" entry. Checking it (NewValue 1 =
                        ' Checked) checks every item through the parent and sets Text to "All".
                        ' Unchecking it clears items 1 onward and sets "None", while item 0 takes
                        ' its pending unchecked state from this event. The handler is detached
                        ' around these edits so the inner SetItemCheckState calls do not re-enter
                        ' it.
                        If sender.Text.Equals(resManager.GetString("All")) Or e.Index = 0 Then
                            If senderNewValue = 1 Then
                                RemoveHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                                For i = 0 To cclb.Items.Count - 1
                                    ccbParent.SetItemCheckState(i, CheckState.Checked)
                                Next
                                ccbParent.Text = resManager.GetString("All")
                                AddHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                            Else
                                RemoveHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                                cclb.ClearSelected()
                                For i = 1 To cclb.Items.Count - 1
                                    cclb.SetItemCheckState(i, CheckState.Unchecked)
                                Next
                                ccbParent.Text = resManager.GetString("None")

                                AddHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                            End If
                        Else
                            ' With "All" checked, toggling another entry clears "All" and rebuilds
                            ' Text. The clicked entry's pending state is applied first, so it is
                            ' part of that string.
                            If cclb.Visible And ccbParent.GetItemChecked(0) Then
                                cclb.ClearSelected()
                                RemoveHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                                cclb.SetItemCheckState(0, CheckState.Unchecked)
                                cclb.SetItemCheckState(e.Index, e.NewValue)
                                Dim perviousStr As String = GetCheckedItemsStringValue()
                                ccbParent.Text = perviousStr
                                AddHandler cclb.ItemCheck, AddressOf cclb_ItemCheck
                            ElseIf cclb.Visible And Not e.Index = 0 Then

                                ' Otherwise, and only while the list is visible, the clicked text
                                ' is toggled in or out of the parent's Text.
                                CustomCheckedListBox_ASDE(currentText)

                            End If

                        End If

                    Catch ex As IndexOutOfRangeException

                    End Try
                End If

            End Sub

            ''' <summary>
            ''' Toggles senderText inside the parent's Text. "None" + "A" gives "A". "A;B" + "C"
            ''' gives "A;B;C". "A" + "A" gives "None". "A;B" + "A" gives "B". "B;A" + "A" gives "B".
            ''' Matching is by whole entry, not by substring.
            ''' </summary>
            Private Sub CustomCheckedListBox_ASDE(ByVal senderText As String)
                Dim isRemoved As Boolean = False
                Dim strValue = String.Empty
                separator = ccbParent.ValueSeparator

                '--------------------------------ITEMS----------------------------'
                '-----------------------------------------------------------------'
                '-----------------------------------------------------------------'

                If ccbParent.Text.Equals(resManager.GetString("None")) OrElse ccbParent.Text.Trim().Length = 0 Then
                    strValue = senderText
                Else
                    strValue = ccbParent.Text.Trim() & separator & senderText.Trim()
                End If

                ' Wrapping both sides in separators makes the match whole-entry. With Text "AB;C",
                ' ";AB;C;" does not contain ";A;", so "A" is appended instead of removed.
                If (separator & ccbParent.Text & separator).Contains(separator & senderText & separator) Then
                    ' strValue equals senderText doubled only when Text was exactly that one
                    ' entry. Removing it leaves nothing, so "None" is shown.
                    If strValue.Equals(senderText & separator & senderText) Then
                        isRemoved = True
                    ElseIf strValue.EndsWith(separator & senderText & separator & senderText) Then
                        ' Entry is the last one: with Text "B;A", strValue is "B;A;A". The last
                        ' senderText characters are cut from Text to give "B;", and the trailing
                        ' separator is then dropped.
                        strValue = ccbParent.Text.Remove(ccbParent.Text.Length - senderText.Length)
                        If strValue.EndsWith(separator) Then
                            ' This removes the trailing separator.
                            strValue = strValue.Remove(strValue.Length - separator.Length, separator.Length)
                        End If
                    Else
                        ' General removal: with Text "A;B" and "A", ";A;B".Replace(";A;", ";")
                        ' gives ";B", and dropping the leading separator leaves "B".
                        strValue = (separator & ccbParent.Text).Replace(separator & senderText & separator, separator).Substring(separator.Length).Trim()


                    End If
                End If

                If isRemoved Then
                    ccbParent.Text = resManager.GetString("None")
                Else
                    ccbParent.Text = strValue
                End If

                '-----------------------------------------------------------------'
            End Sub
            ''' <summary>
            ''' Marks a close as coming from this control. When passed to OnDeactivate, AssignValues
            ''' chooses commit (True) or revert (False).
            ''' </summary>
            Friend Class CCBoxEventArgs
                Inherits EventArgs
                Private oassignValues As Boolean
                Public Property AssignValues() As Boolean
                    Get
                        Return oassignValues
                    End Get
                    Set(ByVal value As Boolean)
                        oassignValues = value
                    End Set
                End Property

                Dim e As EventArgs
                Public Property EventArgs() As EventArgs
                    Get
                        Return e
                    End Get
                    Set(ByVal value As EventArgs)
                        e = value
                    End Set
                End Property

                Public Sub New(ByVal e As EventArgs, ByVal assignValues As Boolean)
                    Me.e = e
                    Me.AssignValues = assignValues
                End Sub
            End Class

            ''' <summary>
            ''' The list shown inside the form. It allows one selected item at a time and has a
            ''' horizontal scrollbar for wide entries.
            ''' </summary>
            Friend Class CustomCheckedListBox
                Inherits CheckedListBox

                Dim curSelIndex As Integer = -1

                Public Sub New()
                    MyBase.New()
                    SelectionMode = SelectionMode.One
                    HorizontalScrollbar = True
                End Sub
            End Class

        End Class

    End Class
End Namespace
