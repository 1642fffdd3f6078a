' Base for the export writers, which are the CSV and fixed-width writers. It keeps the count of
' records written: subclasses raise it after each record and reset it through InitWrite when a
' file is opened. Dispose is empty, and subclasses extend it.
Option Strict On
Namespace IO
	''' <summary>
	''' データ出力クラス基底
	''' </summary>
	''' <remarks>
	''' 変更履歴
	''' 
	''' </remarks>
	Public MustInherit Class ExportDataWriter
		Implements IDisposable

#Region "変数定義"
		''' <summary>書込行数</summary>
		Private _writeRows As Integer = 0
#End Region

#Region "プロパティ"
		''' <summary>書込行数</summary>
		Public Property WriteRows() As Integer
			Get
				Return _writeRows
			End Get
			Protected Friend Set(ByVal value As Integer)
				_writeRows = value
			End Set
		End Property
#End Region

#Region "メソッド"
		''' <summary>
		''' 書込初期化
		''' </summary>
		Protected Friend Overridable Sub InitWrite()
			_writeRows = 0
		End Sub

		''' <summary>
		''' 解放処理
		''' </summary>
		Public Overridable Sub Dispose() Implements IDisposable.Dispose
		End Sub

#End Region
	End Class
End Namespace
