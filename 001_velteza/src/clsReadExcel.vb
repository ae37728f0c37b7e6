' Opens a spreadsheet through Excel COM interop and exposes its cells as typed properties, so
' callers can read or write design values without touching Excel themselves. Every cell address
' comes from clsINISettings on each access. Most cells are on the calculation sheet, and a few are
' on a data sheet that CheckValidity picks from the units cell. The expected order is the
' constructor, then CheckValidity, then property reads and writes and NewMaterialsList, then
' CloseExcel to release every COM object. The workbook is opened read-only and closed without
' saving, so values written here never reach the file.
Imports System.Guid

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel

Public Class clsReadExcel

    ''' <summary>
    ''' Holds only cell addresses and scale settings. No member caches a cell value, so every
    ''' property re-reads its address and the live cell on each call.
    ''' </summary>
    Dim INISettings As New clsINISettings

    Dim ExcelApplication As Microsoft.Office.Interop.Excel.Application 'The running application
    Dim ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook 'The workbook that the app will open
    Dim ExcelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet 'The sheet within the workbook that we want to work with
    Dim DataWorkSheet As Microsoft.Office.Interop.Excel.Worksheet 'Worksheet containing reference data that will not be modified by the user
    Dim TemplateRange As Microsoft.Office.Interop.Excel.Range 'The currently selected area that opens when the user selects a template
    ''' <summary>
    ''' Kept so CheckValidity can look up the data sheets by name after construction; it is released
    ''' in CloseExcel.
    ''' </summary>
    Dim ExcelSheets As Microsoft.Office.Interop.Excel.Sheets

    ''' <summary>
    ''' Each failure shows a message and returns early, leaving the later fields as Nothing. Every
    ''' property and CheckValidity then need ExcelWorkSheet to be set, so a caller should not go on
    ''' after one of these messages.
    ''' </summary>
    Sub New(ByVal ExcelFile As String)

        Try

            ExcelApplication = New Microsoft.Office.Interop.Excel.ApplicationClass

        Catch ex As Exception

            MsgBox("Unable to start excel")

            Exit Sub

        End Try

        If ExcelApplication Is Nothing Then

            MsgBox("ERROR: EXCEL couldn't be started!")

        Else

            ' Excel stays hidden unless a debugger is attached, so the workbook can be watched
            ' while stepping through the code.
            If System.Diagnostics.Debugger.IsAttached Then

                ExcelApplication.Visible = True

            End If


            Try

                ' The file is opened read-only, without updating external links and without adding
                ' it to Excel's recent-file list. Setters still change the in-memory workbook, so
                ' Excel formulas recalculate and the read-only properties reflect the new inputs.
                ExcelWorkBook = ExcelApplication.Workbooks.Open(ExcelFile, 0, True, 5, , , False, , , True, False, , False)

            Catch ex As Exception

                MsgBox("ERROR: Excel Workbook could not be opened")

                ExcelApplication.Quit()

                Exit Sub

            End Try

            If ExcelWorkBook Is Nothing Then

                MsgBox("ERROR: Could not open selected Excel Workbook")

                ExcelApplication.Quit()

            Else

                Try

                    ExcelSheets = ExcelWorkBook.Sheets

                Catch ex As Exception

                    MsgBox("ERROR: could not get excel worksheets collection")

                    ExcelApplication.Quit()

                    Exit Sub

                End Try



                Try

                    ' Item throws when no sheet has that name. The fallback is the second sheet,
                    ' since the collection is indexed from 1, and it throws in turn if the
                    ' workbook has only one sheet.
                    ExcelWorkSheet = CType(ExcelSheets.Item("VELVILIX_Calc_Sheet"), Microsoft.Office.Interop.Excel.Worksheet)

                Catch ex As Exception

                    ExcelWorkSheet = CType(ExcelSheets.Item(2), Microsoft.Office.Interop.Excel.Worksheet)

                End Try

            End If

        End If

    End Sub

    'returns true if all of the important cells are found in the
    'spreadsheet, otherwise it returns false.
    Public IsValid As Boolean = False

    ''' <summary>
    ''' Filled only by CheckValidity and used there in the model search and the error message.
    ''' </summary>
    Dim SelectedModelName As String

    ''' <summary>
    ''' Filled only by CheckValidity; the Units property reads the cell directly rather than this
    ''' field.
    ''' </summary>
    Dim UnitOfMeasure As String

    ''' <summary>
    ''' Sets DataWorkSheet, which ChamberLengthAdjustment and AdditionalStoneBorder read, so this
    ''' must run before either of them. It then searches the data sheet's model table for the name
    ''' in the chosen-model cell and sets IsValid to True on a match. It never sets IsValid back to
    ''' False.
    ''' </summary>
    Sub CheckValidity()

        Dim CellName As String = INISettings.UnitOfMeasureCell

        ' A usable address such as "A1" needs at least two characters, so anything shorter is
        ' treated as missing from the INI file.
        If CellName.Length < 2 Then

            MsgBox("ERROR: Could not get cell name from the INI file when attempting to determine selected model")

        Else

            UnitOfMeasure = ExcelWorkSheet.Range(CellName).Value

            If UCase(UnitOfMeasure) = "ENGLISH" Then
                ' "English" in any case, such as the "ENGLISH" that SetExcel writes, selects the
                ' English data sheet; any other value, blank included, selects the metric sheet.
                DataWorkSheet = CType(ExcelSheets.Item("Data-English"), Microsoft.Office.Interop.Excel.Worksheet)


            Else

                DataWorkSheet = CType(ExcelSheets.Item("Data-Metric"), Microsoft.Office.Interop.Excel.Worksheet)


            End If


            CellName = INISettings.ChosenModelCell

            If CellName.Length < 2 Then

                MsgBox("ERROR: Could not get cell name from the INI file when attempting to determine selected model")

            Else

                SelectedModelName = ExcelWorkSheet.Range(CellName).Value

                ' CurrentSelection is set before ModelNameCell is read on each pass, so each pass
                ' reads a different table row's name cell. After the loop, CurrentSelection is
                ' left at the matching index, or at NumberofModels when nothing matched.
                For Idx As Integer = 1 To INISettings.NumberofModels

                    INISettings.CurrentSelection = Idx

                    CellName = INISettings.ModelNameCell

                    Dim ModelStr As String = DataWorkSheet.Range(CellName).Value

                    ' Only the first N characters of the table name are compared, N being the
                    ' selected name's length, so a table entry that starts with the selection
                    ' matches: selection "AB-1" matches table entry "AB-1 HD", which is cut to
                    ' "AB-1". A blank table row or a blank selection matches nothing.
                    ModelStr = VB.Left(ModelStr, Len(SelectedModelName))

                    If String.Equals(ModelStr, SelectedModelName) Then

                        ' Moving the loop variable past its upper bound ends the For loop after
                        ' this pass, so the first match wins and the remaining rows are not read.
                        Idx = INISettings.NumberofModels + 1

                        IsValid = True


                    End If

                Next

                If IsValid = False Then

                    MsgBox("The currently selected model in the excel spread sheet is :""" & SelectedModelName & """" & vbCrLf & _
                           "No model by that name could be found in the data tables")


                End If

            End If

        End If



    End Sub


    ''' <summary>
    ''' Reads and writes the units cell on the calculation sheet. Changing it does not switch
    ''' DataWorkSheet; that happens only when CheckValidity runs again.
    ''' </summary>
    Public Property Units() As String

        Get

            Dim CellName As String = INISettings.UnitOfMeasureCell

            Return ExcelWorkSheet.Range(CellName).Value

        End Get

        Set(ByVal Value As String)

            Dim CellName As String = INISettings.UnitOfMeasureCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property




    ''' <summary>
    ''' Like the other Double properties, the getter converts the cell's Value implicitly. An empty
    ''' cell gives 0, and text that is not a number raises an invalid-cast error.
    ''' </summary>
    Public Property MaximumAllowableBedWidth() As Double


        Get

            Dim CellName As String = INISettings.MaximumAllowableBedWidthCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.MaximumAllowableBedWidthCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property

    Public Property BedWidth() As Double


        Get

            Dim CellName As String = INISettings.BedWidthCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.BedWidthCell


            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property

    Public Property BedLength() As Double


        Get

            Dim CellName As String = INISettings.BedLengthCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.BedLengthCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property


    'Length by which the chamber model was modifies to reach the actual
    'system length, taking end caps into account
    Public ReadOnly Property ChamberLengthAdjustment() As Double
        Get

            Dim CellName As String = INISettings.ChamberLengthAdjustmentCell

            Return DataWorkSheet.Range(CellName).Value


        End Get

    End Property


    ''' <summary>
    ''' Both the getter and the setter use the data sheet chosen by CheckValidity.
    ''' </summary>
    Public Property AdditionalStoneBorder() As Double


        Get

            'can be usefull if you are not using end caps to convert the quantity given at the end of chamber 
            'to the quantity including end caps
            Dim CellName As String = INISettings.AdditionalStoneBorderCell

            Return DataWorkSheet.Range(CellName).Value

        End Get

        Set(ByVal Value As Double)


            Dim CellName As String = INISettings.AdditionalStoneBorderCell

            DataWorkSheet.Range(CellName).Value = Value

        End Set

    End Property


    Public Property NumberOfChambersLong() As Double


        Get

            Dim CellName As String = INISettings.NumberOfChambersLongCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.NumberOfChambersLongCell


            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property


    Public Property NumberofChambersWide() As Double


        Get

            Dim CellName As String = INISettings.NumberofChambersWideCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.NumberofChambersWideCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property


    Public Property ChamberLength() As Double


        Get

            Dim CellName As String = INISettings.ChamberLengthCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.ChamberLengthCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property

    ''' <summary>
    ''' The result is scaled by the unit in the width's own unit cell, which is compared without
    ''' regard to case. For example, 864 with "mm" gives 0.864 and 34 with "Inches" gives about
    ''' 2.833. Any other unit, or a blank one, returns the cell value unchanged.
    ''' </summary>
    Public ReadOnly Property ChamberWidth() As Double


        Get

            Dim CellName As String = INISettings.ChamberWidthCell
            Dim UnitCellName As String = INISettings.ChamberWidthUnitOfMeasureCell

            Dim Width As Double = ExcelWorkSheet.Range(CellName).Value
            ' The unit comes from the width's own unit cell, not from the sheet-wide units cell.
            Dim WidthUnit As String = ExcelWorkSheet.Range(UnitCellName).Value & ""

            If WidthUnit.ToLower = "mm" Then

                Return Width / 1000

            ElseIf WidthUnit.ToLower = "cm" Then

                Return Width / 100

            ElseIf WidthUnit.ToLower = "inches" Then

                Return Width / 12

            Else


                Return Width


            End If

        End Get

    End Property


    Public ReadOnly Property ChamberSpacing() As Double


        Get

            Dim CellName As String = INISettings.ChamberSpacingCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property



    ''' <summary>
    ''' The storage, stone and volume properties from here on are read-only. Their cells are
    ''' presumably computed by the workbook from the inputs set through the writable properties.
    ''' </summary>
    Public ReadOnly Property StorageProvided() As Double


        Get

            Dim CellName As String = INISettings.StorageProvidedCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property StorageProvidedUnitOfMeasure() As String


        Get

            Dim CellName As String = INISettings.StorageProvidedUnitOfMeasureCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public Property StorageRequired() As Double


        Get

            Dim CellName As String = INISettings.StorageRequiredCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.StorageRequiredCell

            ExcelWorkSheet.Range(CellName).Value = Value

        End Set

    End Property


    Public ReadOnly Property StorageRequiredUnitOfMeasure() As String


        Get

            Dim CellName As String = INISettings.StorageRequiredUnitOfMeasureCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public Property TypeOfSystem() As String


        Get

            Dim CellName As String = INISettings.TypeOfSystemCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As String)

            Dim CellName As String = INISettings.TypeOfSystemCell

            ExcelWorkSheet.Range(CellName).Value = Value

        End Set

    End Property


    Public Property ChosenModel() As String


        Get

            Dim CellName As String = INISettings.ChosenModelCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As String)

            Dim CellName As String = INISettings.ChosenModelCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property


    ''' <summary>
    ''' Declared as String even though porosity is numeric. A numeric cell value comes back as its
    ''' string form, and a string written here is stored as text unless Excel converts it.
    ''' </summary>
    Public Property StonePorosity() As String


        Get

            Dim CellName As String = INISettings.StonePorosityCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As String)

            Dim CellName As String = INISettings.StonePorosityCell

            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property

    Public Property StoneDepthAbove() As Double


        Get

            Dim CellName As String = INISettings.StoneDepthAboveCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.StoneDepthAboveCell


            ExcelWorkSheet.Range(CellName).Value = Value


        End Set

    End Property


    Public ReadOnly Property StoneDepthAboveUnits() As String


        Get

            Dim CellName As String = INISettings.StoneDepthAboveUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property



    Public Property StoneDepthBelow() As Double


        Get

            Dim CellName As String = INISettings.StoneDepthBelowCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

        Set(ByVal Value As Double)

            Dim CellName As String = INISettings.StoneDepthBelowCell


            ExcelWorkSheet.Range(CellName).Value = Value

        End Set

    End Property


    Public ReadOnly Property StoneDepthBelowUnits() As String


        Get

            Dim CellName As String = INISettings.StoneDepthBelowUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property StoneStorageProvided() As Double


        Get

            Dim CellName As String = INISettings.StoneStorageProvidedCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property

    Public ReadOnly Property StoneStorageProvidedUnits() As String


        Get

            Dim CellName As String = INISettings.StoneStorageProvidedUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property

    Public ReadOnly Property ChamberStorageProvided() As Double


        Get

            Dim CellName As String = INISettings.ChamberStorageProvidedCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property ChamberStorageProvidedUnits() As String


        Get

            Dim CellName As String = INISettings.ChamberStorageProvidedUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property ConnectorStorageProvided() As Double


        Get

            Dim CellName As String = INISettings.FeedConnectorsStorageProvidedCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property ConnectorStorageProvidedUnits() As String


        Get

            Dim CellName As String = INISettings.FeedConnectorsStorageProvidedUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property VolumeOfStone() As Double


        Get

            Dim CellName As String = INISettings.VolumeOfStoneCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property

    Public ReadOnly Property VolumeOfStoneUnits() As String


        Get

            Dim CellName As String = INISettings.VolumeOfStoneUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property


    Public ReadOnly Property VolumeOfField() As Double


        Get

            Dim CellName As String = INISettings.VolumeOfFieldCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property

    Public ReadOnly Property VolumeOfFieldUnits() As String


        Get

            Dim CellName As String = INISettings.VolumeOfFieldUnitsCell


            Return ExcelWorkSheet.Range(CellName).Value


        End Get

    End Property

    ''' <summary>
    ''' Joins the two title cells with one space. A blank second cell leaves a trailing space, and a
    ''' blank first cell leaves a leading one.
    ''' </summary>
    Public Function NewMaterialsListTitle() As String

        'this will have a two parts.
        Dim CellName As String = INISettings.NewMaterialsListTitleCell1


        Dim StrResult As String = ExcelWorkSheet.Range(CellName).Value

        CellName = INISettings.NewMaterialsListTitleCell2

        StrResult &= " " & ExcelWorkSheet.Range(CellName).Value

        Return StrResult

    End Function

    ''' <summary>
    ''' Returns a 3 by N array where index 0 is the name, 1 the quantity and 2 the unit, with the
    ''' items of the second list appended after the first. Each list is read downward from its start
    ''' row and stops at the first row whose name and quantity are both blank. A unit on its own
    ''' does not keep a list going.
    ''' </summary>
    Public Function NewMaterialsList() As String(,)

        Dim Idx As Integer = 0


        Dim Row As Integer = INISettings.NewMaterialList1StartRow


        Dim NameColumn As String = INISettings.NewMaterialList1NameColumn.ToUpper
        Dim QuantityColumn As String = INISettings.NewMaterialList1QuantityColumn.ToUpper
        Dim UnitColumn As String = INISettings.NewMaterialList1UnitsColumn.ToUpper

        Dim Name As String

        Dim CellName As String

        Dim Quantity As String

        Dim Unit As String

        Dim Materials(,) As String

        Dim LoopCond As Boolean = True

        ' Only the last dimension can grow under ReDim Preserve, so the three fields form the
        ' fixed first dimension and items form the second. When both lists are empty, the returned
        ' array still has one item column with Nothing entries. Its size alone therefore does not
        ' separate an empty result from a one-item list.
        ReDim Materials(2, 0)

        Do While LoopCond

            ' Uppercased column letters are joined with the row number to make an address, so "b"
            ' and row 12 give "B12".
            CellName = NameColumn & Row

            ' Text returns the cell as Excel displays it, with number formatting applied, so
            ' quantities keep their displayed rounding. A cell too narrow for its number shows "#"
            ' characters in its Text.
            Name = ExcelWorkSheet.Range(CellName).Text

            If Name Is Nothing Then

                Name = ""

            End If

            CellName = QuantityColumn & Row

            Quantity = ExcelWorkSheet.Range(CellName).Text

            If Quantity Is Nothing Then

                Quantity = ""

            End If

            CellName = UnitColumn & Row

            Unit = ExcelWorkSheet.Range(CellName).Text

            If Unit Is Nothing Then

                Unit = ""

            End If

            If Name = "" And Quantity = "" Then

                LoopCond = False

            Else

                ReDim Preserve Materials(2, Idx)

                Materials(0, Idx) = Name
                Materials(1, Idx) = Quantity
                Materials(2, Idx) = Unit



                Idx += 1

                Row += 1

            End If

        Loop


        ' Idx is not reset here, so the second list's items continue from where the first list
        ' ended.
        Row = INISettings.NewMaterialList2StartRow

        NameColumn = INISettings.NewMaterialList2NameColumn.ToUpper
        QuantityColumn = INISettings.NewMaterialList2QuantityColumn.ToUpper
        UnitColumn = INISettings.NewMaterialList2UnitsColumn.ToUpper

        LoopCond = True

        Do While LoopCond

            CellName = NameColumn & Row

            Name = ExcelWorkSheet.Range(CellName).Text

            If Name Is Nothing Then

                Name = ""

            End If

            ' These three names are compared after trimming and then replaced by fixed, longer
            ' descriptions, which drops any spaces around the original cell text. Every other name
            ' keeps its exact cell text.
            If Name.Trim = "HVLV FC-24" Then


                Name = "HVLV FC-24 FEED CONNECTOR"

            End If

            If Name.Trim = "HVLV SFCx2" Then

                Name = "HVLV SFCx2 FEED CONNECTOR"

            End If

            If Name.Trim = "HVLV F-110x4" Then

                Name = "HVLV F-110x4 FEED CONNECTOR"

            End If


            CellName = QuantityColumn & Row

            Quantity = ExcelWorkSheet.Range(CellName).Text

            If Quantity Is Nothing Then

                Quantity = ""

            End If

            CellName = UnitColumn & Row

            Unit = ExcelWorkSheet.Range(CellName).Text

            If Unit Is Nothing Then

                Unit = ""

            End If

            ' A name made only of spaces is not "", so such a row counts as an item and does not
            ' end the list.
            If Name = "" And Quantity = "" Then

                LoopCond = False

            Else

                ReDim Preserve Materials(2, Idx)

                Materials(0, Idx) = Name
                Materials(1, Idx) = Quantity
                Materials(2, Idx) = Unit

                Idx += 1

                Row += 1

            End If

        Loop


        Return Materials

    End Function

    ''' <summary>
    ''' Releases the sheets first, then the workbook, then the application, so no child reference
    ''' keeps Excel alive after Quit. Closing with False discards every value written through the
    ''' setters. The collect and wait-for-finalizers pair at the end frees any remaining runtime
    ''' wrappers so the Excel process can exit. The fields still hold their references afterwards,
    ''' so this object must not be used again.
    ''' </summary>
    Sub CloseExcel()


        NAR(ExcelWorkSheet)
        ' DataWorkSheet is Nothing when CheckValidity never ran; NAR swallows the resulting error.
        NAR(DataWorkSheet)
        NAR(ExcelSheets)

        ExcelWorkBook.Close(False)

        NAR(ExcelWorkBook)

        ExcelApplication.Workbooks.Close()
        NAR(ExcelApplication.Workbooks)

        ExcelApplication.Quit()

        NAR(ExcelApplication)

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

    End Sub

    ''' <summary>
    ''' Comes from the INI settings, not from the spreadsheet, so it works even when Excel failed to
    ''' start.
    ''' </summary>
    Function TitleScale() As Double

        Return INISettings.TitleScale

    End Function

    Function TextDimHeight() As Double

        Return INISettings.TextDimHeight

    End Function

    ''' <summary>
    ''' ReleaseComObject lowers the runtime wrapper's reference count. Any error, such as a Nothing
    ''' argument, is swallowed so that cleanup continues. Setting o to Nothing clears only this
    ''' ByVal copy; the caller's field keeps its reference.
    ''' </summary>
    Private Sub NAR(ByVal o As Object)

        Try

            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)

        Catch
        Finally

            o = Nothing

        End Try
    End Sub

End Class
