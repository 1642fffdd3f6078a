Imports System.Windows.Forms
Imports ZenneNo.Forms

Namespace Forms
    ''' <summary>
    ''' DateTimePickerクラスの機能を拡張するコントロール
    ''' </summary>
    <ToolboxBitmap(GetType(DateTimePicker))>
    Public Class DateTimePickerEx
        Inherits DateTimePickerExBase

#Region "イベントハンドラ..."
#End Region
#Region "プロパティ引き継ぎ・パラメタ(検証)..."
#End Region
#Region "プロパティ(隠蔽)..."
#End Region
#Region "プロパティ値("

#End Region
#Region "フィールド値規定..."
#End Region
#Region "メソッド・関数..."
#End Region
#Region "メソッド・関数(隠蔽・バインド解除)..."
#End Region
#Region "処理ユーティリティ..."
#End Region
#Region "仮想メソッド..."
#End Region

    End Class
End Namespace
