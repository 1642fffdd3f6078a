' Turns raw values into display strings and back for numeric, postal-code, date, time and
' custom-mask fields, and normalizes text into search keys. Every NumericF overload ends in
' MyNumericF, which builds a format string with thousands grouping and a fixed count of decimals.
' String inputs that don't parse come back unchanged. The fixed-width formatters add separators
' only when the input has the exact length and SharedCheck.IsNumber accepts it, and each matching
' UnF method strips that separator again. All members are Shared and keep no state, so they can be
' called in any order.
Namespace Utility

    ''' <summary>
    ''' フォーマットを行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedFormat

        ''' <summary>
        ''' 数値項目フォーマット[Integer]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Integer) As String
            ' The Integer widens to Decimal, and a decimal count of 0 gives the "#,##0" pattern,
            ' so 1234567 becomes "1,234,567".
            Return MyNumericF(src, 0)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Long]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Long) As String
            Return MyNumericF(src, 0)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Double]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Double) As String
            ' The Double reaches Decimal through its ToString text, so the Decimal holds the
            ' digits the Double prints. NumberStyles.Float lets that text carry an exponent such
            ' as "1E+20", and both steps use the current culture.
            Return MyNumericF(Decimal.Parse(src.ToString, System.Globalization.NumberStyles.Float), 0)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Decimal]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Decimal) As String
            Return MyNumericF(src, 0)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As String) As String

            Dim w As Decimal = 0

            ' TryParse's default number style accepts thousands separators, so an already
            ' formatted "1,234.5" parses again. Text such as "abc", or an empty string, fails and
            ' is returned exactly as it came in.
            If Not Decimal.TryParse(src, w) Then
                Return src
            End If

            Return MyNumericF(w, 0)

        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Integer]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Integer, ByVal flt As Integer) As String
            Return MyNumericF(src, flt)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Long]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Long, ByVal flt As Integer) As String
            Return MyNumericF(src, flt)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Double]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Double, ByVal flt As Integer) As String
            ' Uses the same Double-to-Decimal route as the one-argument overload, and flt then
            ' sets the decimals, so 1.5 with flt 2 gives "1.50".
            Return MyNumericF(Decimal.Parse(src.ToString, System.Globalization.NumberStyles.Float), flt)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[Decimal]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As Decimal, ByVal flt As Integer) As String
            Return MyNumericF(src, flt)
        End Function

        ''' <summary>
        ''' 数値項目フォーマット[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericF(ByVal src As String, ByVal flt As Integer) As String

            Dim w As Decimal = 0

            If Not Decimal.TryParse(src, w) Then
                Return src
            End If

            Return MyNumericF(w, flt)

        End Function

        ''' <summary>
        ''' 数値項目フォーマット解除
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function NumericUnF(ByVal src As String) As String

            '数値フォーマットの解除;カンマを削除する
            src = src.Replace(",", "")

            ' Once the commas are gone, empty text is returned at once, so the Substring check
            ' below never runs on an empty string.
            If src.Length = 0 Then
                Return src
            End If

            '小数点を含まない数値ならば、末尾の0を取り除かない
            If src.IndexOf(".") = -1 Then
                ' Whole numbers keep their trailing zeros, so "1,000" becomes "1000", not "1".
                Return src
            End If

            '末尾の0を取り除く。
            '末尾の0を取り除いた後、最後の.を取り除く
            src = src.TrimEnd("0")

            ' After trimming, a fraction that was all zeros leaves a trailing dot, so "10.00"
            ' becomes "10." and then "10". "1.50" only loses its last zero and becomes "1.5".
            If src.Substring(src.Length - 1, 1) = "." Then
                src = src.Replace(".", "")
            End If

            Return src

        End Function

        ''' <summary>
        ''' 数値フォーマット処理を行います。
        ''' </summary>
        ''' <param name="src">フォーマット対象文字列</param>
        ''' <param name="flt">小数点以下の桁数</param>
        ''' <returns>フォーマット済み文字列</returns>
        ''' <remarks>共通処理</remarks>
        Private Shared Function MyNumericF(ByVal src As Decimal, ByVal flt As Integer) As String

            ' For flt 3 this builds "{0:#,##0.000}", so 1234.5 prints as "1,234.500". The output
            ' is rounded to that many decimals, and the group and decimal symbols come from the
            ' current culture.
            Dim sb As New System.Text.StringBuilder

            'フォーマットを取得する
            sb.Append("{0:#,##0")
            ' A zero or negative flt adds no decimal part, so the value is shown as a whole
            ' number.
            If flt > 0 Then
                ' PadLeft on an empty string yields flt zeros. Each zero is a required digit, so
                ' short fractions are padded rather than dropped.
                sb.Append(".").Append("".PadLeft(flt, "0"))
            End If
            sb.Append("}")

            Return String.Format(sb.ToString(), src)

        End Function

        ''' <summary>優先郵便番号【郵便番号】フォーマット[String]</summary>
        ''' <param name="src">変換元</param>
        Public Shared Function ZipF(ByVal src As String) As String

            ' Only a 7-character string that SharedCheck.IsNumber accepts is split 3 + 4, so
            ' "1234567" becomes "123-4567". Any other input is returned unchanged, and a Nothing
            ' src fails on Length.
            If src.Length <> 7 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 3) & "-" & src.Substring(3)

        End Function

        ''' <summary>優先郵便番号【郵便番号】フォーマット解除[String]</summary>
        ''' <param name="src">変換元</param>
        Public Shared Function ZipUnF(ByVal src As String) As String
            ' Removes every hyphen, including hyphens in input that ZipF never formatted.
            Return src.Replace("-", "")
        End Function

        ''' <summary>
        ''' 日付項目フォーマット(YYYYMMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateYmdF(ByVal src As String) As String

            ' The split is purely by position, 4/2/2, with no check on month or day, so "12345678"
            ' becomes "1234/56/78".
            If src.Length <> 8 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 4) & "/" & src.Substring(4, 2) & "/" & src.Substring(6, 2)

        End Function

        ''' <summary>
        ''' 日付項目フォーマット解除(YYYYMMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateYmdUnF(ByVal src As String) As String
            ' Removes every slash. DateYmUnF, DateSYmdUnF and DateMdUnF do the same, so any of
            ' them undoes any of the date formatters.
            Return src.Replace("/", "")
        End Function

        ''' <summary>
        ''' 日付項目フォーマット(YYYYMM)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateYmF(ByVal src As String) As String

            ' "123456" becomes "1234/56" here, while DateSYmdF splits the same six digits as
            ' "12/34/56". The caller picks the layout by choosing the method, not by the input's
            ' length.
            If src.Length <> 6 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 4) & "/" & src.Substring(4, 2)

        End Function

        ''' <summary>
        ''' 日付項目フォーマット解除(YYYYMM)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateYmUnF(ByVal src As String) As String
            Return src.Replace("/", "")
        End Function

        ''' <summary>
        ''' ショート日付項目フォーマット(YYMMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateSYmdF(ByVal src As String) As String

            If src.Length <> 6 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 2) & "/" & src.Substring(2, 2) & "/" & src.Substring(4, 2)

        End Function

        ''' <summary>
        ''' ショート日付項目フォーマット解除(YYMMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateSYmdUnF(ByVal src As String) As String
            Return src.Replace("/", "")
        End Function

        ''' <summary>
        ''' 日付項目フォーマット(MMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateMdF(ByVal src As String) As String

            ' Four digits are split 2 + 2, so "1234" becomes "12/34".
            If src.Length <> 4 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 2) & "/" & src.Substring(2, 2)

        End Function

        ''' <summary>
        ''' 日付項目フォーマット解除(MMDD)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function DateMdUnF(ByVal src As String) As String
            Return src.Replace("/", "")
        End Function

        ''' <summary>
        ''' 時間項目フォーマット(HHMMSS)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function TimeHmsF(ByVal src As String) As String

            ' "123456" becomes "12:34:56", and the ranges of the hour, minute and second are not
            ' checked.
            If src.Length <> 6 OrElse Not SharedCheck.IsNumber(src) Then
                Return src
            End If

            Return src.Substring(0, 2) & ":" & src.Substring(2, 2) & ":" & src.Substring(4, 2)

        End Function

        ''' <summary>
        ''' 時間項目フォーマット解除(HHMMSS)[String]
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function TimeHmsUnF(ByVal src As String) As String
            Return src.Replace(":", "")
        End Function

        ''' <summary>
        ''' 独自パターンのフォーマットを実現する
        ''' </summary>
        ''' <param name="src">変換元</param>
        Public Shared Function OriginalF(ByVal src As String, ByVal fstyle As String) As String

            ' Each "@" in fstyle takes the next character of src, and every other character of
            ' fstyle is copied as it is. A pattern with no "@" returns src unchanged.
            If fstyle.IndexOf("@") = -1 Then
                Return src
            End If

            ' The number of placeholders is the length lost when every "@" is removed. "@@@-@@@@"
            ' has 7, so it needs a 7-character src; any other length returns src as it is.
            If fstyle.Length - fstyle.Replace("@", "").Length <> src.Length Then
                Return src
            End If

            Dim sb As New System.Text.StringBuilder

            Dim startIndex As Integer = 0
            ' startIndex moves through src while i moves through fstyle, so "@@@-@@@@" with
            ' "1234567" yields "123-4567".
            For i As Integer = 0 To fstyle.Length - 1

                If fstyle.Substring(i, 1) = "@" Then
                    sb.Append(src.Substring(startIndex, 1))
                    startIndex += 1
                Else
                    sb.Append(fstyle.Substring(i, 1))
                End If

            Next

            Return sb.ToString

        End Function

        ''' <summary>
        ''' 検索項目フォーマット[文字列]
        ''' </summary>
        ''' <param name="value">フォーマットする値</param>
        Public Shared Function SearchFormatString(ByVal value As String) As String

            '文字列をフォーマットする関数。
            Dim s As String = value

            'ひらがな＞カタカナに変換する
            s = StrConv(s, VbStrConv.Katakana, 0)

            '全角＞半角に変換する
            s = StrConv(s, VbStrConv.Narrow, 0)

            '大文字に変換する
            s = s.ToUpper

            'スペースを除去する
            s = s.Replace(" ", "")

            '数値らしき文字を変換する
            s = s.Replace("ｰ", "-")
            ' After the Narrow step, the half-width prolonged sound mark, a horizontal bar and a
            ' hyphen character all become ASCII "-". Keys typed with any of them therefore compare
            ' equal.
            s = s.Replace("―", "-")
            s = s.Replace("‐", "-")

            ' Katakana conversion runs before Narrow, so hiragana ends up as half-width katakana.
            ' Space removal runs after Narrow, so full-width spaces are removed as well.
            Return s

        End Function

        ''' <summary>
        ''' 検索項目フォーマット[数値]
        ''' </summary>
        ''' <param name="value">フォーマットする値</param>
        Public Shared Function SearchFormatNumber(ByVal value As String) As String

            '数値をフォーマットする関数

            Dim sb As New System.Text.StringBuilder
            Dim s As String

            '数値のみ取得する
            s = New String(value.ToCharArray)

            For i As Integer = 0 To s.Count - 1
                ' Like "#" matches one digit character, so "A1-2 3" is reduced to "123", and text
                ' with no digits gives an empty string.
                If s(i) Like "#" Then
                    sb.Append(s(i))
                End If
            Next

            Return sb.ToString

        End Function

    End Class

End Namespace
