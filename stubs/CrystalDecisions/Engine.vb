' Stand-in for the Crystal Reports engine and viewer, which can't be had here: it keeps what it
' is given and renders nothing. Only the members the callers use are written.

Imports CrystalDecisions.Shared

Namespace CrystalReports.Engine

    ''' <summary>Print settings of a report; every value is kept as set.</summary>
    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property PaperSize As PaperSize = PaperSize.DefaultPaperSize
        Public Property PaperSource As PaperSource = PaperSource.Auto
        Public Property CustomPaperSource As System.Drawing.Printing.PaperSource
        Public Property PaperOrientation As PaperOrientation = PaperOrientation.Portrait
        Public Property PrinterDuplex As PrinterDuplex = PrinterDuplex.Simplex

        Private _pageMargins As PageMargins
        ''' <summary>Returns a copy; write it back with ApplyPageMargins.</summary>
        Public ReadOnly Property PageMargins As PageMargins
            Get
                Return _pageMargins
            End Get
        End Property

        Public Sub ApplyPageMargins(ByVal margins As PageMargins)
            _pageMargins = margins
        End Sub
    End Class

    ''' <summary>A report. Printing only records the call, since there is no engine to render it.</summary>
    Public Class ReportClass
        Public ReadOnly Property PrintOptions As New PrintOptions

        ''' <summary>The data last given to SetDataSource.</summary>
        Public ReadOnly Property DataSource As IEnumerable

        ''' <summary>How many times PrintToPrinter was called.</summary>
        Public ReadOnly Property PrintCount As Integer

        ''' <summary>The last PrintToPrinter arguments: copies, collated, start page, end page.</summary>
        Public ReadOnly Property LastPrintArgs As Object()

        Public Sub SetDataSource(ByVal data As IEnumerable)
            _DataSource = data
        End Sub

        ''' <summary>Start and end page 0 mean every page.</summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            _PrintCount += 1
            _LastPrintArgs = New Object() {nCopies, collated, startPageN, endPageN}
        End Sub
    End Class

End Namespace
