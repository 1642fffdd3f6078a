' Reads one named Excel worksheet through late-bound COM automation and turns each row into a pair
' of entities for the base reader's row events. Open starts Excel, opens the workbook, picks the
' sheet, takes its row count and reads the sheet in blocks of ReadLines rows. The COM references
' sit in shared fields only while Open or GetWorksheetNames runs. Both of those end in DisposeCom,
' which closes the workbook unsaved and quits Excel. A handler of ExcelDataReading can stop
' reading early.
Imports ZenneNo.Entity
Imports ZenneNo.Errors
Imports ZenneNo.Forms
Imports ZenneNo.Utility

Namespace IO

    Public Class ImportExcelReader(Of readEntity As ImportDataExcelEntityBase)
        Inherits ImportDataReader(Of readEntity)

        ''' <summary>
        ''' Raised for each row once both entities are filled and before OnReadDataEvents. Setting
        ''' IsReadEnd stops the whole read, so neither that row nor any later one is passed on.
        ''' </summary>
        Public Event ExcelDataReading(sender As Object, e As ExcelDataReadingEventArgs(Of readEntity))

        Private _maxSheetRows As Integer = 0
        ''' <summary>
        ''' Number of rows fetched per Range.Value call in SetCellsEntity.
        ''' </summary>
        Private _readLines As Integer = 5000
        ''' <summary>
        ''' These fields are filled from the application down to the worksheet. DisposeCom releases
        ''' them in reverse order and leaves each one Nothing.
        ''' </summary>
        Private _excelApplication As Object = Nothing
        Private _excelWorkbooks As Object = Nothing
        Private _excelWorkbook As Object = Nothing
        Private _excelWorksheets As Object = Nothing
        Private _excelWorksheet As Object = Nothing

#Region " プロパティ "

        Public Sub New(ByVal setting As ImportDataSetting)
            MyBase.New(setting)
        End Sub

        Public ReadOnly Property MaxSheetRows As Integer
            Get
                Return Me._maxSheetRows
            End Get
        End Property

        Public Property ReadLines As Integer
            Get
                Return Me._readLines
            End Get
            Set(ByVal value As Integer)
                Me._readLines = value
            End Set
        End Property

#End Region

#Region " 読み込み "

        ''' <summary>
        ''' The sheet must be found before its rows are counted, and that count bounds the block
        ''' loop. The Finally closes Excel whether reading ends normally, through IsReadEnd or by an
        ''' exception.
        ''' </summary>
        Public Sub Open(ByVal fpath As String, ByVal sheetName As String)

            Me.InitRead()

            Try
                Me._excelApplication = CreateObject("Excel.Application")
                Me._excelWorkbooks = Me._excelApplication.Workbooks
                Me._excelWorkbook = Me._excelWorkbooks.Open(fpath)
                Me._excelWorksheets = Me._excelWorkbook.Worksheets
                Me.SetReadWorksheet(sheetName)
                Me.SetMaxSheetRows()
                Me.SetCellsEntity()
            Finally
                Me.DisposeCom()
            End Try

        End Sub

        ''' <summary>
        ''' Opens the file in its own Excel instance only to list the sheet names in index order. It
        ''' uses the same COM fields as Open, so the two must not overlap.
        ''' </summary>
        Public Function GetWorksheetNames(ByVal fpath As String) As List(Of String)

            Dim l As New List(Of String)

            Try
                Me._excelApplication = CreateObject("Excel.Application")
                Me._excelWorkbooks = Me._excelApplication.Workbooks
                Me._excelWorkbook = Me._excelWorkbooks.Open(fpath)
                Me._excelWorksheets = Me._excelWorkbook.Worksheets

                Dim wsCom1 As Object = Nothing
                ' Each sheet is released as soon as its name is read. The Finally only acts if an
                ' error strikes in between, because DisposeComObject leaves the variable Nothing.
                Try
                    For c1 As Integer = 1 To Me._excelWorksheets.Count
                        wsCom1 = Me._excelWorksheets.Item(c1)
                        Dim s1 As String = wsCom1.Name
                        DisposeComObject(wsCom1)
                        l.Add(s1)
                    Next
                Finally
                    DisposeComObject(wsCom1)
                End Try

            Finally
                Me.DisposeCom()
            End Try

            Return l

        End Function

#End Region

#Region " Dispose "

        Public Overrides Sub Dispose()
            Try
                Me.DisposeCom()
            Finally
                MyBase.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Children are released before their parents, and Close(False) discards workbook changes
        ''' before Quit ends Excel. Each step checks for Nothing, so calling this again after Open
        ''' or GetWorksheetNames has cleaned up does nothing.
        ''' </summary>
        Public Sub DisposeCom()
            Me.DisposeComObject(Me._excelWorksheet)
            Me.DisposeComObject(Me._excelWorksheets)
            If Not Me._excelWorkbook Is Nothing Then
                Me._excelWorkbook.Close(False)
            End If
            Me.DisposeComObject(Me._excelWorkbook)
            Me.DisposeComObject(Me._excelWorkbooks)
            If Not Me._excelApplication Is Nothing Then
                Me._excelApplication.Quit()
            End If
            Me.DisposeComObject(Me._excelApplication)
        End Sub

        ''' <summary>
        ''' ReleaseComObject returns the remaining reference count, so the loop repeats until that
        ''' count reaches 0. ByRef lets the Finally set the caller's own variable to Nothing, which
        ''' makes repeat calls a no-op.
        ''' </summary>
        Private Sub DisposeComObject(ByRef releaseCom As Object)
            If Not releaseCom Is Nothing Then
                Try
                    If Runtime.InteropServices.Marshal.IsComObject(releaseCom) Then
                        Dim i As Integer = 0
                        Do
                            i = Runtime.InteropServices.Marshal.ReleaseComObject(releaseCom)
                        Loop While 0 < i
                    End If
                Finally
                    releaseCom = Nothing
                End Try
            End If
        End Sub

#End Region

#Region " 作成処理 (private) "

        ''' <summary>
        ''' A matching sheet is fetched again by index because the reference used to read its name
        ''' has already been released. Leaving the loop means no sheet had the name, and the
        ''' exception names it.
        ''' </summary>
        Private Sub SetReadWorksheet(ByVal readSName As String)
            Dim wsCom As Object = Nothing
            Try
                For c As Integer = 1 To Me._excelWorksheets.Count
                    wsCom = Me._excelWorksheets.Item(c)
                    Dim s As String = wsCom.Name
                    DisposeComObject(wsCom)
                    If s = readSName Then
                        Me._excelWorksheet = Me._excelWorksheets.Item(c)
                        Exit Sub
                    End If
                Next
            Finally
                Me.DisposeComObject(wsCom)
            End Try
            Throw New Exception("指定されたエクセルシート名 [ " & readSName & " ] が存在しません。")
        End Sub

        ''' <summary>
        ''' The Rows collection is needed only for its Count, so it is released at once.
        ''' </summary>
        Private Sub SetMaxSheetRows()
            Dim rowsCom As Object = Nothing
            Try
                rowsCom = Me._excelWorksheet.Rows
                Me._maxSheetRows = rowsCom.Count
            Finally
                Me.DisposeComObject(rowsCom)
            End Try
        End Sub

        Private Sub SetCellsEntity()

            Dim StartRow As Integer = 0
            Dim EndRow As Integer = 0

            Dim rowCount As Integer = 0
            Dim EntityPropinfoList As List(Of Reflection.PropertyInfo) = Me.GetEntityPropertyInfoIndex()

            ' With 12000 rows and ReadLines 5000, the blocks are 1-5000, 5001-10000 and
            ' 10001-12000. EndRow then equals _maxSheetRows and the check below ends the loop.
            ' Clamping keeps the last block inside the sheet.
            While Me._maxSheetRows >= StartRow

                If EndRow >= Me._maxSheetRows Then Exit While

                StartRow = EndRow + 1
                EndRow = EndRow + Me._readLines
                If Me._maxSheetRows < EndRow Then EndRow = Me._maxSheetRows

                ' The range spans columns 1 to Fields.Count, so column c belongs to Fields(c - 1).
                ' Range.Value returns a 1-based array indexed by row and then column.
                Using readCells As New ReleaseCom(Me._excelWorksheet.Cells(StartRow, 1))
                    Using writeCells As New ReleaseCom(Me._excelWorksheet.Cells(EndRow, Me.FieldSettingCtrl.Fields.Count))
                        Using rangeCon As New ReleaseCom(Me._excelWorksheet.Range(readCells.Com, writeCells.Com))
                            Dim cellValues As Object(,) = rangeCon.Com.Value

                            For r As Integer = 1 To UBound(cellValues, 1)
                                ' rowCount keeps counting across blocks, so it matches the sheet
                                ' row number of r.
                                rowCount = rowCount + 1

                                ' enImp receives the raw cell text and enEdit the display text,
                                ' and both carry the same row number.
                                Dim enImp As Object = Activator.CreateInstance(GetType(readEntity))
                                Dim enEdit As Object = Activator.CreateInstance(GetType(readEntity))

                                Dim lstEntity As New List(Of Object)
                                lstEntity.Add(enImp)
                                lstEntity.Add(enEdit)

                                For Each inst As Object In lstEntity
                                    Dim ent As ImportDataExcelEntityBase = CType(inst, ImportDataExcelEntityBase)
                                    ent.ReadRowNo = rowCount
                                Next

                                For c As Integer = 1 To Me.FieldSettingCtrl.Fields.Count
                                    Dim fld As ImportDataField = Me.FieldSettingCtrl.Fields(c - 1)
                                    Dim cellsString As String = ""
                                    ' Empty cells come back as Nothing and are read as an empty
                                    ' string.
                                    If Not cellValues(r, c) Is Nothing Then
                                        cellsString = cellValues(r, c).ToString
                                    End If

                                    Dim dispName As String = cellsString
                                    Me.FieldTrim(fld.FieldTrim, cellsString, dispName)

                                    ' A filler with no property of its name is read past.
                                    If EntityPropinfoList(c - 1) Is Nothing Then Continue For
                                    EntityPropinfoList(c - 1).SetValue(enImp, cellsString, Nothing)
                                    EntityPropinfoList(c - 1).SetValue(enEdit, dispName, Nothing)
                                Next

                                Dim exdrea As New ExcelDataReadingEventArgs(Of readEntity) With {.ReadRowNo = rowCount, .EntityForImport = enImp}
                                RaiseEvent ExcelDataReading(Me, exdrea)
                                ' Exit Sub still disposes the three ReleaseCom wrappers, and
                                ' Open's Finally then closes Excel.
                                If exdrea.IsReadEnd Then Exit Sub

                                Dim _irde As New ReadDataEntityWroteEventArgs(Of readEntity) With {.ReadRowNo = rowCount, .EntityForImport = enImp, .EntityForEdit = enEdit}
                                Me.OnReadDataEvents(Me, _irde)

                            Next

                        End Using
                    End Using
                End Using
            End While

        End Sub

#End Region

    End Class

End Namespace
