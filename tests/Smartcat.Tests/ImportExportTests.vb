Imports System.IO.Compression
Imports System.Text
Imports Xunit
Imports ZenneNo.Entity
Imports ZenneNo.Forms
Imports ZenneNo.IO
Imports ZenneNo.YamatoService.Entity

''' <summary>
''' ZenneNo's import and export calls as a caller uses them, on Shift_JIS files the tests write.
''' </summary>
Public Class ImportExportTests
    Implements IDisposable

    ''' <summary>
    ''' Every file here is written and read in this code page, so widths are Shift_JIS bytes: one
    ''' for ASCII and half-width katakana, two for kana, kanji and wide spaces.
    ''' </summary>
    Private Shared ReadOnly Sjis As Encoding = Encoding.GetEncoding("shift_jis")
    ''' <summary>Lines and messages end as the platform ends them (LF under Mono, CRLF on Windows).</summary>
    Private Shared ReadOnly nl As String = Environment.NewLine
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder and the fixed
    ''' file names used below never collide.
    ''' </summary>
    Private ReadOnly _dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "zenneno-io-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        System.IO.Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        System.IO.Directory.Delete(_dir, True)
    End Sub

    ''' <summary>
    ''' Joins with CRLF on every platform and adds no break after the last line; with no lines the
    ''' file is empty, which the no-data test relies on.
    ''' </summary>
    Private Function SjisFile(name As String, ParamArray lines() As String) As String
        Dim p = System.IO.Path.Combine(_dir, name)
        System.IO.File.WriteAllText(p, String.Join(vbCrLf, lines), Sjis)
        Return p
    End Function

    ''' <summary>
    ''' Row-level errors have an empty field key, which gives the row::message form seen in the
    ''' expectations.
    ''' </summary>
    Private Shared Function ErrorLines(Of T As ImportDataEntityBase)(reader As ImportDataReader(Of T)) As String()
        Return reader.GetErrorList().Select(Function(e) e.ErrorRowNo & ":" & e.ErrorFieldKey & ":" & e.ErrorMessage).ToArray()
    End Function

    Public Class CsvRow
        Inherits ImportDataCsvEntityBase
        Public Property Code As String
        Public Property Name As String
        Public Property Amount As String
        Public Property Day As String
        Public Property Kana As String
    End Class

    ''' <summary>
    ''' Fields are listed in column order; MaxLength counts Shift_JIS bytes, and Amount takes a
    ''' sign, five integer digits, two decimals and values from -1000 to 1000.
    ''' </summary>
    Private Shared Function CsvSetting() As ImportDataSetting
        Dim s As New ImportDataSetting
        s.Fields.Add(New ImportDataField With {.FieldName = "Code", .IsMustInput = True, .MaxLength = 5, .ErrorCheckType = ImportDataField.ErrorCheckTypeList.Number})
        s.Fields.Add(New ImportDataField With {.FieldName = "Name", .MaxLength = 10, .ErrorCheckType = ImportDataField.ErrorCheckTypeList.WideChar})
        s.Fields.Add(New ImportDataField With {.FieldName = "Amount", .ErrorCheckType = ImportDataField.ErrorCheckTypeList.Numeric,
                     .IsNumericMinus = True, .MaxNumericSeisu = 5, .MaxNumericSyosu = 2, .RangeMinValue = "-1000", .RangeMaxValue = "1000"})
        s.Fields.Add(New ImportDataField With {.FieldName = "Day", .ErrorCheckType = ImportDataField.ErrorCheckTypeList.DateYYYYMMDD})
        s.Fields.Add(New ImportDataField With {.FieldName = "Kana", .ErrorCheckType = ImportDataField.ErrorCheckTypeList.NarrowChar})
        Return s
    End Function

    <Fact>
    Public Sub CsvImportReadsShiftJisRowsIntoEntities()
        Dim s = CsvSetting()
        ' The filler takes the sixth column; without it a sixth value makes the row unreadable, as
        ' row 6 in the next test shows.
        s.Fields.Add(New ImportDataField With {.IsFiller = True})
        ' The empty Day and Kana values on the last line pass because neither field is required.
        Dim p = SjisFile("in.csv", "コード,名前,金額,日付,カナ,メモ", "001,山田太郎,-12.5,2024/02/29,ｱｲｳ,メモ", "00002,""鈴木　"",1000,,,")
        Using reader As New ImportCsvReader(Of CsvRow)(s)
            ' The caller skips the heading line.
            AddHandler reader.CsvDataReading, Sub(sender, e) e.IsSkipRow = e.ReadRowNo = 1
            ' Row numbers are file line numbers, so the heading is row 1 and the data rows are 2
            ' and 3, the numbers the indexer below takes.
            reader.Open(p)
            Assert.Empty(ErrorLines(reader))
            Assert.Equal(2, reader.ReadEnableRows)
            Dim r = reader(2)
            ' Values stay as text: leading zeros, the sign and the decimal are all kept as
            ' written.
            Assert.Equal({"001", "山田太郎", "-12.5", "2024/02/29", "ｱｲｳ"}, {r.Code, r.Name, r.Amount, r.Day, r.Kana})
            ' Trailing spaces (here a wide one) are trimmed by default.
            Assert.Equal("鈴木", reader(3).Name)
            Assert.True(reader.ErrorCheckDataCount(False))
        End Using
    End Sub

    <Fact>
    Public Sub CsvImportReportsEachFieldAndRowByItsSetting()
        ' Row 1: an empty required Code, a narrow A among wide characters, three decimals, 30
        ' February and a wide kana. Row 2 is blank. Row 3: Code is 6 bytes against 5, Name 12
        ' against 10, 1001 is above the range and the date is unpadded. Row 4 has two columns, row
        ' 5 an unclosed quote and row 6 a sixth column.
        Dim p = SjisFile("bad.csv", ",ヤマダA,1.234,2024/02/30,あ", "", "123456,山田太郎です,1001,2024/1/1,A", "002,山田", """003,山田", "004,山田,1,2024/01/01,ｱ,余分")
        Using reader As New ImportCsvReader(Of CsvRow)(CsvSetting())
            ' A caller's own check joins the field's standard error.
            AddHandler reader.ReadDataErrorChecked, Sub(sender As Object, ByRef e As ReadDataErrorCheckedEventArgs(Of CsvRow)) If e.ReadRowNo = 3 Then reader.SetErrorField("登録済みです。", "Code", 3)
            ' Errors come in row order, then in field order. The handler's message joins row 3's
            ' byte-length error after the literal backslash-n marker, which VB strings don't
            ' escape, and an empty required Code gets only the required-input message.
            reader.Open(p)
            Assert.Equal({"1:Code:必須入力項目です。", "1:Name:全角文字で入力してください。",
                          "1:Amount:数値で入力してください。(整数部5桁、小数部2桁、マイナス入力可能)",
                          "1:Day:日付(YYYY/MM/DD)で入力してください。", "1:Kana:半角文字で入力してください。",
                          "2::空行です。",
                          "3:Code:桁数は5 Byte以下で入力してください。\n登録済みです。", "3:Name:桁数は10 Byte以下で入力してください。",
                          "3:Amount:-1000以上、1000以下の値を入力してください。", "3:Day:日付(YYYY/MM/DD)で入力してください。",
                          "4::項目数が不足しています。(5項目)", "5::項目を読み込めません。", "6::項目を読み込めません。"}, ErrorLines(reader))
            Assert.True(reader.IsErrorRow(4))
            ' A row short of fields is still an entity the caller can reach, kept with the
            ' CountUnder status.
            Assert.Equal(CsvRow.RecordReadStatusList.CountUnder, reader(4).RecordReadStatus)
        End Using
    End Sub

    <Fact>
    Public Sub CsvImportOfEmptyFileSaysThereIsNoData()
        Using reader As New ImportCsvReader(Of CsvRow)(CsvSetting()), answerer As New DialogAnswerer("OK")
            reader.Open(SjisFile("empty.csv"))
            ' With no rows and True, the check returns False and shows the no-data box.
            Assert.False(reader.ErrorCheckDataCount(True))
            Assert.Equal({"取込データが存在しません。"}, answerer.Messages)
        End Using
    End Sub

    Public Class FixedRow
        Inherits ImportDataFixedEntityBase
        Public Property Code As String
        Public Property Name As String
        Public Property Qty As String
    End Class

    <Fact>
    Public Sub FixedImportCutsFieldsByShiftJisBytes()
        ' Widths are bytes: 4 + 1 + 6 + 3 make the 14-byte record length that the length errors
        ' quote.
        Dim s As New ImportDataSetting
        s.Fields.Add(New ImportDataField With {.FieldName = "Code", .MaxLength = 4})
        ' The filler ("-" below) is read past, not checked.
        s.Fields.Add(New ImportDataField With {.IsFiller = True, .MaxLength = 1, .ErrorCheckType = ImportDataField.ErrorCheckTypeList.Number})
        s.Fields.Add(New ImportDataField With {.FieldName = "Name", .MaxLength = 6})
        s.Fields.Add(New ImportDataField With {.FieldName = "Qty", .MaxLength = 3, .ErrorCheckType = ImportDataField.ErrorCheckTypeList.Number})
        ' Record 3 is 4+1+4 = 9 bytes and record 4 is 4+1+8+4 = 17. The first two names end in a
        ' wide and a narrow space, which are trimmed on read, and Qty keeps its zeros.
        Dim p = SjisFile("in.dat", "0001-山田　007", "0002-ｱ山田 010", "0003-山田", "0004-山田太郎1234")
        Using reader As New ImportFixedReader(Of FixedRow)(s)
            reader.Open(p)
            Assert.Equal({"0001", "山田", "007"}, {reader(1).Code, reader(1).Name, reader(1).Qty})
            Assert.Equal({"0002", "ｱ山田", "010"}, {reader(2).Code, reader(2).Name, reader(2).Qty})
            Assert.Equal({"3::レコード長が14バイトに足りません。", "4::レコード長が14バイトを超えています。"}, ErrorLines(reader))
            Assert.Equal(FixedRow.RecordReadStatusList.LengthOver, reader(4).RecordReadStatus)
        End Using
    End Sub

    Public Class ExcelRow
        Inherits ImportDataExcelEntityBase
        Public Property Code As String
        Public Property Name As String
        Public Property Price As String
    End Class

    ''' <summary>A one-sheet .xlsx of inline-string and number cells.</summary>
    Private Function Xlsx(sheet As String, ParamArray rows As Object()()) As String
        Dim p = System.IO.Path.Combine(_dir, "book.xlsx")
        Const main = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Const rel = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Const pkg = "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & rel
        Dim data As New StringBuilder
        For Each row In rows
            data.Append("<row>")
            For Each v In row
                data.Append(If(TypeOf v Is String, "<c t=""inlineStr""><is><t>" & CStr(v) & "</t></is></c>", "<c><v>" & CStr(v) & "</v></c>"))
            Next
            data.Append("</row>")
        Next
        Using zip As New ZipArchive(System.IO.File.Create(p), ZipArchiveMode.Create)
            For Each part In {({"_rels/.rels", pkg & "/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"}),
                              ({"xl/_rels/workbook.xml.rels", pkg & "/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"}),
                              ({"xl/workbook.xml", "<workbook xmlns=""" & main & """ xmlns:r=""" & rel & """><sheets><sheet name=""" & sheet & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>"}),
                              ({"xl/worksheets/sheet1.xml", "<worksheet xmlns=""" & main & """><sheetData>" & data.ToString() & "</sheetData></worksheet>"})}
                ' A ZipArchive in Create mode allows one open entry at a time, so each writer is
                ' closed before the next entry is made.
                Using w As New System.IO.StreamWriter(zip.CreateEntry(part(0)).Open())
                    w.Write(part(1))
                End Using
            Next
        End Using
        Return p
    End Function

    <Fact>
    Public Sub ExcelImportReadsSheetRowsUntilCallerEndsIt()
        Dim s As New ImportDataSetting
        s.Fields.Add(New ImportDataField With {.FieldName = "Code", .IsMustInput = True})
        s.Fields.Add(New ImportDataField With {.FieldName = "Name"})
        s.Fields.Add(New ImportDataField With {.IsFiller = True})
        s.Fields.Add(New ImportDataField With {.FieldName = "Price", .ErrorCheckType = ImportDataField.ErrorCheckTypeList.Number})
        ' There is no heading row. Row 2's price is in full-width digits and fails the digit
        ' check; the filler in column C needs no value.
        Dim p = Xlsx("明細", {"A001", "りんご", "青森", 120}, {"A002", "みかん", "", "８０"})
        Using reader As New ImportExcelReader(Of ExcelRow)(s)
            ' The sheet has 1048576 rows, as in Excel: the caller ends the read at the first empty row.
            AddHandler reader.ExcelDataReading, Sub(sender, e) e.IsReadEnd = e.EntityForImport.Code = ""
            reader.Open(p, "明細")
            ' The empty row that ends the read is not counted.
            Assert.Equal(2, reader.ReadRows)
            Assert.Equal({"A001", "りんご", "120"}, {reader(1).Code, reader(1).Name, reader(1).Price})
            Assert.Equal({"2:Price:数字で入力してください。"}, ErrorLines(reader))
            Assert.Equal({"明細"}, reader.GetWorksheetNames(p))
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() reader.Open(p, "Sheet1"))
            Assert.Equal("指定されたエクセルシート名 [ Sheet1 ] が存在しません。", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub CsvExportWritesDelimitedShiftJisLines()
        Dim p = System.IO.Path.Combine(_dir, "out.csv")
        Using writer As New ExportCsvWriter
            writer.Open(p, False)
            ' By default fields are quoted and an inner quote is doubled; the number 12 is quoted
            ' too.
            writer.WriteFieldAppend("山田""太郎")
            writer.WriteFieldAppend(12)
            writer.WriteFieldEnd()
            ' These changes apply from the next field on; the first line keeps its commas and
            ' quotes.
            writer.IsEncircle = False
            writer.Delimiter = vbTab
            writer.WriteFieldAppend("ｱｲｳ")
            writer.WriteFieldAppend(1.5D)
            writer.WriteFieldEnd()
            ' An empty first field keeps its place.
            writer.WriteFieldAppend("")
            writer.WriteFieldAppend(2)
            writer.WriteFieldEnd()
            Assert.Equal(3, writer.WriteRows)
        End Using
        Assert.Equal("""山田""""太郎"",""12""" & nl & "ｱｲｳ" & vbTab & "1.5" & nl & vbTab & "2" & nl, System.IO.File.ReadAllText(p, Sjis))
        Assert.Equal(26 + 3 * nl.Length, System.IO.File.ReadAllBytes(p).Length)
    End Sub

    <Fact>
    Public Sub FixedExportPadsToShiftJisByteWidths()
        Dim p = System.IO.Path.Combine(_dir, "out.dat")
        Using writer As New ExportFixedWriter
            writer.Open(p, False)
            ' Two kanji are 4 bytes, so three spaces make 7.
            writer.WriteFieldAppendPadRight("山田", 7)
            writer.WriteFieldAppendPadLeft("12", 5, "0"c)
            ' Three bytes plus three wide spaces of 2 bytes each reach 9.
            writer.WriteFieldAppendPadRight("Aあ", 9, "　"c)
            ' Seven bytes are missing: three wide spaces give 6, and a narrow space fills the odd
            ' byte at the outer end.
            writer.WriteFieldAppendPadLeft("AB", 9, "　"c)
            ' Ends the record with a line break; Write below adds none, so the file ends at END
            ' and splits into exactly two parts.
            writer.WriteLine()
            writer.WriteFieldAppend("END")
            writer.Write()
        End Using
        Dim lines = System.IO.File.ReadAllText(p, Sjis).Split({nl}, StringSplitOptions.None)
        Assert.Equal({"山田   " & "00012" & "Aあ　　　" & " 　　　AB", "END"}, lines)
        Assert.Equal(30, Sjis.GetByteCount(lines(0)))
    End Sub

    Private Shared Function Shipment(writer As ShipmentPlanEdiFixedWriter, no As String) As ShipmentPlanEntity
        Dim e = writer.CreateWriteEntity()
        e.ShipmentNumber = no : e.InvoiceNumber = "123456789012" : e.TdkZip = "1000001" : e.FareRequestCode = "0312345678"
        e.AssortmentCode = "0101" : e.SizeCode = "0060" : e.ItemPrice = 1500D : e.ShipmentPlanDate = "20240401"
        e.TdkName = "山田 太郎" : e.TdkTel = "03-1234-5678"
        Return e
    End Function

    <Fact>
    Public Sub ShipmentPlanFileHoldsFixedRecords()
        Dim writer As New ShipmentPlanEdiFixedWriter With {.ExportFileAction = ShipmentPlanEdiFixedWriter.ExportFileActionList.OverWrite}
        Dim p = System.IO.Path.Combine(_dir, "suyotei.dat")
        Assert.True(writer.CreateShipmentPlanFile(New List(Of ShipmentPlanEntity) From {Shipment(writer, "S1"), Shipment(writer, "S2")}, p))
        Dim text = System.IO.File.ReadAllText(p, Sjis)
        ' Each record is 781 characters once decoded, with nothing between records; wide
        ' characters take two bytes each, so the byte length differs.
        Assert.Equal(781 * 2, text.Length)
        Dim rec = text.Substring(781)
        ' 20 + 12 + 12 + 15 + 7 = 66 characters; the name loses its narrow space and is padded
        ' with wide spaces.
        Assert.Equal("S2".PadRight(20) & "123456789012" & "03-1234-5678" & "山田太郎".PadRight(15, "　"c) & "1000001", rec.Substring(0, 66))
        ' ItemPrice 1500 becomes seven zero-padded digits.
        Assert.Equal("0001500", rec.Substring(333, 7))
        Assert.Equal("20240401", rec.Substring(353, 8))
    End Sub

    <Fact>
    Public Sub ShipmentPlanRefusesMissingOrWideValuesAndExistingFile()
        ' SameFileError makes an existing target file a failure.
        Dim writer As New ShipmentPlanEdiFixedWriter With {.ExportFileAction = ShipmentPlanEdiFixedWriter.ExportFileActionList.SameFileError}
        Dim p = SjisFile("suyotei.dat", "old")
        Dim noInvoice = Shipment(writer, "S1")
        noInvoice.InvoiceNumber = ""
        Dim wideTel = Shipment(writer, "S2")
        wideTel.TdkTel = "０３"
        Using answerer As New DialogAnswerer()
            Assert.False(writer.CreateShipmentPlanFile(New List(Of ShipmentPlanEntity) From {noInvoice}, System.IO.Path.Combine(_dir, "1.dat")))
            Assert.False(writer.CreateShipmentPlanFile(New List(Of ShipmentPlanEntity) From {wideTel}, System.IO.Path.Combine(_dir, "2.dat")))
            Assert.False(writer.CreateShipmentPlanFile(New List(Of ShipmentPlanEntity) From {Shipment(writer, "S3")}, p))
            Assert.Equal("old", System.IO.File.ReadAllText(p))
            ' There is one message per failed entity, naming its shipment number and the faulty
            ' field.
            Assert.Equal({"[ 出荷番号：S1 ]の出荷予定データの出力内容に誤りがあります。" & nl & "内容：[ 運送送り状番号 ]に値が設定されていません。",
                          "[ 出荷番号：S2 ]の出荷予定データの出力内容に誤りがあります。" & nl & "内容：[ 荷届先電話番号 ]に全角文字が設定されています。"},
                         answerer.Messages.Take(2))
            Assert.StartsWith("指定されたファイルが存在します。", answerer.Messages(2))
            ' Split into files, a wrong record stops the export before any file is written.
            Dim many = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(_dir, "many")).FullName
            ' With one record per file, S4 on its own would make a valid file.
            writer.SplitRecord = 1
            Assert.False(writer.CreateShipmentPlanFiles(New List(Of ShipmentPlanEntity) From {Shipment(writer, "S4"), noInvoice}, many))
            Assert.Empty(System.IO.Directory.GetFiles(many))
        End Using
    End Sub

    <Fact>
    Public Sub XmlReaderGetsValueOfNodeById()
        Dim p = SjisFile("settings.xml", "<?xml version=""1.0"" encoding=""Shift_JIS""?>",
                         "<Settings><Item id=""User"">scmain</Item><Group><Item id=""Title"">サービスレベル</Item></Group></Settings>")
        Using xml As New XmlReader(p)
            Assert.Equal("scmain", xml.GetNodeValue("Item", "User"))
            ' Ids are matched at any depth, inside Group too.
            Assert.Equal("サービスレベル", xml.GetNodeValue("Item", "Title"))
            ' An id not in the file gives an empty string.
            Assert.Equal("", xml.GetNodeValue("Item", "Port"))
        End Using
    End Sub

End Class
