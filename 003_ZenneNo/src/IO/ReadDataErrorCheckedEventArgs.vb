' Event data for one read row: its row number plus the import and edit entities filled from it.
' Getters are public so handlers can read them. The Protected Friend setters leave filling the
' values to code in the same assembly or to subclasses.
Option Strict On
Namespace IO
	''' <summary>
	''' データ読込時の整合性チェック追加チェック時のイベントアーギュメント
	''' </summary>
	''' <remarks>
	''' 変更履歴
	''' [2009.09.18] ジェネリックへ変更
	''' </remarks>
	Public Class ReadDataErrorCheckedEventArgs(Of readEntity)
		Inherits EventArgs

#Region "変数定義"
		''' <summary>読込行番号</summary>
		Private _readRowNo As Integer = 0
		''' <summary>取込フィールド情報部分のエンティティ</summary>
		Private _entityForImport As readEntity = Nothing
		''' <summary>編集用フィールド情報部分のエンティティ</summary>
		Private _entityForEdit As readEntity = Nothing
#End Region

#Region "プロパティ"
		''' <summary>読込行番号</summary>
		Public Property ReadRowNo() As Integer
			Get
				Return _readRowNo
			End Get
			Protected Friend Set(ByVal value As Integer)
				_readRowNo = value
			End Set
		End Property
		''' <summary>取込フィールド情報部分のエンティティ</summary>
		Public Property EntityForImport() As readEntity
			Get
				Return _entityForImport
			End Get
			Protected Friend Set(ByVal value As readEntity)
				_entityForImport = value
			End Set
		End Property
		''' <summary>編集用フィールド情報部分のエンティティ</summary>
		Public Property EntityForEdit() As readEntity
			Get
				Return _entityForEdit
			End Get
			Protected Friend Set(ByVal value As readEntity)
				_entityForEdit = value
			End Set
		End Property
#End Region
	End Class
End Namespace
