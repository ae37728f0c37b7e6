' Reads a plain-text storage report chosen through frmOpenHydrocadFile and pulls the chamber
' model, chamber and bed sizes, stone depths, porosity and storage volumes into public fields.
' doRead scans the report line by line, and each label it finds sends that line to one regex
' parser that overwrites its fields. The unit system is set only by the "Effective Size" line, so
' that line must come before the lines whose patterns depend on units. After reading, SetExcel
' checks the fields and copies them into a clsReadExcel, and SetLisp packs every field into a
' ResultBuffer.
Imports System.IO
Imports System.Text.RegularExpressions
Public Class clsHydrocadReader
    ''' <summary>
    ''' Set only by ChamberLengthLine. OverallSizeLine, ccRowSpacingLine and RowLengthAdjustment
    ''' pick their metric or imperial pattern from it.
    ''' </summary>
    Public MetricOrImperial As String = "imperial"
    ''' <summary>
    ''' Holds the trimmed text after "Chamber Model =". SetExcel accepts it only if it matches one
    ''' of the Case labels in ChangeHydrocadModelintoExcelModel.
    ''' </summary>
    Public ChosenModel As String = ""
    Public TypeOfSystem As String = "1 Header" 'default is only one Header
    Public ChamberLength As Decimal = 0
    Public ChamberWidth As Decimal = 0
    Public ChamberHeight As Decimal = 0
    ''' <summary>
    ''' Unlike most unit fields, this one and FieldHeightUnits start as Nothing, not "", and stay
    ''' that way until ChambersRow2 matches.
    ''' </summary>
    Public ChamberHeightUnits As String
    Public ChamberLengthAdjustment As Decimal = 0
    ''' <summary>
    ''' OverallSizeLine first sets this to the chamber width, and a later "C-C Row Spacing" line
    ''' replaces it with the printed spacing.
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
    ''' Kept as the printed percentage, for example 40.0 for "40.0% Voids". SetExcel divides it by
    ''' 100.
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
    ''' Shows the parsed values in one message box, laid out like the report lines they came from,
    ''' so a wrong match can be spotted by eye.
    ''' </summary>
    Sub Debug()
        Dim sDebug As String = MetricOrImperial
        sDebug &= "Chamber Model = [" & Me.ChosenModel & "]" & vbCrLf
        sDebug &= "Effective Size = [" & Me.ChamberLength.ToString & "] L" & vbCrLf
        sDebug &= "Overall Size = [" & Me.ChamberWidth.ToString & "] with [" & Me.ChamberLengthAdjustment.ToString & "] Overlap" & vbCrLf
        sDebug &= "[" & Me.ChamberSpacingCenterToCenterSpacing.ToString() & "] C-C Row Spacing " & vbCrLf
        sDebug &= "[" & Me.MaxColumns.ToString & "] Chambers/Row + ..... [" & Me.EndStone.ToString & "] End Stone = [" & Me.BedLength.ToString & "] Base Length " & vbCrLf
        sDebug &= "[" & Me.MaxRows.ToString & "] Rows X..... [" & Me.SideStone.ToString & "] Side Stone x 2 = [" & Me.MaxBedWidth.ToString & "] Base Width " & vbCrLf
        sDebug &= "[" & Me.StoneDepthBelow.ToString & "] Base +  XX Chamber Height + [" & Me.StoneDepthAbove.ToString & "] cover = " & vbCrLf
        sDebug &= "[" & Me.StonePorosity.ToString & "] % Voids" & vbCrLf
        sDebug &= "Chamber Storage + Stone Storage = [" & Me.TotalStorage.ToString & "] [" & Me.TotalStorageUnits & "]" & vbCrLf
        sDebug &= vbCrLf
        MsgBox(sDebug)
    End Sub

    Public Sub doRead()
        Dim frmOpen As New frmOpenHydrocadFile
        frmOpen.ShowDialog()
        ' Any result other than "OK" leaves every field as it was.
        If frmOpen.ReturnValue <> "OK" Then
            frmOpen.Dispose()
            Exit Sub
        End If
        ' The path is read before the form is closed and disposed.
        Dim sFileName As String = frmOpen.txtExcelFile.Text

        frmOpen.Close()
        frmOpen.Dispose()

        ' A path that does not exist is skipped with no message, so the fields keep their previous
        ' values.
        If File.Exists(sFileName) = True Then
            Dim objReader As StreamReader = File.OpenText(sFileName)
            Dim sIn As String
            sIn = objReader.ReadLine
            ' A Decimal.Parse or Integer.Parse failure in any parser propagates out of doRead. The
            ' Finally still closes the reader, and fields parsed before the failure keep their new
            ' values.
            Try
            ' Labels are tested in this order and only the first one found is used, so a line
            ' holding two labels reaches only the earlier branch. "Row Length Adjustment" is
            ' tested before "Row Adjustment", and the full "Chamber Storage + Stone Storage" text
            ' is required, so the "Chamber Storage" on the Row Adjustment line does not send it to
            ' the storage parser.
            Do While Not (sIn Is Nothing)
                'get Chamber Model
                If sIn.Contains("Chamber Model") Then
                    ChamberModelLine(sIn)
                'get Chamber dimensions
                ElseIf sIn.Contains("Effective Size") Then
                    ChamberLengthLine(sIn)
                ElseIf sIn.Contains("Overall Size") Then
                    OverallSizeLine(sIn)
                'get row spacing
                ElseIf sIn.Contains("C-C Row Spacing") Then
                    ccRowSpacingLine(sIn)
                ElseIf sIn.Contains("Row Length Adjustment") Then
                    RowLengthAdjustment(sIn)
                ElseIf sIn.Contains("Chambers/Row") Then
                    ' The two physical lines after the "Chambers/Row" line are taken as the rows
                    ' and height lines without checking their labels. The ReadLine at the bottom
                    ' of the loop then moves past all three lines.
                    Call ChambersRow0(sIn)
                    sIn = objReader.ReadLine()
                    If Not (sIn Is Nothing) Then Call ChambersRow1(sIn)
                    sIn = objReader.ReadLine
                    If Not (sIn Is Nothing) Then Call ChambersRow2(sIn)
                'get row adjustment
                ElseIf sIn.Contains("Row Adjustment") Then
                    RowAdjustmentLine(sIn)
                'getvoid porosity
                ElseIf sIn.Contains("Voids") Then
                    VoidLine(sIn)
                ElseIf sIn.Contains("Chamber Storage + Stone Storage") Then
                    ChamberStorageLine(sIn)
                End If

                ' At end of file ReadLine returns Nothing, which ends the loop. This also happens
                ' when one of the extra reads above already hit the end.
                sIn = objReader.ReadLine
            Loop
            Finally
            objReader.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Everything after "=" up to the end of the line is captured and trimmed, so trailing text on
    ''' that line becomes part of the model name.
    ''' </summary>
    Sub ChamberModelLine(ByVal sline As String)
        Dim reg As New Regex("Chamber Model =\s*(.*)", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.ChosenModel = m.Groups(1).Value.Trim
        End If
    End Sub
    ''' <summary>
    ''' The unit system is decided from the line ending, trailing whitespace aside: "cf" gives
    ''' imperial and "m³" gives metric.
    ''' Any other ending keeps the current value, which defaults to imperial.
    ''' </summary>
    Sub ChamberLengthLine(ByVal sline As String)
        If sline.TrimEnd.EndsWith("cf") Then
            Me.MetricOrImperial = "imperial"
        ElseIf sline.TrimEnd.EndsWith("m³") Or sline.TrimEnd.EndsWith("m³") Then
            Me.MetricOrImperial = "metric"
        End If
        Dim reg As Regex
        ' The pattern keeps the text between the last "x " and "'L" (or "mL"), and the line must
        ' also contain "=>". For example, "Effective Size= 44.6"W x 30.0"H => 6.45 sf x 7.12'L =
        ' 45.9 cf" gives group 3 = "7.12", so ChamberLength becomes 7.12.
        If Me.MetricOrImperial = "metric" Then
            reg = New Regex("Effective Size\s*=.*x\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)(.*)=>.*x\s(.*)\s?mL", RegexOptions.IgnoreCase)
        Else
            reg = New Regex("Effective Size\s*=.*x\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)(.*)=>.*x\s(.*)\s?'L", RegexOptions.IgnoreCase)
        End If
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.ChamberLength = Decimal.Parse(m.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    ''' <summary>
    ''' Only group 1, the width before "W", is stored, and the overlap group is matched but not
    ''' used. In metric mode the width must directly follow "= ", and a width over three digits must
    ''' be written with commas, such as "1,295", which Decimal.Parse under the invariant culture
    ''' reads as 1295.
    ''' </summary>
    Sub OverallSizeLine(ByVal sline As String)
        Dim reg As Regex
        If Me.MetricOrImperial = "metric" Then
            reg = New Regex("Overall Size\s*=\s([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s?mmW.*with\s(.*)\s?m\s?Overlap", RegexOptions.IgnoreCase)
        Else
            ' For example, "Overall Size= 51.0"W x 30.0"H x 7.56'L with 0.44' Overlap" gives group
            ' 1 = "51.0".
            reg = New Regex("Overall Size\s*=.*\s(.*)""W.*\s(.*)'\s?Overlap", RegexOptions.IgnoreCase)
        End If
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.ChamberWidth = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            ' This spacing is only a fallback, so a "C-C Row Spacing" line read after this one
            ' wins.
            Me.ChamberSpacingCenterToCenterSpacing = Me.ChamberWidth
        End If
    End Sub
    ''' <summary>
    ''' The capture starts at the first "= " in the line and runs to the unit before "C-C Row
    ''' Spacing". For example, "... = 60.0" C-C Row Spacing" gives 60.0.
    ''' </summary>
    Sub ccRowSpacingLine(ByVal sline As String)
        Dim reg As Regex
        If Me.MetricOrImperial = "metric" Then
            reg = New Regex("=\s(.*)\s*mm C-C Row Spacing", RegexOptions.IgnoreCase)
        Else
            reg = New Regex("=\s(.*)\s*"" C-C Row Spacing", RegexOptions.IgnoreCase)
        End If
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.ChamberSpacingCenterToCenterSpacing = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    ''' <summary>
    ''' The value between "= " and the unit is parsed with the invariant culture, so a signed value
    ''' such as "+0.44" in "Row Length Adjustment= +0.44' x 6.45 sf x 4 rows" becomes 0.44.
    ''' </summary>
    Sub RowLengthAdjustment(ByVal sline As String)
        Dim reg As Regex
        If Me.MetricOrImperial = "metric" Then
            reg = New Regex("Row Length Adjustment\s*=\s(.*)\s*m\s*x.*x", RegexOptions.IgnoreCase)
        Else
            reg = New Regex("Row Length Adjustment\s*=\s(.*)'\s*x.*x", RegexOptions.IgnoreCase)
        End If
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.ChamberLengthAdjustment = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub
    Sub ChambersRow0(ByVal sline As String)
        ' The chamber count is everything before "Chambers/Row", so the line must begin with that
        ' integer. Integer.Parse accepts the surrounding whitespace that the greedy group keeps.
        ' The End Stone value may follow its "+" directly, as in "+1.00'", or after a space.
        Dim reg As New Regex("(.*)\s*Chambers/Row.*\s\+?(\d+\.?\d+)\s?(.*)End Stone.*\s+(\d+\.?\d+)\s?(.*)Base Length", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            'Chambers/Row, EndStone, BedLength
            Me.MaxColumns = Integer.Parse(m.Groups(1).Value)
            ' Each \d+\.?\d+ group needs at least two digits, so "1.00" or "12" matches but a bare
            ' "5" fails the whole line. In "12 Chambers/Row x 7.12' Long +1.00' End Stone x 2 =
            ' 87.44' Base Length", the groups are "12 ", "1.00", "' ", "87.44" and "' ". The unit
            ' strings keep their trailing space.
            Me.EndStone = Decimal.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)
            Me.EndStoneUnits = m.Groups(3).Value
            Me.BedLength = Decimal.Parse(m.Groups(4).Value, Globalization.CultureInfo.InvariantCulture)
            Me.BedLengthUnits = m.Groups(5).Value
        End If
    End Sub
    Sub ChambersRow1(ByVal sline As String)
        ' Unlike ChambersRow0, a space must follow the "+". For example, "4 Rows x 51.0" Wide +
        ' 9.0" Side Stone x 2 = 17.50' Base Width" gives MaxRows 4, SideStone 9.0 and MaxBedWidth
        ' 17.50, with units "\" " and "'".
        Dim reg As New Regex("(\d+) Rows.*\+\s(\d+\.?\d+)\s?(.*)Side Stone.*\s(\d+\.?\d+)\s?(.*) Base Width", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.MaxRows = Integer.Parse(m.Groups(1).Value)
            Me.SideStone = Decimal.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)
            Me.SideStoneUnits = m.Groups(3).Value
            Me.MaxBedWidth = Decimal.Parse(m.Groups(4).Value, Globalization.CultureInfo.InvariantCulture)
            Me.MaxBedWidthUnits = m.Groups(5).Value
        End If
    End Sub
    Sub ChambersRow2(ByVal sline As String)
        ' The four values must appear in the order base, chamber height, cover, field height. For
        ' example, "12.0" Base + 30.0" Chamber Height + 18.0" Cover = 5.00' Field Height" gives
        ' 12.0, 30.0, 18.0 and 5.00, each with unit "\"". IgnoreCase lets "cover" match "Cover".
        Dim reg As New Regex("(\d+\.?\d+)\s?(.*) Base.*\s(\d+\.?\d+)\s?(.*) Chamber Height.*\s(\d+\.?\d+)\s?(.*) Cover.*\s(\d+\.?\d+)\s?(.*) Field Height", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.StoneDepthBelow = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            Me.StoneDepthBelowUnits = m.Groups(2).Value
            Me.ChamberHeight = Decimal.Parse(m.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
            Me.ChamberHeightUnits = m.Groups(4).Value
            Me.StoneDepthAbove = Decimal.Parse(m.Groups(5).Value, Globalization.CultureInfo.InvariantCulture)
            Me.StoneDepthAboveUnits = m.Groups(6).Value
            Me.FieldHeight = Decimal.Parse(m.Groups(7).Value, Globalization.CultureInfo.InvariantCulture)
            Me.FieldHeightUnits = m.Groups(8).Value
        End If
    End Sub
    Sub RowAdjustmentLine(ByVal sline As String)
        ' This label comes from the Row Adjustment line, but the value stored is the chamber
        ' storage volume printed on it, the total after the last "=".
        Dim reg As New Regex(".*=\s*([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)Chamber Storage", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            ' For example, "... = 567.8 cf Chamber Storage" gives 567.8 with units "cf ".
            Me.VolumeofChamberStorage = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            Me.VolumeofChamberStorageUnits = m.Groups(2).Value
        End If

    End Sub

    Sub VoidLine(ByVal sline As String)
        ' The whole stone calculation must be on one line. For example, "1,234.5 cf Field - 567.8
        ' cf Chambers = 666.7 cf Stone x 40.0% Voids = 266.7 cf Stone Storage" gives field 1234.5,
        ' stone 666.7, porosity 40.0 and stone storage 266.7. The greedy ".*=" backs up to the "="
        ' that still has "% Voids" after it.
        Dim reg As New Regex("([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)\sField.*=\s*([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)Stone.*x\s?(\d+\.?\d+)% Voids.*=\s?([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*) Stone Storage", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Me.VolumeOfField = Decimal.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            Me.VolumeOfFieldUnits = m.Groups(2).Value
            Me.VolumeOfStone = Decimal.Parse(m.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
            Me.VolumeofStoneUnits = m.Groups(4).Value
            Me.StonePorosity = Decimal.Parse(m.Groups(5).Value, Globalization.CultureInfo.InvariantCulture)
            Me.VolumeofStoneStorage = Decimal.Parse(m.Groups(6).Value, Globalization.CultureInfo.InvariantCulture)
            Me.VolumeofStoneStorageUnits = m.Groups(7).Value
        End If

    End Sub
    Sub ChamberStorageLine(ByVal sline As String)
        ' A second " =" must follow the units, so "Chamber Storage + Stone Storage = 1,234.5 cf =
        ' 0.028 af" matches with units "cf". A line without that trailing "=" leaves TotalStorage
        ' at 0, and SetExcel then rejects it.
        Dim reg As New Regex("Chamber Storage.*Stone Storage = ([0-9](?:\d{0,2})(?:,\d{3})*(?:\.\d*[0-9])?|0?\.\d*[0-9]|0)\s(.*)\s=", RegexOptions.IgnoreCase)
        Dim m As Match
        m = reg.Match(sline)
        If m.Success Then
            Dim sTotal As String = m.Groups(1).Value
            ' The commas are removed before Decimal.Parse, so "1,234.5" becomes 1234.5.
            sTotal = sTotal.Replace(",", "")
            Me.TotalStorage = Decimal.Parse(sTotal, Globalization.CultureInfo.InvariantCulture)
            Me.TotalStorageUnits = m.Groups(2).Value
        End If
    End Sub
    ''' <summary>
    ''' Returns True only if every check passes. At the first missing value it shows a message and
    ''' returns False, and the clsReadExcel fields already copied stay set.
    ''' </summary>
    Function SetExcel(ByVal ExcelSettings As clsReadExcel) As Boolean

        SetExcel = True
        ' This mapping call comes before the TypeOfSystem check because, for some models, it also
        ' sets TypeOfSystem. Models without their own header setting keep the current value, which
        ' defaults to "1 Header".
        If ChangeHydrocadModelintoExcelModel(Me.ChosenModel) <> "" Then
            ExcelSettings.ChosenModel = ChangeHydrocadModelintoExcelModel(Me.ChosenModel)
        Else
            MsgBox("Unable to process they Hydrocad model : '" & Me.ChosenModel & "'. This model is not included in this software")
            Return False
        End If
        If Me.TypeOfSystem <> "" Then ExcelSettings.TypeOfSystem = Me.TypeOfSystem Else MsgBox("Missing # of headers") : Return False
        ' Only "imperial" maps to "ENGLISH", and any other value maps to "METRIC".
        If Me.MetricOrImperial = "imperial" Then ExcelSettings.Units = "ENGLISH" Else ExcelSettings.Units = "METRIC"
        ' The checks use > 0, so a field still at its starting 0 because its line never matched
        ' counts as missing. A porosity of 40.0 is passed as 0.4.
        If Me.StonePorosity > 0 Then ExcelSettings.StonePorosity = Me.StonePorosity / 100 Else MsgBox("Missing StonePorosity") : Return False
        If Me.StoneDepthAbove > 0 Then ExcelSettings.StoneDepthAbove = Me.StoneDepthAbove Else MsgBox("Missing StoneDepthAbove") : Return False
        If Me.StoneDepthBelow > 0 Then ExcelSettings.StoneDepthBelow = Me.StoneDepthBelow Else MsgBox("Missing StoneDepthBelow") : Return False
        If Me.MaxBedWidth > 0 Then ExcelSettings.MaximumAllowableBedWidth = Me.MaxBedWidth Else MsgBox("Missing MaxBedWidth") : Return False
        ' The required storage comes from the total on the "Chamber Storage + Stone Storage" line,
        ' not from the chamber-only volume.
        If Me.TotalStorage > 0 Then ExcelSettings.StorageRequired = Me.TotalStorage Else MsgBox("Missing ChamberStorage") : Return False

    End Function
    ''' <summary>
    ''' Adds every field to a new ResultBuffer through the ceResultBuffer helpers, each under a
    ''' lowercase form of its field name and in this fixed order. Fields whose lines were never
    ''' matched are passed with their starting values.
    ''' </summary>
    Function SetLisp() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddStringToResult(rb, "metricorimperial", Me.MetricOrImperial)
        ceResultBuffer.AddStringToResult(rb, "chosenmodel", Me.ChosenModel)
        ceResultBuffer.AddStringToResult(rb, "typeofsystem", Me.TypeOfSystem)
        ceResultBuffer.AddDecimalToResult(rb, "chamberlength", Me.ChamberLength)
        ceResultBuffer.AddDecimalToResult(rb, "chamberwidth", Me.ChamberWidth)
        ceResultBuffer.AddDecimalToResult(rb, "chamberheight", Me.ChamberHeight)
        ceResultBuffer.AddStringToResult(rb, "chamberheightunits", Me.ChamberHeightUnits)
        ceResultBuffer.AddDecimalToResult(rb, "chamberlengthadjustment", Me.ChamberLengthAdjustment)
        ceResultBuffer.AddDecimalToResult(rb, "chamberspacingcentertocenterspacing", Me.ChamberSpacingCenterToCenterSpacing)
        ceResultBuffer.AddIntegerToResult(rb, "maxcolumns", Me.MaxColumns)
        ceResultBuffer.AddDecimalToResult(rb, "bedlength", Me.BedLength)
        ceResultBuffer.AddStringToResult(rb, "bedlengthunits", Me.BedLengthUnits)
        ceResultBuffer.AddIntegerToResult(rb, "maxrows", Me.MaxRows)
        ceResultBuffer.AddDecimalToResult(rb, "maxbedwidth", Me.MaxBedWidth)
        ceResultBuffer.AddStringToResult(rb, "maxbedwidthunits", Me.MaxBedWidthUnits)
        ceResultBuffer.AddDecimalToResult(rb, "stonedepthbelow", Me.StoneDepthBelow)
        ceResultBuffer.AddDecimalToResult(rb, "stonedepthabove", Me.StoneDepthAbove)
        ceResultBuffer.AddDecimalToResult(rb, "fieldheight", Me.FieldHeight)
        ceResultBuffer.AddStringToResult(rb, "fieldheightunits", Me.FieldHeightUnits)
        ceResultBuffer.AddDecimalToResult(rb, "volumeofchamberstorage", Me.VolumeofChamberStorage)
        ceResultBuffer.AddStringToResult(rb, "volumeofchamberstorageunits", Me.VolumeofChamberStorageUnits)
        ceResultBuffer.AddDecimalToResult(rb, "volumeoffield", Me.VolumeOfField)
        ceResultBuffer.AddStringToResult(rb, "volumeoffieldunits", Me.VolumeOfFieldUnits)
        ceResultBuffer.AddDecimalToResult(rb, "volumeofstone", Me.VolumeOfStone)
        ceResultBuffer.AddStringToResult(rb, "volumeofstoneunits", Me.VolumeofStoneUnits)
        ceResultBuffer.AddDecimalToResult(rb, "stoneporosity", Me.StonePorosity)
        ceResultBuffer.AddDecimalToResult(rb, "volumeofstonestorage", Me.VolumeofStoneStorage)
        ceResultBuffer.AddStringToResult(rb, "volumeofstonestorageunits", Me.VolumeofStoneStorageUnits)
        ceResultBuffer.AddDecimalToResult(rb, "totalstorage", Me.TotalStorage)
        ceResultBuffer.AddStringToResult(rb, "totalstorageunits", Me.TotalStorageUnits)
        ceResultBuffer.AddDecimalToResult(rb, "endstone", Me.EndStone)
        ceResultBuffer.AddStringToResult(rb, "endstoneunits", Me.EndStoneUnits)
        ceResultBuffer.AddDecimalToResult(rb, "sidestone", Me.SideStone)
        ceResultBuffer.AddStringToResult(rb, "sidestoneunits", Me.SideStoneUnits)

        Return rb
    End Function
    ''' <summary>
    ''' Maps the model name read from the report to the name clsReadExcel expects, and returns ""
    ''' for any name not listed. Only the first three cases also set TypeOfSystem. Different report
    ''' names can map to the same target, such as the two V8HD variants.
    ''' </summary>
    Function ChangeHydrocadModelintoExcelModel(ByVal HydrocadModel As String) As String
        Select Case HydrocadModel
            Case "Velvilix C-100"
                Me.TypeOfSystem = "2 Header"
                Return "Contactor 100HD"
            Case "Velvilix R-150XLHD"
                Me.TypeOfSystem = "1 Header"
                Return "Recharger 150XLHD"
            Case "Velvilix R-180"
                Me.TypeOfSystem = "1 Header"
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
