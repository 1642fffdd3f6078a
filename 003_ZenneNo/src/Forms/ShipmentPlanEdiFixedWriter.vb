' Builds shipment-plan records as fixed-width text. Callers get entities from CreateWriteEntity,
' fill them, and pass a list to CreateShipmentPlanFile for one file or to CreateShipmentPlanFiles
' for a directory split into numbered files. Each path first checks the target against
' ExportFileAction, then runs EasyErrorCheck on every entity, and only then opens the writer, so a
' failed check leaves no file written by that call. WriteFields emits every field in a fixed order
' and width through the SetField helpers, which pad or cut each value. Every message box is
' preceded by hiding the wait window of WaitButton, and a confirmed overwrite shows it again.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Text
Imports ZenneNo.YamatoService.Entity

Namespace Forms


   ''' <summary>
   '''     ヤマト運輸の出荷予定データ（広域／大口）エクスポート用コンポーネント。
   '''     出荷予定データを作成するためのエンティティ生成、ファイル出力時に入力内容
   '''     チェックなどを行い、広域（大口）出荷予定データを作成します。
   ''' </summary>
   <ToolboxBitmap(GetType(System.Windows.Forms.UserControl))> _
   Public Class ShipmentPlanEdiFixedWriter
      Inherits Component

#Region " properties "
      ''' <summary>スペース削除時の動作</summary>
      <Category("Extend - 動作"), _
       Description("CreateWriteEntityメソッドにより生成されるエンティティで住所や名称項目から自動的にスペースが削除されるようにするにはTrueを設定してください。"), _
       DefaultValue(True), Browsable(True)> _
      Public Property IsSpaceDelete() As Boolean
         Set(ByVal value As Boolean)
            _isSpaceDelete = value
         End Set
         Get
            Return _isSpaceDelete
         End Get
      End Property
      ''' <summary>
      ''' CreateWriteEntity reads this and hands it to the ShipmentPlanEntity constructor, so
      ''' changing it affects only entities created afterwards. The initializer matches the
      ''' DefaultValue attribute, which the designer compares against to decide whether to serialize
      ''' the property.
      ''' </summary>
      Protected _isSpaceDelete As Boolean = True

      ''' <summary>ファイルへの書き出し時に入力チェックを行う場合はTrue</summary>
      <Category("Extend - 動作"), _
       Description("出力項目の簡易チェックを行う場合は、Trueを設定してください。簡易チェックは、[ 必須チェック、全角混在チェック ]となります。"), _
       DefaultValue(True), Browsable(True)> _
      Public Property IsFieldsErrorCheck() As Boolean
         Set(ByVal value As Boolean)
            _isFieldsErrorCheck = value
         End Set
         Get
            Return _isFieldsErrorCheck
         End Get
      End Property
      ''' <summary>
      ''' When False, EasyErrorCheck passes every entity. The required and narrow-character checks
      ''' are then skipped, and WriteFields writes whatever values are set, padded or cut to width.
      ''' </summary>
      Protected _isFieldsErrorCheck As Boolean = True

      ''' <summary>出力ファイルが存在する場合の動作</summary>
      <Description("ファイル出力時の動作を設定してください。"), _
       Category("Extend - 動作"), DefaultValue(GetType(ExportFileActionList), "ShowQesMessage"), Browsable(True)> _
      Public Property ExportFileAction() As ExportFileActionList
         Set(ByVal value As ExportFileActionList)
            _exportFileAction = value
         End Set
         Get
            Return _exportFileAction
         End Get
      End Property
      ''' <summary>
      ''' Drives both ExportFileCheck and ExportManyFileCheck. NotEmptyDirectory is accepted only by
      ''' the multi-file path, and the single-file path throws when it is set.
      ''' </summary>
      Protected _exportFileAction As ExportFileActionList = ExportFileActionList.ShowQesMessage

      ''' <summary>待ち画面表示用ボタン</summary>
      <Description("出荷予定データ出力メソッドを呼出時に待ち画面表示を使う場合は、実行するボタンを設定してください。ここにボタンを設定することでメッセージ表示のタイミングで待ち画面の表示・非表示を切り替えます。"), _
       Category("Extend - 動作"), Browsable(True), DefaultValue(GetType(ButtonExBase), "Nothing")> _
      Public Property WaitButton() As ButtonExBase
         Set(ByVal value As ButtonExBase)
            _waitButton = value
         End Set
         Get
            Return _waitButton
         End Get
      End Property
      ''' <summary>
      ''' May stay Nothing. The wait-window helpers then do nothing, so the component works without
      ''' a wait window.
      ''' </summary>
      Protected _waitButton As ButtonExBase = Nothing

      ''' <summary>複数ファイルに出力時の分割レコード数</summary>
      <Category("Extend - クロネコマイページ関連"), Browsable(True), _
       Description("複数ファイルに出力する場合の分割レコード数を設定します。"), DefaultValue(1000)> _
      Public Property SplitRecord() As Integer
         Set(ByVal value As Integer)
            _splitRecord = value
         End Set
         Get
            Return _splitRecord
         End Get
      End Property
      ''' <summary>
      ''' Maximum number of records per file in CreateShipmentPlanFiles. A value of 1 or less makes
      ''' every record its own file, both in GetCreateFileCount and in the split loop.
      ''' </summary>
      Protected _splitRecord As Integer = 1000

      ''' <summary>運送出荷予定データの出力ファイル名</summary>
      <Category("Extend - クロネコマイページ関連"), Browsable(True), _
       Description("出力するファイル名を設定します。"), DefaultValue("suyotei.dat")> _
      Public Property ExportFileName() As String
         Set(ByVal value As String)
            _exportFileName = value
         End Set
         Get
            Return _exportFileName
         End Get
      End Property
      ''' <summary>
      ''' Base name of the output files. The first file uses it unchanged, and later files get their
      ''' sequence number appended after it, extension included.
      ''' </summary>
      Protected _exportFileName As String = "suyotei.dat"
#End Region

#Region " Enums "
      ''' <summary>出力ファイルが存在する場合の動作の列挙体</summary>
      Public Enum ExportFileActionList As Integer
         ShowQesMessage      ' 上書き確認
         OverWrite           ' 上書き
         SameFileError       ' エラー表示
         NotEmptyDirectory   ' 出力ディレクトリが空でない場合はエラー表示（複数ファイルでのみ使用)
      End Enum
#End Region

#Region " Methods "
      ''' <summary>出荷予定データの書き込み（設定）を行うためのエンティティを作成する</summary>
      ''' <returns>書き込み側のエンティティクラス</returns>
      Public Function CreateWriteEntity() As ShipmentPlanEntity
         ' The entity receives the space-delete setting as it is at this moment.
         Return New ShipmentPlanEntity(Me._isSpaceDelete)
      End Function

      ''' <summary>出荷予定データを出力します。</summary>
      Public Function CreateShipmentPlanFile(ByVal spEntitys As List(Of ShipmentPlanEntity), ByVal file As String) As Boolean
         ' Public single-file entry point; it passes True so the existing-file check of
         ' ExportFileAction runs before writing.
         Return CreateShipmentPlanFile(spEntitys, file, True)
      End Function

      ''' <summary>
      ''' Writes the entities into directory in chunks of SplitRecord records. Example: 2500
      ''' entities with SplitRecord 1000 give three files, suyotei.dat, suyotei.dat2 and
      ''' suyotei.dat3, holding 1000, 1000 and 500 records.
      ''' </summary>
      Public Function CreateShipmentPlanFiles(ByVal spEntitys As List(Of ShipmentPlanEntity), ByVal directory As String) As Boolean
         ' Checks the directory and all planned file names once, before anything is written;
         ' Directory.GetFiles inside it throws if the directory does not exist. An empty list
         ' plans zero names, writes nothing and returns True unless the check fails.
         If ExportManyFileCheck(directory, GetCreateFileCount(spEntitys.Count)) = False Then Return False
         ' Every record is checked before any file is written.
         For Each spEntity As ShipmentPlanEntity In spEntitys
            If EasyErrorCheck(spEntity) = False Then Return False
         Next
         ' Built with the same count as the check above, so fileNames(idx) exists for every chunk
         ' flushed below.
         Dim fileNames As List(Of String) = CreateExportFileNameList(spEntitys.Count)
         Dim idx As Integer = 0
         Dim outList As New List(Of ShipmentPlanEntity)
         For i As Integer = 0 To spEntitys.Count - 1
            outList.Add(spEntitys(i))
            ' Flushes a chunk when it reaches SplitRecord or at the last record. With 2500 records
            ' and SplitRecord 1000 this fires at i = 999, 1999 and 2499, using idx 0, 1 and 2.
            If i = spEntitys.Count - 1 OrElse Me._splitRecord <= outList.Count Then
               Dim exportFileName As String = directory.TrimEnd("\"c) & "\" & fileNames(idx)
               ' Passing False skips ExportFileCheck, since the names were already checked as a
               ' group and ExportFileCheck would throw for NotEmptyDirectory. The chunk's entities
               ' still pass through EasyErrorCheck again inside.
               If CreateShipmentPlanFile(outList, exportFileName, False) = False Then
                  Return False
               End If
               outList = New List(Of ShipmentPlanEntity)
               idx += 1
            End If
         Next
         Return True
      End Function

      ''' <summary>出荷予定データを出力します。</summary>
      Protected Function CreateShipmentPlanFile(ByVal spEntitys As List(Of ShipmentPlanEntity), ByVal file As String, ByVal isExportFileCheck As Boolean) As Boolean
         ' Single-file calls check existence here; the multi-file path has done so already and
         ' passes False.
         If isExportFileCheck = True Then
            If ExportFileCheck(file) = False Then
               Return False
            End If
         End If
         ' Every row is checked before the target file is opened.
         For rowCnt As Integer = 0 To spEntitys.Count - 1
            If EasyErrorCheck(spEntitys(rowCnt)) = False Then
               Return False
            End If
         Next
         ' Each entity becomes one row: WriteFields appends its fields and Write is then called
         ' once for it. Using disposes the writer even if a write throws.
         Using exportWriter As New IO.ExportFixedWriter
            exportWriter.Open(file, False)
            For rowCnt As Integer = 0 To spEntitys.Count - 1
               WriteFields(exportWriter, spEntitys(rowCnt))
               exportWriter.Write()
            Next
         End Using
         Return True
      End Function

      ''' <summary>１行分の項目を設定する</summary>
      Private Sub WriteFields(ByVal writer As Core.IO.ExportFixedWriter, ByVal spEntity As ShipmentPlanEntity)
         With spEntity
            SetFieldRH(writer, .ShipmentNumber, 20)
            SetFieldRH(writer, .InvoiceNumber, 12)
            SetFieldRH(writer, .TdkTel, 12)
            ' RW fields pad with the full-width space and RH fields with the ASCII space; widths
            ' count characters, not bytes.
            SetFieldRW(writer, .TdkName, 15)
            SetFieldRH(writer, .TdkZip, 7)
            SetFieldRW(writer, .TdkAddr1, 4)
            SetFieldRW(writer, .TdkAddr2, 12)
            SetFieldRW(writer, .TdkAddr3, 16)
            SetFieldRW(writer, .TdkAddr4, 16)
            SetFieldRW(writer, .TdkSection1, 25)
            SetFieldRW(writer, .TdkSection2, 25)
            SetFieldRH(writer, .IriTel, 12)
            SetFieldRW(writer, .IriName, 15)
            SetFieldRW(writer, .IriAddr1, 4)
            SetFieldRW(writer, .IriAddr2, 12)
            SetFieldRW(writer, .IriAddr3, 16)
            SetFieldRW(writer, .IriAddr4, 16)
            SetFieldRH(writer, .FareRequestCode, 12)
            SetFieldRH(writer, .FareRequestSubCode, 3)
            SetFieldRH(writer, .Filler1, 3)
            SetFieldRH(writer, .AssortmentCode, 7)
            SetFieldRH(writer, .ItemCode, 30)
            SetFieldRW(writer, .ItemName, 25)
            SetFieldRH(writer, .SizeCode, 4)
            SetFieldRW(writer, .HandlingCondition, 10)
            ' A Nothing ItemPrice, possible only when IsFieldsErrorCheck is False, is written as
            ' zero.
            Me.SetFieldLN(writer, .ItemPrice.GetValueOrDefault(), 7)
            SetFieldRH(writer, .CoolKbn, 1)
            SetFieldRH(writer, .TdkCode, 12)
            SetFieldRH(writer, .ShipmentPlanDate, 8)
            SetFieldRH(writer, .DeliveryAppointmentDay, 8)
            SetFieldRH(writer, .DeliveryAppointmentTime, 2)
            SetFieldRH(writer, .ShipmentKbn, 1)
            ' The trailing filler brings the record to 781 characters.
            SetFieldRH(writer, .Filler2, 409)
         End With
      End Sub

      ''' <summary>通番に応じたファイル名を作成</summary>
      Private Function CreateExportFileName(ByVal fileNo As Integer) As String
         ' Number 1 keeps the name unchanged, so a one-chunk export uses exactly ExportFileName.
         ' From 2 on the number is appended, for example suyotei.dat2.
         If fileNo = 1 Then
            Return Me._exportFileName
         Else
            Return Me._exportFileName & fileNo.ToString
         End If
      End Function

      ''' <summary>ファイル出力数分のファイル名リストを作成</summary>
      Private Function CreateExportFileNameList(ByVal fileCount As Integer) As List(Of String)
         Dim fileNames As New List(Of String)
         ' Sequence numbers start at 1, and a count of 0 returns an empty list.
         For i As Integer = 1 To fileCount
            fileNames.Add(CreateExportFileName(i))
         Next
         Return fileNames
      End Function

      ''' <summary>出力ファイル数の取得</summary>
      Private Function GetCreateFileCount(ByVal dataCount As Integer) As Integer
         Dim ret As Integer = 0
         ' Mirrors the split loop: with SplitRecord 1 or less, including 0 or negative values,
         ' every record gets its own file, and the division below is never reached.
         If _splitRecord <= 1 Then Return dataCount
         ' Integer division plus one for any remainder rounds up. 2500 records at 1000 give 2,
         ' then 3; exactly 2000 records give 2.
         ret = dataCount \ _splitRecord
         If dataCount Mod _splitRecord <> 0 Then
            ret += 1
         End If
         Return ret
      End Function

      ''' <summary>出力時のファイル存在チェックを行う</summary>
      ''' <param name="file">出力先ファイル名（パス）</param>
      Private Function ExportFileCheck(ByVal file As String) As Boolean
         ' This mode needs a directory, so a single-file call with it is stopped by an exception
         ' rather than a message box.
         If Me._exportFileAction = ExportFileActionList.NotEmptyDirectory Then
            Throw New Exceptions.BaseException("単体ファイルでの出力時には、[ ExportFileAction = NotEmptyDirectory ]を指定できません。", False)
         End If
         ' 出力ファイルの存在チェック
         If System.IO.File.Exists(file) Then
            Select Case _exportFileAction
               Case ExportFileActionList.ShowQesMessage
                  Dim msg As New StringBuilder
                  msg.AppendLine()
                  msg.Append(file)
                  ' The wait window is hidden before the dialog and shown again only when the user
                  ' continues; on No it stays hidden.
                  WaitWindowHide()
                  If MessageBoxExBase.ShowQues(EnumType.MsgEnumQuestion.FileWrite, False, msg.ToString) = Windows.Forms.DialogResult.No Then
                     Return False
                  End If
                  WaitWindowShow()
               Case ExportFileActionList.OverWrite
                  ' 上書き
               Case ExportFileActionList.SameFileError
                  ' The wait window is hidden, an error naming the file is shown, and the export
                  ' is refused.
                  WaitWindowHide()
                  Dim builder As New StringBuilder
                  builder.Append("指定されたファイルが存在します。").AppendLine()
                  builder.Append("出力先やファイル名を変更するか同名ファイルを削除してください。").AppendLine()
                  builder.AppendLine()
                  builder.Append(file)
                  MessageBoxExBase.ShowError(builder.ToString)
                  Return False
            End Select
         End If
         Return True
      End Function

      ''' <summary>複数ファイル出力時の存在チェックを行う</summary>
      ''' <param name="directory">出力先ディレクトリ</param>
      ''' <param name="exportCount">出力ファイル数</param>
      ''' <returns>True:出力可/False:出力中止（上書きしない場合など）</returns>
      ''' <remarks>複数ファイル出力時の挙動は以下の通り
      ''' 出力先ディレクトリ存在チェック
      ''' [ExportFileAction]=NotEmptyDirectory
      '''    ディレクトリにファイルが存在する場合エラー
      ''' 出力ファイル存在チェック 
      ''' [ExportFileAction]=ShowQesMessage 
      '''   出力ファイルが存在する場合は、上書き確認を行う。
      ''' [ExportFileAction]=OverWrite
      '''   出力ファイルが存在しても上書き。
      ''' [ExportFileAction]=SameFileError
      '''   ファイルが存在する場合は、エラーメッセージを表示する
      ''' </remarks>
      Private Function ExportManyFileCheck(ByVal directory As String, ByVal exportCount As Integer) As Boolean
         ' ディレクトリの存在チェック
         directory = directory.TrimEnd("\"c) & "\"
         ' Listing throws if the directory is missing. The list is used only in the
         ' NotEmptyDirectory case.
         Dim files As String() = System.IO.Directory.GetFiles(directory)
         If Me._exportFileAction = ExportFileActionList.NotEmptyDirectory Then
            For Each file As String In files
               ' 隠しファイルやシステムファイルが存在する場合は無視
               Dim fa As System.IO.FileAttributes = System.IO.File.GetAttributes(file)
               ' A file that is neither hidden nor system counts as content. The first such file
               ' stops the export with one error naming the directory.
               If (fa And System.IO.FileAttributes.Hidden) <> System.IO.FileAttributes.Hidden AndAlso (fa And System.IO.FileAttributes.System) <> System.IO.FileAttributes.System Then
                  WaitWindowHide()
                  Dim notEmpty As New System.Text.StringBuilder
                  notEmpty.Append("出力先にファイルが存在します。").AppendLine()
                  notEmpty.Append("出力先変更するか出力先のファイルを削除してください。").AppendLine()
                  notEmpty.AppendLine()
                  notEmpty.Append(directory)
                  MessageBoxExBase.ShowError(notEmpty.ToString())
                  Return False
               End If
            Next
         End If
         ' ファイルの存在チェック
         Dim isExists As Boolean = False
         ' Uses the same names CreateShipmentPlanFiles will write, so the check covers exactly the
         ' files to be created; the first existing one is enough.
         Dim exportFileNames As List(Of String) = CreateExportFileNameList(exportCount)
         For Each exportFileName As String In exportFileNames
            If System.IO.File.Exists(directory & exportFileName) Then
               isExists = True
               Exit For
            End If
         Next
         ' One question or error covers all colliding files and names only the directory.
         ' NotEmptyDirectory has no case here, so a collision with a hidden or system file, the
         ' only kind the loop above lets through, does not stop the export.
         If isExists = True Then
            Select Case Me._exportFileAction
               Case ExportFileActionList.ShowQesMessage
                  Dim msg As New StringBuilder
                  msg.Append("指定された出力先に作成するファイルと同じ名前のファイルが存在します。").AppendLine()
                  msg.Append("上書きしてもよろしいですか？").AppendLine()
                  msg.AppendLine()
                  msg.Append(directory)
                  WaitWindowHide()
                  ' Any answer other than No continues, and the wait window is shown again.
                  If MessageBoxExBase.ShowQues(msg.ToString, False) = Windows.Forms.DialogResult.No Then
                     Return False
                  End If
                  WaitWindowShow()
               Case ExportFileActionList.OverWrite
                  ' 上書き
               Case ExportFileActionList.SameFileError
                  WaitWindowHide()
                  Dim msg As New StringBuilder
                  msg.Append("指定された出力先に作成するファイルと同じ名前のファイルが存在します。").AppendLine()
                  msg.Append("出力先を変更するか同名ファイルを削除してください。").AppendLine()
                  msg.AppendLine()
                  msg.Append(directory)
                  MessageBoxExBase.ShowError(msg.ToString)
                  Return False
            End Select
         End If
         Return True
      End Function

#Region "入力チェック"
      ''' <summary>簡易エラーチェック</summary>
      Private Function EasyErrorCheck(ByVal spEntity As ShipmentPlanEntity) As Boolean
         ' With checks off, every entity passes and no message is shown. Otherwise the checks run
         ' in the order below, and the first failure shows one message and returns False. Further
         ' errors in the same entity or in later entities are not reported in that run.
         If Me._isFieldsErrorCheck = False Then
            ' チェックしない場合
            Return True
         End If

         ' 必須入力チェック
         If EmptyCheck(spEntity, "運送送り状番号", spEntity.InvoiceNumber) = False Then Return False
         If EmptyCheck(spEntity, "荷届先郵便番号", spEntity.TdkZip) = False Then Return False
         If EmptyCheck(spEntity, "運賃請求先コード", spEntity.FareRequestCode) = False Then Return False
         If EmptyCheck(spEntity, "仕分けコード", spEntity.AssortmentCode) = False Then Return False
         If EmptyCheck(spEntity, "寸法単位コード", spEntity.SizeCode) = False Then Return False
         If EmptyCheck(spEntity, "品代金", spEntity.ItemPrice) = False Then Return False
         If EmptyCheck(spEntity, "集荷希望日", spEntity.ShipmentPlanDate) = False Then Return False

         ' 全角混在チェック
         If WideCharCheck(spEntity, "出荷番号", spEntity.ShipmentNumber) = False Then Return False
         If WideCharCheck(spEntity, "運送送り状番号", spEntity.InvoiceNumber) = False Then Return False
         If WideCharCheck(spEntity, "荷届先電話番号", spEntity.TdkTel) = False Then Return False
         If WideCharCheck(spEntity, "荷届先郵便番号", spEntity.TdkZip) = False Then Return False
         If WideCharCheck(spEntity, "荷送人電話番号", spEntity.IriTel) = False Then Return False
         If WideCharCheck(spEntity, "運賃請求先コード", spEntity.FareRequestCode) = False Then Return False
         If WideCharCheck(spEntity, "運賃請求先コード枝番", spEntity.FareRequestSubCode) = False Then Return False
         If WideCharCheck(spEntity, "予備１", spEntity.Filler1) = False Then Return False
         If WideCharCheck(spEntity, "仕分けコード", spEntity.AssortmentCode) = False Then Return False
         If WideCharCheck(spEntity, "運送品標記用品コード", spEntity.ItemCode) = False Then Return False
         If WideCharCheck(spEntity, "温度区分", spEntity.CoolKbn) = False Then Return False
         If WideCharCheck(spEntity, "荷受人コード", spEntity.TdkCode) = False Then Return False
         If WideCharCheck(spEntity, "集荷希望日", spEntity.ShipmentPlanDate) = False Then Return False
         If WideCharCheck(spEntity, "配達指定日", spEntity.DeliveryAppointmentDay) = False Then Return False
         If WideCharCheck(spEntity, "着荷指定時刻条件", spEntity.DeliveryAppointmentTime) = False Then Return False
         If WideCharCheck(spEntity, "出荷区分", spEntity.ShipmentKbn) = False Then Return False
         If WideCharCheck(spEntity, "予備", spEntity.Filler2) = False Then Return False

         ' Reached only when every required field is filled and each listed code field passes the
         ' narrow-character check; name, address and other text fields are not checked for width.
         Return True
      End Function

      ''' <summary>入力チェックエラーが発生した場合にメッセージを表示します。</summary>
      Private Sub ShowFieldErrorMessage(ByVal spEntity As ShipmentPlanEntity, ByVal msg As String)
         ' Identifies the entity by ShipmentNumber alone; when it is Nothing the message shows an
         ' empty key.
         Dim key As String = ""
         If spEntity.ShipmentNumber IsNot Nothing Then
            key = spEntity.ShipmentNumber
         End If
         ' Hides the wait window before the error and does not show it again, because every caller
         ' then returns False.
         WaitWindowHide()
         Dim builder As New System.Text.StringBuilder
         builder.Append("[ 出荷番号：" & key & " ]の出荷予定データの出力内容に誤りがあります。").AppendLine()
         builder.Append("内容：" & msg)
         MessageBoxExBase.ShowError(builder.ToString)
      End Sub

      ''' <summary>空チェック</summary>
      Private Function EmptyCheck(ByVal spEntity As ShipmentPlanEntity, ByVal itemName As String, ByVal itemValue As String) As Boolean
         ' Nothing and the empty string both fail, while a string of spaces passes.
         If String.IsNullOrEmpty(itemValue) = False Then Return True
         ShowFieldErrorMessage(spEntity, String.Format("[ {0} ]に値が設定されていません。", itemName))
         Return False
      End Function

      ''' <summary>空チェック（数値項目用）</summary>
      Private Function EmptyCheck(ByVal spEntity As ShipmentPlanEntity, ByVal itemName As String, ByVal itemValue As Decimal?) As Boolean
         ' A missing number is reported through the string overload with an empty value, giving
         ' the same message as an empty text field.
         If itemValue.HasValue = True Then Return True
         itemValue = Nothing
         Return EmptyCheck(spEntity, itemName, String.Empty)
      End Function

      ''' <summary>全角文字混在チェック</summary>
      Private Function WideCharCheck(ByVal spEntity As ShipmentPlanEntity, ByVal itemName As String, ByVal itemValue As String) As Boolean
         ' An empty value counts as narrow, so optional fields left blank pass; required ones were
         ' already caught by EmptyCheck.
         If String.IsNullOrEmpty(itemValue) Then Return True
         ' Acceptance rests only on Utility.SharedCheck.IsNarrowChar returning True.
         If Utility.SharedCheck.IsNarrowChar(itemValue) = True Then Return True
         ShowFieldErrorMessage(spEntity, String.Format("[ {0} ]に全角文字が設定されています。", itemName))
         Return False
      End Function
#End Region

#Region " データ設定処理"
      ''' <summary>
      ''' Left-aligns value in exactly length characters. Nothing becomes empty, a shorter value is
      ''' padded on the right with padChar, and a longer one keeps only its first length characters.
      ''' Example: ABC at width 5 with a space gives ABC followed by two spaces.
      ''' </summary>
      Private Sub SetFieldR(ByVal writer As Core.IO.ExportFixedWriter, ByVal value As String, ByVal length As Integer, ByVal padChar As Char)
         If value Is Nothing Then
            value = ""
         End If
         If value.Length <= length Then
            value = value.PadRight(length, padChar)
         Else
            value = value.Substring(0, length)
         End If
         writer.WriteFieldAppend(value)
      End Sub

      ''' <summary>
      ''' Right-aligns in the same way, but truncation still keeps the leftmost characters, so
      ''' 12345678 at width 7 becomes 1234567.
      ''' </summary>
      Private Sub SetFieldL(ByVal writer As Core.IO.ExportFixedWriter, ByVal value As String, ByVal length As Integer, ByVal padChar As Char)
         If value Is Nothing Then
            value = ""
         End If
         If value.Length <= length Then
            value = value.PadLeft(length, padChar)
         Else
            value = value.Substring(0, length)
         End If
         writer.WriteFieldAppend(value)
      End Sub

      ''' <summary>書込処理[文字列/左詰・右全角スペース]</summary>
      Private Sub SetFieldRW(ByVal writer As Core.IO.ExportFixedWriter, ByVal value As String, ByVal length As Integer)
         ' Used for name, address, section, item-name and handling-condition fields, which are
         ' padded with the full-width space.
         SetFieldR(writer, value, length, "　"c)
      End Sub

      ''' <summary>書込処理[文字列/左詰・右スペース]</summary>
      Private Sub SetFieldRH(ByVal writer As Core.IO.ExportFixedWriter, ByVal value As String, ByVal length As Integer)
         SetFieldR(writer, value, length, " "c)
      End Sub

      ''' <summary>書込処理[数値/右詰・左ゼロ]</summary>
      Private Sub SetFieldLN(ByVal writer As Core.IO.ExportFixedWriter, ByVal value As Decimal, ByVal length As Integer)
         ' Decimal.ToString follows the current culture, so any sign or decimal separator appears
         ' in the text before padding; 1500 at width 7 gives 0001500.
         SetFieldL(writer, value.ToString, length, "0"c)
      End Sub
#End Region

#Region "待ち画面関連"
      Private Sub WaitWindowClose()
         ' Each wait-window helper returns at once when no WaitButton is set.
         If Me._waitButton Is Nothing Then Return
         Me._waitButton.WaitWindowClose()
      End Sub

      Private Sub WaitWindowShow()
         If Me._waitButton Is Nothing Then Return
         Me._waitButton.WaitWindowShow()
      End Sub

      Private Sub WaitWindowHide()
         If _waitButton Is Nothing Then Return
         Me._waitButton.WaitWindowHide()
      End Sub
#End Region

#End Region

   End Class
End Namespace
