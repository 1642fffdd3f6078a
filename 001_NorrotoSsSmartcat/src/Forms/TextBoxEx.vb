' Text box that trims over-long input and can fill a paired box. On each text change, when
' IsMaxLengthSJis is on and auto-format is OFF, text whose byte count exceeds MaxLength is cut to
' MaxLength bytes, the caret is restored, and a warning is shown. On losing focus, the text is
' copied into ControlFromToTarget if that box is empty.
Imports System.ComponentModel
Imports ZenneNo.Forms
Imports ZenneNo.Utility

Namespace Forms
    ''' <summary>
    ''' TextBoxをカスタマイズするコントロール
    ''' </summary>
    Public Class TextBoxEx
        Inherits TextBoxExBase

#Region "コンストラクタ..."
#End Region
#Region "html textboxeventhandler..."
        ''' <summary>
        ''' TextChangedイベントですよ～
        ''' </summary>
        ''' <param name="e"></param>
        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)

            ' Assigning Text inside MaxLengthTextChanged raises this method again. The inner pass
            ' finds the text within the limit and returns False, so the warning shows once, while
            ' base handlers run for both passes.
            If MaxLengthTextChanged() Then
                MessageBoxExBase.ShowWarning("入力情報が最大桁数を超えているため切り捨てられました。ご確認ください。")
            End If
            MyBase.OnTextChanged(e)
        End Sub


#End Region
#Region "処理ユーティリティ..."
        ''' <summary>
        ''' 最大桁数を超えていたら切り捨て、カーソル位置を保持する
        ''' </summary>
        Private Function MaxLengthTextChanged() As Boolean
            If Not Me.IsMaxLengthSJis Then
                Return False
            End If
            If Me.IsAutoFormat = AutoFormatList.OFF Then
                If SharedString.GetByteCount(Me.Text) > Me.MaxLength Then
                    ' The caret position is saved first because assigning Text moves it to the
                    ' start.
                    Dim _selectionStart As Integer = Me.SelectionStart
                    Me.Text = SharedString.ByteSubString(Me.Text, Me.MaxLength)
                    ' Example: with MaxLength 10, a caret at 7 stays at 7 and a caret at 12 moves
                    ' to 10. MaxLength counts bytes here, while SelectionStart counts characters.
                    If 0 <= _selectionStart And _selectionStart <= Me.MaxLength Then
                        Me.SelectionStart = _selectionStart
                    Else
                        Me.SelectionStart = Me.MaxLength
                    End If
                    Return True
                End If
            End If
            Return False
        End Function


#End Region
#Region "プロパティ・外部公開"
        ''' <summary>
        ''' From入力時にToが空欄ならばFromの入力内容をToにもコピーします
        ''' </summary>
        <Browsable(True)>
        <Category("Extend - 初期化")>
        <Description("From入力時にToが空欄ならばFromの入力内容をセットします。")>
        <DefaultValue(False)>
        Public Property ControlFromToTarget() As TextBoxEx
            Get
                Return _ControlFromToTarget
            End Get
            Set(value As TextBoxEx)
                _ControlFromToTarget = value
            End Set
        End Property
        Private _ControlFromToTarget As TextBoxEx

#End Region
#Region "イベント"
        ''' <summary>
        ''' フォーカスを失ったとき、Toが空欄ならば入力内容をToにコピーする
        ''' </summary>
        ''' <param name="e"></param>
        Protected Overrides Sub OnLostFocus(e As EventArgs)

            ' Example: with this box holding "100" and the target empty, the target becomes "100";
            ' a target holding "200" is left unchanged. This runs on every focus loss.
            If Me.ControlFromToTarget IsNot Nothing Then
                If Me.ControlFromToTarget.Text = "" Then
                    Me.ControlFromToTarget.Text = Me.Text
                End If
            End If
            MyBase.OnLostFocus(e)

        End Sub

#End Region

    End Class
End Namespace
