' Defines a DataGridView text column that carries extra settings for input checks, automatic
' formatting, a linked combo column, empty-row deletion and a search button. Most properties are
' plain stored values whose field initializers match their DefaultValue attributes. The class
' itself reads only a few of them: the link column name, the two empty-row settings, and the
' search mode and its parameters. ControlSearchExcute is the active path. It commits any pending
' edit and gets a value from an easy-search dialog, a calendar or the grid's UserControlSearch
' handlers. It writes that value by reflection into the bound record of the grid's BindingSource,
' re-runs the grid's check on the cell and reopens the editor. Clone copies every extended setting
' onto the new column, because the base clone copies only the standard column settings.
Imports Norroto.Interface
Imports ZenneNo.Exceptions
Imports ZenneNo.Forms.DataGridColumn
Imports ZenneNo.Intfs
Imports ZenneNo.Utility

Namespace Forms.DataGridViewColumn

    ''' <summary>
    ''' DataGridViewの1列（DataGridViewTextBoxColumnExBase）を表すクラス
    ''' </summary>
    ''' <remarks></remarks>
    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.DataGridViewTextBoxColumn))>
    Public Class DataGridViewTextBoxColumnExBase
        Inherits System.Windows.Forms.DataGridViewTextBoxColumn
        Implements IInputGridColumn
        Implements IGridItemLink
        Implements IDeleteEmptyRows
        Implements IControlSearch

#Region "列自動フォーマット機能で認識される種別"

        ''' <summary>
        ''' 列自動フォーマット機能で認識可能なフォーマットを表します
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum AutoFormatList
            ''' <summary>自動処理を行わない</summary>
            None
            ''' <summary>数字項目（先頭に0があった場合は数値に整形した上で０と置換します）</summary>
            Numeric
            ''' <summary>ゼロサプレス（指定最大桁数まで0を付加）</summary>
            PadZero
            ''' <summary>年月日付（yyyyMMdd）</summary>
            DateYYYYMMDD
            ''' <summary>年月日付（yyyyMM）</summary>
            DateYYYYMM
            ''' <summary>年月日付（yyMMdd）</summary>
            DateYYMMDD
            ''' <summary>年月日付（MMdd）</summary>
            DateMMDD
            ''' <summary>右スペース詰め</summary>
            PadRightSpace
            ''' <summary>左側のスペース削除、右側スペース詰め</summary>
            TrimStartPadRightSpace

            '''<summary>ユーザーによるユーザーフォーマット</summary>
            UserFormat
        End Enum
#End Region

#Region "エラーチェック動作"

        ''' <summary>
        ''' エラーチェックの種別を表します
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ErrorCheckTypeList
            ''' <summary>エラーチェックなし</summary>
            None
            ''' <summary>数字項目（先頭に0があっても問題なし）</summary>
            Number
            ''' <summary>数値項目（符号反転など）</summary>
            Numeric
            ''' <summary>半角文字</summary>
            NarrowChar
            ''' <summary>半角文字（小文字）</summary>
            LowerNarrowChar
            ''' <summary>半角文字（大文字）</summary>
            UpperNarrowChar
            ''' <summary>年月日付（yyyyMMdd）</summary>
            DateYYYYMMDD
            ''' <summary>年月日付（yyyyMM）</summary>
            DateYYYYMM
            ''' <summary>年月日付（yyMMdd）</summary>
            DateYYMMDD
            ''' <summary>年月日付（MMdd）</summary>
            DateMMDD
        End Enum
#End Region

#Region "エラーチェック・範囲チェックの種別"

        ''' <summary>
        ''' This class only stores and clones this value. Going by the member summaries, each member
        ''' pairs an inclusive or exclusive upper bound with an inclusive or exclusive lower bound.
        ''' OverToUnder, the property default, keeps both ends inclusive, and UpToDown excludes
        ''' both.
        ''' </summary>
        Public Enum RangeCheckTypeList
            ''' <summary>以下以上</summary>
            OverToUnder
            ''' <summary>以下より大きい</summary>
            OverToDown
            ''' <summary>より小さい以上</summary>
            UpToUnder
            ''' <summary>より小さいより大きい</summary>
            UpToDown
        End Enum
#End Region

#Region "IControlSearch Event"

        ''' <summary>
        ''' 検索ボタンが押されて処理開始前に発生します
        ''' </summary>
        ''' <remarks></remarks>
        Private Event ControlSearching As IControlSearch.ControlSearchingEventHandler Implements IControlSearch.ControlSearching

        ''' <summary>
        ''' 検索ボタンが押されて処理正常終了後に発生します
        ''' </summary>
        ''' <remarks></remarks>
        Private Event ControlSearched As IControlSearch.ControlSearchedEventHandler Implements IControlSearch.ControlSearched

        ''' <summary>
        ''' 検索処理を始める場合に発生します
        ''' </summary>
        ''' <remarks>検索処理を開始してもよい場合はe.Cancel=falseとしてください</remarks>
        Private Event UserControlSearch As IControlSearch.UserControlSearchEventHandler Implements IControlSearch.UserControlSearch
#End Region

#Region "Property"

#Region "Extend - 動作カテゴリー"

        ''' <summary>
        ''' MaxLength プロパティは、文字列の最大長をバイト数ではなく Unicode 文字数で指定します。ここでは MaxLength の制御を Shift_JIS でバイト数として行う場合TrueでUnicode文字数で行う場合はFalseを設定してください。
        ''' </summary>
        Private _isMaxLengthSJis As Boolean = True
        ''' <summary>
        ''' The field starts at True and DefaultValue is also True, so the designer writes this
        ''' property into generated code only when it is set to False. Every extended property below
        ''' keeps its initializer equal to its DefaultValue. If one is changed without the other,
        ''' designer-saved settings reload differently from what was chosen.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("MaxLengthの制御をShift_JISとする場合はTrueを設定してください。")> _
            <System.ComponentModel.DefaultValue(True)> _
            Public Property IsMaxLengthSJis() As Boolean
            Get
                Return _isMaxLengthSJis
            End Get
            Set(ByVal value As Boolean)
                _isMaxLengthSJis = value
            End Set
        End Property

        ''' <summary>
        ''' エラーチェックの行う際に[半角、大文字／小文字]等の制約を自動変換するかを取得／設定します
        ''' </summary>
        Private _isAutoCast As Boolean = False

        ''' <summary>
        ''' This class never converts text with this flag itself. It is only stored here and copied
        ''' by Clone.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("エラーチェックの動作種別で[ 半角、大／小文字 ]の制約があれば自動変換を行う場合はTrueを設定してください。")> _
            <System.ComponentModel.DefaultValue(False)> _
            Public Property IsAutoCast() As Boolean
            Get
                Return _isAutoCast
            End Get
            Set(ByVal value As Boolean)
                _isAutoCast = value
            End Set
        End Property

        ''' <summary>
        ''' IMEモードを取得／設定します
        ''' </summary>
        Private _imeMode As ImeMode
        ''' <summary>
        ''' _imeMode has no initializer, so it starts at ImeMode's zero value, NoControl. That
        ''' matches the DefaultValue, whose type-and-string form converts the text "NoControl" into
        ''' the enum member.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("IMEモードを設定してください。")> _
            <System.ComponentModel.DefaultValue(GetType(ImeMode), "NoControl")> _
            Public Property ImeMode() As ImeMode
            Get
                Return _imeMode
            End Get
            Set(ByVal value As ImeMode)
                _imeMode = value
            End Set
        End Property

        ''' <summary>
        ''' 設定した内容で自動的に書式を変換して表示内容を取得／設定します
        ''' </summary>
        Private _isAutoFormat As AutoFormatList = AutoFormatList.None
        ''' <summary>
        ''' Despite the Is prefix, this holds an AutoFormatList member rather than a flag. None, the
        ''' default, selects no formatting. Only Clone reads it within this class.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("設定した内容で自動的に書式を変換して表示内容を取得／設定します。")> _
            <System.ComponentModel.DefaultValue(GetType(AutoFormatList), "None")> _
            Public Property IsAutoFormat() As AutoFormatList
            Get
                Return _isAutoFormat
            End Get
            Set(ByVal value As AutoFormatList)
                _isAutoFormat = value
            End Set
        End Property

        ''' <summary>
        ''' このセルに入力された内容に連動するコンボスタイルが設定されているカラムのIDを取得／設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _linkComboColumnName As String = ""
        ''' <summary>
        ''' IsMustLinkExcute is driven by this name: any text other than "" makes it report that
        ''' linking must run.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("このセルに入力された内容に連動するコンボスタイルが設定されている列の名前を取得／設定します。")> _
            <System.ComponentModel.DefaultValue("")> _
            Public Property LinkComboColumnName() As String
            Get
                Return _linkComboColumnName
            End Get
            Set(ByVal value As String)
                _linkComboColumnName = value
            End Set
        End Property

        ''' <summary>
        ''' CellEnter時は常時フォーカス状態で、Enter押下の際にフォーカスを次のセルへ移すかを設定します
        ''' </summary>
        ''' <remarks></remarks>
        Private _cellTabStop As Boolean = True
        ''' <summary>
        ''' This is the IInputGridColumn member for Enter-key movement. It is only stored here and
        ''' copied by Clone.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("Enterキー押下時のセルTabStop情報を設定します。")> _
            <System.ComponentModel.DefaultValue(True)> _
            Public Property CellTabStop() As Boolean Implements IInputGridColumn.CellTabStop
            Get
                Return _cellTabStop
            End Get
            Set(ByVal value As Boolean)
                _cellTabStop = value
            End Set
        End Property

        ''' <summary>
        ''' 連動処理を自動的に行う場合Trueとする(DataGridView.IsAutoLinkの情報で自動設定)
        ''' </summary>
        ''' <remarks></remarks>
        Private _isAutoLink As Boolean = False
        ''' <summary>
        ''' This is the IGridItemLink member. It is stored and cloned only, and IsMustLinkExcute
        ''' does not consult it.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("データソースの変更時なども自動的に連動処理を実行するかを取得／設定します。")> _
            <System.ComponentModel.DefaultValue(False)> _
            Public Property IsAutoLink() As Boolean Implements IGridItemLink.IsAutoLink
            Get
                Return _isAutoLink
            End Get
            Set(ByVal value As Boolean)
                _isAutoLink = value
            End Set
        End Property

        ''' <summary>
        ''' 自動行削除の判定を行うコントロールとする場合はTrueです(判定処理の具体的な条件は親データグリッドのIsJudgeDeleteEmptyRowsメソッドで行うようにしてください)
        ''' </summary>
        Private _isJudgeDeleteEmptyRows As Boolean = True

        ''' <summary>
        ''' IsEmptyValue reads this flag. When it is False, this column answers True for every
        ''' value, so it never marks a row as filled in.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("自動行削除の判定値とする場合はTrueを設定してください。")> _
            <System.ComponentModel.DefaultValue(True)> _
            Public Property IsJudgeDeleteEmptyRows() As Boolean Implements IDeleteEmptyRows.IsJudgeDeleteEmptyRows
            Get
                Return _isJudgeDeleteEmptyRows
            End Get
            Set(ByVal value As Boolean)
                _isJudgeDeleteEmptyRows = value
            End Set
        End Property

        ''' <summary>
        ''' IsJudgeDeleteEmptyRowsがTrueの場合本プロパティが返却する値を未入力とみなします
        ''' </summary>
        Private _isJudgeDeleteEmptyValue As String = ""

        ''' <summary>
        ''' IsEmptyValue compares this string against the value's ToString text. With the default
        ''' "", a cell holding Nothing or DBNull.Value counts as empty, because both turn into ""
        ''' before the comparison.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
             <System.ComponentModel.Browsable(True)> _
             <System.ComponentModel.DefaultValue("")> _
             <System.ComponentModel.Description("自動行削除で未入力と判断される値を設定してください。")> _
             Public Property IsJudgeDeleteEmptyValue() As String Implements IDeleteEmptyRows.IsJudgeDeleteEmptyValue
            Get
                Return _isJudgeDeleteEmptyValue
            End Get
            Set(ByVal value As String)
                _isJudgeDeleteEmptyValue = value
            End Set
        End Property

        ''' <summary>
        ''' 最小入力桁を設定／取得します
        ''' </summary>
        Private _minInputLength As Int32 = 0
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue(0)> _
            <System.ComponentModel.Description("最小入力桁数を設定します。")> _
            Public Property MinInputLength() As Int32
            Get
                Return _minInputLength
            End Get
            Set(ByVal value As Int32)
                _minInputLength = value
            End Set
        End Property

        ''' <summary>
        ''' 最大文字数に達した場合CursorをTabキー押下と同様に扱う場合はTrueです
        ''' </summary>
        ''' <remarks></remarks>
        Private _isMaxLengthAutoMove As Boolean = False
        ''' <summary>
        ''' This flag and IsShortCutInput below are only stored here and copied by Clone. No method
        ''' of this class acts on them.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 動作")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue(False)> _
            <System.ComponentModel.Description("最大桁数が入力された場合に自動的に移動する場合はTrueを設定してください。")> _
            Public Property IsMaxLengthAutoMove() As Boolean
            Get
                Return _isMaxLengthAutoMove
            End Get
            Set(ByVal value As Boolean)
                _isMaxLengthAutoMove = value
            End Set
        End Property

        ''' <summary>
        ''' ショートカット入力を有効にする場合はTrueを設定してください
        ''' </summary>
        Private _isShortCutInput As Boolean = True
        <System.ComponentModel.Category("Extend - 動作")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue(True)> _
        <System.ComponentModel.Description("IsAutoFormatプロパティが指定されている場合にショートカット入力をサポートする場合はTrueを設定してください。現在は、日付のショートカット入力のみ対応しており、ローカル日付を使用して01や0201と入力すると20090201などと入力可能になります。")> _
        Public Property IsShortCutInput() As Boolean
            Get
                Return _isShortCutInput
            End Get
            Set(ByVal value As Boolean)
                _isShortCutInput = value
            End Set
        End Property

#End Region

#Region "Extend - エラーチェック"

        ''' <summary>
        ''' エラーチェックの種別を設定します。
        ''' 数値項目については、IMEモードが[ CLOSE ]の場合に限ることに注意してください。
        ''' 半角項目については、IMEモードが[ CLOSE ]または、[ OFF ]の場合に限ることに注意してください
        ''' </summary>
        Private _errorCheckType As ErrorCheckTypeList = ErrorCheckTypeList.None
        ''' <summary>
        ''' This class never reads the check type directly. After a search writes a value,
        ''' validation is delegated to the grid's ErrorCheckCell.
        ''' </summary>
        <System.ComponentModel.Category("Extend - エラーチェック")> _
         <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue(GetType(ErrorCheckTypeList), "None")> _
        <System.ComponentModel.Description("エラーチェックの動作を設定します。設定値の詳しい内容は、[ ZenneNo.Forms.DataGridViewColumn.DataGridViewTextBoxColumnExBase.ErrorCheckTypeList ]を参照してください。")> _
        Public Property ErrorCheckType() As ErrorCheckTypeList
            Get
                Return _errorCheckType
            End Get
            Set(ByVal value As ErrorCheckTypeList)
                _errorCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' IMEモードが[ CLOSE ]の場合に数値項目がマイナス記号をサポートするように設定する場合はTrueを設定してください
        ''' </summary>
        Private _isNumericMinus As Boolean = False
        ''' <summary>
        ''' IMEモードが[ CLOSE ]の場合に数値項目がマイナス記号をサポートするように設定する場合はTrueを設定してください
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Description("エラーチェックでNumericが選択されている場合にマイナスを許可する場合はTrueを設定します。")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.DefaultValue(False)> _
            Public Property IsNumericMinus() As Boolean
            Get
                Return _isNumericMinus
            End Get
            Set(ByVal value As Boolean)
                _isNumericMinus = value
            End Set
        End Property

        ''' <summary>
        ''' エラーチェックで[ Numeric ]種別が選択されている場合の整数部の桁数を設定します
        ''' </summary>
        Private _maxNumericSeisu As Int32 = 0

        ''' <summary>
        ''' This limit and MaxNumericSyosu below both default to 0. This class only stores and
        ''' clones them.
        ''' </summary>
        <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue(0)> _
            <System.ComponentModel.Description("エラーチェックでNumericが選択されている場合の許容される整数部の桁数を設定します。")> _
            Public Property MaxNumericSeisu() As Int32
            Get
                Return _maxNumericSeisu
            End Get
            Set(ByVal value As Int32)
                _maxNumericSeisu = value
            End Set
        End Property

        ''' <summary>
        ''' エラーチェックで[ Numeric ]種別が選択されている場合の小数部の桁数を設定します
        ''' </summary>
        Private _maxNumericSyosu As Int32 = 0

        <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue(0)> _
            <System.ComponentModel.Description("エラーチェックでNumericが選択されている場合の許容される小数部の桁数を設定します。")> _
            Public Property MaxNumericSyosu() As Int32
            Get
                Return _maxNumericSyosu
            End Get
            Set(ByVal value As Int32)
                _maxNumericSyosu = value
            End Set
        End Property

        ''' <summary>
        ''' 必須入力チェックを行う場合はTrueとしてください
        ''' </summary>
        Private _isMustInput As Boolean = False
        <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue(False)> _
            <System.ComponentModel.Description("必須入力チェックを行うかを設定します。必須チェックを行う場合はTrueに設定してください。")> _
            Public Property IsMustInput() As Boolean
            Get
                Return _isMustInput
            End Get
            Set(ByVal value As Boolean)
                _isMustInput = value
            End Set
        End Property

        ''' <summary>
        ''' 入力を許可する最小値を取得／設定します。未入力の場合は最小値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います
        ''' </summary>
        Private _rangeMinValue As String = ""

        ''' <summary>
        ''' The bound is held as a string so one property can serve both text and numeric checks.
        ''' This class only stores and clones it, as it does RangeMaxValue.
        ''' </summary>
        <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue("")> _
            <System.ComponentModel.Description("入力可能な最小値を設定します。未入力の場合は最小値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
            Public Property RangeMinValue() As String
            Get
                Return _rangeMinValue
            End Get
            Set(ByVal value As String)
                _rangeMinValue = value
            End Set
        End Property

        ''' <summary>
        ''' 入力を許可する最大値を取得／設定します。未入力の場合は最大値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います
        ''' </summary>
        Private _rangeMaxValue As String = ""

        <System.ComponentModel.Category("Extend - エラーチェック")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DefaultValue("")> _
            <System.ComponentModel.Description("入力可能な最大値を設定します。未入力の場合は最大値なしとみなします。また、[ ErrorCheckType = Numeric ]とされている場合は数値として比較を行います。")> _
            Public Property RangeMaxValue() As String
            Get
                Return _rangeMaxValue
            End Get
            Set(ByVal value As String)
                _rangeMaxValue = value
            End Set
        End Property

        ''' <summary>
        ''' 範囲チェックの種別情報を取得／設定します
        ''' </summary>
        Private _rangeCheckType As RangeCheckTypeList = RangeCheckTypeList.OverToUnder

        <System.ComponentModel.Category("Extend - エラーチェック")> _
             <System.ComponentModel.Browsable(True)> _
             <System.ComponentModel.DefaultValue(GetType(RangeCheckTypeList), "OverToUnder")> _
             <System.ComponentModel.Description("範囲チェックの種別を設定します(以上、以下など)。")> _
             Public Property RangeCheckType() As RangeCheckTypeList
            Get
                Return _rangeCheckType
            End Get
            Set(ByVal value As RangeCheckTypeList)
                _rangeCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' ユニーク入力チェックを取得／設定します。Trueを設定するとこの列で何か入力があり、その入力が他の行で入力された値と同じならエラーとします。また、このエラーチェックはユーザーが入力したタイミングだけでチェックを行うので[ DataGrivView.IsDupeInput ]プロパティで同様のチェックを設定する必要があります
        ''' </summary>
        Private _isUniqueInput As Boolean = False

        ''' <summary>
        ''' ユニーク入力チェックを取得／設定します。Trueを設定するとこの列で何か入力があり、その入力が他の行で入力された値と同じならエラーとします。また、このエラーチェックはユーザーが入力したタイミングだけでチェックを行うので[ DataGrivView.IsDupeInput ]プロパティで同様のチェックを設定する必要があります
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue(False)> _
         <System.ComponentModel.Category("Extend - エラーチェック")> _
         <System.ComponentModel.Description("ユニークな値の入力を行うか設定します。Trueを設定するとこの列で何か入力があり、その入力が他の行で入力された値と同じならエラーとします。また、このエラーチェックはユーザーが入力したタイミングだけでチェックを行うので[ DataGrivView.IsDupeInput ]プロパティで同様のチェックを設定する必要があります。")> _
         Public Property IsUniqueInput() As Boolean
            Get
                Return _isUniqueInput
            End Get
            Set(ByVal value As Boolean)
                _isUniqueInput = value
            End Set
        End Property

#End Region

#Region "Extend - 表示カテゴリー"

        ''' <summary>
        ''' ヘッダの表示位置を取得／設定します
        ''' </summary>
        Private _alignmentHead As DataGridViewContentAlignment = _
                                        DataGridViewContentAlignment.NotSet
        ''' <summary>
        ''' Both alignments default to NotSet and are kept apart from the base column's
        ''' DefaultCellStyle. Within this class they are only stored and cloned.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 表示")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("ヘッダの表示位置を設定します。")> _
            <System.ComponentModel.DefaultValue(GetType(DataGridViewContentAlignment), "NotSet")> _
            Public Property AlignmentHead() As DataGridViewContentAlignment
            Get
                Return _alignmentHead
            End Get
            Set(ByVal value As DataGridViewContentAlignment)
                _alignmentHead = value
            End Set
        End Property

        ''' <summary>
        ''' ヘッダ自体の表示位置以外の表示位置を取得／設定します
        ''' </summary>
        Private _alignmentRows As DataGridViewContentAlignment = _
            DataGridViewContentAlignment.NotSet

        <System.ComponentModel.Category("Extend - 表示")> _
             <System.ComponentModel.Browsable(True)> _
             <System.ComponentModel.DefaultValue(GetType(DataGridViewContentAlignment), "NotSet")> _
             <System.ComponentModel.Description("ヘッダ以外の表示位置を設定します。")> _
             Public Property AlignmentRows() As DataGridViewContentAlignment
            Get
                Return _alignmentRows
            End Get
            Set(ByVal value As DataGridViewContentAlignment)
                _alignmentRows = value
            End Set
        End Property

#End Region

#Region "Extend - 検索カテゴリー"

        ''' <summary>
        ''' 検索アイコンの表示方法を設定します
        ''' </summary>
        ''' <remarks></remarks>
        Private _showSearchIcon As ZenneNo.EnumType.DataGridViewColumnShowSearchIcon = ZenneNo.EnumType.DataGridViewColumnShowSearchIcon.Auto
        ''' <summary>
        ''' The Category attribute, not the region, decides the Properties window grouping, so this
        ''' setting is listed under the display category.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 表示")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("検索アイコンの表示方法を設定します。")> _
            <System.ComponentModel.DefaultValue(GetType(ZenneNo.EnumType.DataGridViewColumnShowSearchIcon), "Auto")> _
            Public Property ShowSearchIcon() As ZenneNo.EnumType.DataGridViewColumnShowSearchIcon
            Get
                Return _showSearchIcon
            End Get
            Set(ByVal value As ZenneNo.EnumType.DataGridViewColumnShowSearchIcon)
                _showSearchIcon = value
            End Set
        End Property

        ''' <summary>
        ''' コントロール検索モードを取得／設定します
        ''' </summary>
        Private _controlSearchMode As EnumType.ControlSearchModeList = EnumType.ControlSearchModeList.None
        ''' <summary>
        ''' ControlSearchExcute branches on this value. Only EasySearch, CalendarSearch and
        ''' UserSearch do any work. Every other member, including the default None, makes it throw
        ''' BaseException.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 検索")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.Description("検索動作モードを取得／設定します。")> _
            <System.ComponentModel.DefaultValue(GetType(ZenneNo.EnumType.ControlSearchModeList), "None")> _
            Public Property ControlSearchMode() As ZenneNo.EnumType.ControlSearchModeList Implements IControlSearch.ControlSearchMode
            Get
                Return _controlSearchMode
            End Get
            Set(ByVal value As ZenneNo.EnumType.ControlSearchModeList)
                _controlSearchMode = value
            End Set
        End Property

        ''' <summary>
        ''' パラメータ
        ''' </summary>
        Private _easySearchParams As EasySearchWindowParams = New EasySearchWindowParams
        ''' <summary>
        ''' Content serialization makes the designer write the members of this object instead of
        ''' assigning a new one. That is why the property can be ReadOnly and the field is created
        ''' up front.
        ''' </summary>
        <System.ComponentModel.Category("Extend - 検索")> _
            <System.ComponentModel.Browsable(True)> _
            <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
            <System.ComponentModel.Description("検索画面とのやり取りに使用するパラメータを設定してください。")> _
            Public ReadOnly Property EasySearchParams() As EasySearchWindowParams Implements IControlSearch.EasySearchParams
            Get
                Return _easySearchParams
            End Get
        End Property

        ''' <summary>
        ''' データグリッド簡易検索ボタンクリックメソッドを追加します
        ''' </summary>
        Protected Friend Sub SearchIconClickAddHandler(ByVal ctl As LabelExBase)

        End Sub

        ''' <summary>
        ''' SearchIconクリックのハンドラを追加する
        ''' </summary>
        Private Sub SearchIconClickAddHandler1(ByVal ctl As LabelExBase) Implements IControlSearch.SearchIconClickAddHandler
            Me.SearchIconClickAddHandler(ctl)
        End Sub

        ''' <summary>
        ''' 簡易検索のパラメータを設定します
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Protected WriteOnly Property SetEasySearchParams() As EasySearchWindowParams
            Set(ByVal value As EasySearchWindowParams)
                ' EasySearchParams has no setter, so this is the only way to replace the parameter
                ' object. Clone relies on it to carry the parameters over to the copy.
                _easySearchParams = value
            End Set
        End Property

#End Region

#End Region

#Region "Method"

        ''' <summary>
        ''' 自動処理が必須かを判定します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsMustLinkExcute() As Boolean Implements IGridItemLink.IsMustLinkExcute
            ' VB's = treats a Nothing string as equal to "", so a name set to Nothing also returns
            ' False. Any other text, even a single space, returns True.
            If Me._linkComboColumnName = "" Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' 値が未入力と判断されるか判定します
        ''' </summary>
        ''' <param name="value">判定を行いたい値</param>
        ''' <returns>未入力とみなす場合True, それ以外はFalseを返却します</returns>
        ''' <remarks></remarks>
        Public Function IsEmptyValue(ByVal value As Object) As Boolean Implements IDeleteEmptyRows.IsEmptyValue
            ' A column that does not take part in the empty-row judgement always reports empty.
            ' That way it never keeps a row from counting as empty.
            If Me.IsJudgeDeleteEmptyRows = False Then
                Return True
            End If

            Dim buff As String = ""
            ' Nothing becomes "", which matches the default empty value. Other values compare by
            ' their ToString text. With IsJudgeDeleteEmptyValue set to "0", an Integer 0 counts as
            ' empty, but a Decimal 0.00 does not, since its text in a period-separator culture is
            ' "0.00".
            If value Is Nothing = False Then
                buff = value.ToString
            End If

            If buff = Me.IsJudgeDeleteEmptyValue Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' コントロール検索を実行します
        ''' </summary>
        Public Sub ControlSearchExcute() Implements IControlSearch.ControlSearchExcute

            ' Both assignments require the column to sit in a DataGridViewExBase on a FormExBase,
            ' because the extended grid and form members used below exist only on those types.
            Dim dgv As DataGridViewExBase = Me.DataGridView
            Dim frm As FormExBase = dgv.FindForm
            ' Text still in the editing control is committed through the grid's normal EndEdit
            ' before the search writes the bound property. Otherwise the pending edit and the
            ' searched value would both be outstanding.
            If dgv.CurrentCell IsNot Nothing Then
                If dgv.CurrentCell.IsInEditMode Then
                    dgv.EndEdit()
                End If
            End If

            Try
                ' The outer Finally resets the wait cursor and the two flags set here on every
                ' exit. That includes the early Return of a cancelled user search and any thrown
                ' exception.
                Cursor.Current = Cursors.WaitCursor
                dgv.CellEnterForceNoEdit = True
                frm.SuspendEnterErrorToolTip = True

                Select Case _controlSearchMode

                    Case ZenneNo.EnumType.ControlSearchModeList.EasySearch

#Region " 簡易検索モード(初期化、反映処理) "

                        ' 簡易検索実行
                        ' チェックイベントを発生

                        Dim searchingEvent As New ColumnControlSearchingEventArgs(Me)
                        ' The grid raises its Searching notification with this column before the
                        ' window is created, so handlers run before the window receives
                        ' _easySearchParams.
                        dgv.OnColumnControlSearching(searchingEvent)
                        ' 簡易検索のフォームを作成して表示
                        Using esWin As New EasySearchWindow
                            ' The window gets this column's own parameter object, and the outcome
                            ' is read back from _easySearchParams once ShowDialog returns. If
                            ' IsSearchCancel is True, every write below is skipped.
                            esWin.EsParams = _easySearchParams
                            frm.ErrorPopupHide()
                            ' ShowDialog blocks until the window closes. Its owner is the grid's
                            ' form, and the form's error popup was hidden just before it opened.
                            esWin.ShowDialog(Me.DataGridView.FindForm)

                            ' 戻り値の形式を整えて呼び出し先に返す
                            If _easySearchParams.IsSearchCancel = False Then
                                Dim currentCellAddress As Point = dgv.CurrentCellAddress
                                Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(currentCellAddress.X)
                                ' This check runs only after a value has been chosen. The write
                                ' path below needs a BindingSource for RemoveAt, AddNew, Current
                                ' and EndEdit.
                                If Not TypeOf dgv.DataSource Is BindingSource Then Throw New Exceptions.BaseException("簡易検索ではDataGridView.DataSourceにBindingSourceを設定する必要があります", False)
                                Dim bs As BindingSource = CType(dgv.DataSource, BindingSource)
                                ' There are two write paths. On the grid's placeholder new row, a
                                ' record has to be added to the list first. On any other row, the
                                ' value goes into bs.Current, the record behind the current row.
                                If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows = True Then
                                    Try
                                        ' AllowUserToAddRows stays off while the list is changed.
                                        ' The inner Finally forces it back to True, which is the
                                        ' value the If condition required, so the setting ends as
                                        ' it began even when the write throws.
                                        dgv.AllowUserToAddRows = False
                                        ' The list's last item is dropped and AddNew appends a
                                        ' fresh record. The search result is then written by
                                        ' reflection into that new record under the column's
                                        ' DataPropertyName.
                                        bs.RemoveAt(bs.Count - 1)
                                        Dim newRec As Object = bs.AddNew
                                        ' 条件があえばこの列が対象としている項目にコピー
                                        SharedReflection.SetProperty(newRec, col.DataPropertyName, _easySearchParams.ResultSelectValue)

                                        ' bs.EndEdit commits the AddNew record to the list before
                                        ' the grid ends its own edit. The grid's default-value
                                        ' logic then runs for the saved row index.
                                        bs.EndEdit()
                                        dgv.EndEdit()
                                        ' currentCellAddress was captured before the list changed,
                                        ' so this call and the CurrentCell assignment below use
                                        ' the row and column the search started from.
                                        dgv.OnDefaultValuesNeededForce(currentCellAddress.Y)

                                        ' The saved address is re-selected, so a search started in
                                        ' cell (2, 5) ends with cell (2, 5) current again.
                                        dgv.CurrentCell = dgv.Item(currentCellAddress.X, currentCellAddress.Y)

                                    Finally
                                        dgv.AllowUserToAddRows = True
                                        ' The tooltip suppression is cleared here, once more after
                                        ' the write, and again in the outer Finally.
                                        frm.SuspendEnterErrorToolTip = False
                                    End Try
                                Else

                                    ' 条件があえばこの列が対象としている項目にコピー
                                    SharedReflection.SetProperty(bs.Current, col.DataPropertyName, _easySearchParams.ResultSelectValue)

                                    bs.EndEdit()
                                    dgv.EndEdit()
                                End If
                                frm.SuspendEnterErrorToolTip = False
                                frm.ErrorPopupHide()
                                dgv.ErrorClearCell(dgv.CurrentCell)
                                ' ErrorClearCell removes the cell's old error first, and
                                ' ErrorCheckCell then re-runs the grid's checks on the current
                                ' cell with the new value. A False result raises the grid's
                                ' CellUserEditError for that cell.
                                If dgv.ErrorCheckCell(dgv.CurrentCellAddress.X, dgv.CurrentCellAddress.Y, True) = False Then
                                    Dim chk As New CellUserEditErrorEventArgs(dgv.CurrentCell)
                                    dgv.OnCellUserEditError(chk)
                                End If
                                ' The Searched notification fires only after the value has been
                                ' written and checked. It carries the same parameter object the
                                ' dialog filled.
                                Dim searched As New ColumnControlSearchedEventArgs(Me, _easySearchParams)
                                dgv.OnColumnControlSearched(searched)


                                ' BeginEdit(True) reopens the editing control with all its text
                                ' selected, so the user can review or overtype the searched value.
                                dgv.BeginEdit(True)
                            End If
                        End Using
#End Region


                    ' Unlike the easy search, the calendar window gets no parameter object. Its
                    ' starting date comes from the current cell, and its result comes from
                    ' IsDateSelect and SelectDateToString.
                    Case ZenneNo.EnumType.ControlSearchModeList.CalendarSearch

#Region " カレンダ検索モード(初期化、反映処理) "
                        ' 検索イベントを発生

                        Dim searchingEvent As New ColumnControlSearchingEventArgs(Me)
                        dgv.OnColumnControlSearching(searchingEvent)


                        ' カレンダー検索のフォームを作成して表示
                        Using calendarWin As New CalendarWindow

                            Dim currentCellAddress As Point = dgv.CurrentCellAddress
                            Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(currentCellAddress.X)
                            ' This mode casts with CType and has no BindingSource check of its
                            ' own. Any other DataSource raises InvalidCastException here instead
                            ' of the BaseException message the other two modes use.
                            Dim bs As BindingSource = CType(dgv.DataSource, BindingSource)
                            ' On the placeholder new row, the calendar opens without
                            ' InitDateToDate being set.
                            If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows = True Then
                                ' 新規行かつ行追加できるのであれば日付検索条件は無し
                            Else

                                ' 画面に値が入っていればその値を基準として日付検索を行う
                                If dgv.CurrentCell.Value IsNot Nothing Then
                                    ' Slashes are stripped before SharedFormat.DateYmdF reformats
                                    ' the text, so "2009/02/01" and "20090201" reach that call as
                                    ' the same string. The calendar starts from the date only when
                                    ' Date.TryParse accepts the output. Otherwise InitDateToDate
                                    ' stays unset.
                                    Dim dateStr As String = SharedFormat.DateYmdF(dgv.CurrentCell.Value.ToString.Replace("/", ""))
                                    Dim buffDate As New Date
                                    If Date.TryParse(dateStr, buffDate) = True Then
                                        calendarWin.InitDateToDate = buffDate
                                    End If
                                End If
                            End If
                            ' ヘッダでエラーが表示されている可能性があるので閉じる
                            frm.ErrorPopupHide()
                            calendarWin.ShowDialog(Me.DataGridView.FindForm)
                            ' When IsDateSelect is False, nothing below runs and the row is left
                            ' as it was.
                            If calendarWin.IsDateSelect = True Then

                                If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows = True Then

                                    Try
                                        dgv.AllowUserToAddRows = False
                                        bs.RemoveAt(bs.Count - 1)
                                        Dim newRec As Object = bs.AddNew
                                        ' 条件があえばこの列が対象としている項目にコピー
                                        SharedReflection.SetProperty(newRec, col.DataPropertyName, calendarWin.SelectDateToString)
                                        ' The selected date is written as the string from
                                        ' SelectDateToString. The commit order is the same as in
                                        ' the easy search: list first, then the grid.
                                        bs.EndEdit()
                                        dgv.EndEdit()
                                        dgv.OnDefaultValuesNeededForce(currentCellAddress.Y)

                                        dgv.CurrentCell = dgv.Item(currentCellAddress.X, currentCellAddress.Y)

                                    Finally
                                        ' This inner Finally restores only AllowUserToAddRows. The
                                        ' tooltip suppression is cleared after the write and again
                                        ' in the outer Finally.
                                        dgv.AllowUserToAddRows = True
                                    End Try
                                Else

                                    ' 条件があえばこの列が対象としている項目にコピー
                                    SharedReflection.SetProperty(bs.Current, col.DataPropertyName, calendarWin.SelectDateToString)
                                    bs.EndEdit()
                                    dgv.EndEdit()
                                End If
                                frm.SuspendEnterErrorToolTip = False
                                frm.ErrorPopupHide()
                                dgv.ErrorClearCell(dgv.CurrentCell)
                                ' The value is rechecked the same way as in the easy search, so a
                                ' date that fails the column's rules is reported through
                                ' CellUserEditError.
                                If dgv.ErrorCheckCell(dgv.CurrentCellAddress.X, dgv.CurrentCellAddress.Y, True) = False Then
                                    Dim chk As New CellUserEditErrorEventArgs(dgv.CurrentCell)
                                    dgv.OnCellUserEditError(chk)
                                End If
                                Dim searched As New ColumnControlSearchedEventArgs(Me, _easySearchParams)
                                dgv.OnColumnControlSearched(searched)


                                ' Editing is reopened with all text selected once the date has
                                ' been written and checked.
                                dgv.BeginEdit(True)
                            End If
                        End Using
#End Region

                    ' No window opens here. Handlers of the grid's UserControlSearch event supply
                    ' the value through SearchValue, or set Cancel to stop.
                    Case ZenneNo.EnumType.ControlSearchModeList.UserSearch

                        frm.ErrorPopupHide()

                        Dim searchEvent As New ColumnUserControlSearchEventArgs(Me)
                        dgv.OnColumnUserControlSearch(searchEvent)
                        ' A Cancel of True returns before any change is made. The outer Finally
                        ' still resets the cursor and both flags.
                        If searchEvent.Cancel = True Then
                            Return
                        End If
                        ' 検索実行
                        Dim currentCellAddress As Point = dgv.CurrentCellAddress
                        Dim col As System.Windows.Forms.DataGridViewColumn = dgv.Columns(currentCellAddress.X)
                        ' Here the BindingSource check comes before any write, so a wrong
                        ' DataSource throws before the list is touched.
                        If Not TypeOf dgv.DataSource Is BindingSource Then Throw New Exceptions.BaseException("プロジェクト独自の検索ではDataGridView.DataSourceにBindingSourceを設定する必要があります", False)
                        Dim bs As BindingSource = CType(dgv.DataSource, BindingSource)
                        If dgv.CurrentRow.IsNewRow AndAlso dgv.AllowUserToAddRows = True Then
                            Try
                                dgv.AllowUserToAddRows = False
                                bs.RemoveAt(bs.Count - 1)
                                Dim newRec As Object = bs.AddNew
                                ' 条件があえばこの列が対象としている項目にコピー
                                SharedReflection.SetProperty(newRec, col.DataPropertyName, searchEvent.SearchValue)
                                bs.EndEdit()
                                dgv.EndEdit()
                                dgv.OnDefaultValuesNeededForce(currentCellAddress.Y)

                                dgv.CurrentCell = dgv.Item(currentCellAddress.X, currentCellAddress.Y)

                            Finally
                                dgv.AllowUserToAddRows = True
                                frm.SuspendEnterErrorToolTip = False
                            End Try
                        Else

                            ' 条件があえばこの列が対象としている項目にコピー
                            SharedReflection.SetProperty(bs.Current, col.DataPropertyName, searchEvent.SearchValue)
                            bs.EndEdit()
                            dgv.EndEdit()
                        End If
                        ' After the write, the suppression flag is cleared and the cell is
                        ' rechecked. This mode raises no Searched notification of its own.
                        frm.SuspendEnterErrorToolTip = False
                        frm.ErrorPopupHide()
                        dgv.ErrorClearCell(dgv.CurrentCell)
                        If dgv.ErrorCheckCell(dgv.CurrentCellAddress.X, dgv.CurrentCellAddress.Y, True) = False Then
                            Dim chk As New CellUserEditErrorEventArgs(dgv.CurrentCell)
                            dgv.OnCellUserEditError(chk)
                        End If

                        ' Editing resumes on the current cell with its text selected.
                        dgv.BeginEdit(True)

                    ' File and folder picking modes are rejected for a text column, with the same
                    ' message as any other unsupported mode.
                    Case EnumType.ControlSearchModeList.OpenFileSearchForCsv, _
                         EnumType.ControlSearchModeList.OpenFileSearchForAll, _
                         EnumType.ControlSearchModeList.OpenFileSearchForOrg, _
                         EnumType.ControlSearchModeList.SaveFileSearchForCsv, _
                         EnumType.ControlSearchModeList.SaveFileSearchForTxt, _
                         EnumType.ControlSearchModeList.SaveFileSearchForAll, _
                         EnumType.ControlSearchModeList.SaveFileSearchForOrg, _
                         EnumType.ControlSearchModeList.FolderBrowserSearchForRaed, _
                         EnumType.ControlSearchModeList.FolderBrowserSearchForWrite, _
                         EnumType.ControlSearchModeList.FolderBrowserSearchForOrg
                        Throw New Exceptions.BaseException("DataGridViewTextBoxColumnExBase.ControlSearchModeには[ " & _controlSearchMode.ToString & "] は使用できません。", False)

                    Case Else
                        ' Case Else also covers None, the property default, so calling this method
                        ' on a column left at None throws.
                        Throw New Exceptions.BaseException("DataGridViewTextBoxColumnExBase.ControlSearchModeには[ " & _controlSearchMode.ToString & "] は使用できません。", False)
                End Select

            Finally
                ' This runs on every exit, so neither the grid's no-edit flag nor the form's
                ' tooltip suppression outlasts the search, whichever branch ran or threw.
                dgv.CellEnterForceNoEdit = False
                frm.SuspendEnterErrorToolTip = False
                Cursor.Current = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' このオブジェクトの複製を作成します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Clone() As Object
            ' MyBase.Clone creates an instance of the runtime type and copies the standard column
            ' settings, so the cast also succeeds for derived columns. The extended settings are
            ' not part of that copy, hence the assignments below. A setting added to this class
            ' must also be added here, or copies of the column lose it.
            Dim dc As DataGridViewTextBoxColumnExBase = MyBase.Clone()
            dc.IsMaxLengthSJis = Me.IsMaxLengthSJis
            dc.IsAutoCast = Me.IsAutoCast
            dc.ImeMode = Me.ImeMode
            dc.IsAutoFormat = Me.IsAutoFormat
            dc.LinkComboColumnName = Me.LinkComboColumnName
            dc.CellTabStop = Me.CellTabStop
            dc.IsAutoLink = Me.IsAutoLink
            dc.IsJudgeDeleteEmptyRows = Me.IsJudgeDeleteEmptyRows
            dc.IsJudgeDeleteEmptyValue = Me.IsJudgeDeleteEmptyValue
            ' These three lines read the fields directly. Their getters return the same fields, so
            ' the copy matches what the properties would give.
            dc.MinInputLength = _minInputLength
            dc.IsMaxLengthAutoMove = _isMaxLengthAutoMove
            dc.IsShortCutInput = _isShortCutInput
            dc.ErrorCheckType = Me.ErrorCheckType
            dc.IsNumericMinus = Me.IsNumericMinus
            dc.MaxNumericSeisu = Me.MaxNumericSeisu
            dc.MaxNumericSyosu = Me.MaxNumericSyosu
            dc.IsMustInput = Me.IsMustInput
            dc.RangeMinValue = Me.RangeMinValue
            dc.RangeMaxValue = Me.RangeMaxValue
            dc.RangeCheckType = Me.RangeCheckType
            dc.IsUniqueInput = Me.IsUniqueInput
            dc.AlignmentHead = Me.AlignmentHead
            dc.AlignmentRows = Me.AlignmentRows
            dc.ShowSearchIcon = Me.ShowSearchIcon
            dc.ControlSearchMode = Me.ControlSearchMode
            ' EasySearchParams has no setter, so the write-only SetEasySearchParams carries the
            ' parameter object over to the copy.
            dc.SetEasySearchParams = Me.EasySearchParams
            Return dc
        End Function

#End Region

    End Class
End Namespace
