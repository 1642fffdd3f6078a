' Builds records field by field in a buffer and writes them to a Shift_JIS file. Call Open first,
' then append fields with WriteFieldAppend or the padding variants. End each record with Write or
' WriteLine; each of these flushes the buffer, counts one row and clears the buffer for the next
' record. Padding widths are measured in bytes as reported by SharedString.GetByteCount, not in
' characters, so a value with multi-byte characters gets fewer padding characters. Close and
' Dispose release the stream.
Option Strict On
Imports ZenneNo.Utility
Namespace IO
	''' <summary>
	''' 固定長ファイルデータ出力クラス
	''' </summary>
	''' <remarks>
	''' 変更履歴
	''' 
	''' </remarks>
	Public Class ExportFixedWriter
		Inherits ExportDataWriter

#Region "変数定義"
		''' <summary>出力用ファイル</summary>
		Private _sWriter As System.IO.StreamWriter
		''' <summary>出力書込用バッファ</summary>
		Private _writeLineBuffer As New System.Text.StringBuilder()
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
			' Open releases any earlier stream and resets the row count and buffer before the new
			' file is created, so reopening one writer starts again from zero.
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
		''' レコードデータ書込み
		''' </summary>
		''' <remarks>
		'''		CRLFを除いた書込み
		'''</remarks>
		Public Sub Write()
			' Write and WriteLine both need a prior Open, because _sWriter is Nothing until then.
			' Write adds no line break, yet it still counts the buffer as one row.
			_sWriter.Write(_writeLineBuffer.ToString())

			'書込行数インクリメント
			WriteRows = WriteRows + 1

			'書込バッファをクリアする
			If _writeLineBuffer.Length <> 0 Then
				_writeLineBuffer.Remove(0, _writeLineBuffer.Length)
			End If

		End Sub

		''' <summary>
		''' 改行付書込み
		''' </summary>
		''' <remarks></remarks>
		Public Sub WriteLine()
			_sWriter.WriteLine(_writeLineBuffer.ToString())

			'書込行数インクリメント
			WriteRows = WriteRows + 1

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
			_writeLineBuffer.Append(value)
		End Sub

		''' <summary>
		''' データ書込項目(String)の追加(左詰め)
		''' </summary>
		''' <param name="value"></param>
		''' <param name="length"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppendPadLeft(ByRef value As String, ByVal length As Integer)
			WriteFieldAppendPadLeft(value, length, " "c)
		End Sub

		''' <summary>
		''' データ書込項目(String)の追加(左詰め)
		''' </summary>
		''' <param name="value"></param>
		''' <param name="length"></param>
		''' <param name="paddingChar"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppendPadLeft(ByRef value As String, ByVal length As Integer, ByVal paddingChar As Char)
			If SharedString.GetByteCount(CStr(paddingChar)) = 1 Then
				' pad is the number of bytes beyond one per character. If GetByteCount reports 4
				' for a two-character value and length is 6, then pad is 2 and PadLeft gets 4, so
				' two padding characters go before the value and the field fills 6 bytes.
				Dim pad As Integer = SharedString.GetByteCount(value) - value.Length
				_writeLineBuffer.Append(value.PadLeft(length - pad, paddingChar))
			Else
				Dim tmpPadString As String
				Dim diffLength As Integer
				Dim bfDiff As Integer

				Dim pad As Integer = SharedString.GetByteCount(value) - value.Length
				diffLength = length - pad
				bfDiff = 0

				'全角文字削除後で文字数判定し、奇数の場合文字数+1
				If (diffLength - value.Length) Mod 2 = 1 Then
					bfDiff = 1
				End If
				' The bytes still to fill are diffLength minus value.Length, and each padding
				' character is taken as two bytes, so this leaves room for half of them, rounded
				' down. For value "AB" of 2 bytes and length 7: 5 bytes remain, bfDiff is 1, and
				' diffLength becomes 7 - 2 - 1 = 4, so two padding characters are added.
				diffLength = diffLength - ((diffLength - value.Length) \ 2) - bfDiff

				tmpPadString = value.PadLeft(diffLength, paddingChar)

				'全角文字列置換後の長さ - lengthが１の場合、前方に１Byte追加
				If SharedString.GetByteCount(tmpPadString) = length - 1 Then
					tmpPadString = " " & tmpPadString
				End If

				_writeLineBuffer.Append(tmpPadString)
			End If
		End Sub

		''' <summary>
		''' データ書込項目(String)の追加(右詰め)
		''' </summary>
		''' <param name="value"></param>
		''' <param name="length"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppendPadRight(ByRef value As String, ByVal length As Integer)
			WriteFieldAppendPadRight(value, length, " "c)
		End Sub

		''' <summary>
		''' データ書込項目(String)の追加(右詰め)
		''' </summary>
		''' <param name="value"></param>
		''' <param name="length"></param>
		''' <param name="paddingChar"></param>
		''' <remarks></remarks>
		Public Sub WriteFieldAppendPadRight(ByRef value As String, ByVal length As Integer, ByVal paddingChar As Char)
			If SharedString.GetByteCount(CStr(paddingChar)) = 1 Then
				Dim pad As Integer = SharedString.GetByteCount(value) - value.Length
				_writeLineBuffer.Append(value.PadRight(length - pad, paddingChar))
			Else
				Dim tmpPadString As String
				Dim diffLength As Integer
				Dim bfDiff As Integer

				Dim pad As Integer = SharedString.GetByteCount(value) - value.Length
				diffLength = length - pad
				bfDiff = 0

				'全角文字削除後で文字数判定し、奇数の場合文字数+1
				If (diffLength - value.Length) Mod 2 = 1 Then
					bfDiff = 1
				End If
				' Same arithmetic as the left-padding case, but the padding characters follow the
				' value and any leftover byte becomes a trailing space.
				diffLength = diffLength - ((diffLength - value.Length) \ 2) - bfDiff

				tmpPadString = value.PadRight(diffLength, paddingChar)

				'全角文字列置換後の長さ - lengthが１の場合、後方に１Byte追加
				If SharedString.GetByteCount(tmpPadString) = length - 1 Then
					tmpPadString = tmpPadString & " "
				End If

				_writeLineBuffer.Append(tmpPadString)
			End If
		End Sub

		''' <summary>
		''' 書込初期化
		''' </summary>
		Protected Friend Overrides Sub InitWrite()
			MyBase.InitWrite()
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
