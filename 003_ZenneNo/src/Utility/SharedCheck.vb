Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Utility

    ''' <summary>
    ''' 入力値のチェックを行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' モジュールのため、ZenneNo.Utilityをインポートしていれば関数名だけで呼ぶことが出来ます。
    ''' 空文字は数字・日付などのチェックではFalseになります。空を許すかは呼出し側で判断します。
    ''' </remarks>
    Public Module SharedCheck

        ''' <summary>半角数字(0～9)のみで構成されているか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsNumber(ByVal s As String) As Boolean
            ' [0-9] rather than \d, because \d also matches full-width digits.
            Return Regex.IsMatch(s, "^[0-9]+$")
        End Function

        ''' <summary>数値(符号・小数点可、桁数制限なし)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsNumeric(ByVal s As String) As Boolean
            ' True and Integer.MaxValue for both limits leave only the shape test: "-0.50" passes,
            ' while "--1" fails because only one leading "-" is removed.
            Return IsNumeric(s, True, Integer.MaxValue, Integer.MaxValue)
        End Function

        ''' <summary>数値として正しいか(符号・整数部桁数・小数部桁数をチェック)</summary>
        ''' <param name="s">チェック対象</param>
        ''' <param name="isMinus">マイナス値を許可する場合True</param>
        ''' <param name="maxSeisu">整数部の最大桁数</param>
        ''' <param name="maxSyosu">小数部の最大桁数(0なら小数点不可)</param>
        Public Function IsNumeric(ByVal s As String, ByVal isMinus As Boolean, ByVal maxSeisu As Integer, ByVal maxSyosu As Integer) As Boolean
            ' Only plain digits with an optional leading "-" and one ".": "-12.5" passes, while
            ' "1,234", "+1", ".5" and "1." do not.
            If isMinus AndAlso s.StartsWith("-") Then s = s.Substring(1)

            ' With isMinus False a leading "-" stays and makes IsNumber fail; "" or "-" leave one
            ' empty part, which IsNumber also rejects.
            Dim parts() As String = s.Split("."c)
            ' Three or more parts mean a second "."; the integer part is counted without its "-",
            ' so with maxSeisu 3 "-123" passes and "1234" fails.
            If parts.Length > 2 OrElse Not IsNumber(parts(0)) OrElse parts(0).Length > maxSeisu Then Return False
            ' With no "." maxSyosu is never consulted, so even maxSyosu 0 accepts "12".
            If parts.Length = 1 Then Return True

            ' "1." leaves an empty decimal part and fails; with maxSyosu 0 any "." fails, since
            ' "1.5" has 1 digit against a limit of 0.
            Return IsNumber(parts(1)) AndAlso parts(1).Length <= maxSyosu
        End Function

        ''' <summary>すべて半角文字(Shift_JISで1バイト)か</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsNarrowChar(ByVal s As String) As Boolean
            ' Equal only when every char counts as one byte; "" gives 0 = 0 and so True.
            Return SharedString.GetByteCount(s) = s.Length
        End Function

        ''' <summary>すべて全角文字(Shift_JISで2バイト)か</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsWideChar(ByVal s As String) As Boolean
            ' "" passes here too, so it counts as both narrow and wide; if GetByteCount counts "a"
            ' as 1 and "あ" as 2, "aあ" gives 3 against 4 and fails.
            Return SharedString.GetByteCount(s) = s.Length * 2
        End Function

        ''' <summary>英大文字を含まないか(英字はすべて小文字か)</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsLowerChar(ByVal s As String) As Boolean
            ' The invariant culture keeps the result independent of the machine locale; text with
            ' no letters, such as digits or "", passes.
            Return s = s.ToLower(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>英小文字を含まないか(英字はすべて大文字か)</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsUpperChar(ByVal s As String) As Boolean
            ' Unchanged by ToUpper means no lower-case letter: "ABC1" passes and "Abc" fails.
            Return s = s.ToUpper(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>書式付き日付(yyyy/MM/dd)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsLongDateF(ByVal s As String) As Boolean
            ' MM and dd each need two digits under TryParseExact, so a month written "/2/" fails,
            ' as does a 30th of February.
            Return IsDateExact(s, "yyyy/MM/dd")
        End Function

        ''' <summary>書式付き年月(yyyy/MM)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsShortDateF(ByVal s As String) As Boolean
            ' With no day in the format, only the month is checked against 01 to 12.
            Return IsDateExact(s, "yyyy/MM")
        End Function

        ''' <summary>書式なし日付(yyyyMMdd)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsLongDateUf(ByVal s As String) As Boolean
            Return IsDateExact(s, "yyyyMMdd")
        End Function

        ''' <summary>書式なし年月(yyyyMM)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsShortDateUf(ByVal s As String) As Boolean
            Return IsDateExact(s, "yyyyMM")
        End Function

        ''' <summary>書式なし月日(MMdd)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsMonthDateUf(ByVal s As String) As Boolean
            ' A leap year is put in front, so "0229" is accepted whatever the current year.
            Return s.Length = 4 AndAlso IsDateExact("2000" & s, "yyyyMMdd")
        End Function

        ''' <summary>ハイフン区切りの電話番号(例:03-1234-5678)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsTelHaihun(ByVal s As String) As Boolean
            ' Half-width digits only, in groups of 2-5, 1-4 and 3-4: "12-3-456" passes, while
            ' full-width digits, spaces or a missing hyphen fail.
            Return Regex.IsMatch(s, "^[0-9]{2,5}-[0-9]{1,4}-[0-9]{3,4}$")
        End Function

        ''' <summary>ハイフン区切りの郵便番号(例:123-4567)として正しいか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsZipHaihun(ByVal s As String) As Boolean
            Return Regex.IsMatch(s, "^[0-9]{3}-[0-9]{4}$")
        End Function

        ''' <summary>存在するファイルのパスか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsFilePath(ByVal s As String) As Boolean
            ' File.Exists returns False instead of throwing for Nothing, "", invalid or
            ' inaccessible paths, and for a folder path.
            Return System.IO.File.Exists(s)
        End Function

        ''' <summary>存在するフォルダのパスか</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsDirectoryPath(ByVal s As String) As Boolean
            Return System.IO.Directory.Exists(s)
        End Function

        ''' <summary>ファイルパスのフォルダが存在するか(保存先ファイルのパス用)</summary>
        ''' <param name="s">チェック対象</param>
        Public Function IsDirectoryPathWithFile(ByVal s As String) As Boolean
            ' Only the folder must exist, not the file; a bare name such as "a.txt" gives an empty
            ' folder name, for which Directory.Exists is False.
            Return System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(s))
        End Function

        ''' <summary>指定書式どおりの実在する日付か</summary>
        Private Function IsDateExact(ByVal s As String, ByVal format As String) As Boolean
            Dim d As DateTime
            ' DateTimeStyles.None rejects leading or trailing spaces, and the invariant culture
            ' fixes the Gregorian calendar; the parsed value in d is discarded.
            Return DateTime.TryParseExact(s, format, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
        End Function

    End Module

End Namespace
