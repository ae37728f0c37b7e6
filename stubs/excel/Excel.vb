' Stand-in for Excel's automation interface (Microsoft.Office.Interop.Excel), which can't be had here.
' It holds only the members that the plug-ins call and hands the real work on to NPOI: it opens real
' .xls and .xlsx files, reads and writes cells and evaluates formulas. Writes stay in memory; the file
' on disk is never changed.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
            Workbooks.Close()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private ReadOnly OpenBooks As New List(Of Workbook)

        ''' <summary>Opens the file into memory. The other arguments are Excel's options; none changes what is read.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing,
                             Optional IgnoreReadOnlyRecommended As Object = Nothing, Optional Origin As Object = Nothing, Optional Delimiter As Object = Nothing,
                             Optional Editable As Object = Nothing, Optional Notify As Object = Nothing, Optional Converter As Object = Nothing,
                             Optional AddToMru As Object = Nothing) As Workbook
            Using stream As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(Filename))
                Return Track(New Workbook(WorkbookFactory.Create(stream)))
            End Using
        End Function

        Public Function Add() As Workbook
            Dim book As IWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
            book.CreateSheet("Sheet1")
            Return Track(New Workbook(book))
        End Function

        Private Function Track(book As Workbook) As Workbook
            OpenBooks.Add(book)
            Return book
        End Function

        Public Sub Close()
            For Each book In OpenBooks.ToArray()
                book.Close(False)
            Next
            OpenBooks.Clear()
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly Book As IWorkbook
        Friend ReadOnly Evaluator As IFormulaEvaluator
        Public ReadOnly Property Sheets As Sheets

        Friend Sub New(book As IWorkbook)
            Me.Book = book
            Evaluator = book.GetCreationHelper().CreateFormulaEvaluator()
            Sheets = New Sheets(Me)
        End Sub

        ''' <summary>Drops the copy in memory, and with it every write; nothing is saved.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            Book.Close()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly Workbook As Workbook

        Friend Sub New(workbook As Workbook)
            Me.Workbook = workbook
        End Sub

        ''' <summary>A sheet by name, or by its 1-based position. An unknown one throws.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim sheet As ISheet
                If TypeOf Index Is String Then
                    sheet = Workbook.Book.GetSheet(Index)
                    If sheet Is Nothing Then Throw New ArgumentException("No sheet named " & Index)
                Else
                    sheet = Workbook.Book.GetSheetAt(CInt(Index) - 1)
                End If
                Return New Worksheet(Workbook, sheet)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly Workbook As Workbook
        Private ReadOnly Sheet As ISheet

        Friend Sub New(workbook As Workbook, sheet As ISheet)
            Me.Workbook = workbook
            Me.Sheet = sheet
        End Sub

        ''' <summary>One cell, by its address such as "B3".</summary>
        Public Function Range(Cell1 As Object) As Global.Microsoft.Office.Interop.Excel.Range
            Return New Global.Microsoft.Office.Interop.Excel.Range(Workbook, Sheet, New CellReference(CStr(Cell1)))
        End Function
    End Class

    Public Class Range
        Private ReadOnly Workbook As Workbook
        Private ReadOnly Sheet As ISheet
        Private ReadOnly Address As CellReference

        Friend Sub New(workbook As Workbook, sheet As ISheet, address As CellReference)
            Me.Workbook = workbook
            Me.Sheet = sheet
            Me.Address = address
        End Sub

        Private Function Cell() As ICell
            Return Sheet.GetRow(Address.Row)?.GetCell(Address.Col)
        End Function

        ''' <summary>Double for a number, String for text, Boolean, or Nothing for a blank cell. Formulas are evaluated.</summary>
        Public Property Value As Object
            Get
                Dim current As ICell = Cell()
                If current Is Nothing Then Return Nothing
                Dim result As CellValue = Workbook.Evaluator.Evaluate(current)
                If result Is Nothing Then Return Nothing
                Select Case result.CellType
                    Case CellType.Numeric
                        Return result.NumberValue
                    Case CellType.String
                        Return result.StringValue
                    Case CellType.Boolean
                        Return result.BooleanValue
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(value As Object)
                Dim row As IRow = If(Sheet.GetRow(Address.Row), Sheet.CreateRow(Address.Row))
                Dim current As ICell = If(row.GetCell(Address.Col), row.CreateCell(Address.Col))
                ' As when typed into Excel: the value replaces a formula, and text that reads as a number
                ' becomes a number.
                If current.CellType = CellType.Formula Then current.SetCellType(CellType.Blank)
                If value Is Nothing Then
                    current.SetBlank()
                ElseIf TypeOf value Is Boolean Then
                    current.SetCellValue(CBool(value))
                ElseIf IsNumeric(value) Then
                    current.SetCellValue(CDbl(value))
                Else
                    current.SetCellValue(CStr(value))
                End If
                Workbook.Evaluator.ClearAllCachedResultValues()
            End Set
        End Property

        ''' <summary>The cell as displayed, with its number format; "" for a blank cell.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim current As ICell = Cell()
                If current Is Nothing Then Return ""
                Return New DataFormatter().FormatCellValue(current, Workbook.Evaluator)
            End Get
        End Property
    End Class

End Namespace
