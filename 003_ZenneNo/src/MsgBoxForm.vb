''' <summary>
''' Shows a custom message box with a caption, a message, an optional system icon and up to five
''' buttons whose captions the caller supplies, and sizes itself to fit the message. The caller sets
''' MsgCaption, Message and MsgIcon, then calls Init, which applies the text and lays out the form.
''' It also calls InitButtons, which sets the button captions and the default button. Once shown,
''' the form focuses the default button and Paint draws the icon in the left margin that MyResize
''' reserves. A button click records which button was pressed and closes the form, so the caller
''' reads ClickButton afterwards, and it stays None if the form closes any other way.
''' </summary>
Public Class MsgBoxForm

    Private _msgIcon As EnumType.MsbIcon = EnumType.MsbIcon.None
    Private _showButtons As EnumType.MsbButtons? = Nothing
    ''' <summary>
    ''' Only btnExcutes_Click changes this value, so it stays None unless one of the five buttons
    ''' closed the form.
    ''' </summary>
    Private _clickButton As ClickButtonList = ClickButtonList.None
    ''' <summary>
    ''' Starts as Button1, so the first button gets focus if InitButtons never changes it.
    ''' </summary>
    Private _defaultButton As EnumType.MsbDefaultButton = EnumType.MsbDefaultButton.Button1

    Public Enum ClickButtonList
        None
        Button1
        Button2
        Button3
        Button4
        Button5
    End Enum

#Region "プロパティ"

    Public ReadOnly Property ClickButton() As ClickButtonList
        Get
            Return _clickButton
        End Get
    End Property

    Private _msgCaption As String = ""
    Public Property MsgCaption() As String
        Get
            Return _msgCaption
        End Get
        Set(ByVal Value As String)
            _msgCaption = Value
        End Set
    End Property

    Private _message As String = ""
    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal Value As String)
            _message = Value
        End Set
    End Property

    Public Property MsgIcon() As EnumType.MsbIcon
        Get
            Return _msgIcon
        End Get
        Set(ByVal Value As EnumType.MsbIcon)
            _msgIcon = Value
        End Set
    End Property

#End Region

#Region "処理"

    ''' <summary>
    ''' MyResize reads _message through the label and reads _msgIcon, so MsgIcon and Message must be
    ''' set before this call, or the layout will not match the content.
    ''' </summary>
    Public Sub Init()

        Me.Text = _msgCaption
        lblMsg.Text = _message

        MyResize()

    End Sub

    ''' <summary>
    ''' btns must hold at most five captions, because b has only five buttons. For example, with
    ''' three captions, buttons 4 and 5 are hidden and buttons 1 to 3 take the texts in order. The
    ''' defaultButton value is only stored here, and the Shown handler uses it later.
    ''' </summary>
    Public Sub InitButtons(ByVal btns As List(Of String), ByVal defaultButton As EnumType.MsbDefaultButton)

        Dim b As New List(Of Button)
        b.Add(btnExcute1)
        b.Add(btnExcute2)
        b.Add(btnExcute3)
        b.Add(btnExcute4)
        b.Add(btnExcute5)

        For iButton As Integer = btns.Count To b.Count - 1
            b(iButton).Visible = False
        Next

        For i As Integer = 0 To btns.Count - 1
            b(i).Text = btns.Item(i)
        Next

        _defaultButton = defaultButton

    End Sub

#End Region

#Region "イベント"

    ''' <summary>
    ''' The default button comes from InitButtons, so InitButtons has to run before the form is
    ''' shown. Focus takes effect only once the form is visible.
    ''' </summary>
    Private Sub MsgBoxForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Select Case _defaultButton
            Case EnumType.MsbDefaultButton.Button1
                btnExcute1.Focus()
            Case EnumType.MsbDefaultButton.Button2
                btnExcute2.Focus()
            Case EnumType.MsbDefaultButton.Button3
                btnExcute3.Focus()
            Case EnumType.MsbDefaultButton.Button4
                btnExcute4.Focus()
            Case EnumType.MsbDefaultButton.Button5
                btnExcute5.Focus()
        End Select
    End Sub

    Private Sub MsgBoxForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Nothing is drawn when there is no icon, which matches MyResize leaving no left margin in
        ' that case.
        If _msgIcon <> EnumType.MsbIcon.None Then
            Dim iconToShow As Icon = Nothing
            Select Case _msgIcon
                Case EnumType.MsbIcon.Asterisk
                    iconToShow = SystemIcons.Asterisk
                Case EnumType.MsbIcon.Error
                    iconToShow = SystemIcons.Error
                Case EnumType.MsbIcon.Exclamation
                    iconToShow = SystemIcons.Exclamation
                Case EnumType.MsbIcon.Hand
                    iconToShow = SystemIcons.Hand
                Case EnumType.MsbIcon.Information
                    iconToShow = SystemIcons.Information
                Case EnumType.MsbIcon.Question
                    iconToShow = SystemIcons.Question
                Case EnumType.MsbIcon.Warning
                    iconToShow = SystemIcons.Warning
            End Select
            ' The icon is drawn at (15, 15), inside the 38-pixel strip that MyResize adds to the
            ' panel's left edge when an icon is set.
            e.Graphics.DrawIcon(iconToShow, 15, 15)
        End If
    End Sub

    Private Sub btnExcutes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcute1.Click, btnExcute2.Click, btnExcute3.Click, btnExcute4.Click, btnExcute5.Click

        ' The sender is matched by its control name rather than by reference, and each button maps
        ' to the ClickButtonList member with the same number.
        Select Case CType(sender, Button).Name
            Case btnExcute1.Name
                _clickButton = ClickButtonList.Button1
            Case btnExcute2.Name
                _clickButton = ClickButtonList.Button2
            Case btnExcute3.Name
                _clickButton = ClickButtonList.Button3
            Case btnExcute4.Name
                _clickButton = ClickButtonList.Button4
            Case btnExcute5.Name
                _clickButton = ClickButtonList.Button5
        End Select
        Me.Close()

    End Sub

#End Region

#Region "ユーザー処理"

    ''' <summary>
    ''' The form is reset to its minimum size first, so repeated calls start from the same base
    ''' rather than from the last result.
    ''' </summary>
    Private Sub MyResize()

        Dim myWidth As Integer
        Dim myHeight As Integer

        Me.Height = Me.MinimumSize.Height
        Me.Width = Me.MinimumSize.Width


        flpExcute.Top = 70

        pnlMsg.Left = 12
        pnlMsg.Width = 758

        lblMsg.MaximumSize = New Size(728, Integer.MaxValue)
        lblMsg.MinimumSize = New Size(448, 60)

        ' An icon moves the panel 38 pixels right and narrows the panel and the label bounds by
        ' the same amount. The panel becomes 50 wide at left and 720 wide, and the label range
        ' becomes 410 to 690.
        If _msgIcon <> EnumType.MsbIcon.None Then

            pnlMsg.Left += 38
            pnlMsg.Width = pnlMsg.Width - 38
            lblMsg.MaximumSize = New Size(lblMsg.MaximumSize.Width - 38, Integer.MaxValue)
            lblMsg.MinimumSize = New Size(lblMsg.MinimumSize.Width - 38, 60)
        End If

        ' 枠　設定
        If pnlMsg.DisplayRectangle.Height > pnlMsg.ClientRectangle.Height - pnlMsg.Padding.Top - pnlMsg.Padding.Bottom Then
            pnlMsg.BorderStyle = BorderStyle.FixedSingle

        Else
            pnlMsg.BorderStyle = BorderStyle.None
        End If


        If pnlMsg.DisplayRectangle.Height > pnlMsg.ClientRectangle.Height - pnlMsg.Padding.Top - pnlMsg.Padding.Bottom Then
            'メッセージが収まりきらないときは大きさを最大にする
            Me.Height = Me.MaximumSize.Height
        Else
            ' タイトルバー+メッセージ(lblmsg)＋パネルのパディング + パネルTOP+流し込みボタン＋ボタンパネルとの隙間
            Me.Height = SystemInformation.CaptionHeight + lblMsg.Height + pnlMsg.Padding.Top + pnlMsg.Padding.Bottom + pnlMsg.Top + flpExcute.Height + 10
        End If


        If lblMsg.Width > lblMsg.MaximumSize.Width + 10 Then
            Me.Width = Me.MaximumSize.Width
        Else
            ' The form widens by however much the label exceeds its minimum width. For example,
            ' with no icon and a 500-wide label, the form becomes MinimumSize.Width + 52.
            Me.Width = Me.MinimumSize.Width + lblMsg.Width - lblMsg.MinimumSize.Width
        End If


        '  ボタンパネルが収まりきらないとき
        myWidth = flpExcute.Width + 20

        ' The form is widened to fit the button row plus 20 only when MaximumSize allows it;
        ' otherwise the width is kept.
        If Me.Width < myWidth Then
            If Me.MaximumSize.Width >= myWidth Then
                Me.Width = myWidth
            End If
        End If


        myHeight = flpExcute.Width

        ' ボタンをX方向のセンターに
        flpExcute.Left = (Me.Width - flpExcute.Width) \ 2

        ' パネル上部高さ　設定
        If pnlMsg.BorderStyle = BorderStyle.FixedSingle Then
            ' With a border, the buttons sit 5 pixels below the whole panel. Without one, they sit
            ' just under the label plus the panel padding.
            flpExcute.Top = pnlMsg.Top + pnlMsg.Height + 5
        Else
            flpExcute.Top = pnlMsg.Top + lblMsg.Height + pnlMsg.Padding.Top + pnlMsg.Padding.Bottom
        End If


        ' レイアウトイベントが上手く働いていないようなので強制的に再描画する
        Using g As Graphics = Me.CreateGraphics()
            g.Clear(Me.BackColor)
        End Using

    End Sub

#End Region

End Class
