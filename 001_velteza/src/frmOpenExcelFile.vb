''' <summary>
''' Modal file picker for an Excel workbook. ReturnValue starts as "CANCEL" and becomes "OK" only
''' through cmdOk. Both buttons hide the form rather than close it, so the caller can still read
''' txtExcelFile after ShowDialog returns and must dispose the form itself. The browse dialog opens
''' on the path already typed in the box.
''' </summary>
Public Class frmOpenExcelFile
    Public ReturnValue
    Sub New()
        ReturnValue = "CANCEL"   'jic
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        OpenExcelFileDialog.FileName = txtExcelFile.Text
        If OpenExcelFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtExcelFile.Text = OpenExcelFileDialog.FileName
        End If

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
