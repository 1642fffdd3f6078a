' Describes one field of imported data: its property name in the target entity, a display name,
' whether it is skipped, its column index, trimming, and a group of input check settings. The
' check settings combine. ErrorCheckType picks the character or format rule, and IsNumericMinus
' and the two digit counts refine Numeric. The range properties together with RangeCheckType bound
' the value, and the length properties bound its size. Every setter stores its value unchanged;
' the class itself performs no check.
Imports System.ComponentModel

Namespace Forms

    Public Class ImportDataField

#Region "実行時バインド用パラメータ群定義"

        ''' <summary>
        ''' 入力チェックモードを定義します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ErrorCheckTypeList
            ''' <summary>
            ''' 独自の入力チェックを行わない場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            None
            ''' <summary>
            ''' 数字(0から9)での入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            Number
            ''' <summary>
            ''' 数値としての入力(設定値等で、[小数部精度]、[符号指定]を行うことができます。)
            ''' を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            Numeric
            ''' <summary>
            ''' 半角文字要素(SHIFT-JISにおける第>=0x30 or <=0x39の範囲の文字)での入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            NarrowChar
            ''' <summary>
            ''' 全角文字要素(SHIFT-JISにおける第>=0x40の範囲の文字)での入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            WideChar
            ''' <summary>
            ''' NarrowCharの内、小文字要素(SHIFT-JISにおける>=97 or <=122の範囲の文字)のみの入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            LowerNarrowChar
            ''' <summary>
            ''' NarrowCharの内、大文字要素(SHIFT-JISにおける>=65 or <=90の範囲の文字)のみの入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            UpperNarrowChar
            ''' <summary>
            ''' YYYYMMDD形式の日付として入力を行います。
            ''' </summary>
            ''' <remarks></remarks>
            DateYYYYMMDD
            ''' <summary>
            ''' YYYYMM形式の日付として入力を行います。
            ''' </summary>
            ''' <remarks></remarks>
            DateYYYYMM
            ''' <summary>
            ''' 半角文字要素(SHIFT-JISにおける第>=0x30 or <=0x39の範囲の文字)及び半角ハイフン
            ''' での電話番号形式での入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            TelHaihun
            ''' <summary>
            ''' 半角文字要素(SHIFT-JISにおける第>=0x30 or <=0x39の範囲の文字)及び半角ハイフン
            ''' での郵便番号形式での入力を行う場合に設定します。
            ''' </summary>
            ''' <remarks></remarks>
            ZipHaihun
            ''' <summary>
            ''' ハイフン等を含まないYYYYMMDD形式の日付として入力を行います。
            ''' </summary>
            ''' <remarks></remarks>
            UnFormatDateYYYYMMDD
            ''' <summary>
            ''' ハイフン等を含まないYYYYMM形式の日付として入力を行います。
            ''' </summary>
            ''' <remarks></remarks>
            UnFormatDateYYYYMM
        End Enum
        ''' <summary>
        ''' 入力チェックを行う場合の種別を定義します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum RangeCheckTypeList
            ''' <summary>
            ''' 以上以下モード
            ''' </summary>
            ''' <remarks></remarks>
            OverToUnder
            ''' <summary>
            ''' 以上未満モード
            ''' </summary>
            ''' <remarks></remarks>
            OverToDown
            ''' <summary>
            ''' より大きく以下モード
            ''' </summary>
            ''' <remarks></remarks>
            UpToUnder
            ''' <summary>
            ''' より大きく未満モード
            ''' </summary>
            ''' <remarks></remarks>
            UpToDown
        End Enum

#End Region

        ''' <summary>
        ''' ErrorCheckTypeList members take implicit values 0 to 12 in declaration order, with None
        ''' as 0. Inserting a member shifts every later value, which matters wherever a value is
        ''' kept as a number. None is also the DefaultValue named by string below.
        ''' </summary>
        Private _errorCheckType As ErrorCheckTypeList = ErrorCheckTypeList.None
        <Description("エラーチェックの動作を設定します。設定値の詳しい内容は、[ ZenneNo.Forms.ImportDataField.ErrorCheckTypeList ]を参照してください。"), _
            Browsable(True), _
            Category("エラーチェック"), _
            DefaultValue(GetType(ImportDataField.ErrorCheckTypeList), "None")> _
        Public Property ErrorCheckType() As ErrorCheckTypeList
            Get
                Return Me._errorCheckType
            End Get
            Set(ByVal value As ErrorCheckTypeList)
                Me._errorCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' This flag, like the two digit counts below, is stored whatever ErrorCheckType holds; by
        ''' their descriptions they only matter when it is Numeric.
        ''' </summary>
        Private _isNumericMinus As Boolean = False
        ''' <summary>
        ''' NumericにてMinusを許可する場合はTrueを設定する。
        ''' </summary>
        ''' <remarks></remarks>
        <Category("エラーチェック"), _
            Browsable(True), _
            Description("エラーチェックでNumericが選択されている場合にマイナスを許可す場合はTrueを設定します。"), _
            DefaultValue(False)> _
        Public Property IsNumericMinus() As Boolean
            Get
                Return Me._isNumericMinus
            End Get
            Set(ByVal value As Boolean)
                Me._isNumericMinus = value
            End Set
        End Property

        ''' <summary>
        ''' Digits before and after the decimal point are kept separately, each starting at 0; for
        ''' example, Seisu 5 with Syosu 2 describes values shaped like 12345.67. Negative counts are
        ''' not rejected here.
        ''' </summary>
        Private _maxNumericSeisu As Integer = 0
        ''' <summary>
        ''' エラーチェックで[Numeric]が選択されている場合の[整数最大長]を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Description("エラーチェックでNumericが選択されている場合の許容される整数部の桁数を設定します。"), _
            Browsable(True), _
            Category("エラーチェック"), _
            DefaultValue(0)> _
        Public Property MaxNumericSeisu() As Integer
            Get
                Return Me._maxNumericSeisu
            End Get
            Set(ByVal value As Integer)
                Me._maxNumericSeisu = value
            End Set
        End Property

        Private _maxNumericSyosu As Integer = 0
        ''' <summary>
        ''' エラーチェックで[Numeric]が選択されている場合の[小数最大長]を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Description("エラーチェックでNumericが選択されている場合の許容される小数部の桁数を設定します。"), _
            Browsable(True), _
            Category("エラーチェック"), _
            DefaultValue(0)> _
        Public Property MaxNumericSyosu() As Integer
            Get
                Return Me._maxNumericSyosu
            End Get
            Set(ByVal value As Integer)
                Me._maxNumericSyosu = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of ErrorCheckType, so a field can require input while applying no format
        ''' rule.
        ''' </summary>
        Private _isMustInput As Boolean = False
        ''' <summary>
        ''' 必須入力チェックを行う場合にTrueを指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Description("必須入力チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。"), _
            Browsable(True), _
            DefaultValue(False), _
            Category("エラーチェック")> _
        Public Property IsMustInput() As Boolean
            Get
                Return Me._isMustInput
            End Get
            Set(ByVal value As Boolean)
                Me._isMustInput = value
            End Set
        End Property

        ''' <summary>
        ''' The bounds are strings so that one pair serves both text and Numeric comparison. By the
        ''' Description, an empty string, which is the default, means no lower bound. Nothing here
        ''' checks that the text parses as a number or that the minimum does not exceed the maximum.
        ''' </summary>
        Private _rangeMinValue As String = ""
        ''' <summary>
        ''' 範囲チェックを行う場合における下側の閾値を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Category("エラーチェック"), _
            DefaultValue(""), _
            Browsable(True), _
            Description("入力可能な最小値を設定します。未入力の場合は最小値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
        Public Property RangeMinValue() As String
            Get
                Return Me._rangeMinValue
            End Get
            Set(ByVal value As String)
                Me._rangeMinValue = value
            End Set
        End Property

        ''' <summary>
        ''' By the Description, this behaves like RangeMinValue. With Numeric the text is compared
        ''' as a number, so "100" is above "20" even though, as plain text, "100" orders before
        ''' "20".
        ''' </summary>
        Private _rangeMaxValue As String = ""
        ''' <summary>
        ''' 範囲チェックを行う場合における上側の閾値を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(""), _
            Browsable(True), _
            Category("エラーチェック"), _
            Description("入力可能な最大値を設定します。未入力の場合は最大値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
        Public Property RangeMaxValue() As String
            Get
                Return Me._rangeMaxValue
            End Get
            Set(ByVal value As String)
                Me._rangeMaxValue = value
            End Set
        End Property

        ''' <summary>
        ''' Each RangeCheckTypeList name pairs a lower bound (Over inclusive, Up exclusive) with an
        ''' upper bound (Under inclusive, Down exclusive). With min "10" and max "20", 20 lies
        ''' inside under OverToUnder and outside under OverToDown, and 10 lies outside under
        ''' UpToUnder. The members are 0 to 3 in order, and the default, OverToUnder, is the only
        ''' mode inclusive at both ends.
        ''' </summary>
        Private _rangeCheckType As RangeCheckTypeList = RangeCheckTypeList.OverToUnder
        ''' <summary>
        ''' 範囲チェックの条件タイプを指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Category("エラーチェック"), _
            DefaultValue(GetType(ImportDataField.RangeCheckTypeList), "OverToUnder"), _
            Browsable(True), _
            Description("範囲チェックの種別を設定します(以上、以下など)。")> _
        Public Property RangeCheckType() As RangeCheckTypeList
            Get
                Return Me._rangeCheckType
            End Get
            Set(ByVal value As RangeCheckTypeList)
                Me._rangeCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' When lengths are counted in Shift-JIS, a full-width character weighs two bytes and a
        ''' half-width one weighs one, so "ＡB" measures 3 rather than 2; the default True selects
        ''' that counting.
        ''' </summary>
        Private _isLengthSJis As Boolean = True
        ''' <summary>
        ''' Shift-JISでの長さチェックを行う場合にTrueを指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(True), _
            Browsable(True), _
            Category("エラーチェック"), _
            Description("LengthチェックをSJISとする場合はTrueを設定してください。")> _
        Public Property IsLengthSJis() As Boolean
            Get
                Return Me._isLengthSJis
            End Get
            Set(ByVal value As Boolean)
                Me._isLengthSJis = value
            End Set
        End Property

        ''' <summary>
        ''' Int32.MaxValue is the largest Integer, so the default places no practical upper limit;
        ''' the DefaultValue repeats it so an untouched field is not written into designer code.
        ''' </summary>
        Private _maxLength As Integer = Int32.MaxValue
        ''' <summary>
        ''' 長さチェックにおける上側の閾値を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), _
            Category("エラーチェック"), _
            Description("最大入力桁数を設定します。"), _
            DefaultValue(Int32.MaxValue)> _
        Public Property MaxLength() As Integer
            Get
                Return Me._maxLength
            End Get
            Set(ByVal value As Integer)
                Me._maxLength = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 0; nothing here keeps MinLength at or below MaxLength.
        ''' </summary>
        Private _minLength As Integer = 0
        ''' <summary>
        ''' 長さチェックにおける下側の閾値を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0), _
            Category("エラーチェック"), _
            Browsable(True), _
            Description("最大入力桁数を設定します。")> _
        Public Property MinLength() As Integer
            Get
                Return Me._minLength
            End Get
            Set(ByVal value As Integer)
                Me._minLength = value
            End Set
        End Property

        ''' <summary>
        ''' Doubles as the field's identifying key and as the property name to bind to; the string
        ''' is not checked against any entity here.
        ''' </summary>
        Private _fieldName As String = ""
        ''' <summary>
        ''' 入力エンティティにおけるプロパティ名称(入力データの１項目を表すキー項目)を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Description("フィールド識別名(バインド先のプロパティ名を兼ねる)を設定します。"), _
            Category("その他"), _
            DefaultValue(""), _
            Browsable(True)> _
        Public Property FieldName() As String
            Get
                Return Me._fieldName
            End Get
            Set(ByVal value As String)
                Me._fieldName = value
            End Set
        End Property

        ''' <summary>
        ''' FieldName identifies the bound property, while this value is the readable name the
        ''' Description ties to error display; the two are independent.
        ''' </summary>
        Private _viewName As String = ""
        ''' <summary>
        ''' 表示用の項目名を設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(True), _
            Category("設定"), _
            Description("エラー表示などで使用される項目の論理名を設定します"), _
            DefaultValue("")> _
        Public Property ViewName() As String
            Get
                Return Me._viewName
            End Get
            Set(ByVal value As String)
                Me._viewName = value
            End Set
        End Property

        ''' <summary>
        ''' Stored alongside the check settings without clearing them, so a field marked as filler
        ''' keeps whatever checks were configured.
        ''' </summary>
        Private _isFiller As Boolean = False
        ''' <summary>
        ''' 項目を読み飛ばす必要がある場合にTrueを設定します。
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(False), _
            Category("設定"), _
            Browsable(True), _
            Description("読み飛ばし項目とする場合はTrueを設定します")> _
        Public Property IsFiller() As Boolean
            Get
                Return Me._isFiller
            End Get
            Set(ByVal value As Boolean)
                Me._isFiller = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid and settable only from this assembly or a derived class, so outside
        ''' users can read it but not assign it; it stays 0 until such code sets it.
        ''' </summary>
        Private _colIndex As Integer = 0
        ''' <summary>
        ''' 対象項目に対応する列のインデックスです。
        ''' </summary>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property ColIndex() As Integer
            Get
                Return Me._colIndex
            End Get
            Protected Friend Set(ByVal value As Integer)
                Me._colIndex = value
            End Set
        End Property

        ''' <summary>
        ''' FieldTrimType comes from ImportDataSetting, and None is both the initializer and, by
        ''' name, the DefaultValue. The Description places this per-field trim after the
        ''' setting-wide FieldsTrim, so both can apply to one value.
        ''' </summary>
        Private _fieldTrim As ImportDataSetting.FieldTrimType = ImportDataSetting.FieldTrimType.None
        ''' <summary>
        ''' スペース文字(半角スペース・全角スペース)のトリム動作を指定します。
        ''' </summary>
        ''' <remarks></remarks>
        <Description("フィールドに対して自動でTrimを実行するかを設定します。Trimされる文字は、全角／半角スペースです。[ ImportDataSetting.FieldsTrim ]でTrimが実行された後で実行さる設定となります。"), _
            Category("ＣＳＶ／固定長"), _
            DefaultValue(GetType(ImportDataSetting.FieldTrimType), "None"), _
            Browsable(True)> _
        Public Property FieldTrim() As ImportDataSetting.FieldTrimType
            Get
                Return Me._fieldTrim
            End Get
            Set(ByVal value As ImportDataSetting.FieldTrimType)
                Me._fieldTrim = value
            End Set
        End Property

    End Class

End Namespace
