''' <summary>
''' Lists where the online data licence is in use (one numbered line each), with an OK button.
''' </summary>
Public Class UserOnlineMsgBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is shared by all instances. SetResourceManager must be called before any instance is
    ''' constructed, because New calls resManager unconditionally and would fail on Nothing.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Friend WithEvents TextBoxDetails As New System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button

    ''' <summary>
    ''' UserDetails is shown as given, in a read-only multiline box that scrolls vertically.
    ''' </summary>
    Public Sub New(ByVal UserDetails As String)
        TextBoxDetails.AccessibleName = "TextBoxDetails"
        TextBoxDetails.Multiline = True
        TextBoxDetails.ReadOnly = True
        TextBoxDetails.ScrollBars = ScrollBars.Vertical
        TextBoxDetails.SetBounds(6, 6, 320, 120)
        TextBoxDetails.Text = UserDetails
        ButtonOK.AccessibleName = "ButtonOK"
        ButtonOK.Text = "OK"
        ButtonOK.SetBounds(251, 132, 75, 25)
        ButtonOK.DialogResult = DialogResult.OK
        Me.Controls.AddRange({TextBoxDetails, ButtonOK})
        Me.AcceptButton = ButtonOK
        ' 333 by 164 leaves a 7-pixel margin: the box ends at y 126 and the button ends at y 157,
        ' x 326.
        Me.ClientSize = New System.Drawing.Size(333, 164)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Licence used"
        ' This runs last so it receives the full control collection and the default title "Licence
        ' used".
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
End Class
