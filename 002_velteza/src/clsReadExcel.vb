' Opens one Excel workbook read-only through COM interop and exposes cells on a calculation sheet
' and a unit-specific data sheet as properties, looking up each cell address on a clsINISettings
' instance at every access. The constructor starts Excel, opens the workbook and picks the
' calculation sheet. CheckValidity must run next: it chooses DataWorkSheet from the
' unit-of-measure cell, and members that read DataWorkSheet fail while it is Nothing.
' CheckValidity also sets IsValid when the chosen model is found in the data table.
' NewMaterialsList gathers two row lists into one array, and CloseExcel releases the COM objects
' and quits Excel.
Imports Microsoft.Office.Interop


Public Class clsReadExcel
    ''' <summary>
    ''' Supplies the cell addresses, start rows, columns and drawing settings used by the members
    ''' below. CheckValidity changes its CurrentSelection, which changes the address ModelNameCell
    ''' returns.
    ''' </summary>
    Dim INISettings As New clsINISettings
    Private ExcelApplication As Excel.Application
    Private ExcelWorkBook As Excel.Workbook
    Private ExcelWorkSheet As Excel.Worksheet
    Private DataWorkSheet As Excel.Worksheet
    Private TemplateRange As Excel.Range
    Private ExcelSheets As Excel.Sheets
    ''' <summary>
    ''' Starts False and is set to True only by a match in CheckValidity. Nothing resets it, so a
    ''' later call that finds no match leaves an earlier True in place.
    ''' </summary>
    Public IsValid As Boolean = False
    Private SelectedModelName As String
    Private UnitOfMeasure As String

    ''' <summary>
    ''' On each failure it shows a message box and returns early, leaving the later fields as
    ''' Nothing. Excel is quit for every failure after Excel itself has started.
    ''' </summary>
    Public Sub New(ExcelFile As String)
        Try
            ExcelApplication = New Excel.Application
        Catch ex As Exception
            MsgBox("Unable to start excel")
            Exit Sub
        End Try
        If ExcelApplication Is Nothing Then
            MsgBox("ERROR: EXCEL couldn't be started!")
            Exit Sub
        End If
        ' The Excel window is shown only while a debugger is attached; otherwise the instance runs
        ' hidden.
        If System.Diagnostics.Debugger.IsAttached Then
            ExcelApplication.Visible = True
        End If
        Try
            ' The workbook opens read-only, with link updates off and without being added to the
            ' recent-files list. Values written through the setters stay in memory, and CloseExcel
            ' closes without saving them.
            ExcelWorkBook = ExcelApplication.Workbooks.Open(ExcelFile, 0, True, 5, System.Reflection.Missing.Value, System.Reflection.Missing.Value, False, System.Reflection.Missing.Value, System.Reflection.Missing.Value, True, False, System.Reflection.Missing.Value, False)
        Catch ex As Exception
            MsgBox("ERROR: Excel Workbook could not be opened")
            ExcelApplication.Quit()
            Exit Sub
        End Try
        If ExcelWorkBook Is Nothing Then
            MsgBox("ERROR: Could not open selected Excel Workbook")
            ExcelApplication.Quit()
            Exit Sub
        End If
        Try
            ExcelSheets = ExcelWorkBook.Sheets
        Catch ex As Exception
            MsgBox("ERROR: could not get excel worksheets collection")
            ExcelApplication.Quit()
            Exit Sub
        End Try
        Try
            ' The sheet indexer throws when no sheet has this name. The fallback then takes the
            ' second sheet by position, since Sheets is 1-based, and shows no message.
            ExcelWorkSheet = ExcelSheets("VELVILIX_Calc_Sheet")
        Catch ex As Exception
            ExcelWorkSheet = ExcelSheets(2)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the unit cell to pick the data sheet, then searches that sheet's model names for the
    ''' model chosen on the calculation sheet. Call it before any member that reads DataWorkSheet.
    ''' </summary>
    Public Sub CheckValidity()
        Dim cell_name As String

        cell_name = INISettings.UnitOfMeasureCell
        ' The smallest usable address has a column letter and a row number, such as "A1", so
        ' anything shorter is rejected before Range is called.
        If cell_name.Length < 2 Then
            MsgBox("ERROR: Could not get cell name from the INI file when attempting to determine selected model")
            Exit Sub
        End If
        ' The unit cell is read before the data sheet is chosen, because the choice depends on it.
        UnitOfMeasure = ExcelWorkSheet.Range(cell_name).value
        ' "English" in any case, such as the "ENGLISH" that SetExcel writes. Any other value,
        ' including an empty cell, selects the metric data sheet.
        If UCase(UnitOfMeasure) = "ENGLISH" Then
            DataWorkSheet = ExcelSheets("Data-English")
        Else
            DataWorkSheet = ExcelSheets("Data-Metric")
        End If

        ' The model cell is checked the same way as the unit cell; returning here leaves IsValid
        ' unchanged.
        cell_name = INISettings.ChosenModelCell
        If cell_name.Length < 2 Then
            MsgBox("ERROR: Could not get cell name from the INI file when attempting to determine selected model")
            Exit Sub
        End If
        SelectedModelName = ExcelWorkSheet.Range(cell_name).value

        ' With a count of zero or less the loop body never runs, IsValid stays False and the
        ' not-found message appears.
        Dim number_of_models As Integer = INISettings.NumberofModels
        For i = 1 To number_of_models
            ' Setting CurrentSelection to i makes ModelNameCell return the address of model i, so
            ' each pass reads one row of the data sheet's model table.
            INISettings.CurrentSelection = i
            cell_name = INISettings.ModelNameCell
            Dim model_name As String = DataWorkSheet.Range(cell_name).value
            ' Prefix match: the data-table name is cut to the length of the selected name. A
            ' 4-character selection therefore matches any data name that starts with those 4
            ' characters, and the first such row wins. A data name shorter than the selection is
            ' kept whole and must equal it exactly. A blank data name or a blank selection matches
            ' nothing.
            model_name = Left(model_name, Len(SelectedModelName))

            ' String.Equals is ordinal and case-sensitive. A selection "HV-1" against a data name
            ' "hv-10" compares "hv-1" with "HV-1" and fails.
            If String.Equals(model_name, SelectedModelName) Then
                IsValid = True
                ' Pushing i past the upper bound ends the For loop after this pass, so the first
                ' matching model stops the search.
                i = number_of_models + 1
            End If

        Next
        ' The message quotes the selected name with Chr(34), so an empty selection shows as "".
        If Not IsValid Then
            MsgBox("The currently selected model in the excel spread sheet is :" & Chr(34) & SelectedModelName & Chr(34) & vbNewLine & "No model by that name could be found in the data tables")
        End If
    End Sub
    ''' <summary>
    ''' Changing Units does not switch DataWorkSheet; the new unit takes effect only when
    ''' CheckValidity runs again.
    ''' </summary>
    Public Property Units() As String
        Get
            Dim cell_name = INISettings.UnitOfMeasureCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As String)
            Dim cell_name = INISettings.UnitOfMeasureCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    ''' <summary>
    ''' The getters convert the cell value to Double implicitly. An empty cell gives 0, and text
    ''' that is not numeric throws InvalidCastException.
    ''' </summary>
    Public Property MaximumAllowableBedWidth() As Double
        Get
            Dim cell_name = INISettings.MaximumAllowableBedWidthCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.MaximumAllowableBedWidthCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property BedWidth() As Double
        Get
            Dim cell_name = INISettings.BedWidthCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.BedWidthCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property BedLength() As Double
        Get
            Dim cell_name = INISettings.BedLengthCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.BedLengthCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property AdditionalStoneBorder() As Double
        'this one is just the distance between the Chamber edge and the stone bed edge
        'the total distance is therefore twice this amount
        Get
            Dim cell_name = INISettings.AdditionalStoneBorderCell
            ' Reads the data sheet, not the calculation sheet, so the value follows the English or
            ' metric choice made in CheckValidity.
            Return DataWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.AdditionalStoneBorderCell
            DataWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property NumberOfChambersLong() As Double
        Get
            Dim cell_name = INISettings.NumberOfChambersLongCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.NumberOfChambersLongCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property NumberofChambersWide() As Double
        Get
            Dim cell_name = INISettings.NumberofChambersWideCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.NumberofChambersWideCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property ChamberLength() As Double
        Get
            Dim cell_name = INISettings.ChamberLengthCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.ChamberLengthCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    ''' <summary>
    ''' Converts the width by the unit written in its neighbouring cell. "mm" and "cm" are divided
    ''' down to metres and "inches" to feet, so 610 mm gives 0.61 and 36 inches gives 3. Any other
    ''' unit, feet or metres included, is returned unchanged.
    ''' </summary>
    Public ReadOnly Property ChamberWidth() As Double
        Get
            Dim cell_name = INISettings.ChamberWidthCell
            Dim uom_cell_name = INISettings.ChamberWidthUnitOfMeasureCell
            Dim value As Double = ExcelWorkSheet.Range(cell_name).value
            Dim return_value As Double
            ' Appending "" turns an empty unit cell into an empty string, so ToLower cannot fail
            ' on Nothing. The comparisons below are case-insensitive.
            Dim uom As String = ExcelWorkSheet.Range(uom_cell_name).value & ""
            If uom.ToLower() = "mm" Then
                return_value = value / 1000.0
            Else
                If uom.ToLower() = "cm" Then
                    return_value = value / 100.0
                Else
                    If uom.ToLower() = "inches" Then
                        return_value = value / 12.0
                    Else
                        return_value = value
                    End If
                End If
            End If
            Return return_value
        End Get
    End Property
    Public ReadOnly Property ChamberSpacing() As Double
        Get
            Dim cell_name = INISettings.ChamberSpacingCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property ChamberLengthAdjustment() As Double
        Get
            Dim cell_name = INISettings.ChamberLengthAdjustmentCell
            ' Like AdditionalStoneBorder, this reads the unit-specific data sheet and needs
            ' CheckValidity to have run first.
            Return DataWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property StorageProvided() As Double
        Get
            Dim cell_name = INISettings.StorageProvidedCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property StorageProvidedUnitOfMeasure() As String
        Get
            Dim cell_name = INISettings.StorageProvidedUnitOfMeasureCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public Property StorageRequired() As Double
        Get
            Dim cell_name = INISettings.StorageRequiredCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.StorageRequiredCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public ReadOnly Property StorageRequiredUnitOfMeasure() As String
        Get
            Dim cell_name = INISettings.StorageRequiredUnitOfMeasureCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public Property TypeOfSystem() As String
        Get
            Dim cell_name = INISettings.TypeOfSystemCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As String)
            Dim cell_name = INISettings.TypeOfSystemCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property ChosenModel() As String
        Get
            Dim cell_name = INISettings.ChosenModelCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As String)
            Dim cell_name = INISettings.ChosenModelCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    ''' <summary>
    ''' The porosity is typed String, so whatever the cell holds is returned as text and is not
    ''' converted to a number.
    ''' </summary>
    Public Property StonePorosity() As String
        Get
            Dim cell_name = INISettings.StonePorosityCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As String)
            Dim cell_name = INISettings.StonePorosityCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public Property StoneDepthAbove() As Double
        Get
            Dim cell_name = INISettings.StoneDepthAboveCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.StoneDepthAboveCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public ReadOnly Property StoneDepthAboveUnits() As String
        Get
            Dim cell_name = INISettings.StoneDepthAboveUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public Property StoneDepthBelow() As Double
        Get
            Dim cell_name = INISettings.StoneDepthBelowCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
        Set(ByVal value As Double)
            Dim cell_name = INISettings.StoneDepthBelowCell
            ExcelWorkSheet.Range(cell_name).value = value
        End Set
    End Property
    Public ReadOnly Property StoneDepthBelowUnits() As String
        Get
            Dim cell_name = INISettings.StoneDepthBelowUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property StoneStorageProvided() As Double
        Get
            Dim cell_name = INISettings.StoneStorageProvidedCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property StoneStorageProvidedUnits() As String
        Get
            Dim cell_name = INISettings.StoneStorageProvidedUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property ChamberStorageProvided() As Double
        Get
            Dim cell_name = INISettings.ChamberStorageProvidedCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property ChamberStorageProvidedUnits() As String
        Get
            Dim cell_name = INISettings.ChamberStorageProvidedUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property ConnectorStorageProvided() As Double
        Get
            ' The connector values come from the cells named FeedConnectors in the settings.
            Dim cell_name = INISettings.FeedConnectorsStorageProvidedCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property ConnectorStorageProvidedUnits() As String
        Get
            Dim cell_name = INISettings.FeedConnectorsStorageProvidedUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property VolumeOfStone() As Double
        Get
            Dim cell_name = INISettings.VolumeOfStoneCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property VolumeOfStoneUnits() As String
        Get
            Dim cell_name = INISettings.VolumeOfStoneUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property VolumeOfField() As Double
        Get
            Dim cell_name = INISettings.VolumeOfFieldCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    Public ReadOnly Property VolumeOfFieldUnits() As String
        Get
            Dim cell_name = INISettings.VolumeOfFieldUnitsCell
            Return ExcelWorkSheet.Range(cell_name).value
        End Get
    End Property
    ''' <summary>
    ''' Joins the two title cells with one space between them. When both cells are empty the result
    ''' is a single space, not an empty string.
    ''' </summary>
    Public Function NewMaterialsListTitle() As String
        Dim title As String

        Dim cell_name = INISettings.NewMaterialsListTitleCell1
        title = ExcelWorkSheet.Range(cell_name).value
        cell_name = INISettings.NewMaterialsListTitleCell2
        title = title & " " & ExcelWorkSheet.Range(cell_name).value

        Return title
    End Function
    ''' <summary>
    ''' Returns a 3-by-n array in which row 0 holds names, row 1 quantities and row 2 units, with
    ''' one column per material. The items are columns because ReDim Preserve can grow only the last
    ''' dimension. The first list fills columns from 0, and the second list continues from the next
    ''' free index.
    ''' </summary>
    Public Function NewMaterialsList() As String(,)


        Dim i As Integer = 0
        Dim offset_row As Integer = INISettings.NewMaterialList1StartRow
        Dim name_column As String = INISettings.NewMaterialList1NameColumn.ToUpper
        Dim quantity_column As String = INISettings.NewMaterialList1QuantityColumn.ToUpper
        Dim unit_column As String = INISettings.NewMaterialList1UnitsColumn.ToUpper

        Dim cell_name As String

        Dim name As String
        Dim quantity As String
        Dim unit As String

        ' The array starts with one column of Nothing. When both lists are empty it is returned as
        ' it is, so callers see one column with no values.
        Dim materialsarray(,) As String = New String(2, 0) {}
        Dim loop_flag As Boolean = True
        While loop_flag
            cell_name = name_column & offset_row
            ' Text returns the cell as displayed, so quantities keep their sheet formatting, such
            ' as thousands separators or rounding.
            name = ExcelWorkSheet.Range(cell_name).Text
            If name Is Nothing Then
                name = ""
            End If

            cell_name = quantity_column & offset_row
            quantity = ExcelWorkSheet.Range(cell_name).Text
            If quantity Is Nothing Then
                quantity = ""
            End If

            cell_name = unit_column & offset_row
            unit = ExcelWorkSheet.Range(cell_name).Text
            If unit Is Nothing Then
                unit = ""
            End If
            ' A row ends the list only when both name and quantity are empty. A row with only a
            ' unit ends it too, and a row with only a quantity is kept with an empty name.
            If name = "" And quantity = "" Then
                loop_flag = False
            Else
                ReDim Preserve materialsarray(2, i)
                materialsarray(0, i) = name
                materialsarray(1, i) = quantity
                materialsarray(2, i) = unit
                i = i + 1
                offset_row = offset_row + 1
            End If

        End While

        ' The second list is read like the first, from its own start row and columns.
        offset_row = INISettings.NewMaterialList2StartRow
        name_column = INISettings.NewMaterialList2NameColumn.ToUpper
        quantity_column = INISettings.NewMaterialList2QuantityColumn.ToUpper
        unit_column = INISettings.NewMaterialList2UnitsColumn.ToUpper

        loop_flag = True
        While loop_flag
            cell_name = name_column & offset_row
            name = ExcelWorkSheet.Range(cell_name).Text
            If name Is Nothing Then
                name = ""
            End If
            ' In the second list only, these three short names get a suffix. The match ignores
            ' surrounding spaces, and the replacement drops them, so " HVLV FC-24 " becomes "HVLV
            ' FC-24 FEED CONNECTOR".
            If name.Trim = "HVLV FC-24" Then
                name = "HVLV FC-24 FEED CONNECTOR"
            End If
            If name.Trim = "HVLV SFCx2" Then
                name = "HVLV SFCx2 FEED CONNECTOR"
            End If
            If name.Trim = "HVLV F-110x4" Then
                name = "HVLV F-110x4 FEED CONNECTOR"
            End If
            cell_name = quantity_column & offset_row
            quantity = ExcelWorkSheet.Range(cell_name).Text
            If quantity Is Nothing Then
                quantity = ""
            End If
            cell_name = unit_column & offset_row
            unit = ExcelWorkSheet.Range(cell_name).Text
            If unit Is Nothing Then
                unit = ""
            End If
            If name = "" And quantity = "" Then
                loop_flag = False
            Else
                ReDim Preserve materialsarray(2, i)
                materialsarray(0, i) = name
                materialsarray(1, i) = quantity
                materialsarray(2, i) = unit
                i = i + 1
                offset_row = offset_row + 1
            End If

        End While

        NewMaterialsList = materialsarray

    End Function
    ''' <summary>
    ''' The workbook closes without saving. GC.Collect and the wait for finalizers let the runtime
    ''' free the COM wrappers that are not released here, such as the Range objects, so that the
    ''' Excel process can exit.
    ''' </summary>
    Public Sub CloseExcel()
        ' The sheet references are released before the workbook closes. DataWorkSheet is Nothing
        ' if CheckValidity never ran, and NAR ignores the resulting exception.
        NAR(ExcelWorkSheet)
        NAR(DataWorkSheet)
        NAR(ExcelSheets)
        ExcelWorkBook.Close(False)
        NAR(ExcelWorkBook)
        ' Closes any other workbooks still open in this Excel instance before it quits.
        ExcelApplication.Workbooks.Close()
        NAR(ExcelApplication.Workbooks)
        ExcelApplication.Quit()
        NAR(ExcelApplication)
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
    Public Function TitleScale() As Double
        ' Passes the INI value straight through; the workbook is not read.
        TitleScale = INISettings.TitleScale
    End Function
    Public Function TextDimHeight() As Double
        ' Passes the INI value straight through, like TitleScale.
        TextDimHeight = INISettings.TextDimHeight
    End Function

    Private Sub NAR(ByVal o As Object)
        Try
            ' ReleaseComObject lowers the wrapper's reference count. Exceptions, such as those for
            ' Nothing or an object that is not COM, are swallowed.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        Finally
            ' Assigning Nothing here clears only the ByVal parameter. The fields passed in still
            ' point at the released wrappers, so none of them may be used after CloseExcel.
            o = Nothing
        End Try
    End Sub
End Class
