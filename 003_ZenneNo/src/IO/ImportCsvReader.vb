' Reads a Shift_JIS delimited file line by line into pairs of entities, one holding the value for
' import and one for editing. Each line is parsed on its own and offered to CsvDataReading
' handlers, which may mark it to skip. It is then checked against the configured field count, and
' rows that fail or are skipped stop there. Otherwise each field is trimmed and written into both
' entities by reflection, and the pair is passed on through OnReadDataEvents.
Option Strict On
Imports ZenneNo.Entity
Imports ZenneNo.Utility
Imports ZenneNo.Errors
Namespace IO
	''' <summary>
	''' CSV取込データ読込クラス
	''' </summary>
	''' <remarks>
	''' 変更履歴
	''' [2009.09.18] ジェネリックへ変更
	''' </remarks>
	Public Class ImportCsvReader(Of readEntity As ImportDataCsvEntityBase)
		Inherits ImportDataReader(Of readEntity)

#Region "変数定義"
		''' <summary>区切り文字</summary>
		Private _delimiters As String = ","
#End Region

#Region "プロパティ"
		''' <summary>区切り文字</summary>
		Public Property Delimiters() As String
			Get
				Return _delimiters
			End Get
			Set(ByVal value As String)
				_delimiters = value
			End Set
		End Property
#End Region

#Region "イベント定義"
		''' <summary>CSVデータ読込時のイベントデリゲート</summary>
		Public Delegate Sub CsvDataReadingEventHandler(ByVal sender As Object, ByVal e As CsvDataReadingEventArgs)
		''' <summary>CSVデータ読込時のイベント</summary>
		Public Event CsvDataReading As CsvDataReadingEventHandler

#End Region

#Region "コンストラクタ"
		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="setting"></param>
		Public Sub New(ByVal setting As Forms.ImportDataSetting)
			MyBase.New(setting)

		End Sub
#End Region

#Region "メソッド"
		''' <summary>
		''' 読込レコード中のフィールド情報の初期化
		''' </summary>
		''' <param name="entityImp"></param>
		''' <param name="entityEdit"></param>
		''' <remarks></remarks>
		Protected Friend Overrides Sub InitRecord(ByVal entityImp As readEntity, ByVal entityEdit As readEntity)
			'実装無し
		End Sub

		''' <summary>
		''' 読込レコード中のフィールド情報の初期化
		''' </summary>
		''' <param name="entityImp"></param>
		''' <param name="entityEdit"></param>
		Protected Friend Sub PreInitRecord(ByVal entityImp As readEntity, ByVal entityEdit As readEntity)
			' The InitRecord override does nothing, so this calls the base InitRecord directly.
			' Open uses it to give every new entity pair the base initialization.
			MyBase.InitRecord(entityImp, entityEdit)
		End Sub

		''' <summary>
		''' ファイルオープン
		''' </summary>
		''' <param name="fpath"></param>
		Public Sub Open(ByVal fpath As String)

			'読込初期化
			InitRead()

			Using sReader As New System.IO.StreamReader(fpath, System.Text.Encoding.GetEncoding("shift_jis"))
				'フィールドプロパティ格納インデックスを取得
				Dim properties As List(Of Reflection.PropertyInfo) = GetEntityPropertyInfoIndex()
				Dim readRowNo As Integer = 0
				While sReader.Peek() <> -1
					Dim readString As String = sReader.ReadLine()
					' readRowNo is one-based and counts every line, empty ones included, so row
					' numbers in error messages match the file.
					readRowNo += 1

					'オブジェクトのインスタンス生成
					Dim entityForImport As readEntity = DirectCast(Activator.CreateInstance(GetType(readEntity)), readEntity)
					Dim entityForEdit As readEntity = DirectCast(Activator.CreateInstance(GetType(readEntity)), readEntity)
					PreInitRecord(entityForImport, entityForEdit)

					'空行の場合はエラーデータとする
					If readString = "" Then
						' An empty line is recorded as an error, and its entities receive only the
						' row number. They are never passed to any event.
						SetErrorRow(FieldSettingCtrl.ErrorMsg.ErrMsgEmptyLine, readRowNo)
						entityForImport.ReadRowNo = readRowNo
						entityForEdit.ReadRowNo = readRowNo
						Continue While
					End If

					'文字パーサー宣言
					Using tfParse As New FileIO.TextFieldParser(New System.IO.StringReader(readString))
						'デリミタ形式を指定する
						tfParse.TextFieldType = FileIO.FieldType.Delimited
						'区切り文字をデリミタとする
						tfParse.SetDelimiters(Delimiters)
						'フィールドの前後からスペースを削除しない
						tfParse.TrimWhiteSpace = False
						'Mod "Lib.Forms.ReadDatas"
						'[V1.2.1.0] csvファイル読込にてエラーが発生した場合、パーサー上、フィールドが１つの行で返されるため、正しいフィールドが表示されない不具合を対処。
						Dim isFieldParse As Boolean = True
						Dim readFields() As String = Nothing
						Try
							' Only the current line is given to the parser, so a quoted field that
							' contains a line break arrives unclosed. The MalformedLineException
							' is caught, and the row is marked UnParse instead of ending the read.
							readFields = tfParse.ReadFields()
						Catch ex As FileIO.MalformedLineException
							isFieldParse = False
						End Try
						'End Mod "Lib.Forms.ReadDatas"

						'Mod "Lib.Forms.ReadDatas"
						'[V1.2.1.0] csvファイル読込にてエラーが発生した場合、パーサー上、フィールドが１つの行で返されるため、正しいフィールドが表示されない不具合を対処。
						Dim dataReadingEventArgs As CsvDataReadingEventArgs = New CsvDataReadingEventArgs
						dataReadingEventArgs.ReadRowNo = readRowNo
						dataReadingEventArgs.ReadFields = readFields
						If isFieldParse Then
							' Handlers run only for rows that parsed. For a malformed row the
							' arguments keep their initial IsSkipRow, which is still copied to
							' both entities.
							RaiseEvent CsvDataReading(Me, dataReadingEventArgs)
						End If
						entityForImport.IsSkipRow = dataReadingEventArgs.IsSkipRow
						entityForEdit.IsSkipRow = dataReadingEventArgs.IsSkipRow
						'End Mod "Lib.Forms.ReadDatas"

						'エンティティからフィールドへデータを設定する為のリストを生成
						Dim entitiesInformation As List(Of Object) = New List(Of Object)
						entitiesInformation.Add(entityForImport)
						entitiesInformation.Add(entityForEdit)
						'読込データの状態
						Dim recordReadStatus As ImportDataCsvEntityBase.RecordReadStatusList = SetRecordReadStatus(readFields, readRowNo, isFieldParse)
						For Each entityInformation As Object In entitiesInformation
							'フィールドプロパティ情報設定
							Dim ientity As ImportDataCsvEntityBase = DirectCast(entityInformation, ImportDataCsvEntityBase)
							ientity.ReadRowNo = readRowNo
							ientity.RecordReadStatus = recordReadStatus
							ientity = Nothing
						Next entityInformation

						'エラーがある場合は次の行へ
						If entityForImport.IsErrorRow Then Continue While
						'スキップ行の場合は次の行へ
						If entityForImport.IsSkipRow Then Continue While

						' Field i, readFields(i) and properties(i) are matched by position, so the
						' configured field order must follow the column order of the file.
						For i As Integer = 0 To FieldSettingCtrl.Fields.Count - 1
							Dim field As Forms.ImportDataField = FieldSettingCtrl.Fields.Item(i)
							'読込文字列
							Dim readValue As String = readFields(i)
							Dim readValueEdit As String = readValue
							'フィールドトリム処理
							FieldTrim(readValue, readValueEdit, field)
							'文字列をプロパティに設定する
							' A filler with no property of its name is read past.
							If properties(i) Is Nothing Then Continue For
							' FieldTrim receives both strings for the field. Whatever the first
							' holds afterwards is stored in the import entity, and whatever the
							' second holds goes into the edit entity.
							properties(i).SetValue(entityForImport, readValue, Nothing)
							properties(i).SetValue(entityForEdit, readValueEdit, Nothing)
						Next

						'読込データ発生イベントアーギュメント生成
						Dim readEntityEventArgs As New ReadDataEntityWroteEventArgs(Of readEntity)
						'発生イベント
						readEntityEventArgs.ReadRowNo = readRowNo
						readEntityEventArgs.EntityForImport = entityForImport
						readEntityEventArgs.EntityForEdit = entityForEdit
						' Only rows that are neither error rows nor skip rows reach this event.
						OnReadDataEvents(Me, readEntityEventArgs)
					End Using
				End While
			End Using
		End Sub

		''' <summary>
		''' データ読み込みの状態設定
		''' </summary>
		''' <param name="readFields"></param>
		''' <returns>データ読み込みの状態ステイタス</returns>
		''' <remarks></remarks>
		Private Function SetRecordReadStatus(ByVal readFields() As String, ByVal readRowNo As Integer, ByVal isFieldParse As Boolean) As ImportDataCsvEntityBase.RecordReadStatusList
			Dim errorMessage As InputErrorMessageImport = FieldSettingCtrl.ErrorMsg

			If Not isFieldParse Then
				SetErrorRow(errorMessage.ErrMsgFieldUnParse, readRowNo)
				Return ImportDataCsvEntityBase.RecordReadStatusList.UnParse
			End If

			'フィールド数の検査を行う
			Dim fieldCount As Integer = FieldSettingCtrl.Fields.Count
			Dim readFieldCount As Integer = 0
			If Not readFields Is Nothing Then
				readFieldCount = readFields.Count
			End If
			Select Case readFieldCount

				' Cases are tried in order, so an exact count matches first. When readFields is
				' Nothing, its count is taken as zero.
				Case fieldCount 'フィールド数が同じ
					Return ImportDataCsvEntityBase.RecordReadStatusList.Success
				Case Is < fieldCount 'フィールド数が定義より少ない
					' With 5 fields defined and 3 read, $param1$ becomes "5" and the row is
					' CountUnder. A row with 6 fields instead gets the same message as a parse
					' failure and is marked UnParse.
					SetErrorRow(errorMessage.ErrMsgFieldCountUnder.Replace("$param1$", fieldCount.ToString()), readRowNo)
					Return ImportDataCsvEntityBase.RecordReadStatusList.CountUnder
				Case Else 'フィールド数が定義より多い
					SetErrorRow(errorMessage.ErrMsgFieldUnParse, readRowNo)
					Return ImportDataCsvEntityBase.RecordReadStatusList.UnParse
			End Select
		End Function

#Region "解放処理"
		''' <summary>
		''' 解放処理
		''' </summary>
		Public Overrides Sub Dispose()
			' The file stream belongs to the Using block in Open, so only the base release is left
			' to do here.
			Try
			Finally
				MyBase.Dispose()
			End Try
		End Sub
#End Region

#End Region

	End Class
End Namespace
