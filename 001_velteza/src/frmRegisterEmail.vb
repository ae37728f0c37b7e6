''' <summary>
''' Asks for the e-mail address to register, and on Ok opens a new mail message to support asking
''' for a registration code for that address.
''' </summary>
Public Class frmRegisterEmail

    ' The support address that frmAbout shows.
    Const SupportAddress As String = "support@stormsupplier.example"

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim email As String = txtEmail.Text.Trim
        If email = "" Then
            MsgBox("Please enter the e-mail address to register")
            Exit Sub
        End If
        Dim request As String = "Please send me a registration code for the e-mail address " & email
        Try
            Process.Start("mailto:" & SupportAddress & "?subject=" & Uri.EscapeDataString("Registration code request") & _
                "&body=" & Uri.EscapeDataString(request))
        Catch ex As Exception
            ' No mail program could open the message: show it, so that it can be sent by hand.
            MsgBox("Could not open a new mail message. Please send this to " & SupportAddress & ":" & vbCrLf & request)
        End Try
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

End Class
