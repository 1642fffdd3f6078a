Namespace Utility

    ''' <summary>
    ''' 文字列をShift_JISのバイト数で処理するプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedString

        Private Shared ReadOnly _sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ''' <summary>Shift_JISでのバイト数を返します。</summary>
        ''' <param name="s">対象文字列</param>
        Public Shared Function GetByteCount(ByVal s As String) As Integer
            Return _sjis.GetByteCount(s)
        End Function

        ''' <summary>Shift_JISでのバイト数を返します。</summary>
        ''' <param name="c">対象文字</param>
        Public Shared Function GetByteCount(ByVal c As Char) As Integer
            Return _sjis.GetByteCount(New Char() {c})
        End Function

        ''' <summary>先頭から指定バイト数分の文字列を返します。</summary>
        ''' <param name="s">対象文字列</param>
        ''' <param name="length">取得するバイト数</param>
        Public Shared Function ByteSubString(ByVal s As String, ByVal length As Integer) As String
            Return ByteSubString(s, 0, length)
        End Function

        ''' <summary>指定バイト位置から指定バイト数分の文字列を返します。</summary>
        ''' <param name="s">対象文字列</param>
        ''' <param name="start">開始位置(0から始まるバイト位置)</param>
        ''' <param name="length">取得するバイト数</param>
        ''' <remarks>全角文字が範囲の境界にかかる場合、その文字は含めません。</remarks>
        Public Shared Function ByteSubString(ByVal s As String, ByVal start As Integer, ByVal length As Integer) As String
            ' Example: "AあB" is A(0), あ(1-2), B(3). ByteSubString(s, 0, 2) gives "A", because
            ' あ would end past byte 2, and ByteSubString(s, 1, 3) gives "あB".
            Dim sb As New System.Text.StringBuilder
            Dim pos As Integer = 0
            For Each c As Char In s
                Dim size As Integer = GetByteCount(c)
                If start <= pos AndAlso pos + size <= start + length Then sb.Append(c)
                pos += size
            Next
            Return sb.ToString
        End Function

    End Class

End Namespace
