''' <summary>
''' Tells that the online data subscription is missing or expired. OK goes on (results stay
''' disabled), Cancel stops the search.
''' </summary>
Public Class SubscriptionExpired
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelMessage As New System.Windows.Forms.Label
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As New System.Windows.Forms.Button

    ''' <summary>
    ''' The constructor builds the whole dialog in code. The message comes from the
    ''' "SubscriptionExpired" resource key and the title from "FluidpowertoolsComDataService".
    ''' </summary>
    Public Sub New()
        Dim resManager As New VestLocalization.ResManager
        LabelMessage.SetBounds(6, 6, 320, 60)
        LabelMessage.Text = resManager.GetString("SubscriptionExpired")
        ButtonOK.Text = "OK"
        ButtonOK.SetBounds(170, 72, 75, 25)
        ' A DialogResult on each button makes a click close the form and return OK or Cancel from
        ' ShowDialog. AcceptButton and CancelButton also map Enter and Esc to these buttons.
        ButtonOK.DialogResult = DialogResult.OK
        ButtonCancel.Text = "Cancel"
        ButtonCancel.SetBounds(251, 72, 75, 25)
        ButtonCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({LabelMessage, ButtonOK, ButtonCancel})
        Me.AcceptButton = ButtonOK
        Me.CancelButton = ButtonCancel
        ' 333 by 104 leaves a 7-pixel margin: the label and the Cancel button end at x 326, and
        ' the buttons end at y 97.
        Me.ClientSize = New System.Drawing.Size(333, 104)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = resManager.GetString("FluidpowertoolsComDataService")
    End Sub
End Class
