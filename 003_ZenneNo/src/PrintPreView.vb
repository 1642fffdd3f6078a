' Shows a PrintDocument in a preview control and lets the user page through it, zoom it, and ask
' for printing. On load, the form subscribes to the document's BeginPrint and PrintPage events
' before giving the document to the preview control. As a result, each rendering pass counts its
' pages into _totalPage. That count bounds back, next and typed-page navigation, feeds the " / n"
' label, and goes out with PrintMenuClick. The form does no printing itself. The zoom menu items
' behave as a radio group that drives Zoom and AutoZoom.
Imports ZenneNo.Print
Imports ZenneNo.Utility
Imports System.Drawing.Printing

Public Class PrintPreView

#Region "変数"
    ''' <summary>
    ''' Assigned only by the public constructor; Load dereferences it, so a form made without a
    ''' document cannot load.
    ''' </summary>
    Private _pDocument As PrintDocument = Nothing
    ''' <summary>
    ''' 印刷ページ数
    ''' </summary>
    ''' <remarks></remarks>
    Private _totalPage As Integer = 0
    ''' <summary>
    ''' ズームメニュー
    ''' </summary>
    ''' <remarks></remarks>
    Private _zoomItems As New Dictionary(Of String, ToolStripMenuItem)
#End Region


#Region "イベント"

    ' No.0001 メニューのクリックイベント作成
    ''' <summary>
    ''' メニュークリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PrintMenuClick(ByVal sender As Object, ByVal e As PrintMenuClickEventArgs)
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Private, so the designer setup always runs through the public constructor before the
    ''' document is stored.
    ''' </summary>
    Private Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(ByVal pDoc As PrintDocument)
        Me.New()
        _pDocument = pDoc
    End Sub

#End Region


#Region "メニューイベント"

#Region "フォームイベント"

    Private Sub PrintPreView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Attached before the document reaches ppvControl below, so the pages rendered for the
        ' preview are counted.
        AddHandler _pDocument.BeginPrint, AddressOf PDocumentBeginPrint
        AddHandler _pDocument.PrintPage, AddressOf PDocumentPrintPage

        'ズームメニューをディクショナリ入れる
        _zoomItems.Add(TsmItemAuto.Name, TsmItemAuto)
        _zoomItems.Add(TsmItem200.Name, TsmItem200)
        _zoomItems.Add(TsmItem100.Name, TsmItem100)
        _zoomItems.Add(TsmItem75.Name, TsmItem75)
        _zoomItems.Add(TsmItem50.Name, TsmItem50)
        _zoomItems.Add(TsmItem25.Name, TsmItem25)

        ' All six zoom items share one handler, which uses the dictionary to uncheck the others.
        For Each tsm As ToolStripMenuItem In _zoomItems.Values
            AddHandler tsm.CheckedChanged, AddressOf ZoomCheckedChanged
        Next


        ' Assigning the document lets the preview control render it, raising BeginPrint and then
        ' PrintPage once per page.
        ppvControl.Document = _pDocument

    End Sub
#End Region

#Region "印刷ページイベント"
    ''' <summary>
    ''' Each rendering pass restarts the count instead of adding to the previous total.
    ''' </summary>
    Private Sub PDocumentBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        'ページカウントクリア
        _totalPage = 0
    End Sub

    Private Sub PDocumentPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' One call per rendered page; after the third page the label reads " / 3".
        _totalPage += 1
        mniPageCount.Text = " / " & _totalPage.ToString
    End Sub

#End Region

#Region "印刷メニューイベント"

    Private Sub mniPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniPrint.Click
        '印刷メニュー
        ' StartPage is zero-based; the page handed on is the one shown, as PrintOrderDialog takes it.
        Dim args As New PrintMenuClickEventArgs(_totalPage, ppvControl.StartPage + 1)

        ' Handlers decide what to print from the total and the current page; with no handler
        ' attached, the click does nothing.
        RaiseEvent PrintMenuClick(Me, args)

    End Sub
#End Region

#Region "前のページ"
    Private Sub mniBackPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniBackPage.Click
        ' StartPage is zero-based, so 0 is the first page and going back stops there.
        If ppvControl.StartPage <= 0 Then
            Exit Sub
        End If

        '前のページへ
        ppvControl.StartPage -= 1
        'ページ表示
        mniNowPage.Text = (ppvControl.StartPage + 1).ToString


    End Sub
#End Region

#Region "次のページ"
    Private Sub mniNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniNextPage.Click
        ' The last valid index is _totalPage - 1: with 5 pages, index 4 stops here. With 0 pages
        ' the bound is -1, so next never moves.
        If ppvControl.StartPage >= _totalPage - 1 Then
            Exit Sub
        End If

        '次のページへ
        ppvControl.StartPage += 1
        'ページ表示
        mniNowPage.Text = (ppvControl.StartPage + 1).ToString

    End Sub
#End Region

#Region "現在のページ"
    Private Sub mniNowPage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNowPage.Enter
        mniNowPage.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter commits the typed page, keys accepted by IsKeyPressSystemKey pass through untouched,
    ''' and any other character failing IsNumber is blocked.
    ''' </summary>
    Private Sub mniNowPage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mniNowPage.KeyPress
        'エンターキーの時
        If SharedControl.IsKeyPressEnterOnly(e) Then
            SetNowPage()
            mniNowPage.SelectAll()
            ' Marks Enter as consumed so the text box does not process it further.
            e.Handled = True
            Exit Sub
        End If

        If SharedControl.IsKeyPressSystemKey(e) Then
            Exit Sub
        End If

        ' Digits can still form an out-of-range page; SetNowPage rejects that when the entry is
        ' committed.
        If Not SharedCheck.IsNumber(e.KeyChar.ToString) Then
            e.Handled = True
            Exit Sub
        End If

    End Sub


    Private Sub mniNowPage_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniNowPage.Leave
        ' Leaving the box also commits, so a typed page applies without pressing Enter.
        SetNowPage()
    End Sub

    ''' <summary>
    ''' Reads the 1-based page from the box and moves the preview there. Unparseable or out-of-range
    ''' text restores the current page instead. With 5 pages, "6" becomes index 5 and fails 5 &gt;=
    ''' 5, so the box reverts, while "3" sets StartPage to 2.
    ''' </summary>
    Private Sub SetNowPage()
        Dim newPage As Integer = 0
        If Not Integer.TryParse(mniNowPage.Text, newPage) Then
            'もとに戻し
            mniNowPage.Text = (ppvControl.StartPage + 1).ToString
            mniNowPage.SelectAll()
            Exit Sub
        Else
            ' Converts the typed 1-based page to the zero-based StartPage.
            newPage -= 1

            If newPage < 0 OrElse newPage >= _totalPage Then
                'もとに戻し
                mniNowPage.Text = (ppvControl.StartPage + 1).ToString
                mniNowPage.SelectAll()
                Exit Sub
            End If
        End If

        'ページ変更
        ppvControl.StartPage = newPage

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Makes the zoom items exclusive. Only the item being checked acts; uncheck events return at
    ''' once. That also stops recursion when this loop unchecks the others.
    ''' </summary>
    Private Sub ZoomCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sel As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        If Not sel.Checked Then
            Exit Sub
        End If

        For Each setZoom As KeyValuePair(Of String, ToolStripMenuItem) In _zoomItems
            If setZoom.Value.Name = sel.Name Then
                'なにもなし
            Else
                If setZoom.Value.Checked Then
                    ' This raises CheckedChanged again for that item, which exits early because it
                    ' is now unchecked. Re-enabling CheckOnClick lets the user pick it later.
                    setZoom.Value.Checked = False
                    setZoom.Value.CheckOnClick = True
                End If
            End If

        Next

        ' The chosen item cannot be unchecked by clicking it again, so one zoom item always stays
        ' selected.
        sel.CheckOnClick = False

        ' Auto has no case here, so Zoom is left as it was and the AutoZoom setting below decides
        ' the size.
        Select Case sel.Name
            Case TsmItem200.Name
                ppvControl.Zoom = 2.0
            Case TsmItem100.Name
                ppvControl.Zoom = 1.0
            Case TsmItem75.Name
                ppvControl.Zoom = 0.75
            Case TsmItem50.Name
                ppvControl.Zoom = 0.5
            Case TsmItem25.Name
                ppvControl.Zoom = 0.25
        End Select

        ' AutoZoom True makes the control fit the page to its area; any fixed choice turns it off.
        If sel.Name = TsmItemAuto.Name Then
            ppvControl.AutoZoom = True
        Else
            ppvControl.AutoZoom = False
        End If

    End Sub

End Class
