Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Office.Interop

''' <summary>J1, J4, J5, J6, J10: the calculator workbook, behind the registration check.</summary>
Public Class WorkbookTests

    ''' <summary>The steps of velvilix_ReadExcelFile after the check: the dialog, clsReadExcel, CheckValidity.</summary>
    Private Function LoadPicked(path As String) As clsReadExcel
        ' The pick is put in place before ShowModalDialog, which blocks until the form closes.
        Dim form As New frmOpenExcelFile
        Pick(path)
        Application.ShowModalDialog(form)
        ' "OK" is the accepted close, and the path left in txtExcelFile is what opens the
        ' workbook.
        Assert.Equal("OK", form.ReturnValue)
        Dim excel As New clsReadExcel(form.txtExcelFile.Text)
        ' CheckValidity runs at once, so IsValid and the data-sheet values are set before any test
        ' reads them.
        excel.CheckValidity()
        Return excel
    End Function

    <Fact>
    Sub J1_ReadExcelFile_LoadsThePickedCalculator()
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        Assert.True(excel.IsValid)
        Assert.Equal("Recharger 280HD", excel.ChosenModel)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J1_CheckValidity_RefusesAModelInNoDataTable()
        Dim excel As New clsReadExcel(Calculator)
        ' A name found in no data table makes CheckValidity set IsValid to False and show exactly
        ' one message.
        excel.ChosenModel = "Recharger 999"
        Dim messages As New List(Of String)
        CloseMessage(messages)
        excel.CheckValidity()
        Assert.False(excel.IsValid)
        Assert.Contains("No model by that name could be found", Assert.Single(messages))

        ' A blank selection is refused too, and a blank row of the data table is passed over.
        excel.ChosenModel = Nothing
        ' A blank model gets the same refusal as an unknown one.
        CloseMessage(messages)
        excel.CheckValidity()
        Assert.False(excel.IsValid)
        Assert.Contains("No model by that name could be found", messages.Last())
        ' The private data sheet is reached so that a row can be blanked. A3's model is chosen and
        ' A2 is cleared, so the search must step past the empty row to find the match.
        Dim data As Excel.Worksheet = GetPrivate(excel, "DataWorkSheet")
        excel.ChosenModel = data.Range("A3").Value
        data.Range("A2").Value = Nothing
        excel.CheckValidity()
        Assert.True(excel.IsValid)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J1_OpenExcelFile_CancelLeavesCancel()
        Dim form As New frmOpenExcelFile
        ' Cancel leaves ReturnValue as "CANCEL", the value velvilix_ReadExcelFile sees when the
        ' user backs out.
        Answer(Of frmOpenExcelFile)(Sub(f) f.cmdCancel.PerformClick())
        Application.ShowModalDialog(form)
        Assert.Equal("CANCEL", form.ReturnValue)
    End Sub

    <Fact>
    Sub J4_Getters_ReturnTheWorkbooksValues()
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        ' PlugInWith hands the plug-in this loaded workbook, so the getters below read from it.
        Dim plugIn As velteza.velteza = PlugInWith(excel)
        Dim none As New ResultBuffer
        ' Bed width is a computed Double, so it is compared to six decimals. StoneDepthAbove
        ' returns both the value and its unit.
        Assert.Equal(19.68, CDbl(Assert.Single(Values(plugIn.velvilix_BedWidth(none)))), 6)
        Assert.Equal(New Object() {4.0}, Values(plugIn.velvilix_NumberOfChambersLong(none)))
        Assert.Equal(New Object() {0.5, "ft"}, Values(plugIn.velvilix_StoneDepthAbove(none)))
        Assert.Equal(New Object() {"English"}, Values(plugIn.velvilix_units(none)))
        Assert.Equal(New Object() {"Recharger 280HD"}, Values(plugIn.velvilix_ChosenModel(none)))
        Assert.Equal(New Object() {48.0}, Values(plugIn.velvilix_TitleScale(none)))
        Assert.Equal(New Object() {0.125}, Values(plugIn.velvilix_TextDimHeight(none)))
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J4_ChamberWidth_TurnsInchesIntoFeetAndMillimetresAndCentimetresIntoMetres()
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        ' Under English units the width is turned from inches into feet, 47 / 12 or about 3.9167.
        ' Metric gives 1.194, and setting C12 to "cm" gives 11.94, so the unit cell decides the
        ' result.
        Assert.Equal(47 / 12, excel.ChamberWidth, 6)
        excel.Units = "Metric"
        Assert.Equal(1.194, excel.ChamberWidth, 6)
        Dim sheet As Excel.Worksheet = GetPrivate(excel, "ExcelWorkSheet")
        sheet.Range("C12").Value = "cm"
        Assert.Equal(11.94, excel.ChamberWidth, 6)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J4_DataSheetValues_ComeFromTheSheetThatTheUnitsPick()
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        Assert.Equal(0.44, excel.ChamberLengthAdjustment)
        Assert.Equal(1.0, excel.AdditionalStoneBorder)
        ' Changing Units alone is not enough: CheckValidity must run again before 0.44 and 1.0
        ' become 0.13 and 0.3.
        excel.Units = "METRIC"
        excel.CheckValidity()
        Assert.Equal(0.13, excel.ChamberLengthAdjustment)
        Assert.Equal(0.3, excel.AdditionalStoneBorder)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J5_NewMaterialsList_GivesBothListsInOrderAndRenamesTheConnector()
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        Dim sheet As Excel.Worksheet = GetPrivate(excel, "ExcelWorkSheet")
        ' Text written after the blank row must not show up in the list.
        sheet.Range("A35").Value = "AFTER THE BLANK ROW"
        Dim plugIn As velteza.velteza = PlugInWith(excel)
        ' Each item sits between two -1 values. Quantities keep their printed text ("1,246"), and
        ' the connector appears under its new name.
        Assert.Equal(New Object() {-1, "CHAMBERS", "16", "EA", -1, -1, "END CAPS", "8", "EA", -1, -1, "STONE", "1,246", "cf", -1,
                                   -1, "HVLV FC-24 FEED CONNECTOR", "4", "EA", -1, -1, "INSPECTION PORT", "2", "EA", -1},
                     Values(plugIn.velvilix_NewMaterialsList(New ResultBuffer)))
        ' The title is "MATERIALS LIST" followed by the model in upper case.
        Assert.Equal(New Object() {"MATERIALS LIST RECHARGER 280HD"}, Values(plugIn.velvilix_NewMaterialsListTitle(New ResultBuffer)))
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J6_CloseExcel_LeavesTheFileAsItWas()
        ' Raw bytes are compared, so any save on close would fail the test; the model and storage
        ' are changed first so that a save would surely alter the file.
        Dim before As Byte() = IO.File.ReadAllBytes(Calculator)
        Dim excel As clsReadExcel = LoadPicked(Calculator)
        excel.ChosenModel = "Recharger 900HD"
        excel.StorageRequired = 5000
        ' velvilix_CloseExcel gives LISP Nothing back.
        Assert.Null(PlugInWith(excel).velvilix_CloseExcel(New ResultBuffer))
        Assert.Equal(before, IO.File.ReadAllBytes(Calculator))
    End Sub

    <Fact>
    Sub J10_TestExcel_ReadsCellA59AndPasses()
        Dim status As New List(Of String)
        ' The file is picked inside the answer, just before cmdCheck is clicked, and the status
        ' lines are copied before Hide ends the dialog.
        Answer(Of frmExcelCheck)(Sub(f)
                                     Pick(Calculator)
                                     f.cmdCheck.PerformClick()
                                     status.AddRange(f.lstStatus.Items.Cast(Of String))
                                     f.Hide()
                                 End Sub)
        Dim result As ResultBuffer = New velteza.velteza().testexcel(New ResultBuffer)
        Assert.Contains("Value of cell: A59 is VELVILIX Hydrocad Calculator 2.6", status)
        Assert.Equal("Test completed - passed", status.Last())
        ' The result of testexcel is 1.0 when the last status line reports a pass.
        Assert.Equal(New Object() {1.0}, Values(result))
    End Sub

End Class
