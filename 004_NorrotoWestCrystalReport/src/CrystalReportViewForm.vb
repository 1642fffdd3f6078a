' Shows a Crystal report next to an optional, collapsible data grid that holds the rows feeding
' it. The report manager is kept on the embedded viewer, and the form only forwards it. Grid
' visibility is a flag that ShowDataGrid applies to the split container, and it stays inert until
' SetGridViewDataSource has bound data. Refresh pushes the grid's data back into the report, and
' the dummy-row action fills the selected rows with long fixed values for each column type.
Imports Norroto.West.CrystalReport.Forms
Imports ZenneNo
Imports ZenneNo.Forms
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' CrystalReportを表示するためのフォーム。
''' </summary>
Public Class CrystalReportViewForm
    Inherits FormExBase

    ''' <summary>
    ''' Nothing is stored here: reads and writes go straight through to the viewer control, so the
    ''' viewer and this form always share one manager.
    ''' </summary>
    Public Property ReportManager() As CrystalReportManager
        Get
            Return rptViewer.ReportManager
        End Get
        Set(ByVal value As CrystalReportManager)
            rptViewer.ReportManager = value
        End Set
    End Property
    
    Private vIsShowDataGrid As Boolean = False
    Private vSetDataSurce As Boolean = False

    ''' <summary>データグリッドの表示・非表示を決める変数を設定する。</summary>
    ''' <value>表示時：true、非表示時：false。</value>
    Public Property IsShowDataGrid() As Boolean
        Get
            Return vIsShowDataGrid
        End Get
        Set(ByVal value As Boolean)
            vIsShowDataGrid = value
            ' Applies the new value at once, so setting the property opens or collapses the panel
            ' with no further call.
            ShowDataGrid()
        End Set
    End Property

    ''' <summary>
    ''' Runs ShowDataGrid again on load, so the panel opens if a data source was bound before the
    ''' form appeared and IsShowDataGrid is already True.
    ''' </summary>
    Private Sub CrystalReportViewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If MyBase.DesignMode Then Return

        'フォーム表示直後に、メニュー項目の更新が行われるためここに書く
        Call ShowDataGrid()
    End Sub

    Private Sub CrystalReportViewForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Every shortcut, Ctrl+D included, is ignored until a data source has been bound.
        If vSetDataSurce = False Then Exit Sub

        If e.Control = True And e.KeyCode = Keys.D Then
            If IsShowDataGrid = True Then
                IsShowDataGrid = False
            Else
                IsShowDataGrid = True
            End If
        End If

        If e.Control = True And e.KeyCode = Keys.R Then
            If btnRefresh.Visible = True Then
                btnRefresh_Click(sender, New EventArgs)
            End If
        End If
        If e.Control = True And e.KeyCode = Keys.I Then
            If btnMakeDummyRow.Visible = True Then
                btnMakeDummyRow_Click(sender, New EventArgs)
            End If
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        If btnRefresh.Visible = False Then Exit Sub
        ' The viewer's source must be a ReportClass; the grid's bound collection becomes its data
        ' source, and the report is then reassigned and rendered again.
        Dim rpt As ReportClass = rptViewer.ReportSource

        rpt.SetDataSource(CType(dgvData.DataSource, System.Collections.IEnumerable))
        rptViewer.ReportSource = rpt
        rptViewer.RefreshReport()
    End Sub

    Private Sub btnMakeDummyRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeDummyRow.Click

        If btnMakeDummyRow.Visible = False Then Exit Sub

        For i As Integer = 0 To dgvData.SelectedRows.Count - 1
            Dim dgvr As DataGridViewRow = dgvData.SelectedRows(i)
            Dim stringFlg As Boolean = False
            For column As Integer = 0 To dgvr.Cells.Count - 1
                ' Fills each cell by its column value type. The first String cell in a row gets
                ' one fixed text, and later String cells get another. Int32 cells get 99999999,
                ' Decimal cells get 999999999999999, and every other type gets those same digits
                ' as a Long.
                If dgvr.Cells(column).ValueType Is GetType(String) Then
                    If stringFlg = False Then
                        dgvr.Cells(column).Value = "<-------１--------２--------３--------４--------５--------６--------７--------８--------９--------０--------Ａ--------Ｂ--------Ｃ--------->"
                        stringFlg = True
                    Else
                        dgvr.Cells(column).Value = "＜１１１１２２２２２３３３３３４４４４４５５５５５６６６６６７７７７７８８８８８９９９９９０００００ＡＡＡＡＡＢＢＢＢＢＣＣＣＣＣＤＤＤＤ＞"
                    End If
                ElseIf dgvr.Cells(column).ValueType Is GetType(System.Int32) Then
                    dgvr.Cells(column).Value = 99999999
                ElseIf dgvr.Cells(column).ValueType Is GetType(System.Decimal) Then
                    dgvr.Cells(column).Value = 999999999999999D
                Else
                    dgvr.Cells(column).Value = 999999999999999
                End If
            Next
        Next
    End Sub

    ''' <summary>DataGridViewのデータソースを設定する。</summary>
    ''' <param name="data">データソース設定用オブジェクト。</param>
    Public Sub SetGridViewDataSource(ByVal data As System.Collections.IEnumerable)
        ' Binding also sets the data flag, locks the grid read-only and hides both buttons. The
        ' panel is not opened here, only on the next ShowDataGrid call.
        Me.dgvData.DataSource = data
        vSetDataSurce = True

        '本処理はイレギュラー処理のため、変更ロックしてしまう処理にしますわよ
        Me.dgvData.ReadOnly = True
        '本処理はイレギュラー処理のため、非表示にしてしまう処理にしますわよ
        Me.btnMakeDummyRow.Visible = False
        Me.btnRefresh.Visible = False
    End Sub

    ''' <summary>データグリッドの表示・非表示を決める。</summary>
    Private Sub ShowDataGrid()
        ' Showing needs bound data; without it the method returns and the panel keeps its current
        ' state, while hiding always collapses Panel2.
        If vIsShowDataGrid = True Then
            If vSetDataSurce = False Then Exit Sub
            Me.spcMain.Panel2Collapsed = False
        Else
            Me.spcMain.Panel2Collapsed = True
        End If
    End Sub

End Class
