' Stand-in for the Crystal Reports engine and viewer, which can't be had here: it keeps what it
' is given and renders nothing. Only the members the callers use are written.

Namespace [Shared]

    ''' <summary>Paper size. Other values come from PaperSize.RawKind integers.</summary>
    Public Enum PaperSize
        DefaultPaperSize = 0
    End Enum

    ''' <summary>Paper source. Other values come from PaperSource.RawKind integers.</summary>
    Public Enum PaperSource
        ''' <summary>Same value as PaperSourceKind.AutomaticFeed.</summary>
        Auto = 7
    End Enum

    Public Enum PaperOrientation
        Portrait = 1
        Landscape = 2
    End Enum

    Public Enum PrinterDuplex
        Simplex = 1
    End Enum

    ''' <summary>A value copy: changes reach the report only through PrintOptions.ApplyPageMargins.</summary>
    Public Structure PageMargins
        Public leftMargin As Integer
        Public rightMargin As Integer
        Public topMargin As Integer
        Public bottomMargin As Integer
    End Structure

End Namespace
