''' <summary>
''' 処理中に表示する待ち画面です（メッセージ、プログレスバー、キャンセルボタン）
''' </summary>
Public Class WaitWindow

    ''' <summary>キャンセルボタンが押されたならTrue</summary>
    Public Property JobCancel As Boolean = False

    ''' <summary>表示するメッセージ</summary>
    Public Property Message() As String
        Get
            ' The label's text is the only storage for the message, so reading Message always
            ' returns what the window currently shows.
            Return lblMessage.Text
        End Get
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    ''' <summary>キャンセルボタンを表示する場合はTrue</summary>
    Public WriteOnly Property ShowCancelButton() As Boolean
        Set(ByVal value As Boolean)
            ' Hiding the button leaves JobCancel as it is, so a cancel pressed earlier stays
            ' recorded.
            btnCancel.Visible = value
        End Set
    End Property

    ''' <summary>プログレスバーを表示する場合はTrue</summary>
    Public WriteOnly Property ShowProgressBar() As Boolean
        Set(ByVal value As Boolean)
            pgbWait.Visible = value
        End Set
    End Property

    ''' <summary>待ち画面のプログレスバー</summary>
    Public ReadOnly Property MyProgressBar() As ProgressBar
        Get
            ' Hands out the control itself, so callers set its Minimum, Maximum and Value
            ' directly; ShowProgressBar only changes visibility.
            Return pgbWait
        End Get
    End Property

    ''' <summary>
    ''' Within this class nothing sets JobCancel back to False, so a window reused for another job
    ''' keeps True until a caller resets it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The running job reads JobCancel and decides itself when to stop.
        JobCancel = True
    End Sub

End Class
