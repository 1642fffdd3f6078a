' Stand-in for the Crystal Reports engine and viewer, which can't be had here: it keeps what it
' is given and renders nothing. Only the members the callers use are written.

Namespace Windows.Forms

    ''' <summary>
    ''' Report viewer. It owns four placeholder panels and then, at Controls(4), a toolbar whose
    ''' Items(0) and Items(1) are buttons (Items(1) is the print button), which is where derived
    ''' viewers look for them.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits UserControl

        Private _currentPage As Integer = 1
        Private _lastPage As Integer = 1

        Public Sub New()
            For i As Integer = 1 To 4
                Controls.Add(New Panel With {.Visible = False})
            Next
            Dim bar As New ToolStrip
            bar.Items.Add(New ToolStripButton With {.Name = "Export", .ToolTipText = "Export"})
            bar.Items.Add(New ToolStripButton With {.Name = "Print", .ToolTipText = "Print"})
            Controls.Add(bar)
        End Sub

        Public Property ReportSource As Object
        Public Property ShowPrintButton As Boolean = True
        Public Property DisplayGroupTree As Boolean = True
        Public Property ActiveViewIndex As Integer = -1
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        ''' <summary>Nothing to render; the view starts again at page 1.</summary>
        Public Sub RefreshReport()
            _currentPage = 1
        End Sub

        Public Function GetCurrentPageNumber() As Integer
            Return _currentPage
        End Function

        ''' <summary>With nothing rendered, the last page is the highest page shown so far.</summary>
        Public Sub ShowLastPage()
            _currentPage = _lastPage
        End Sub

        Public Sub ShowNthPage(ByVal page As Integer)
            _currentPage = page
            _lastPage = Math.Max(_lastPage, page)
        End Sub
    End Class

End Namespace
