' Stand-in for Microsoft Excel's automation object ("Excel.Application"), which can't be had
' here. It reads real .xlsx (and .xls) workbooks through the ExcelDataReader package and holds
' only the late-bound members that ZenneNo's ImportExcelReader calls. VB's
' CreateObject("Excel.Application") under Mono makes Application below by its ProgId when this
' dll lies in the program's folder (or beside the assembly that calls CreateObject).
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

<ComVisible(True), ProgId("Excel.Application")>
Public Class Application

    Public ReadOnly Property Workbooks As New Workbooks()

    ''' <summary>Closes the workbooks still open, as Excel does on Quit.</summary>
    Public Sub Quit()
        For Each wb As Workbook In Workbooks.Opened.ToArray()
            wb.Close(False)
        Next
    End Sub

End Class

Public Class Workbooks

    Friend ReadOnly Opened As New List(Of Workbook)

    ''' <summary>Reads the whole workbook at once; the file is not held open afterwards.</summary>
    Public Function Open(filename As String) As Workbook
        Dim wb As New Workbook(Me, filename)
        Opened.Add(wb)
        Return wb
    End Function

End Class

Public Class Workbook

    Private ReadOnly _owner As Workbooks
    Public ReadOnly Property Worksheets As New Worksheets()

    Friend Sub New(owner As Workbooks, filename As String)
        _owner = owner
        Using stream As FileStream = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' Excel's sheet size follows the file format: a zip package (.xlsx, .xlsm, .xlsb)
            ' has 1048576 rows, a BIFF .xls 65536.
            Dim isPackage As Boolean = stream.ReadByte() = AscW("P"c) AndAlso stream.ReadByte() = AscW("K"c)
            stream.Position = 0
            Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                Do
                    Dim rows As New List(Of Object())
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        For c As Integer = 0 To reader.FieldCount - 1
                            values(c) = reader.GetValue(c)
                        Next
                        rows.Add(values)
                    End While
                    Worksheets.Sheets.Add(New Worksheet(reader.Name, rows, If(isPackage, 1048576, 65536)))
                Loop While reader.NextResult()
            End Using
        End Using
    End Sub

    ''' <summary>Nothing is ever written, so SaveChanges has nothing to save.</summary>
    Public Sub Close(Optional saveChanges As Object = Nothing)
        Worksheets.Sheets.Clear()
        _owner.Opened.Remove(Me)
    End Sub

End Class

Public Class Worksheets

    Friend ReadOnly Sheets As New List(Of Worksheet)

    Public ReadOnly Property Count As Integer
        Get
            Return Sheets.Count
        End Get
    End Property

    ''' <summary>1-based, in workbook order.</summary>
    Default Public ReadOnly Property Item(index As Integer) As Worksheet
        Get
            Return Sheets(index - 1)
        End Get
    End Property

End Class

Public Class Worksheet

    Public ReadOnly Property Name As String
    ''' <summary>The sheet's whole row collection; only its Count is offered.</summary>
    Public ReadOnly Property Rows As SheetRows
    Private ReadOnly _values As List(Of Object())

    Friend Sub New(name As String, values As List(Of Object()), rowCount As Integer)
        Me.Name = name
        _values = values
        Rows = New SheetRows(rowCount)
    End Sub

    Public Function Cells(row As Integer, column As Integer) As Range
        Return New Range(Me, row, column, row, column)
    End Function

    ''' <summary>The rectangle spanned by two cells, in either order.</summary>
    Public Function Range(cell1 As Range, cell2 As Range) As Range
        Return New Range(Me, Math.Min(cell1.Row, cell2.Row), Math.Min(cell1.Column, cell2.Column),
                         Math.Max(cell1.LastRow, cell2.LastRow), Math.Max(cell1.LastColumn, cell2.LastColumn))
    End Function

    ''' <summary>Nothing for an empty cell or one outside the read area.</summary>
    Friend Function ValueAt(row As Integer, column As Integer) As Object
        If row > _values.Count Then Return Nothing
        Dim values As Object() = _values(row - 1)
        If column > values.Length Then Return Nothing
        Return values(column - 1)
    End Function

End Class

Public Class SheetRows

    Public ReadOnly Property Count As Integer

    Friend Sub New(count As Integer)
        Me.Count = count
    End Sub

End Class

Public Class Range

    Private ReadOnly _sheet As Worksheet
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer
    Friend ReadOnly LastRow As Integer
    Friend ReadOnly LastColumn As Integer

    Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer)
        _sheet = sheet
        Me.Row = row
        Me.Column = column
        Me.LastRow = lastRow
        Me.LastColumn = lastColumn
    End Sub

    ''' <summary>
    ''' One cell gives its value; more give a 1-based two-dimensional Object(,) (rows, columns).
    ''' Numbers come as Double, text as String, dates as DateTime, empty cells as Nothing.
    ''' </summary>
    Public ReadOnly Property Value As Object
        Get
            If Row = LastRow AndAlso Column = LastColumn Then Return _sheet.ValueAt(Row, Column)
            Dim values As Object(,) = CType(Array.CreateInstance(GetType(Object),
                New Integer() {LastRow - Row + 1, LastColumn - Column + 1}, New Integer() {1, 1}), Object(,))
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    values(r - Row + 1, c - Column + 1) = _sheet.ValueAt(r, c)
                Next
            Next
            Return values
        End Get
    End Property

End Class
