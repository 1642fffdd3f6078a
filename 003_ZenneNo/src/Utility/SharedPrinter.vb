' Converts the printer's hard margins, given by PageSettings in hundredths of an inch, into whole
' millimetres. The PrintPageEventArgs overloads read the margin from the page settings and pass it
' to the numeric overloads.
Imports System
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Utility

    ''' <summary>
    ''' 印刷処理を行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedPrinter

#Region "Common for Print"

        ''' <summary>
        ''' ミリ単位の不可印字領域の値を取得します。
        ''' </summary>
        ''' <param name="hardMarginX">不可印字領域[単位：1/100インチ]</param>
        ''' <returns>不可印字領域[単位：ミリ]</returns>
        Public Shared Function HardMarginXOfMM(ByVal hardMarginX As Single) As Integer
            ' One hundredth of an inch is 0.254 mm, so a margin of 25 gives 6.35, which
            ' RoundUpDown rounds half away from zero to 6.
            Dim v As Decimal = Convert.ToDecimal(hardMarginX * 0.254)
            Return Convert.ToInt32(SharedNumeric.RoundUpDown(v, 0))
        End Function


        ''' <summary>
        ''' ミリ単位の不可印字領域の値を取得します。
        ''' </summary>
        ''' <param name="pArgs">印刷パラメタ</param>
        ''' <returns>不可印字領域[単位：ミリ]</returns>
        Public Shared Function HardMarginXOfMM(ByVal pArgs As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Return SharedPrinter.HardMarginXOfMM(pArgs.PageSettings.HardMarginX)
        End Function

        ''' <summary>
        ''' ミリ単位の不可印字領域の値を取得します。
        ''' </summary>
        ''' <param name="hardMarginX">不可印字領域[単位：1/100インチ]</param>
        ''' <returns>不可印字領域[単位：ミリ]</returns>
        Public Shared Function HardMarginYOfMM(ByVal hardMarginX As Single) As Integer
            Dim v As Decimal = Convert.ToDecimal(hardMarginX * 0.254)
            ' Uses the same conversion as the horizontal margin, so 50 gives 12.7 and rounds to
            ' 13.
            Return Convert.ToInt32(SharedNumeric.RoundUpDown(v, 0))
        End Function

        ''' <summary>
        ''' ミリ単位の不可印字領域の値を取得します。
        ''' </summary>
        ''' <param name="pArgs">印刷パラメタ</param>
        ''' <returns>不可印字領域[単位：ミリ]</returns>
        Public Shared Function HardMarginYOfMM(ByVal pArgs As System.Drawing.Printing.PrintPageEventArgs) As Integer
            ' Reads the vertical margin, HardMarginY, from the page settings.
            Return SharedPrinter.HardMarginYOfMM(pArgs.PageSettings.HardMarginY)
        End Function

#End Region

    End Class

End Namespace
