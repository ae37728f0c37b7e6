''' <summary>
''' Lets the user pick an export file into txtExcelFile and records whether they confirmed with OK
''' or cancelled.
''' </summary>
Public Class frmOpenHydrocadFile
    ''' <summary>
    ''' Read by the caller after the form hides. It is reset to "CANCEL" by the Cancel button.
    ''' </summary>
    Public ReturnValue = "CANCEL"
    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        Dim OpenFileDialog As OpenFileDialog = New OpenFileDialog

        OpenFileDialog.Title = "Select Export"
        If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            txtExcelFile.Text = OpenFileDialog.FileName
        Else
            ' Cancelling the picker leaves the earlier path in place.
            Exit Sub
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ReturnValue = "OK"
        ' Hiding keeps the instance, so the caller can still read the chosen path.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnValue = "CANCEL"
        Me.Hide()
    End Sub
End Class
