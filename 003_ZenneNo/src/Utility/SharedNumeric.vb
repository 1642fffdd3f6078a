' Rounds a Decimal at a given number of decimal places: it scales by 10^digits, rounds to a whole
' number and scales back. The sign chooses Ceiling or Floor, so each mode behaves the same on both
' sides of zero.
Namespace Utility

    ''' <summary>
    ''' 数値を処理するプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedNumeric


        ''' <summary>指定された数以上の、最も小さい整数を返します。</summary>
        ''' <param name="value">丸める数値</param>
        ''' <param name="digits">指定した端数処理形式に影響する有効桁数 (0 〜 15) 内の整数</param>
        Public Shared Function RoundUp(ByVal value As Decimal, ByVal digits As Integer) As Decimal
            ' Digits 2 gives cns = 100, so 1.231 becomes 123.1, then 124, then 1.24, and -1.231
            ' becomes -1.24. Rounding is away from zero.
            Dim cns As Decimal = CDec(10 ^ digits)
            If value > 0 Then
                Return Math.Ceiling(value * cns) / cns
            Else
                Return Math.Floor(value * cns) / cns
            End If
        End Function

        ''' <summary>指定された数以下の、最も大きい整数を返します。</summary>
        ''' <param name="value">丸める数</param>
        ''' <param name="digits">指定した端数処理形式に影響する有効桁数</param>
        Public Shared Function RoundDown(ByVal value As Decimal, ByVal digits As Integer) As Decimal
            Dim cns As Decimal = CDec(10 ^ digits)
            If value > 0 Then
                ' Rounds toward zero, so 1.239 gives 1.23 and -1.239 gives -1.23.
                Return Math.Floor(value * cns) / cns
            Else
                Return Math.Ceiling(value * cns) / cns
            End If
        End Function

        ''' <summary>指定された数より大きく、指定された数に最も近い整数を返します。</summary>
        ''' <param name="value">丸める数</param>
        ''' <param name="digits">指定した端数処理形式に影響する有効桁数</param>
        Public Shared Function RoundUpDown(ByVal value As Decimal, ByVal digits As Integer) As Decimal
            Dim cns As Decimal = CDec(10 ^ digits)
            If value > 0 Then
                ' Rounds half away from zero, so 2.5 gives 3, -2.5 gives -3 and 2.4 gives 2.
                Return Math.Floor(value * cns + 0.5D) / cns
            Else
                Return Math.Ceiling(value * cns - 0.5D) / cns
            End If
        End Function

    End Class

End Namespace
