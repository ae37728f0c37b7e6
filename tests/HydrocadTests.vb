Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>J2, J3: the HydroCAD report, behind the registration check.</summary>
Public Class HydrocadTests

    ''' <summary>doRead as VelvilixHydrocad runs it: the report is picked in frmOpenHydrocadFile.</summary>
    Private Function Read(name As String) As clsHydrocadReader
        ' PickReport has to run before doRead, because doRead takes the report from
        ' frmOpenHydrocadFile rather than from an argument.
        Dim reader As New clsHydrocadReader
        PickReport(Report(name))
        reader.doRead()
        Return reader
    End Function

    <Fact>
    Sub J2_VelvilixHydrocad_LoadsTheReportIntoTheCalculator()
        Dim reader As clsHydrocadReader = Read("imperial.txt")
        ' Lengths, widths and storage are Decimal literals (suffix D), and the column and row
        ' counts are plain Integer. Each expected value must match the type of the reader's
        ' property, because Assert.Equal compares the boxed elements with Equals and 7D is not
        ' equal to 7.
        Assert.Equal(New Object() {"imperial", "Velvilix R-180", 7.12D, 51D, 63D, 7, 6, 1D, 1D, 40D, 4726D},
                     New Object() {reader.MetricOrImperial, reader.ChosenModel, reader.ChamberLength, reader.ChamberWidth, reader.ChamberSpacingCenterToCenterSpacing,
                                   reader.MaxColumns, reader.MaxRows, reader.StoneDepthBelow, reader.StoneDepthAbove, reader.StonePorosity, reader.TotalStorage})

        Dim excel As New clsReadExcel(Calculator)
        ' The chamber count is taken before SetExcel so that the later NotEqual proves SetExcel
        ' wrote the report into the workbook.
        Dim chambersBefore As Double = excel.NumberOfChambersLong
        Assert.True(reader.SetExcel(excel))
        excel.CheckValidity()
        Assert.True(excel.IsValid)
        ' The report's "Velvilix R-180" comes back from the workbook as "Recharger 180HD".
        ' Porosity comes back as the string "0.4", while storage and bed width come back as
        ' Double.
        Assert.Equal(New Object() {"Recharger 180HD", "1 Header", "ENGLISH", "0.4", 4726.0, 33.84},
                     New Object() {excel.ChosenModel, excel.TypeOfSystem, excel.Units, excel.StonePorosity, excel.StorageRequired, excel.MaximumAllowableBedWidth})
        ' This is read after CheckValidity because the adjustment comes from the data sheet that
        ' the units pick: ENGLISH gives 0.44 here, and the metric report gives 0.13 below.
        Assert.Equal(0.44, excel.ChamberLengthAdjustment)
        Assert.NotEqual(chambersBefore, excel.NumberOfChambersLong)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J2_MetricReport_SetsMetricAndTwoHeaders()
        Dim reader As clsHydrocadReader = Read("metric.txt")
        ' In the metric report the width and spacing are in millimetres (864, 1164), while the
        ' length stays in metres (2.17).
        Assert.Equal(New Object() {"metric", 2.17D, 864D, 1164D, 0.13D, 8, 4, 28.86D},
                     New Object() {reader.MetricOrImperial, reader.ChamberLength, reader.ChamberWidth, reader.ChamberSpacingCenterToCenterSpacing,
                                   reader.ChamberLengthAdjustment, reader.MaxColumns, reader.MaxRows, reader.TotalStorage})
        Dim excel As New clsReadExcel(Calculator)
        Assert.True(reader.SetExcel(excel))
        excel.CheckValidity()
        ' A metric report fills the workbook as "2 Header" with METRIC units, against "1 Header"
        ' and ENGLISH for the imperial one.
        Assert.Equal(New Object() {"Contactor 100HD", "2 Header", "METRIC"}, New Object() {excel.ChosenModel, excel.TypeOfSystem, excel.Units})
        Assert.Equal(0.13, excel.ChamberLengthAdjustment)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J2_Lines_AreReadAsTheReportPrintsThem_WhateverTheCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as its decimal separator, so culture-dependent parsing would misread
        ' "2.17" or "1.706". The Finally puts the thread's culture back so that later tests on the
        ' same thread are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim reader As New clsHydrocadReader
            ' Each line parser gets one raw report line, trailing spaces and tab included, as the
            ' report prints it.
            reader.ChamberLengthLine("Effective Size= 762mmW x 305mmH => 0.18 m² x 2.17 mL = 0.39 m³ " & vbTab)
            reader.ChambersRow0("4 Chambers/Row + 0.67' End Stone = 37' Base Length ")
            ' Of "1.350 + 0.356 = 1.706", only the total ends up in VolumeofChamberStorage.
            reader.RowAdjustmentLine("=  1.350 + 0.356 = 1.706 Chamber Storage ")
            Assert.Equal(New Object() {"metric", 2.17D, 4, 0.67D, 37D, 1.706D},
                         New Object() {reader.MetricOrImperial, reader.ChamberLength, reader.MaxColumns, reader.EndStone, reader.BedLength, reader.VolumeofChamberStorage})
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Sub J2_SetExcel_RefusesAnUnknownModelAndAMissingValue()
        Dim excel As New clsReadExcel(Calculator)
        Dim messages As New List(Of String)
        Dim reader As clsHydrocadReader = Read("imperial.txt")
        ' The model is swapped only after a full read, so the unknown name is the only reason
        ' SetExcel can refuse.
        reader.ChosenModel = "Velvilix X-1"
        ' A message catcher is set before each expected refusal, because each refusal shows one
        ' message box.
        CloseMessage(messages)
        Assert.False(reader.SetExcel(excel))
        ' The report is read again so that the bad model from the first case cannot also trip the
        ' second.
        reader = Read("imperial.txt")
        ' A porosity of zero counts as missing.
        reader.StonePorosity = 0
        CloseMessage(messages)
        Assert.False(reader.SetExcel(excel))
        ' The expected text keeps the message's own wording letter for letter, since the
        ' comparison is exact.
        Assert.Equal({"Unable to process they Hydrocad model : 'Velvilix X-1'. This model is not included in this software", "Missing StonePorosity"}, messages)
        excel.CloseExcel()
    End Sub

    <Fact>
    Sub J3_GetVelvilixHydrocad_HandsTheReportToLisp()
        ' The output of SetLisp is turned into the ResultBuffer that LISP would receive, then its
        ' groups are looked up by lower-case name.
        Dim list As ResultBuffer = AsArgument(Read("imperial.txt").SetLisp())
        Assert.Equal(New Object() {"Velvilix R-180"}, Values(ceResultBuffer.GetGroup(list, "chosenmodel")))
        Assert.Equal(New Object() {4726.0}, Values(ceResultBuffer.GetGroup(list, "totalstorage")))
        ' The row count arrives as a 16-bit integer, so CShort is needed for the boxed values to
        ' be equal.
        Assert.Equal(New Object() {CShort(6)}, Values(ceResultBuffer.GetGroup(list, "maxrows")))
        Assert.Equal(New Object() {"imperial"}, Values(ceResultBuffer.GetGroup(list, "metricorimperial")))
        ' Pinning the total length makes any added or dropped item fail the test.
        Assert.Equal(34, ceResultBuffer.ListLength(list))
    End Sub

End Class
