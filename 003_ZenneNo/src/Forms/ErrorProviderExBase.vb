' An ErrorProvider subclass that adds designer-visible default icon padding and alignment, turns
' literal "\n" sequences in messages into line breaks, and provides an overload that applies
' per-error icon settings before raising SetErrored. The single-argument SetIconPadding and
' SetIconAlignment overloads apply the instance defaults.
Imports System.ComponentModel

Namespace Forms
	Public Class ErrorProviderExBase
		Inherits ErrorProvider
#Region "イベント定義"
		' SetError メソッドが呼ばれた時に発生します。
		Public Event SetErrored(ByVal sender As Object, ByVal e As SetErroredEventArgs)
#End Region

		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal parentControl As ContainerControl)
			MyBase.New(parentControl)
		End Sub

		Public Sub New(ByVal container As IContainer)
			MyBase.New(container)
		End Sub

		' アイコンとのタブ幅
		Private _iconPadding As Integer = 5
		<DefaultValue(5), Description("標準でエラーアイコンを表示するコントロールとの間隔を指定します。"), Browsable(True), Category("Extend - 表示")> _
		Public Property IconPadding() As Integer
			Get
				Return _iconPadding
			End Get
			Set(ByVal value As Integer)
				_iconPadding = value

			End Set
		End Property

		' アイコンの配置位置
		Private _iconAlignment As ErrorIconAlignment = ErrorIconAlignment.MiddleRight
		<Description("標準でエラーアイコンの配置される位置を指定します。"), DefaultValue(GetType(ErrorIconAlignment), "MiddleRight"), Browsable(True), Category("Extend - 表示")> _
		Public Property IconAlignment() As ErrorIconAlignment
			Get
				Return _iconAlignment
			End Get
			Set(ByVal value As ErrorIconAlignment)
				_iconAlignment = value
			End Set
		End Property

		'戻り値なし(指定外の場合メモリーアイコンの位置が反映するようにOverload)
		Public Overloads Sub SetIconPadding(ByVal control As Control)
			SetIconPadding(control, IconPadding)
		End Sub

		'戻り値なし(指定外の場合メモリーアイコンの位置が反映するようにOverload)
		Public Overloads Sub SetIconAlignment(ByVal control As Control)
			SetIconAlignment(control, IconAlignment)
		End Sub

		Public Overloads Sub SetError(ByVal control As Control, ByVal value As String)
			' Replaces the two characters backslash and n, not a real newline.
			MyBase.SetError(control, value.Replace("\n", vbCrLf))
		End Sub

		Public Overloads Sub SetError(ByVal control As Control, ByVal value As String, ByVal errinfo As Errors.InputErrorProviderSetting)
			' An empty message clears the error without touching icon settings or raising
			' SetErrored.
			If value.Length = 0 Then
				SetError(control, value)
				Return
			End If
			' Nullable overrides from errinfo win; otherwise the instance defaults apply.
			If errinfo.IconPadding IsNot Nothing Then
				SetIconPadding(control, errinfo.IconPadding.Value)
			Else
				SetIconPadding(control, IconPadding)
			End If
			If errinfo.IconAlignment IsNot Nothing Then
				SetIconAlignment(control, errinfo.IconAlignment.Value)
			Else
				SetIconAlignment(control, IconAlignment)
			End If

			SetError(control, value)
			' Handlers get the message with "\n" already converted.
			Dim setEventArgs = New SetErroredEventArgs(control, value.Replace("\n", vbCrLf))
            RaiseEvent SetErrored(Me, setEventArgs)

		End Sub
	End Class
End Namespace
