' Stand-in for the online component-data service: the form showing a licence's data subscription.
Namespace HyDrawCAD_DataInterface

    Public Class SubscriptionDetails
        Inherits Form

        Public Sub New(ByVal ValidFrom As DateTime, ByVal Expiry As DateTime, ByVal SerialNumber As String, ByVal ProductVersion As String)
            Text = "Subscription details"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(320, 150)
            Dim lines As String() = {"Serial number: " & SerialNumber, "Product version: " & ProductVersion,
                                     "Valid from: " & ValidFrom.ToShortDateString, "Expires: " & Expiry.ToShortDateString}
            For i As Integer = 0 To lines.Length - 1
                Controls.Add(New Label With {.Text = lines(i), .AutoSize = True, .Location = New Point(12, 12 + i * 24)})
            Next
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(232, 114)}
            Controls.Add(ok)
            AcceptButton = ok
        End Sub

    End Class

End Namespace
