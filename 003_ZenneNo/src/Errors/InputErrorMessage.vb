Imports System.ComponentModel

Namespace Errors

    ''' <summary>
    ''' 標準チェックで使用するエラーメッセージ
    ''' </summary>
    ''' <remarks>
    ''' $paramN$ in a text is replaced by the caller. Keep each DefaultValue equal to its initializer,
    ''' or the designer serializes the text on every form.
    ''' </remarks>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class InputErrorMessage

        ''' <summary>列内で重複した値</summary>
        <DefaultValue("同じ値が他の行に入力されています。")> _
        Public Property ErrMsgColumnDupe() As String = "同じ値が他の行に入力されています。"

        ''' <summary>範囲指定の逆転($param1$:比較元の項目名、$param2$:自項目名)</summary>
        <DefaultValue("$param1$が$param2$を超えています。")> _
        Public Property ErrMsgControlRange() As String = "$param1$が$param2$を超えています。"

        ''' <summary>フォルダが存在しない</summary>
        <DefaultValue("フォルダが存在しません。")> _
        Public Property ErrMsgDirExists() As String = "フォルダが存在しません。"

        ''' <summary>ファイルが存在しない</summary>
        <DefaultValue("ファイルが存在しません。")> _
        Public Property ErrMsgFileExists() As String = "ファイルが存在しません。"

        ''' <summary>行の重複($param1$:列名、$param2$:重複した行)</summary>
        <DefaultValue("$param1$が重複しています。($param2$)")> _
        Public Property ErrMsgGridDupe() As String = "$param1$が重複しています。($param2$)"

        ''' <summary>日付の入力漏れ</summary>
        <DefaultValue("日付をすべて入力してください。")> _
        Public Property ErrMsgIncompleteDate() As String = "日付をすべて入力してください。"

        ''' <summary>桁数の指定($param1$:桁数)</summary>
        <DefaultValue("桁数は$param1$で入力してください。")> _
        Public Property ErrMsgLengthRangeS() As String = "桁数は$param1$で入力してください。"

        ''' <summary>桁数の範囲($param1$:最小桁数、$param2$:最大桁数)</summary>
        <DefaultValue("桁数は$param1$～$param2$で入力してください。")> _
        Public Property ErrMsgLengthRangeW() As String = "桁数は$param1$～$param2$で入力してください。"

        ''' <summary>半角小文字以外</summary>
        <DefaultValue("半角小文字で入力してください。")> _
        Public Property ErrMsgLowerNarrowCharOnly() As String = "半角小文字で入力してください。"

        ''' <summary>未チェック</summary>
        <DefaultValue("1つ以上チェックしてください。")> _
        Public Property ErrMsgMustChecked() As String = "1つ以上チェックしてください。"

        ''' <summary>未入力</summary>
        <DefaultValue("必須入力項目です。")> _
        Public Property ErrMsgMustInput() As String = "必須入力項目です。"

        ''' <summary>明細の未入力</summary>
        <DefaultValue("1行以上入力してください。")> _
        Public Property ErrMsgMustLineInput() As String = "1行以上入力してください。"

        ''' <summary>未選択</summary>
        <DefaultValue("必須選択項目です。")> _
        Public Property ErrMsgMustSelect() As String = "必須選択項目です。"

        ''' <summary>半角文字以外</summary>
        <DefaultValue("半角文字で入力してください。")> _
        Public Property ErrMsgNarrowCharOnly() As String = "半角文字で入力してください。"

        ''' <summary>存在しない日付</summary>
        <DefaultValue("正しい日付を入力してください。")> _
        Public Property ErrMsgNoDate() As String = "正しい日付を入力してください。"

        ''' <summary>月日(MM/DD)以外</summary>
        <DefaultValue("月日(MM/DD)で入力してください。")> _
        Public Property ErrMsgNoDateMMDD() As String = "月日(MM/DD)で入力してください。"

        ''' <summary>日付(YY/MM/DD)以外</summary>
        <DefaultValue("日付(YY/MM/DD)で入力してください。")> _
        Public Property ErrMsgNoDateYYMMDD() As String = "日付(YY/MM/DD)で入力してください。"

        ''' <summary>年月(YYYY/MM)以外</summary>
        <DefaultValue("年月(YYYY/MM)で入力してください。")> _
        Public Property ErrMsgNoDateYYYYMM() As String = "年月(YYYY/MM)で入力してください。"

        ''' <summary>日付(YYYY/MM/DD)以外</summary>
        <DefaultValue("日付(YYYY/MM/DD)で入力してください。")> _
        Public Property ErrMsgNoDateYYYYMMDD() As String = "日付(YYYY/MM/DD)で入力してください。"

        ''' <summary>数字以外</summary>
        <DefaultValue("数字で入力してください。")> _
        Public Property ErrMsgNumberOnly() As String = "数字で入力してください。"

        ''' <summary>数値以外($param1$:整数部桁数、$param2$:小数部桁数、$param3$:マイナス入力可否)</summary>
        <DefaultValue("数値で入力してください。(整数部$param1$桁、小数部$param2$桁、マイナス$param3$)")> _
        Public Property ErrMsgNumericOnly() As String = "数値で入力してください。(整数部$param1$桁、小数部$param2$桁、マイナス$param3$)"

        ''' <summary>範囲外(片側)($param1$:境界値、$param2$:以上/以下など)</summary>
        <DefaultValue("$param1$$param2$の値を入力してください。")> _
        Public Property ErrMsgRangeS() As String = "$param1$$param2$の値を入力してください。"

        ''' <summary>範囲外($param1$:最小値、$param2$:以上/より上、$param3$:最大値、$param4$:以下/未満)</summary>
        <DefaultValue("$param1$$param2$、$param3$$param4$の値を入力してください。")> _
        Public Property ErrMsgRangeW() As String = "$param1$$param2$、$param3$$param4$の値を入力してください。"

        ''' <summary>リストにない値</summary>
        <DefaultValue("リストに存在しない値です。")> _
        Public Property ErrMsgUnMatchComboList() As String = "リストに存在しない値です。"

        ''' <summary>連動先にない値</summary>
        <DefaultValue("該当するデータが存在しません。")> _
        Public Property ErrMsgUnMatchDatabase() As String = "該当するデータが存在しません。"

        ''' <summary>半角大文字以外</summary>
        <DefaultValue("半角大文字で入力してください。")> _
        Public Property ErrMsgUpperNarrowCharOnly() As String = "半角大文字で入力してください。"

        ''' <summary>全角文字以外</summary>
        <DefaultValue("全角文字で入力してください。")> _
        Public Property ErrMsgWideCharOnly() As String = "全角文字で入力してください。"

    End Class

End Namespace
