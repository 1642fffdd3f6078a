' Extends the Crystal report viewer with its own toolbar print button. The button either asks for
' confirmation and prints, or opens a print-order dialog. On load it finds the viewer's ToolStrip,
' copies the stock print button's image and tooltip into a new button named NewPrint, and hides
' the stock one. Toolbar clicks are routed by item name, and the report manager decides which
' print path runs. The highest page number is measured once and cached for the dialog.
Imports ZenneNo
Imports ZenneNo.Forms
Imports ZenneNo.EnumType
Imports System.ComponentModel
Imports CrystalDecisions.Windows.Forms
Imports System.Windows.Forms

Namespace Forms

    ''' <summary>レポート印刷画面。</summary>
    <ToolboxBitmap(GetType(CrystalDecisions.Windows.Forms.CrystalReportViewer))> _
    Public Class CrystalReportViewerExBase
        Inherits CrystalReportViewer

#Region " プロパティ. "

        Private _reportManager As CrystalReportManager = Nothing
        <Browsable(False)> _
        Public Property ReportManager() As CrystalReportManager
            Get
                Return _reportManager
            End Get
            Set(ByVal value As CrystalReportManager)
                _reportManager = value
            End Set
        End Property

        Private _showPrintButton As Boolean = False
        <Category("表示")> _
        <Description("ツールバーに［印刷］ボタンを表示するかどうかを取得または設定します。")> _
        <Browsable(True)> _
        <DefaultValue(True)> _
        Public Overloads Property ShowPrintButton() As Boolean
            Get
                Return _showPrintButton
            End Get
            Set(ByVal value As Boolean)
                _showPrintButton = value
                ' Before OnLoad has found the toolbar, the value is only stored.
                If _myToolStrip IsNot Nothing Then
                    _myToolStrip.Items("NewPrint").Visible = value
                End If
            End Set
        End Property

#End Region

#Region " クラス変数. "
        Private _myToolStrip As ToolStrip
        Private _maxPage As Integer = 0
#End Region

#Region " メソッド. "
        ''' <summary>［印刷］ボタンを変更する。</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)

            If MyBase.DesignMode = False Then
                ' Control index 4 is checked first; otherwise every control is scanned and the
                ' last ToolStrip found is kept.
                If TypeOf MyBase.Controls.Item(4) Is System.Windows.Forms.ToolStrip Then
                    _myToolStrip = CType(MyBase.Controls.Item(4), ToolStrip)
                Else
                    For Each o As Object In MyBase.Controls
                        If TypeOf o Is System.Windows.Forms.ToolStrip Then
                            _myToolStrip = CType(o, ToolStrip)
                        End If
                    Next
                End If

                ' Item 1 is taken as the stock print button; the new button is inserted at that
                ' index, which pushes the stock one to index 2.
                Dim pbtn As ToolStripButton = _myToolStrip.Items(1)
                Dim myBtn As New ToolStripButton
                myBtn.ImageIndex = pbtn.ImageIndex
                myBtn.ImageScaling = ToolStripItemImageScaling.None
                myBtn.ToolTipText = pbtn.ToolTipText
                myBtn.Name = "NewPrint"
                _myToolStrip.Items.Insert(1, myBtn)
                AddHandler _myToolStrip.ItemClicked, AddressOf MyToolStripItemClicked

                MyBase.ShowPrintButton = False
                MyBase.DisplayGroupTree = False
            End If
        End Sub

        Private Sub MyToolStripItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
            Select Case e.ClickedItem.Name
                Case "NewPrint"
                    Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportClass
                    rpt = MyBase.ReportSource
                    ' When the manager asks for no print-order dialog, a Yes answer prints one
                    ' collated copy with start and end page 0.
                    If Not Me._reportManager.ShowPrintOrderDialog Then
                        If MessageBoxExBase.ShowQues(MsgEnumQuestion.printYesNo, True) = DialogResult.No Then
                            Exit Sub
                        Else
                            rpt.PrintToPrinter(1, True, 0, 0)
                        End If
                    Else
                        ' The page count comes from jumping to the last page, reading its number,
                        ' then going back. Viewing page 3 of 12 saves 3, caches 12 and shows page
                        ' 3 again, and later clicks reuse the cached value.
                        If Me._maxPage = 0 Then
                            Dim page As Integer
                            page = GetCurrentPageNumber()
                            ShowLastPage()
                            Me._maxPage = GetCurrentPageNumber()
                            ShowNthPage(page)
                        End If

                        ' The dialog receives the manager, the current page and the cached last
                        ' page, and it is disposed once it closes.
                        Using printDialog As New ZenneNo.PrintOrderDialog(Me._reportManager, GetCurrentPageNumber(), Me._maxPage)
                            printDialog.ShowDialog()
                        End Using
                    End If
            End Select
        End Sub

#End Region

    End Class

End Namespace
