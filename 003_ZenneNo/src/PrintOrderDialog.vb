' Dialog that gathers print options (page range, number of copies, collation and printer) and
' passes them to the IPrintOrderDialogMngArgs object given by the caller. That object supplies the
' printer name, shows the printer selection and does the printing through PrintForDialog. The
' constructor stores the current and last page numbers, and they are used when the settings are
' built. The print button first validates the inputs through the base class error methods, then
' builds a PrintOrderSetting and closes. The reference to the caller's object is dropped when the
' form is disposed.
Imports ZenneNo.Forms
Imports ZenneNo.Intfs
Imports ZenneNo.Print

''' <summary>
''' 印刷オプションダイアログ
''' </summary>
Public Class PrintOrderDialog
    Inherits ZenneNo.Forms.FormExBase

    '印刷オプション処理オブジェクト
    Private _pmArgs As IPrintOrderDialogMngArgs = Nothing
    '現在のページ(現在のページ印刷用)
    Private _nowPage As Integer = 0
    '全体のページ数(最大値)
    Private _maxPage As Integer = 0


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="e">印刷オプション使用するインターフェイスを渡す</param>
    ''' <param name="nowPage">現在開いているページ番号(1～)</param>
    ''' <param name="maxPage">全体のページ数</param>
    Public Sub New(ByVal e As IPrintOrderDialogMngArgs, ByVal nowPage As Integer, ByVal maxPage As Integer)
        ' InitializeComponent must run before the label and text box below are touched. The e
        ' argument must not be Nothing, because PrinterName is read at once. The end-page bound is
        ' stored as text, so maxPage 12 becomes "12".
        MyBase.New()

        'デザイナのコンポーネントを初期化
        InitializeComponent()

        'インスタンスを格納
        _pmArgs = e

        '現在のページ番号を取得
        _nowPage = nowPage

        '最大ページ数を取得
        _maxPage = maxPage
        
        'インスタンスからプリンタ名を取得し，画面に出力
        Me.lblPrinterName.Text = _pmArgs.PrinterName

        '範囲指定の終了ページ位置の数値(テキスト)
        Me.txtOrderPageEnd.RangeMaxValue = _maxPage.ToString()

    End Sub

    ''' <summary>
    ''' 画面が閉じられたとき
    ''' </summary>
    Private Sub PrintOrderDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        '印刷オプション処理呼び出し元のフォームとの参照を外す
        _pmArgs = Nothing

    End Sub

    ''' <summary>
    ''' 画面が開かれたとき
    ''' </summary>
    Private Sub PrintOrderDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '初期状態にする
        MyControlClear(Me)

    End Sub

    ''' <summary>
    ''' ページ指定オプションが選択されたとき
    ''' </summary>
    Private Sub rdoPrintPageRangeOrderPage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoPrintPageRangeOrderPage.CheckedChanged

        '指定入力部分をFlase(入力制御)
        Dim inputMode As Boolean = False
        ' CheckedChanged fires both when this option is checked and when it is unchecked, so
        ' picking another range disables the two page boxes again.
        If Me.rdoPrintPageRangeOrderPage.Checked = True Then
            '指定用途入力
            inputMode = True
        End If

        '入力可否を切り替える
        Me.txtOrderPageStart.Enabled = inputMode
        Me.txtOrderPageEnd.Enabled = inputMode

    End Sub

    ''' <summary>
    ''' 印刷ボタンが押されたとき
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        '入力チェック
        If Me.AllErrorCheck() = False Then
            'モーダルフォームのため，全てのエラーをリジェクトして処理終了
            Me.MyErrorShow()
            ' Leaving here builds no settings and calls no printing, and the dialog stays open for
            ' correction.
            Return
        End If

        '印刷オプションを設定している印刷オプションクラスを作成
        Dim printOrderSetting As New PrintOrderSetting
        With printOrderSetting
            '印刷ページ範囲(選択項目も取得)
            If Me.rdoPrintPageRangeAllPage.Checked = True Then
                ' For all pages, OrderPageStart and OrderPageEnd keep whatever defaults
                ' PrintOrderSetting gives them.
                .PrintPageRange = PrintOrderSetting.PrintPageRangeList.AllPage
            ElseIf Me.rdoPrintPageRangeNowPage.Checked = True Then
                .PrintPageRange = PrintOrderSetting.PrintPageRangeList.NowPage
                ' The current page is sent as a one-page range; with current page 3 the range is 3
                ' to 3.
                .OrderPageStart = _nowPage
                .OrderPageEnd = _nowPage
            Else
                .PrintPageRange = PrintOrderSetting.PrintPageRangeList.OrderPage
                ' A blank box is skipped and the property keeps its default. Integer.Parse depends
                ' on the validation above having accepted the text.
                If (Me.txtOrderPageStart.Text.Length = 0) = False Then
                    .OrderPageStart = Integer.Parse(Me.txtOrderPageStart.Text)
                End If
                If (Me.txtOrderPageEnd.Text.Length = 0) = False Then
                    .OrderPageEnd = Integer.Parse(Me.txtOrderPageEnd.Text)
                End If
            End If

            '印刷部数
            .NCopies = Integer.Parse(numNCopies.Value.ToString)

            '部単位指定
            .isCollated = chkCollated.Checked
        End With

        '印刷オプションを渡し，印刷を開始
        _pmArgs.PrintForDialog(printOrderSetting)

        '印刷オプションダイアログを閉じる
        Me.Close()

    End Sub

    ''' <summary>
    ''' キャンセルボタンが押されたとき
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel never calls PrintForDialog, so nothing is printed.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' プリンタの選択がクリックされたとき
    ''' </summary>
    Private Sub btnPrinterSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrinterSelect.Click

        'プリンタ選択画面を開く
        If _pmArgs.ShowPrintDialog() = False Then
            ' If the printer dialog returns False, the label keeps the previous printer name.
            Return
        End If

        'インスタンスからプリンタ名を取得し，画面に出力
        Me.lblPrinterName.Text = _pmArgs.PrinterName

    End Sub

    ''' <summary>
    ''' 全ての入力チェック
    ''' </summary>
    Private Function AllErrorCheck() As Boolean

        'エラーの初期化
        Me.MyErrorClear()

        '入力チェック
        If Me.MyErrorCheck(Me) = False Then
            'エラーがある
            Return False
        End If

        '全てＯＫ
        Return True

    End Function

End Class
