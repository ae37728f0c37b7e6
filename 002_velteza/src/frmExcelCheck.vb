Imports Microsoft.Office.Interop.Excel
Imports System.IO
Public Class frmExcelCheck

    ''' <summary>
    ''' Excel interop objects held as fields so that TestExcel can build the chain application,
    ''' workbook, sheets collection and worksheet step by step; each one is filled from the one
    ''' before it.
    ''' </summary>
    Dim ExcelApplication As Application
    Dim ExcelWorkBook As Workbook
    Dim ExcelWorkSheet As Worksheet
    Dim TemplateRange As Range
    Dim ExcelSheets As Sheets

    Private Sub frmExcelCheck_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Asks the user for a workbook, starts a visible Excel instance, opens the file, picks a
    ''' worksheet and reads a single cell, writing a line to lstStatus for each stage. Once Excel
    ''' has been created, each exit handled here calls Quit.
    ''' </summary>
    Private Sub TestExcel()

        Dim frmTemp As New frmOpenExcelFile()
        frmTemp.ShowDialog()

        ' The dialog reports a cancel through its ReturnValue of "CANCEL"; the path is read from
        ' its text box before the dialog is disposed.
        If (frmTemp.ReturnValue = "CANCEL") Then frmTemp.Dispose() : Exit Sub
        Dim strExcelFile As String = frmTemp.txtExcelFile.Text

        ' A path that does not exist ends the test quietly, before the status list is cleared.
        If (File.Exists(strExcelFile) = False) Then frmTemp.Dispose() : Exit Sub

        frmTemp.Dispose()
        frmTemp.Close()

        lstStatus.Items.Clear()

        Try

            ExcelApplication = New Application
            lstStatus.Items.Add("Excel Application Object Created")

        Catch ex As Exception

            lstStatus.Items.Add("Could not create new excel application")
            Exit Sub

        End Try

        ExcelApplication.Visible = True

        Dim blnCreateNewWorkBook As Boolean = False

        ' The flag is set just above, so the branch that adds a new workbook is not taken and the
        ' selected file is opened instead.
        If (blnCreateNewWorkBook = True) Then

            ExcelWorkBook = ExcelApplication.Workbooks.Add()

            If (ExcelWorkBook Is Nothing) Then

                lstStatus.Items.Add("Could not get first workbook")
                ExcelApplication.Quit()
                Exit Sub

            End If
            lstStatus.Items.Add("Obtained First Workbook")

            ExcelSheets = ExcelWorkBook.Sheets

            ExcelWorkSheet = ExcelSheets.ITEM(1)


            If (ExcelWorkSheet Is Nothing) Then

                lstStatus.Items.Add("Could not get first worksheet")
                ExcelApplication.Quit()
                Exit Sub

            End If

            lstStatus.Items.Add("Obtained First worksheet")

        Else

            ' Opens the file read-only, without updating links, without notify and without adding
            ' it to the recent-files list.
            ExcelWorkBook = ExcelApplication.Workbooks.Open(strExcelFile, 0, True, 5, , , False, , , True, False, , False)

            If (ExcelWorkBook Is Nothing) Then

                lstStatus.Items.Add("ERROR: Could not open selected Excel Workbook")
                ExcelApplication.Quit()
                Exit Sub

            End If

            lstStatus.Items.Add("Opened Excel Workbook")
            ExcelSheets = ExcelWorkBook.Sheets

            Try

                ' Asking for a sheet name that is not present throws, so the catch falls back to
                ' the first sheet.
                ExcelWorkSheet = ExcelSheets.ITEM("Velvilix Calculation Sheet")

            Catch ex As Exception


                ExcelWorkSheet = ExcelSheets.ITEM(1)


            End Try


            If (ExcelWorkSheet Is Nothing) Then

                lstStatus.Items.Add("Could not get first worksheet")
                ExcelApplication.Quit()

                Exit Sub

            End If

            lstStatus.Items.Add("Obtained First worksheet")

        End If

        Dim strCellLocation As String = "A59"
        Dim strValue As String

        Try

            ' CStr turns the cell's Value into text; any failure while reading is reported and
            ' Excel is closed.
            strValue = CStr(ExcelWorkSheet.Range(strCellLocation).Value)

        Catch ex As Exception

            lstStatus.Items.Add("Could not read cell: " & strCellLocation)
            ExcelApplication.Quit()
            Exit Sub

        End Try

        lstStatus.Items.Add("Value of cell: " & strCellLocation & " is " & strValue)
        lstStatus.Items.Add("Test completed - passed")

        ExcelApplication.Quit()

    End Sub

    Private Sub cmdCheck_Click(sender As Object, e As EventArgs) Handles cmdCheck.Click

        TestExcel()

    End Sub
End Class
