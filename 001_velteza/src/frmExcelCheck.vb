' Checks that Excel can be driven through COM interop. A modal picker dialog supplies a workbook
' path, and TestExcel then starts a visible Excel instance, opens that workbook, picks a worksheet
' and reads one cell. Each step is reported as a line in lstStatus. The Excel objects live in form
' fields that every run of TestExcel overwrites, and cmdCheck_Click is the only caller of
' TestExcel.
Imports EXCEL = Microsoft.Office.Interop.Excel
Public Class frmExcelCheck


    Dim ExcelApplication As EXCEL.Application
    Dim ExcelWorkBook As EXCEL.Workbook
    Dim ExcelWorkSheet As EXCEL.Worksheet
    Dim TemplateRange As EXCEL.Range
    Dim ExcelSheets As EXCEL.Sheets

    Private Sub frmExcelCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Runs one check. The picker's text box can still be read after ShowDialog returns because the
    ''' picker hides itself instead of closing.
    ''' </summary>
    Private Sub TestExcel()
        Dim NewExcel As Boolean
        Dim tmp_Excel_File As String
        Dim My_Excel_Sheet As String

        Dim frm_Open_Excel_File As New frmOpenExcelFile
        frm_Open_Excel_File.ShowDialog()
        ' ReturnValue stays "CANCEL" unless OK was pressed, so closing the dialog any other way
        ' ends the check without logging.
        If frm_Open_Excel_File.ReturnValue = "CANCEL" Then
            frm_Open_Excel_File.Dispose()
            Exit Sub
        End If
        tmp_Excel_File = frm_Open_Excel_File.txtExcelFile.Text
        ' A path that does not exist also ends the check quietly, before any Excel process is
        ' started.
        If System.IO.File.Exists(tmp_Excel_File) = False Then
            frm_Open_Excel_File.Dispose()
            Exit Sub
        End If
        frm_Open_Excel_File.Dispose()
        frm_Open_Excel_File.Close()

        'lets first try to access Excel
        lstStatus.Items.Clear()
        Try
            ' If COM creation fails there is no instance to quit, so this path only logs and
            ' returns.
            ExcelApplication = New EXCEL.Application
            lstStatus.Items.Add("Excel Application Object Created")
        Catch ex As Exception
            lstStatus.Items.Add("Could not create new excel application")
            Exit Sub
        End Try
        ExcelApplication.Visible() = True
        ' With NewExcel False, the chosen file is opened rather than a blank workbook being added.
        NewExcel = False
        If NewExcel = True Then
            ExcelWorkBook = ExcelApplication.Workbooks.Add()
            If ExcelWorkBook Is Nothing Then
                lstStatus.Items.Add("Could not get first workbook")
                ExcelApplication.Quit()
                Exit Sub
            End If

            lstStatus.Items.Add("Obtained First Workbook")

            ExcelSheets = ExcelWorkBook.Sheets
            ExcelWorkSheet = ExcelSheets(1) 'first sheet
            If ExcelWorkSheet Is Nothing Then
                lstStatus.Items.Add("Could not get first worksheet")
                ExcelApplication.Quit()
                Exit Sub
            End If

            lstStatus.Items.Add("Obtained First worksheet")
        Else
            ' Opens the workbook read-only, with links not updated (0) and the file not added to
            ' the recent-files list. Omitted optional arguments keep Excel's defaults.
            ExcelWorkBook = ExcelApplication.Workbooks.Open(tmp_Excel_File, 0, True, 5, , , False, , , True, False, , False)
            If ExcelWorkBook Is Nothing Then
                lstStatus.Items.Add("ERROR: Could not open selected Excel Workbook")
                ExcelApplication.Quit()
                Exit Sub
            End If

            lstStatus.Items.Add("Opened Excel Workbook")

            ExcelSheets = ExcelWorkBook.Sheets
            ' Indexing Sheets by a name that is absent throws, so the catch falls back to the
            ' first sheet (Sheets is 1-based).
            Try
                ExcelWorkSheet = ExcelSheets("Velvilix Calculation Sheet")
            Catch ex As Exception
                ExcelWorkSheet = ExcelSheets(1)
            End Try

            If ExcelWorkSheet Is Nothing Then
                lstStatus.Items.Add("Could not get first worksheet")
                ExcelApplication.Quit()
                Exit Sub
            End If

            lstStatus.Items.Add("Obtained First worksheet")
        End If
        My_Excel_Sheet = "A59"
        'lets try and read a cell
        Dim NewValue As String
        Try
            ' An exception from either the range lookup or the CStr conversion is logged, and
            ' Excel is quit before returning.
            NewValue = CStr(ExcelWorkSheet.Range(My_Excel_Sheet).Value)
        Catch ex As Exception
            lstStatus.Items.Add("Could not read cell: " & My_Excel_Sheet)
            ExcelApplication.Quit()
            Exit Sub
        End Try
        lstStatus.Items.Add("Value of cell: " & My_Excel_Sheet & " is " & NewValue)
        lstStatus.Items.Add("Test completed - passed")

        ' Quitting closes the read-only workbook and ends this Excel session after a successful
        ' read.
        ExcelApplication.Quit()

    End Sub
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        TestExcel()
    End Sub
End Class
