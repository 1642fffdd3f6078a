Imports System.ComponentModel

Namespace Errors

    ''' <summary>
    ''' データ取込の標準チェックで使用するエラーメッセージ
    ''' </summary>
    ''' <remarks>
    ''' $paramN$ in a text is replaced by the caller. Keep each DefaultValue equal to its initializer,
    ''' or the designer serializes the text on every form.
    ''' </remarks>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class InputErrorMessageImport

        ''' <summary>空行</summary>
        <DefaultValue("空行です。")> _
        Public Property ErrMsgEmptyLine() As String = "空行です。"

        ''' <summary>項目数不足($param1$:定義された項目数)</summary>
        <DefaultValue("項目数が不足しています。($param1$項目)")> _
        Public Property ErrMsgFieldCountUnder() As String = "項目数が不足しています。($param1$項目)"

        ''' <summary>項目の解析エラー</summary>
        <DefaultValue("項目を読み込めません。")> _
        Public Property ErrMsgFieldUnParse() As String = "項目を読み込めません。"

        ''' <summary>レコード長超過($param1$:定義されたレコード長)</summary>
        <DefaultValue("レコード長が$param1$バイトを超えています。")> _
        Public Property ErrMsgLengthOver() As String = "レコード長が$param1$バイトを超えています。"

        ''' <summary>桁数の指定($param1$:桁数)</summary>
        <DefaultValue("桁数は$param1$で入力してください。")> _
        Public Property ErrMsgLengthRangeS() As String = "桁数は$param1$で入力してください。"

        ''' <summary>桁数の範囲($param1$:最小桁数、$param2$:最大桁数)</summary>
        <DefaultValue("桁数は$param1$～$param2$で入力してください。")> _
        Public Property ErrMsgLengthRangeW() As String = "桁数は$param1$～$param2$で入力してください。"

        ''' <summary>レコード長不足($param1$:定義されたレコード長)</summary>
        <DefaultValue("レコード長が$param1$バイトに足りません。")> _
        Public Property ErrMsgLengthUnder() As String = "レコード長が$param1$バイトに足りません。"

        ''' <summary>半角小文字以外</summary>
        <DefaultValue("半角小文字で入力してください。")> _
        Public Property ErrMsgLowerNarrowCharOnly() As String = "半角小文字で入力してください。"

        ''' <summary>未入力</summary>
        <DefaultValue("必須入力項目です。")> _
        Public Property ErrMsgMustInput() As String = "必須入力項目です。"

        ''' <summary>半角文字以外</summary>
        <DefaultValue("半角文字で入力してください。")> _
        Public Property ErrMsgNarrowCharOnly() As String = "半角文字で入力してください。"

        ''' <summary>年月(YYYY/MM)以外</summary>
        <DefaultValue("年月(YYYY/MM)で入力してください。")> _
        Public Property ErrMsgNoDateYYYYMM() As String = "年月(YYYY/MM)で入力してください。"

        ''' <summary>日付(YYYY/MM/DD)以外</summary>
        <DefaultValue("日付(YYYY/MM/DD)で入力してください。")> _
        Public Property ErrMsgNoDateYYYYMMDD() As String = "日付(YYYY/MM/DD)で入力してください。"

        ''' <summary>取込対象データなし</summary>
        <DefaultValue("取込データが存在しません。")> _
        Public Property ErrMsgNoImportData() As String = "取込データが存在しません。"

        ''' <summary>年月(YYYYMM)以外</summary>
        <DefaultValue("年月(YYYYMM)で入力してください。")> _
        Public Property ErrMsgNoUnFormatDateYYYYMM() As String = "年月(YYYYMM)で入力してください。"

        ''' <summary>日付(YYYYMMDD)以外</summary>
        <DefaultValue("日付(YYYYMMDD)で入力してください。")> _
        Public Property ErrMsgNoUnFormatDateYYYYMMDD() As String = "日付(YYYYMMDD)で入力してください。"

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

        ''' <summary>電話番号(ハイフン区切り)以外</summary>
        <DefaultValue("電話番号(ハイフン区切り)で入力してください。")> _
        Public Property ErrMsgTelHaihun() As String = "電話番号(ハイフン区切り)で入力してください。"

        ''' <summary>半角大文字以外</summary>
        <DefaultValue("半角大文字で入力してください。")> _
        Public Property ErrMsgUpperNarrowCharOnly() As String = "半角大文字で入力してください。"

        ''' <summary>全角文字以外</summary>
        <DefaultValue("全角文字で入力してください。")> _
        Public Property ErrMsgWideCharOnly() As String = "全角文字で入力してください。"

        ''' <summary>郵便番号(999-9999)以外</summary>
        <DefaultValue("郵便番号(999-9999)で入力してください。")> _
        Public Property ErrMsgZipHaihun() As String = "郵便番号(999-9999)で入力してください。"

    End Class

End Namespace
