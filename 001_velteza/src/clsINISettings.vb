Imports System.Globalization
Imports System.Reflection

''' <summary>
''' The layout of the calculator workbook: which cell holds each value, where the model table and the
''' materials lists are, and the drawing sizes. Read from velteza.ini beside the plug-in, a plain file
''' of [section] lines and key=value lines; each key sets the member of the same name. A key that the
''' file lacks leaves its member "" (or 0), so clsReadExcel shows its own message.
''' </summary>
Public Class clsINISettings

    Public UnitOfMeasureCell As String = ""
    Public ChosenModelCell As String = ""
    Public TypeOfSystemCell As String = ""
    Public StonePorosityCell As String = ""
    Public StoneDepthAboveCell As String = ""
    Public StoneDepthAboveUnitsCell As String = ""
    Public StoneDepthBelowCell As String = ""
    Public StoneDepthBelowUnitsCell As String = ""
    Public MaximumAllowableBedWidthCell As String = ""
    Public StorageRequiredCell As String = ""
    Public StorageRequiredUnitOfMeasureCell As String = ""
    Public BedWidthCell As String = ""
    Public BedLengthCell As String = ""
    Public NumberOfChambersLongCell As String = ""
    Public NumberofChambersWideCell As String = ""
    Public ChamberLengthCell As String = ""
    Public ChamberWidthCell As String = ""
    Public ChamberWidthUnitOfMeasureCell As String = ""
    Public ChamberSpacingCell As String = ""
    Public StorageProvidedCell As String = ""
    Public StorageProvidedUnitOfMeasureCell As String = ""
    Public StoneStorageProvidedCell As String = ""
    Public StoneStorageProvidedUnitsCell As String = ""
    Public ChamberStorageProvidedCell As String = ""
    Public ChamberStorageProvidedUnitsCell As String = ""
    Public FeedConnectorsStorageProvidedCell As String = ""
    Public FeedConnectorsStorageProvidedUnitsCell As String = ""
    Public VolumeOfFieldCell As String = ""
    Public VolumeOfFieldUnitsCell As String = ""
    Public VolumeOfStoneCell As String = ""
    Public VolumeOfStoneUnitsCell As String = ""
    Public NewMaterialsListTitleCell1 As String = ""
    Public NewMaterialsListTitleCell2 As String = ""

    ' Cells of the data sheet that the units cell picks.
    Public ChamberLengthAdjustmentCell As String = ""
    Public AdditionalStoneBorderCell As String = ""

    ' The model table of each data sheet: one model name a row, from ModelNameFirstRow down.
    Public NumberofModels As Integer
    Public ModelNameColumn As String = ""
    Public ModelNameFirstRow As Integer

    ''' <summary>The row of the model table, counted from 1, that ModelNameCell names.</summary>
    Public CurrentSelection As Integer = 1

    Public NewMaterialList1StartRow As Integer
    Public NewMaterialList1NameColumn As String = ""
    Public NewMaterialList1QuantityColumn As String = ""
    Public NewMaterialList1UnitsColumn As String = ""
    Public NewMaterialList2StartRow As Integer
    Public NewMaterialList2NameColumn As String = ""
    Public NewMaterialList2QuantityColumn As String = ""
    Public NewMaterialList2UnitsColumn As String = ""

    Public TitleScale As Double
    Public TextDimHeight As Double

    Public Sub New()
        Dim iniFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(clsINISettings).Assembly.Location), "velteza.ini")
        If Not IO.File.Exists(iniFile) Then Exit Sub
        For Each line As String In IO.File.ReadAllLines(iniFile)
            Dim at As Integer = line.IndexOf("=")
            ' [section] lines only group the keys, and lines starting with ; are comments.
            If at > 0 AndAlso Not line.TrimStart.StartsWith(";") Then
                Dim member As FieldInfo = GetType(clsINISettings).GetField(line.Substring(0, at).Trim, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If member IsNot Nothing Then
                    member.SetValue(Me, Convert.ChangeType(line.Substring(at + 1).Trim, member.FieldType, CultureInfo.InvariantCulture))
                End If
            End If
        Next
    End Sub

    ''' <summary>The cell of the model name in row CurrentSelection of the model table.</summary>
    Public ReadOnly Property ModelNameCell() As String
        Get
            Return ModelNameColumn & (ModelNameFirstRow + CurrentSelection - 1)
        End Get
    End Property

End Class
