Option Strict On
Namespace IO
	''' <summary>
	''' csvファイルデータ出力クラス
	''' </summary>
	Public Class ExportCsvWriter
		Inherits ExportDataWriter

#Region "変数定義"
		''' <summary>区切り文字</summary>
		Private _delimiter As String = ","
		''' <summary>引用符で囲むかを表す値</summary>
		Private _isEncircle As Boolean = True
		''' <summary>出力用ファイル</summary>
		Private _sWriter As System.IO.StreamWriter
		''' <summary>出力書込用バッファ</summary>
		Private _writeLineBuffer As New System.Text.StringBuilder()
		''' <summary>レコードの先頭項目かを表す値</summary>
		Private _isFirstField As Boolean = True
#End Region

#Region "プロパティ"
		''' <summary>区切り文字</summary>
		Public Property Delimiter() As String
			Get
				Return _delimiter
			End Get
			Set(ByVal value As String)
				' Any string can be used. It is placed between fields exactly as given.
				_delimiter = value
			End Set
		End Property

		''' <summary>引用符で囲むかを表す値</summary>
		Public Property IsEncircle() As Boolean
			Get
				Return _isEncircle
			End Get
			Set(ByVal value As Boolean)
				_isEncircle = value
			End Set
		End Property
#End Region

#Region "メソッド"
		''' <summary>
		''' ファイルオープン
		''' </summary>
		''' <param name="fpath"></param>
		''' <param name="append"></param>
		''' <remarks></remarks>
		Public Sub Open(ByVal fpath As String, ByVal append As Boolean)
			'既存のファイルを開放する
			MyDispose()
			'書込初期化
			InitWrite()
			' Any earlier stream was released by MyDispose above. With append True, Shift_JIS text
			' is added to the end of an existing file.
			_sWriter = New System.IO.StreamWriter(fpath, append, System.Text.Encoding.GetEncoding("shift_jis"))
		End Sub

		''' <summary>
		''' ファイルクローズ
		''' </summary>
		''' <remarks></remarks>
		Public Sub Close()
			If _sWriter IsNot Nothing Then _sWriter.Close()
		End Sub

		''' <summary>
		''' レコード終端書込み
		''' </summary>
		''' <remarks></remarks>
		Public Sub WriteFieldEnd()
			' Ends the record with the stream's line terminator and counts one row.
			_sWriter.WriteLine(_writeLineBuffer.ToString())

			'書込行数インクリメント
			WriteRows = WriteRows + 1
			_isFirstField = True

			'書込バッファをクリアする
			If _writeLineBuffer.Length <> 0 Then
				_writeLineBuffer.Remove(0, _writeLineBuffer.Length)
			End If

		End Sub

		''' <summary>
		''' データ書込項目(String)の追加
		''' </summary>
		''' <param name="value"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppend(ByRef value As String)
			' The delimiter goes before every field except the first field of a record.
			If Not _isFirstField Then _writeLineBuffer.Append(_delimiter)
			_isFirstField = False

			If Not _isEncircle Then
				_writeLineBuffer.Append(value)
			Else
				_writeLineBuffer.Append(""""c)
				' Embedded quotes are doubled, so a"b is written as "a""b".
				_writeLineBuffer.Append(value.Replace("""", """"""))
				_writeLineBuffer.Append(""""c)
			End If
		End Sub

		''' <summary>
		''' データ書込項目(Integer)の追加
		''' </summary>
		''' <param name="value"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppend(ByRef value As Integer)
			' Numbers use ToString() with the current culture, so decimal and number formatting
			' follow the machine's settings.
			WriteFieldAppend(value.ToString())
		End Sub
		''' <summary>
		''' データ書込項目(Int64)の追加
		''' </summary>
		''' <param name="value"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppend(ByRef value As Long)
			WriteFieldAppend(value.ToString())
		End Sub

		''' <summary>
		''' データ書込項目(Double)の追加
		''' </summary>
		''' <param name="value"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppend(ByRef value As Double)
			WriteFieldAppend(value.ToString())
		End Sub
		''' <summary>
		''' データ書込項目(Decimal)の追加
		''' </summary>
		''' <param name="value"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppend(ByRef value As Decimal)
			WriteFieldAppend(value.ToString())
		End Sub
		''' <summary>
		''' 書込初期化
		''' </summary>
		Protected Friend Overrides Sub InitWrite()
			MyBase.InitWrite()
			_isFirstField = True
			'書込バッファをクリアする
			If _writeLineBuffer.Length <> 0 Then
				_writeLineBuffer.Remove(0, _writeLineBuffer.Length)
			End If

		End Sub

		''' <summary>
		''' 解放処理
		''' </summary>
		Public Overrides Sub Dispose()
			Try
				MyDispose()
			Finally
				MyBase.Dispose()
			End Try
		End Sub

		''' <summary>
		''' 解放処理実体
		''' </summary>
		Private Sub MyDispose()
			If _sWriter IsNot Nothing Then _sWriter.Dispose()
		End Sub
#End Region
	End Class
End Namespace
