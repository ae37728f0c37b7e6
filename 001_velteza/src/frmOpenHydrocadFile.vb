''' <summary>
''' Modal picker for an export file, following the same pattern as the Excel picker. ReturnValue
''' defaults to "CANCEL" and is set to "OK" only by cmdOk. Hiding instead of closing keeps
''' txtExcelFile readable by the caller. Each browse creates a fresh OpenFileDialog, and cancelling
''' it leaves the earlier path untouched.
''' </summary>
Public Class frmOpenHydrocadFile
    Public ReturnValue
    Sub New()
        ReturnValue = "CANCEL"   'jic
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        Dim tmpDialog As New OpenFileDialog
        tmpDialog.Title = "Select Export"
        If tmpDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        txtExcelFile.Text = tmpDialog.FileName
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ReturnValue = "OK"
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnValue = "CANCEL"
        Me.Hide()
    End Sub
End Class
