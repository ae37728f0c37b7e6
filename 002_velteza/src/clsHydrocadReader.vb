' Reads a text report picked through a file dialog, pulls chamber layout, stone and storage
' figures out of recognised lines with regular expressions, and keeps them in public fields that
' SetExcel copies to a settings object and SetLisp packs into an AutoCAD ResultBuffer. doRead
' sends each line to one parser by keyword. The parsers share the unit flag MetricOrImperial:
' ChamberLengthLine sets it, and the size, spacing and adjustment parsers read it to choose a
' metric or an imperial pattern, so the effective-size line must come before those lines in the
' file. Numbers are parsed with invariant culture, so a period is the decimal separator.
Imports System.Text

Public Class clsHydrocadReader

    ''' <summary>
    ''' Only ChamberLengthLine changes this; it is compared with "metric" to pick patterns and with
    ''' "imperial" in SetExcel.
    ''' </summary>
    Public MetricOrImperial As String = "imperial"
    Public ChosenModel As String = ""
    ''' <summary>
    ''' Starts as "1 Header" and is overwritten only by ChangeHydrocadModelintoExcelModel for some
    ''' models; SetExcel fails if it is empty.
    ''' </summary>
    Public TypeOfSystem As String = "1 Header"
    Public ChamberLength As Decimal = 0
    Public ChamberWidth As Decimal = 0
    Public ChamberHeight As Decimal = 0
    Public ChamberHeightUnits As String
    Public ChamberLengthAdjustment As Decimal = 0
    ''' <summary>
    ''' OverallSizeLine first sets this to the chamber width; a later C-C row spacing line replaces
    ''' it.
    ''' </summary>
    Public ChamberSpacingCenterToCenterSpacing As Decimal = 0
    Public MaxColumns As Integer = 0
    Public BedLength As Decimal = 0
    Public BedLengthUnits As String = ""
    Public MaxRows As Integer = 0
    Public MaxBedWidth As Decimal = 0
    Public MaxBedWidthUnits As String = ""
    Public StoneDepthBelow As Decimal = 0
    Public StoneDepthBelowUnits As String = ""
    Public StoneDepthAbove As Decimal = 0
    Public StoneDepthAboveUnits As String = ""
    Public FieldHeight As Decimal = 0
    Public FieldHeightUnits As String
    ''' <summary>
    ''' Held as a percentage, e.g. 95; SetExcel divides it by 100, while SetLisp passes it
    ''' unchanged.
    ''' </summary>
    Public StonePorosity As Decimal = 0
    Public VolumeOfField As Decimal = 0
    Public VolumeOfFieldUnits As String = ""
    Public VolumeOfStone As Decimal = 0
    Public VolumeofStoneUnits As String = ""
    Public TotalStorage As Decimal = 0
    Public TotalStorageUnits As String = ""
    Public SideStone As Decimal = 0
    Public SideStoneUnits As String = ""
    Public EndStone As Decimal = 0
    Public EndStoneUnits As String = ""
    Public VolumeofStoneStorage As Decimal = 0
    Public VolumeofStoneStorageUnits As String = ""
    Public VolumeofChamberStorage As Decimal = 0
    Public VolumeofChamberStorageUnits As String = ""

    ''' <summary>
    ''' Collects the main parsed fields into one message box, with labels that follow the report's
    ''' own wording.
    ''' </summary>
    Public Sub Debug()
        Dim msg As String = MetricOrImperial

        msg &= "Chamber Model = [" & ChosenModel & "]" & vbNewLine
        msg &= "Effective Size = [" & ChamberLength.ToString() & "] L" & vbNewLine
        msg &= "Overall Size = [" & ChamberWidth.ToString() & "] with [" & ChamberLengthAdjustment.ToString() & "] Overlap" & vbNewLine
        msg &= "[" & ChamberSpacingCenterToCenterSpacing.ToString() & "] C-C Row Spacing " & vbNewLine
        msg &= "[" & MaxColumns.ToString() & "] Chambers/Row + ..... [" & EndStone.ToString() & "] End Stone = [" & BedLength.ToString() & "] Base Length " & vbNewLine
        msg &= "[" & MaxRows.ToString() & "] Rows X..... [" & SideStone.ToString() & "] Side Stone x 2 = [" & MaxBedWidth.ToString() & "] Base Width " & vbNewLine
        msg &= "[" & StoneDepthBelow.ToString() & "] Base +  XX Chamber Height + [" & StoneDepthAbove.ToString() & "] cover = " & vbNewLine
        msg &= "[" & StonePorosity.ToString() & "] % Voids" & vbNewLine
        msg &= "Chamber Storage + Stone Storage = [" & TotalStorage.ToString() & "] [" & TotalStorageUnits & "]" & vbNewLine
        msg &= vbNewLine

        MsgBox(msg)
    End Sub

    ''' <summary>
    ''' Fields are never reset here, so a line missing from a second file leaves the value from the
    ''' previous read in place.
    ''' </summary>
    Public Sub doRead()
        Dim frm As New frmOpenHydrocadFile
        frm.ShowDialog()

        ' Any dialog result other than "OK" cancels the read before a file is touched, and a path
        ' that does not exist ends it silently.
        If frm.ReturnValue <> "OK" Then
            frm.Dispose()
            Exit Sub
        End If

        Dim sFile As String = frm.txtExcelFile.Text

        frm.Close()
        frm.Dispose()

        If IO.File.Exists(sFile) Then
            Dim InputFile As IO.StreamReader = IO.File.OpenText(sFile)

            Dim sLine As String = InputFile.ReadLine()
            ' The Finally closes the reader even when a parser throws, for example when
            ' Decimal.Parse gets a capture that is not a number; the exception still leaves
            ' doRead.
            Try
            While sLine IsNot Nothing
                ' The tests run in this order and the first keyword found wins, so a line holding
                ' two keywords goes only to the earlier branch.
                If sLine.Contains("Chamber Model") Then
                    ChamberModelLine(sLine)
                ElseIf sLine.Contains("Effective Size") Then
                    ChamberLengthLine(sLine)
                ElseIf sLine.Contains("Overall Size") Then
                    OverallSizeLine(sLine)
                ElseIf sLine.Contains("C-C Row Spacing") Then
                    ccRowSpacingLine(sLine)
                ElseIf sLine.Contains("Row Length Adjustment") Then
                    RowLengthAdjustment(sLine)
                ElseIf sLine.Contains("Chambers/Row") Then
                    ' The Chambers/Row line starts a block of three: the next two lines are read
                    ' here and parsed by position as the rows/width line and the depth/height
                    ' line, whatever they contain, and the loop then reads on after them.
                    ChambersRow0(sLine)
                    sLine = InputFile.ReadLine()
                    If sLine IsNot Nothing Then ChambersRow1(sLine)
                    sLine = InputFile.ReadLine()
                    If sLine IsNot Nothing Then ChambersRow2(sLine)
                ElseIf sLine.Contains("Row Adjustment") Then
                    RowAdjustmentLine(sLine)
                ElseIf sLine.Contains("Voids") Then
                    VoidLine(sLine)
                ElseIf sLine.Contains("Chamber Storage + Stone Storage") Then
                    ChamberStorageLine(sLine)
                End If

                'Read the next line from the file...
                sLine = InputFile.ReadLine()
            End While
            Finally
            InputFile.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' For "Chamber Model = X R-280 " the group holds everything after the equals sign and Trim
    ''' leaves "X R-280"; the match ignores case and a line without the text keeps the old model.
    ''' </summary>
    Public Sub ChamberModelLine(ByVal sline As String)

        ' get the chamber model
        'Chamber Model = Velvilix R-280
        Dim match As System.Text.RegularExpressions.Match
        Dim pattern As New System.Text.RegularExpressions.Regex("Chamber Model =\s*(.*)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        match = pattern.Match(sline)

        If match.Success Then
            ChosenModel = match.Groups(1).Value.Trim()
        End If

    End Sub
    ''' <summary>
    ''' Only group 3 is used: the greedy ".*x\s" runs to the last "x " before the closing 'L or mL,
    ''' so in the sample below the length becomes 6.48.
    ''' </summary>
    Public Sub ChamberLengthLine(ByVal sline As String)
        ' The unit is chosen only by how the line ends, trailing whitespace aside. Any other ending
        ' keeps the previous value, which starts as "imperial".
        If sline.TrimEnd.EndsWith("cf") Then
            MetricOrImperial = "imperial"
        ElseIf sline.TrimEnd.EndsWith("m³") Or sline.TrimEnd.EndsWith("m�") Then
            MetricOrImperial = "metric"
        End If

        'Effective Size = 18.0 x 8 x 140 cf => 18.0" x 8 x 77.78"L => 4.63'W x 6.48'L 		
        Dim pattern As System.Text.RegularExpressions.Regex
        If MetricOrImperial = "metric" Then
            pattern = New System.Text.RegularExpressions.Regex("Effective Size\s*=.*x\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)(.*)=>.*x\s(.*)\s?mL", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            pattern = New System.Text.RegularExpressions.Regex("Effective Size\s*=.*x\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)(.*)=>.*x\s(.*)\s?'L", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            ChamberLength = Decimal.Parse(match.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    ''' <summary>
    ''' Imperial: the greedy ".*\s" leaves only the number before the "W, so the sample line gives
    ''' ChamberWidth 20.25 and the spacing 20.25 too; the Overlap group is captured but not stored,
    ''' since ChamberLengthAdjustment comes from RowLengthAdjustment.
    ''' </summary>
    Public Sub OverallSizeLine(ByVal sline As String)
        'Overall Size = 20.25"W x 10.75'W with 0.75' Overlap
        Dim pattern As System.Text.RegularExpressions.Regex
        If MetricOrImperial = "metric" Then
            pattern = New System.Text.RegularExpressions.Regex("Overall Size\s*=\s([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s?mmW.*with\s(.*)\s?m\s?Overlap", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            pattern = New System.Text.RegularExpressions.Regex("Overall Size\s*=.*\s(.*)""W.*\s(.*)'\s?Overlap", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            ChamberWidth = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            ChamberSpacingCenterToCenterSpacing = ChamberWidth
        End If
    End Sub
    ''' <summary>
    ''' The group takes everything between the first "= " and the inch or mm marker, so that text
    ''' must be a bare number or Decimal.Parse throws.
    ''' </summary>
    Public Sub ccRowSpacingLine(ByVal sline As String)
        Dim pattern As System.Text.RegularExpressions.Regex
        If MetricOrImperial = "metric" Then
            pattern = New System.Text.RegularExpressions.Regex("=\s(.*)\s*mm C-C Row Spacing", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            pattern = New System.Text.RegularExpressions.Regex("=\s(.*)\s*"" C-C Row Spacing", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            ChamberSpacingCenterToCenterSpacing = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    ''' <summary>
    ''' For the imperial sample the group is "0" and the adjustment becomes 0; the metric form needs
    ''' the "m" followed by two "x" separators later in the line.
    ''' </summary>
    Public Sub RowLengthAdjustment(ByVal sline As String)
        'Row Length Adjustment = 0 m x Cover Length x Cover Width, manhole Side Slope=2.00:1 
        'Row Length Adjustment = 0' x Cover Length x Cover Width
        Dim pattern As System.Text.RegularExpressions.Regex
        If MetricOrImperial = "metric" Then
            pattern = New System.Text.RegularExpressions.Regex("Row Length Adjustment\s*=\s(.*)\s*m\s*x.*x", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Else
            pattern = New System.Text.RegularExpressions.Regex("Row Length Adjustment\s*=\s(.*)'\s*x.*x", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            ChamberLengthAdjustment = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    ''' <summary>
    ''' Each stone and length group uses \d+\.?\d+, which needs at least two digits, so a value
    ''' written with one digit such as 5' makes the line fail and keeps the old fields.
    ''' </summary>
    Public Sub ChambersRow0(ByVal sline As String)
        '4 Chambers/Row + 0.67' End Stone = 37' Base Length 
        Dim pattern As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(.*)\s*Chambers/Row.*\s\+?(\d+\.?\d+)\s?(.*)End Stone.*\s+(\d+\.?\d+)\s?(.*)Base Length", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            ' For the sample the group is "4 " with the space before the keyword; Int32.Parse with
            ' default styles accepts trailing white space, giving 4.
            MaxColumns = Int32.Parse(match.Groups(1).Value)
            EndStone = Decimal.Parse(match.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)
            ' The unit captures keep any space that follows them, e.g. "' " for feet, and are
            ' stored as they are.
            EndStoneUnits = match.Groups(3).Value
            BedLength = Decimal.Parse(match.Groups(4).Value, Globalization.CultureInfo.InvariantCulture)
            BedLengthUnits = match.Groups(5).Value
        End If
    End Sub
    ''' <summary>
    ''' For the sample line this gives 6 rows, side stone 1.17 with unit "' " and base width 18.33
    ''' with unit "'"; the greedy ".*\+\s" moves to the last "+ " so that the side stone value is
    ''' the one taken.
    ''' </summary>
    Public Sub ChambersRow1(ByVal sline As String)
        '6 Rows x 1.17' + 1.17' Side Stone x 2 = 18.33' Base Width 
        Dim pattern As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(\d+) Rows.*\+\s(\d+\.?\d+)\s?(.*)Side Stone.*\s(\d+\.?\d+)\s?(.*) Base Width", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            MaxRows = Int32.Parse(match.Groups(1).Value)
            SideStone = Decimal.Parse(match.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)
            SideStoneUnits = match.Groups(3).Value
            MaxBedWidth = Decimal.Parse(match.Groups(4).Value, Globalization.CultureInfo.InvariantCulture)
            MaxBedWidthUnits = match.Groups(5).Value
        End If
    End Sub
    ''' <summary>
    ''' The sample line gives stone below 1.00, chamber height 3.21, stone above 1.00 and field
    ''' height 5.21, each with the unit "'"; all four numbers must match or none of the fields
    ''' change.
    ''' </summary>
    Public Sub ChambersRow2(ByVal sline As String)
        '1.00' Base +  3.21' Chamber Height + 1.00' Cover = 5.21' Field Height 
        Dim pattern As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(\d+\.?\d+)\s?(.*) Base.*\s(\d+\.?\d+)\s?(.*) Chamber Height.*\s(\d+\.?\d+)\s?(.*) Cover.*\s(\d+\.?\d+)\s?(.*) Field Height", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            StoneDepthBelow = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            StoneDepthBelowUnits = match.Groups(2).Value
            ChamberHeight = Decimal.Parse(match.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
            ChamberHeightUnits = match.Groups(4).Value
            StoneDepthAbove = Decimal.Parse(match.Groups(5).Value, Globalization.CultureInfo.InvariantCulture)
            StoneDepthAboveUnits = match.Groups(6).Value
            FieldHeight = Decimal.Parse(match.Groups(7).Value, Globalization.CultureInfo.InvariantCulture)
            FieldHeightUnits = match.Groups(8).Value
        End If
    End Sub

    ''' <summary>
    ''' The greedy ".*=" moves to the last equals sign, so the sample gives 1.706 and not one of the
    ''' two addends; the unit group takes the text between the number and "Chamber Storage".
    ''' </summary>
    Public Sub RowAdjustmentLine(ByVal sline As String)
        '=  1.350 + 0.356 = 1.706 Chamber Storage 
        Dim pattern As New System.Text.RegularExpressions.Regex(".*=\s*([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)Chamber Storage", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            VolumeofChamberStorage = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            VolumeofChamberStorageUnits = match.Groups(2).Value
        End If

    End Sub
    ''' <summary>
    ''' One pattern reads four numbers in order: field volume, stone volume, the void percentage
    ''' before "% Voids" and stone storage, with a unit after each volume.
    ''' </summary>
    Public Sub VoidLine(ByVal sline As String)
        '856.896 cf Field Volume =  226.219 cf Stone x  95% Voids =  214.908 cf Stone Storage 
        Dim pattern As New System.Text.RegularExpressions.Regex("([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)\sField.*=\s*([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)Stone.*x\s?(\d+\.?\d+)% Voids.*=\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*) Stone Storage", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            VolumeOfField = Decimal.Parse(match.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            VolumeOfFieldUnits = match.Groups(2).Value
            VolumeOfStone = Decimal.Parse(match.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
            VolumeofStoneUnits = match.Groups(4).Value
            ' The percentage is kept as written (95 stays 95); SetExcel turns it into a fraction.
            StonePorosity = Decimal.Parse(match.Groups(5).Value, Globalization.CultureInfo.InvariantCulture)
            VolumeofStoneStorage = Decimal.Parse(match.Groups(6).Value, Globalization.CultureInfo.InvariantCulture)
            VolumeofStoneStorageUnits = match.Groups(7).Value
        End If

    End Sub
    ''' <summary>
    ''' The unit group is greedy up to the last " =", so in the sample it is "cf" and the ac-ft
    ''' figure after it is ignored; the total becomes 247.8179.
    ''' </summary>
    Public Sub ChamberStorageLine(ByVal sline As String)
        '32.910 cf Chamber Storage + 214.908 cf Stone Storage = 247.8179 cf = 5.69 ac-ft 
        Dim pattern As New System.Text.RegularExpressions.Regex("Chamber Storage.*Stone Storage = ([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)\s=", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = pattern.Match(sline)
        If match.Success Then
            Dim value As String = match.Groups(1).Value
            ' Thousands separators that the number pattern allows, as in "1,247.8", are removed
            ' before parsing.
            value = value.Replace(",", "")
            TotalStorage = Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)
            TotalStorageUnits = match.Groups(2).Value
        End If
    End Sub

    ''' <summary>
    ''' Checks run in this order and stop at the first failure with a message box and False;
    ''' assignments already made to ExcelSettings stay in place. A value of zero or less counts as
    ''' missing.
    ''' </summary>
    Public Function SetExcel(ByVal ExcelSettings As clsReadExcel) As Boolean
        ' The translation runs before the TypeOfSystem check because, for some models, it also
        ' sets TypeOfSystem as a side effect.
        If Me.ChangeHydrocadModelintoExcelModel(ChosenModel) <> "" Then
            ExcelSettings.ChosenModel = Me.ChangeHydrocadModelintoExcelModel(ChosenModel)
        Else
            MsgBox("Unable to process they Hydrocad model : '" & ChosenModel & "'. This model is not included in this software")
            Return False
        End If

        If TypeOfSystem <> "" Then
            ExcelSettings.TypeOfSystem = TypeOfSystem
        Else
            MsgBox("Missing # of headers")
            Return False
        End If

        If MetricOrImperial = "imperial" Then
            ExcelSettings.Units = "ENGLISH"
        Else
            ExcelSettings.Units = "METRIC"
        End If

        If StonePorosity > 0 Then
            ' A percentage of 95 becomes 0.95 here.
            ExcelSettings.StonePorosity = StonePorosity / 100
        Else
            MsgBox("Missing StonePorosity")
            Return False
        End If

        If StoneDepthAbove > 0 Then
            ExcelSettings.StoneDepthAbove = StoneDepthAbove
        Else
            MsgBox("Missing StoneDepthAbove")
            Return False
        End If

        If StoneDepthBelow > 0 Then
            ExcelSettings.StoneDepthBelow = StoneDepthBelow
        Else
            MsgBox("Missing StoneDepthBelow")
            Return False
        End If

        If MaxBedWidth > 0 Then
            ExcelSettings.MaximumAllowableBedWidth = MaxBedWidth
        Else
            MsgBox("Missing MaxBedWidth")
            Return False
        End If

        If TotalStorage > 0 Then
            ExcelSettings.StorageRequired = TotalStorage
        Else
            MsgBox("Missing ChamberStorage")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds each parsed value to a new buffer under a fixed lower-case key, with a helper chosen by
    ''' the field's type. Porosity goes in as a percentage, and the two stone-depth unit strings are
    ''' not added.
    ''' </summary>
    Public Function SetLisp() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim rbResult As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Call ceResultBuffer.AddStringToResult(rbResult, "metricorimperial", MetricOrImperial)
        Call ceResultBuffer.AddStringToResult(rbResult, "chosenmodel", ChosenModel)
        Call ceResultBuffer.AddStringToResult(rbResult, "typeofsystem", TypeOfSystem)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "chamberlength", ChamberLength)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "chamberwidth", ChamberWidth)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "chamberheight", ChamberHeight)
        Call ceResultBuffer.AddStringToResult(rbResult, "chamberheightunits", ChamberHeightUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "chamberlengthadjustment", ChamberLengthAdjustment)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "chamberspacingcentertocenterspacing", ChamberSpacingCenterToCenterSpacing)
        Call ceResultBuffer.AddIntegerToResult(rbResult, "maxcolumns", MaxColumns)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "bedlength", BedLength)
        Call ceResultBuffer.AddStringToResult(rbResult, "bedlengthunits", BedLengthUnits)
        Call ceResultBuffer.AddIntegerToResult(rbResult, "maxrows", MaxRows)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "maxbedwidth", MaxBedWidth)
        Call ceResultBuffer.AddStringToResult(rbResult, "maxbedwidthunits", MaxBedWidthUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "stonedepthbelow", StoneDepthBelow)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "stonedepthabove", StoneDepthAbove)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "fieldheight", FieldHeight)
        Call ceResultBuffer.AddStringToResult(rbResult, "fieldheightunits", FieldHeightUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "volumeofchamberstorage", VolumeofChamberStorage)
        Call ceResultBuffer.AddStringToResult(rbResult, "volumeofchamberstorageunits", VolumeofChamberStorageUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "volumeoffield", VolumeOfField)
        Call ceResultBuffer.AddStringToResult(rbResult, "volumeoffieldunits", VolumeOfFieldUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "volumeofstone", VolumeOfStone)
        Call ceResultBuffer.AddStringToResult(rbResult, "volumeofstoneunits", VolumeofStoneUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "stoneporosity", StonePorosity)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "volumeofstonestorage", VolumeofStoneStorage)
        Call ceResultBuffer.AddStringToResult(rbResult, "volumeofstonestorageunits", VolumeofStoneStorageUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "totalstorage", TotalStorage)
        Call ceResultBuffer.AddStringToResult(rbResult, "totalstorageunits", TotalStorageUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "endstone", EndStone)
        Call ceResultBuffer.AddStringToResult(rbResult, "endstoneunits", EndStoneUnits)
        Call ceResultBuffer.AddDecimalToResult(rbResult, "sidestone", SideStone)
        Call ceResultBuffer.AddStringToResult(rbResult, "sidestoneunits", SideStoneUnits)

        Return rbResult
    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive on the trimmed model text; any name not listed returns
    ''' "", which SetExcel reports as an unsupported model. Several names map to the same result.
    ''' </summary>
    Public Function ChangeHydrocadModelintoExcelModel(ByVal HydrocadModel As String) As String

        Select Case HydrocadModel
            Case "Velvilix C-100"
                ' Only the first three cases set TypeOfSystem; the others keep whatever value it
                ' already has, starting with "1 Header".
                TypeOfSystem = "2 Header"
                Return "Contactor 100HD"
            Case "Velvilix R-150XLHD"
                TypeOfSystem = "1 Header"
                Return "Recharger 150XLHD"
            Case "Velvilix R-180"
                TypeOfSystem = "1 Header"
                Return "Recharger 180HD"
            Case "Velvilix R-280"
                Return "Recharger 280HD"
            Case "Velvilix R-330XL"
                Return "Recharger 330XLHD"
            Case "Velvilix R-900HD"
                Return "Recharger 900HD"
            Case "Velvilix R-V8"
                Return "Recharger 150XLHD"
            Case "Velvilix R-V8HD"
                Return "Recharger V8HD"
            Case "Velvilix R-V8HD-F-110x4"
                Return "Recharger V8HD"
            Case Else
                Return ""
        End Select

    End Function

End Class
