' Reads import rows into two parallel entity lists and checks each row against the field
' definitions of an ImportDataSetting. One list keeps the values as read, and the other holds the
' values that subclasses and event handlers edit. A read starts with InitRead, then calls
' OnReadDataEvents once per record: that call registers the row, raises ReadDataEntityWrote so
' handlers can edit or skip it, runs ErrorCheckRow when IsAutoFieldsCheck is on, and raises
' ReadDataErrorChecked. All failures go through SetErrorField, SetErrorRow or SetErrorTable into
' one error list, which also flags the entities and the per-row error flags. Rows are numbered
' from 1, and the import list, edit list and _isErrorRow all share the index row minus 1.
Imports ZenneNo.Entity
Imports ZenneNo.Errors
Imports ZenneNo.Forms
Imports ZenneNo.Utility
Imports System.Reflection

Namespace IO

    ''' <summary>
    ''' インポートデータの読込み、ファイル内容のチェックを行います。
    ''' </summary>
    Public MustInherit Class ImportDataReader(Of readEntity As ImportDataEntityBase)
        Implements IDisposable

        ''' <summary>
        ''' データ行の読込時に発生します。
        ''' </summary>
        Public Event ReadDataEntityWrote(ByVal sender As Object, ByRef e As ReadDataEntityWroteEventArgs(Of readEntity))

        ''' <summary>
        ''' データ行の読込(ReadDataEntityWrote ｲﾍﾞﾝﾄ後)、エラーチェック終了後に発生します。
        ''' </summary>
        Public Event ReadDataErrorChecked(ByVal sender As Object, ByRef e As ReadDataErrorCheckedEventArgs(Of readEntity))

        ''' <summary>
        ''' Field definitions keyed for lookup by name: a real field uses its FieldName, a filler
        ''' uses "Filler" plus its position. FieldSetting, ErrorCheckField and InitImportErrorList
        ''' all depend on these keys.
        ''' </summary>
        Private _fieldSetting As New Dictionary(Of String, ImportDataField)
        ''' <summary>
        ''' The setting object whose Fields order defines column positions and whose ErrorMsg,
        ''' titles and flags drive every check and message below.
        ''' </summary>
        Private _fieldSettingCtrl As ImportDataSetting

        ''' <summary>
        ''' Entities as read, in row order; each row here has a partner at the same index in
        ''' _entityListForEdit.
        ''' </summary>
        Private _entityListForImport As New List(Of readEntity)
        ''' <summary>
        ''' Entities that handlers and overrides may change; all field checks read their values from
        ''' this list, not from the import list.
        ''' </summary>
        Private _entityListForEdit As New List(Of readEntity)
        ''' <summary>
        ''' Every recorded error entry for field, row and table errors, in insertion order;
        ''' GetErrorList returns a sorted copy.
        ''' </summary>
        Private _importErrorList As New List(Of InputErrorInfoImport)
        ''' <summary>
        ''' One flag per registered row, added by InitRecord and set by SetErrorField or
        ''' SetErrorRow; it must stay as long as the entity lists.
        ''' </summary>
        Private _isErrorRow As New List(Of Boolean)
        ''' <summary>
        ''' Count of rows not skipped in the current read, raised in OnReadDataEvents and tested by
        ''' ErrorCheckDataCount.
        ''' </summary>
        Private _isEnableRows As Integer = 0

        Public Sub New(ByVal setting As ImportDataSetting)

            ' The loop below stores each field's position in ColIndex, so error entries and
            ' property lists can be matched to the column order of Fields.
            _fieldSettingCtrl = setting

            'XMLからの復元後にフィールド名称の実在チェックを行えるようKeyを設定
            For fldIdx As Integer = 0 To _fieldSettingCtrl.Fields.Count - 1
                ' Example: Fields [Code, filler, Name] gives the keys "Code", "Filler1" and
                ' "Name", with ColIndex 0, 1 and 2.
                Dim wkFld As ImportDataField = _fieldSettingCtrl.Fields(fldIdx)
                wkFld.ColIndex = fldIdx
                If wkFld.IsFiller Then
                    ' A filler is keyed by its position, so a filler never needs a FieldName and
                    ' several fillers never collide.
                    _fieldSetting.Add("Filler" & fldIdx.ToString, wkFld)
                Else
                    ' TrimStart makes a name made only of spaces count as blank, so such a name is
                    ' rejected along with an empty one.
                    If wkFld.FieldName.TrimStart.Length = 0 Then
                        Throw New Exception("ImportDataSettingコントロールが[ IsFiller = False]に設定されている場合は、[ FieldName ]にブランク以外を設定してください。")
                    End If
                    ' The length test is needed because Substring throws when the name is shorter
                    ' than six characters.
                    If wkFld.FieldName.Length >= "Filler".Length Then
                        ' A real field may not start with "Filler", so it can never take a key
                        ' that a filler uses.
                        If wkFld.FieldName.Substring(0, "Filler".Length) = "Filler" Then
                            Throw New Exception("ImportDataSettingコントロールが[ IsFiller = False]に設定されている場合は、[ FieldName ]の先頭には[ Filler ]以外の文字を設定してください。")
                        End If
                    End If
                    ' A repeated FieldName would make Dictionary.Add throw, so it is rejected
                    ' first with a clearer message.
                    If _fieldSetting.ContainsKey(wkFld.FieldName) Then
                        Throw New Exception("ImportDataSettingコントロールの[ FieldName ]に重複した文字が設定されています。[ FieldName：" & wkFld.FieldName & " ]")
                    End If
                    _fieldSetting.Add(wkFld.FieldName, wkFld)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 読み込んでいる行数を取得します。
        ''' </summary>
        Public ReadOnly Property ReadRows() As Integer
            Get
                ' Counts every registered row, skipped rows included.
                Return Me._entityListForEdit.Count
            End Get
        End Property

        ''' <summary>
        ''' 読込み完了時に、スキップでなかった行数
        ''' </summary>
        Public ReadOnly Property ReadEnableRows() As Integer
            Get
                ' Counts rows whose IsSkipRow is False in the edit list; after a normal read this
                ' equals _isEnableRows.
                Return (From x In Me._entityListForEdit _
                        Where Not x.IsSkipRow).Count
            End Get
        End Property

        ''' <summary>
        ''' Fileから読込んだままの状態でのEntityListを取得します。
        ''' </summary>
        Default Public ReadOnly Property EntityImport(ByVal row As Integer) As readEntity
            Get
                ' Row is 1-based: row 1 maps to index 0, and a row outside 1 to Count gives
                ' Nothing instead of an exception.
                If Not Me.ContainsRowEntityListForImport(row) Then
                    Return Nothing
                End If

                ' Row is 1-based, so index row minus 1 is read here.
                Return _entityListForImport(row - 1)
            End Get
        End Property

        ''' <summary>
        ''' オーバーライドでSet、Valueの設定を行っているEntityListを取得します。
        ''' </summary>
        Public ReadOnly Property EntityEdit(ByVal row As Integer) As readEntity
            Get
                ' Same 1-based range rule as the indexer, checked against the edit list.
                If Not Me.ContainsRowEntityListForEdit(row) Then
                    Return Nothing
                End If

                ' Row is 1-based, so index row minus 1 is read here.
                Return _entityListForEdit(row - 1)
            End Get
        End Property

        ''' <summary>
        ''' Looks a field up by its key, so a filler must be asked for as "Filler" plus its
        ''' position.
        ''' </summary>
        Public ReadOnly Property FieldSetting(ByVal name As String) As ImportDataField
            Get
                ' Dictionary.Item throws KeyNotFoundException for a name that was never
                ' registered; no Nothing is returned.
                Return _fieldSetting.Item(name)
            End Get
        End Property

        ''' <summary>
        ''' Fileから読込んだままの状態でのEntityListを取得します。
        ''' </summary>
        Public Property EntityListForImport() As List(Of readEntity)
            Get
                ' Returns the live list, so callers that change it also change what the row
                ' accessors and checks see.
                Return Me._entityListForImport
            End Get
            Protected Friend Set(ByVal value As List(Of readEntity))
                ' Replacing the list does not touch _isErrorRow, so a new list must keep the same
                ' row count and order.
                Me._entityListForImport = value
            End Set
        End Property

        ''' <summary>
        ''' オーバーライドでSet、Valueの設定を行っているEntityListを取得します。
        ''' </summary>
        Public Property EntityListForEdit() As List(Of readEntity)
            Get
                Return Me._entityListForEdit
            End Get
            Protected Friend Set(ByVal value As List(Of readEntity))
                ' Replacing the list does not touch _isErrorRow, so a new list must keep the same
                ' row count and order.
                Me._entityListForEdit = value
            End Set
        End Property

        ''' <summary>
        ''' フォーム上に設定されてるImportDataSettingコントロールへの参照を取得します。
        ''' </summary>
        Protected Friend Property FieldSettingCtrl() As ImportDataSetting
            Get
                ' The same object passed to the constructor unless replaced; replacing it does not
                ' rebuild _fieldSetting.
                Return Me._fieldSettingCtrl
            End Get
            Set(ByVal value As ImportDataSetting)
                Me._fieldSettingCtrl = value
            End Set
        End Property


        ''' <summary>
        ''' Entityの各プロパティのPropertyInfoListを取得します。
        ''' </summary>
        ''' <returns>List(Of PropertyInfo)</returns>
        ''' <remarks>ファイルdefと同列数で返すので、テキスト以外でもIndexは有効</remarks>
        Protected Friend Function GetEntityPropertyInfoIndex() As List(Of PropertyInfo)
            ' Entries are added in the order of Fields, so index i lines up with ColIndex i for
            ' fillers as well.
            Dim returnMaping As New List(Of PropertyInfo)
            ' Activator.CreateInstance needs readEntity to have a public parameterless
            ' constructor; the instance is only used to reach its type.
            Dim objEntity As Object = Activator.CreateInstance(GetType(readEntity))
            Dim iProp As System.Reflection.PropertyInfo
            For fldIdx As Integer = 0 To Me._fieldSettingCtrl.Fields.Count - 1
                With Me._fieldSettingCtrl.Fields(fldIdx)
                    ' Type.GetProperty returns Nothing when no public property has this name, so
                    ' the list can hold Nothing entries.
                    iProp = objEntity.GetType().GetProperty(.FieldName)
                    returnMaping.Add(iProp)
                End With
            Next
            Return returnMaping
        End Function

        ''' <summary>
        ''' Entityの各プロパティのPropertyInfoListを取得します。
        ''' </summary>
        ''' <returns>List(Of PropertyInfo)</returns>
        Protected Friend Function GetEntityPropertyInfoKey() As Dictionary(Of String, PropertyInfo)
            ' Keys are FieldName as set, not the "Filler" keys used in _fieldSetting.
            Dim returnMaping As New Dictionary(Of String, PropertyInfo)
            Dim objEntity As Object = Activator.CreateInstance(GetType(readEntity))
            Dim iProp As System.Reflection.PropertyInfo
            For fldIdx As Integer = 0 To Me._fieldSettingCtrl.Fields.Count - 1
                With Me._fieldSettingCtrl.Fields(fldIdx)
                    iProp = objEntity.GetType().GetProperty(.FieldName)
                    ' Dictionary.Add throws if two fields carry the same FieldName.
                    returnMaping.Add(Me._fieldSettingCtrl.Fields(fldIdx).FieldName, iProp)
                End With
            Next
            Return returnMaping
        End Function

        ''' <summary>
        ''' データ読込開始時の初期化
        ''' </summary>
        Protected Friend Overridable Sub InitRead()
            ' Fresh lists are created rather than cleared, so callers holding references to the
            ' old lists keep the previous read's contents.
            _entityListForImport = New List(Of readEntity)
            _entityListForEdit = New List(Of readEntity)
            _importErrorList = New List(Of InputErrorInfoImport)
            _isErrorRow = New List(Of Boolean)
            ' Resets the count that ErrorCheckDataCount uses, so a new read does not inherit rows
            ' from the last one.
            _isEnableRows = 0
        End Sub

        ''' <summary>
        ''' 読込レコード開始時の初期化処理を行います。
        ''' </summary>
        Protected Friend Overridable Sub InitRecord(ByVal entityImp As readEntity, ByVal entityEdit As readEntity)
            ' Both entities and the error flag are added together, which keeps the three lists the
            ' same length.
            Me.EntityListForImport.Add(entityImp)
            Me.EntityListForEdit.Add(entityEdit)
            ' A new row starts with no error; SetErrorField and SetErrorRow later switch this flag
            ' to True.
            Me._isErrorRow.Add(False)
        End Sub

        ''' <summary>
        ''' 各レコードにてイベントを発生し、NextAction=PreOK / StopRead を制御します。
        ''' </summary>
        Protected Friend Sub OnReadDataEvents(ByVal sender As Object, ByRef e As ReadDataEntityWroteEventArgs(Of readEntity))
            ' The row is registered before any event fires, so handlers and the checks can already
            ' set errors on it by row number.
            InitRecord(e.EntityForImport, e.EntityForEdit)

            ' The event arguments are ByRef, so handlers can change the entities or set IsSkipRow
            ' before the steps below read them.
            RaiseEvent ReadDataEntityWrote(sender, e)

            ' Copies the handler's skip decision onto both entities, which is what ReadEnableRows
            ' later counts.
            e.EntityForImport.IsSkipRow = e.IsSkipRow
            e.EntityForEdit.IsSkipRow = e.IsSkipRow

            '行が単位が「スキップ」の場合 終了
            If e.IsSkipRow Then
                ' A skipped row is still kept in both lists but is not counted, not checked and
                ' gets no ReadDataErrorChecked event.
                Exit Sub
            End If
            ' Only rows that were not skipped raise the count tested by ErrorCheckDataCount.
            Me._isEnableRows += 1
            If Me.FieldSettingCtrl.IsAutoFieldsCheck Then
                ' e.ReadRowNo must be this row's 1-based position in the lists, since the checks
                ' index by it.
                Me.ErrorCheckRow(e.ReadRowNo)
            End If

            ' The second event gets fresh arguments with the same row and entities, so handlers
            ' can add their own checks after the automatic ones.
            Dim argsChecked As New ReadDataErrorCheckedEventArgs(Of readEntity)
            argsChecked.ReadRowNo = e.ReadRowNo
            argsChecked.EntityForImport = e.EntityForImport
            argsChecked.EntityForEdit = e.EntityForEdit
            RaiseEvent ReadDataErrorChecked(sender, argsChecked)
        End Sub

        ''' <summary>
        ''' ImportDataSetting.IsAutoFieldsErrorChk=Trueの場合に、ReadDataEntityWroteイベント
        ''' 終了後の内容をチェックします。
        ''' </summary>
        Public Function ErrorCheckDataCount(ByVal isShowMsg As Boolean) As Boolean
            ' Example: a file whose rows were all skipped leaves the count at 0, so the result is
            ' False and the no-data message is shown if requested.
            If Me._isEnableRows < 1 Then
                If isShowMsg Then
                    MessageBoxExBase.ShowError(_fieldSettingCtrl.ErrorMsg.ErrMsgNoImportData)
                End If
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' 指定されたフィールドの内容をチェックします。
        ''' </summary>
        ''' <param name="row">行数</param>
        ''' <param name="name">チェック対象フィールド</param>
        ''' <returns>True:エラーなし False:エラーあり</returns>
        Public Function ErrorCheckField(ByVal row As Integer, ByVal name As String) As Boolean
            ' The value is taken from the edit entity through its property and turned into text,
            ' so every check below works on strings.
            Dim src As String = SharedReflection.GetProperty(Me.EntityListForEdit(row - 1), name).ToString
            Dim fldIdxNo As Integer = FieldSetting(name).ColIndex
            Dim fldInfo As ImportDataField = FieldSetting(name)

            'ADD 2009/03/23 緊急修正 ------------------------------------------------------------------
            'データ項目が存在しない場合、エラーチェック対象外とする
            'CheckMustInputを通過させた場合、後続のチェックが空文字でもエラーとはならないため
            'filereadのfiledフォーマットルールとの違いが発生する
            If (fldInfo.IsMustInput = False AndAlso src.Length = 0) Then
                Return True
            End If
            'ADD 2009/03/23 -------------------------------------------------------------------- ここまで

            '必須入力のチェック
            If CheckMustInput(src, fldInfo, row) = False Then
                Return False
            End If

            If src.Length = 0 Then
                Return True
            End If

            '文字数（バイト数）のチェック
            If CheckLength(src, fldInfo, row) = False Then
                Return False
            End If

            'なし だったら・・・
            If FieldSetting(name).ErrorCheckType = ImportDataField.ErrorCheckTypeList.None Then
                Return True
            End If

            'データのタイプのチェック
            If CheckFieldType(src, fldInfo, row) = False Then
                Return False
            End If

            '値の範囲のチェック
            If CheckRange(src, fldInfo, row) = False Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' 指定行すべてのフィールドの内容をチェックします。
        ''' </summary>
        ''' <param name="row">行数</param>
        ''' <returns>True:エラーなし False:エラーあり</returns>
        Public Function ErrorCheckRow(ByVal row As Integer) As Boolean
            ' Counts the fields that failed; the row result is False when at least one field
            ' failed.
            Dim iCouErr As Integer = 0
            For fldIdx As Integer = 0 To _fieldSettingCtrl.Fields.Count - 1
                ' Every field is checked even after one fails, so all field errors of the row are
                ' collected. Each field stops at its first failing check.
                ' Fillers are read past, not checked (their key is "Filler" plus position, not FieldName).
                If _fieldSettingCtrl.Fields(fldIdx).IsFiller Then Continue For
                If Me.ErrorCheckField(row, _fieldSettingCtrl.Fields(fldIdx).FieldName) = False Then
                    iCouErr += 1
                End If
            Next

            If iCouErr >= 1 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' 必須入力のチェック
        ''' </summary>
        Public Function CheckMustInput(ByVal src As String, ByVal fldInfo As ImportDataField, ByVal row As Integer) As Boolean
            '必須入力のチェック
            If fldInfo.IsMustInput Then
                ' Only an empty string fails; a value made only of spaces passes unless trimming
                ' emptied it first.
                If src.Length = 0 Then
                    SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgMustInput, fldInfo.FieldName, row)
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' ＩsMustInput にかかわらず、入力していない時にエラー（仕訳ヘッダー選択用）
        ''' </summary>
        Public Function CheckMustInputForce(ByVal src As String, ByVal fldInfo As ImportDataField, ByVal row As Integer) As Boolean
            ' Fails on an empty value even when the field is not marked as required.
            If src.Length = 0 Then
                SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgMustInput, fldInfo.FieldName, row)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' 文字数のチェック
        ''' </summary>
        Public Function CheckLength(ByVal src As String, ByVal fldInfo As ImportDataField, ByVal row As Integer) As Boolean
            Dim workMsg As String = ""
            Dim srcByte As String = ""
            ' By default the length is counted in characters.
            Dim chkLength As Integer = src.Length
            If fldInfo.IsLengthSJis Then
                ' With IsLengthSJis the count from SharedString.GetByteCount replaces the
                ' character count, and " Byte" is added to the message numbers.
                chkLength = SharedString.GetByteCount(src)
                srcByte = " Byte"
            End If
            ' A MinLength of 0 or below means only an upper limit is checked.
            If fldInfo.MinLength <= 0 Then
                ' Example: MaxLength 5 and "abcdef" give 6 > 5, so the message reads with "5以下" in
                ' place of $param1$.
                If chkLength > fldInfo.MaxLength Then
                    '以下
                    workMsg = Me.FieldSettingCtrl.ErrorMsg.ErrMsgLengthRangeS
                    workMsg = workMsg.Replace("$param1$", fldInfo.MaxLength.ToString & srcByte & "以下")
                    'エラー表示処理
                    SetErrorField(workMsg, fldInfo.FieldName, row)
                    Return False
                End If
            Else
                ' Both limits are inclusive: MinLength 2 and MaxLength 4 accept lengths 2, 3 and
                ' 4.
                If fldInfo.MinLength <= chkLength And chkLength <= fldInfo.MaxLength Then
                    'OK
                Else
                    ' When both limits are equal an exact length is required, and the single-value
                    ' message shows just that number; MinLength 3, MaxLength 3 with "ab" fails
                    ' with "3".
                    If fldInfo.MinLength = fldInfo.MaxLength Then
                        '以上
                        workMsg = Me.FieldSettingCtrl.ErrorMsg.ErrMsgLengthRangeS
                        workMsg = workMsg.Replace("$param1$", fldInfo.MinLength.ToString & srcByte)
                    Else
                        ' Different limits use the two-value message: $param1$ gets the minimum
                        ' and $param2$ the maximum.
                        workMsg = Me.FieldSettingCtrl.ErrorMsg.ErrMsgLengthRangeW
                        workMsg = workMsg.Replace("$param1$", fldInfo.MinLength.ToString & srcByte)
                        workMsg = workMsg.Replace("$param2$", fldInfo.MaxLength.ToString & srcByte)
                    End If
                    SetErrorField(workMsg, fldInfo.FieldName, row)
                    Return False
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' フィールドタイプのチェック
        ''' </summary>
        Public Function CheckFieldType(ByVal src As String, ByVal fldInfo As ImportDataField, ByVal row As Integer) As Boolean
            'データのタイプのチェック
            Dim workMsg As String
            ' Each case checks one format and writes its own message; a check type not listed here
            ' passes.
            Select Case fldInfo.ErrorCheckType
                Case ImportDataField.ErrorCheckTypeList.Number
                    If Not SharedCheck.IsNumber(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNumberOnly, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.Numeric
                    ' Allowed digits before and after the decimal point and whether a minus sign
                    ' is accepted come from the field and go into the message as $param1$,
                    ' $param2$ and $param3$.
                    If Not SharedCheck.IsNumeric(src, fldInfo.IsNumericMinus, fldInfo.MaxNumericSeisu, fldInfo.MaxNumericSyosu) Then
                        workMsg = Me.FieldSettingCtrl.ErrorMsg.ErrMsgNumericOnly
                        workMsg = workMsg.Replace("$param1$", fldInfo.MaxNumericSeisu.ToString)
                        workMsg = workMsg.Replace("$param2$", fldInfo.MaxNumericSyosu.ToString)
                        If fldInfo.IsNumericMinus Then
                            workMsg = workMsg.Replace("$param3$", "入力可能")
                        Else
                            workMsg = workMsg.Replace("$param3$", "入力不可")
                        End If
                        SetErrorField(workMsg, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.NarrowChar
                    If Not SharedCheck.IsNarrowChar(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNarrowCharOnly, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.WideChar
                    If Not SharedCheck.IsWideChar(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgWideCharOnly, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.LowerNarrowChar
                    ' Or evaluates both checks; the value must be narrow characters and also pass
                    ' IsLowerChar.
                    If (Not SharedCheck.IsNarrowChar(src)) Or (Not SharedCheck.IsLowerChar(src)) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgLowerNarrowCharOnly, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.UpperNarrowChar
                    ' Or evaluates both checks; the value must be narrow characters and also pass
                    ' IsUpperChar.
                    If (Not SharedCheck.IsNarrowChar(src)) Or (Not SharedCheck.IsUpperChar(src)) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgUpperNarrowCharOnly, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.DateYYYYMMDD
                    If Not SharedCheck.IsLongDateF(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNoDateYYYYMMDD, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.DateYYYYMM
                    If Not SharedCheck.IsShortDateF(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNoDateYYYYMM, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.TelHaihun
                    If Not SharedCheck.IsTelHaihun(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgTelHaihun, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.ZipHaihun
                    If Not SharedCheck.IsZipHaihun(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgZipHaihun, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.UnFormatDateYYYYMMDD
                    If Not SharedCheck.IsLongDateUf(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNoUnFormatDateYYYYMMDD, fldInfo.FieldName, row)
                        Return False
                    End If
                Case ImportDataField.ErrorCheckTypeList.UnFormatDateYYYYMM
                    If Not SharedCheck.IsShortDateUf(src) Then
                        SetErrorField(Me.FieldSettingCtrl.ErrorMsg.ErrMsgNoUnFormatDateYYYYMM, fldInfo.FieldName, row)
                        Return False
                    End If
            End Select

            Return True
        End Function

        ''' <summary>
        ''' 指定された範囲でのチェックの実行
        ''' </summary>
        Public Function CheckRange(ByVal src As String, ByVal fldInfo As ImportDataField, ByVal row As Integer) As Boolean
            ' CheckRangeBase only decides pass or fail; this method builds the message from the
            ' same range type and limits.
            If CheckRangeBase(src, fldInfo) = False Then
                '文字が大きいか、小さいか、同じか
                Dim rangeStr1 As String = ""
                Dim rangeStr2 As String = ""
                ' rangeStr1 words the lower limit and rangeStr2 the upper: inclusive limits use 以上
                ' and 以下, exclusive ones use より上 and 未満.
                Select Case fldInfo.RangeCheckType
                    Case ImportDataField.RangeCheckTypeList.OverToUnder
                        '以上から、以下まで
                        rangeStr1 = "以上"
                        rangeStr2 = "以下"
                    Case ImportDataField.RangeCheckTypeList.OverToDown
                        '以上から、未満まで
                        rangeStr1 = "以上"
                        rangeStr2 = "未満"
                    Case ImportDataField.RangeCheckTypeList.UpToUnder
                        '超えて、以下まで
                        rangeStr1 = "より上"
                        rangeStr2 = "以下"
                    Case ImportDataField.RangeCheckTypeList.UpToDown
                        '超えて、未満まで
                        rangeStr1 = "より上"
                        rangeStr2 = "未満"
                End Select
                Dim iStr As String = ""
                ' Example: OverToDown with minimum 10 and maximum 20 rejects 20 and fills the
                ' two-sided message with 10, 以上, 20 and 未満.
                If fldInfo.RangeMinValue.Length <> 0 AndAlso _
                   fldInfo.RangeMaxValue.Length <> 0 Then
                    '両方に設定がある場合
                    iStr = Me.FieldSettingCtrl.ErrorMsg.ErrMsgRangeW
                    iStr = iStr.Replace("$param1$", fldInfo.RangeMinValue)
                    iStr = iStr.Replace("$param2$", rangeStr1)
                    iStr = iStr.Replace("$param3$", fldInfo.RangeMaxValue)
                    iStr = iStr.Replace("$param4$", rangeStr2)
                ElseIf fldInfo.RangeMinValue.Length <> 0 AndAlso _
                       fldInfo.RangeMaxValue.Length = 0 Then
                    '最小だけある場合
                    iStr = Me.FieldSettingCtrl.ErrorMsg.ErrMsgRangeS
                    iStr = iStr.Replace("$param1$", fldInfo.RangeMinValue)
                    iStr = iStr.Replace("$param2$", rangeStr1)
                ElseIf fldInfo.RangeMinValue.Length = 0 AndAlso _
                       fldInfo.RangeMaxValue.Length <> 0 Then
                    '最大だけある場合
                    iStr = Me.FieldSettingCtrl.ErrorMsg.ErrMsgRangeS
                    iStr = iStr.Replace("$param1$", fldInfo.RangeMaxValue)
                    iStr = iStr.Replace("$param2$", rangeStr2)
                End If
                ' The message goes to the field's error entry; if neither limit was set,
                ' CheckRangeBase would already have passed.
                SetErrorField(iStr, fldInfo.FieldName, row)
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' 指定された範囲でのチェックの実行
        ''' </summary>
        Private Function CheckRangeBase(ByVal src As String, ByVal fldInfo As ImportDataField) As Boolean
            ' With no limits set, every value passes.
            If fldInfo.RangeMinValue.Length = 0 AndAlso _
               fldInfo.RangeMaxValue.Length = 0 Then
                Return True
            End If
            '比較
            If fldInfo.ErrorCheckType = ImportDataField.ErrorCheckTypeList.Numeric Then
                Dim dMin As Decimal = 0
                ' An unset limit stays 0, but it is never compared, because each branch below
                ' tests which limits are set.
                If fldInfo.RangeMinValue.Length <> 0 Then dMin = Decimal.Parse(fldInfo.RangeMinValue)
                Dim dMax As Decimal = 0
                If fldInfo.RangeMaxValue.Length <> 0 Then dMax = Decimal.Parse(fldInfo.RangeMaxValue)
                ' Decimal.Parse throws FormatException on text that is not a number, so src must
                ' already have passed the Numeric type check.
                Dim dVal As Decimal = Decimal.Parse(src)

                ' The four range types differ only in whether each end is inclusive; OverToUnder
                ' with 1 and 10 accepts both 1 and 10, UpToDown accepts only values strictly
                ' between them.
                If fldInfo.RangeMinValue.Length <> 0 And _
                   fldInfo.RangeMaxValue.Length <> 0 Then
                    '両方に設定がある場合
                    Select Case fldInfo.RangeCheckType
                        Case ImportDataField.RangeCheckTypeList.OverToUnder
                            '以上から、以下まで
                            If dMin <= dVal And dVal <= dMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.OverToDown
                            '以上から、未満まで
                            If dMin <= dVal And dVal < dMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.UpToUnder
                            '超えて、以下まで
                            If dMin < dVal And dVal <= dMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.UpToDown
                            '超えて、未満まで
                            If dMin < dVal And dVal < dMax Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                ElseIf fldInfo.RangeMinValue.Length <> 0 AndAlso _
                       fldInfo.RangeMaxValue.Length = 0 Then
                    '最小だけある場合
                    Select Case fldInfo.RangeCheckType
                        ' With only a minimum, the upper-end part of the range type does not
                        ' matter, so the two inclusive-minimum types share one test.
                        Case ImportDataField.RangeCheckTypeList.OverToUnder, _
                             ImportDataField.RangeCheckTypeList.OverToDown
                            '以上から、に関しては同じ
                            If dMin > dVal Then
                                Return False
                            End If
                        ' With only a minimum, the exclusive-minimum types need the value strictly
                        ' above it: minimum 0 rejects 0 and accepts 0.5.
                        Case ImportDataField.RangeCheckTypeList.UpToUnder, _
                             ImportDataField.RangeCheckTypeList.UpToDown
                            '超えてから、に関しては同じ
                            If dMin < dVal Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                ElseIf fldInfo.RangeMinValue.Length = 0 AndAlso _
                       fldInfo.RangeMaxValue.Length <> 0 Then
                    '最大だけある場合
                    Select Case fldInfo.RangeCheckType
                        ' With only a maximum, the lower-end part of the range type does not
                        ' matter, so the two inclusive-maximum types share one test.
                        Case ImportDataField.RangeCheckTypeList.OverToUnder, _
                             ImportDataField.RangeCheckTypeList.UpToUnder
                            '以下まで、に関しては同じ
                            If dVal > dMax Then
                                Return False
                            End If
                        ' With only a maximum, the exclusive-maximum types need the value strictly
                        ' below it: maximum 100 rejects 100.
                        Case ImportDataField.RangeCheckTypeList.OverToDown, _
                             ImportDataField.RangeCheckTypeList.UpToDown
                            '未満まで、に関しては同じ
                            If dVal < dMax Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                End If
            Else
                ' These are string comparisons, not numeric ones, so "9" is greater than "10";
                ' values of equal width, such as fixed-format digit dates, order as expected.
                Dim sMin As String = fldInfo.RangeMinValue
                Dim sMax As String = fldInfo.RangeMaxValue
                Dim sVal As String = src

                ' The same inclusive and exclusive rules as the numeric branch apply here to the
                ' strings.
                If fldInfo.RangeMinValue.Length <> 0 And _
                   fldInfo.RangeMaxValue.Length <> 0 Then
                    '両方に設定がある場合
                    Select Case fldInfo.RangeCheckType
                        Case ImportDataField.RangeCheckTypeList.OverToUnder
                            '以上から、以下まで
                            If sMin <= sVal And sVal <= sMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.OverToDown
                            '以上から、未満まで
                            If sMin <= sVal And sVal < sMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.UpToUnder
                            '超えて、以下まで
                            If sMin < sVal And sVal <= sMax Then
                                'OK
                            Else
                                Return False
                            End If
                        Case ImportDataField.RangeCheckTypeList.UpToDown
                            '超えて、未満まで
                            If sMin < sVal And sVal < sMax Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                ElseIf fldInfo.RangeMinValue.Length <> 0 AndAlso _
                       fldInfo.RangeMaxValue.Length = 0 Then
                    '最小だけある場合
                    Select Case fldInfo.RangeCheckType
                        ' Minimum only: for the inclusive types the value may equal the minimum
                        ' string.
                        Case ImportDataField.RangeCheckTypeList.OverToUnder, _
                             ImportDataField.RangeCheckTypeList.OverToDown
                            '以上から、に関しては同じ
                            If sMin > sVal Then
                                Return False
                            End If
                        ' Minimum only: for the exclusive types the value must sort strictly after
                        ' the minimum string.
                        Case ImportDataField.RangeCheckTypeList.UpToUnder, _
                             ImportDataField.RangeCheckTypeList.UpToDown
                            '超えてから、に関しては同じ
                            If sMin < sVal Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                ElseIf fldInfo.RangeMinValue.Length = 0 AndAlso _
                       fldInfo.RangeMaxValue.Length <> 0 Then
                    '最大だけある場合
                    Select Case fldInfo.RangeCheckType
                        ' Maximum only: for the inclusive types the value may equal the maximum
                        ' string.
                        Case ImportDataField.RangeCheckTypeList.OverToUnder, _
                             ImportDataField.RangeCheckTypeList.UpToUnder
                            '以下まで、に関しては同じ
                            If sVal > sMax Then
                                Return False
                            End If
                        ' Maximum only: for the exclusive types the value must sort strictly
                        ' before the maximum string.
                        Case ImportDataField.RangeCheckTypeList.OverToDown, _
                             ImportDataField.RangeCheckTypeList.UpToDown
                            '未満まで、に関しては同じ
                            If sVal < sMax Then
                                'OK
                            Else
                                Return False
                            End If
                    End Select
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' ListEntityに指定行が含まれているか
        ''' </summary>
        ''' <param name="rowNo">行番号</param>
        Function ContainsRowEntityListForImport(ByVal rowNo As Integer) As Boolean
            ' Turns the 1-based row into an index: with 3 rows, rows 1 to 3 are found while 0 and
            ' 4 are not.
            rowNo -= 1
            If rowNo < 0 OrElse rowNo > _entityListForImport.Count - 1 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' ListEntityに指定行が含まれているか
        ''' </summary>
        ''' <param name="rowNo">行番号</param>
        Function ContainsRowEntityListForEdit(ByVal rowNo As Integer) As Boolean
            ' Same 1-based bounds test as above, against the edit list.
            rowNo -= 1
            If rowNo < 0 OrElse rowNo > _entityListForEdit.Count - 1 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' 指定されたフィールドがエラーかどうか
        ''' </summary>
        Function IsErrorField(ByVal row As Integer, ByVal name As String) As Boolean
            ' Only field-type entries count here; row and table errors never make a field report
            ' an error.
            Dim items = From x In _importErrorList _
                        Where x.ErrorRowNo = row _
                        And x.ErrorFieldKey = name _
                        And x.ErrorType = InputErrorInfoImport.ErrorTypeList.Field
            If items.Count <= 0 Then
                Return False
            End If
            For Each errorItem As InputErrorInfoImport In items
                ' An entry is found only by key, so the answer also depends on its IsError flag.
                If errorItem.IsError Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' 指定行にエラーがあるか
        ''' </summary>
        Function IsErrorRow(ByVal row As Integer) As Boolean
            ' Row is 1-based, and a row that InitRecord never registered makes the list index
            ' throw ArgumentOutOfRangeException.
            Return _isErrorRow(row - 1)
        End Function

        ''' <summary>
        ''' エラーが存在するか
        ''' </summary>
        Function IsError() As Boolean
            ' True when any entry exists, whether field, row or table error, including a table
            ' error with no row at all.
            If _importErrorList.Count = 0 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' エラー情報のコレクションを返す
        ''' </summary>
        Function GetErrorList() As List(Of InputErrorInfoImport)
            If _importErrorList.Count = 0 Then
                ' An empty read still returns a list, never Nothing.
                Return New List(Of InputErrorInfoImport)
            End If
            ' Sorted by row, then error type, then column; table errors carry row
            ' Integer.MaxValue, so they come last. The result is a new list, and the stored order
            ' is unchanged.
            Dim returnList = From x As InputErrorInfoImport In _importErrorList _
                                    Order By x.ErrorRowNo, x.ErrorType, x.ErrorFieldIndex
            Return returnList.ToList
        End Function

        ''' <summary>
        ''' 指定された、行・フィールド番号にエラーメッセージの設定を行います。
        ''' </summary>
        ''' <param name="msg">エラーとするメッセージ</param>
        ''' <param name="colName">エラーとするFieldの番号</param>
        ''' <param name="rowNo">エラーとする行</param>
        Public Sub SetErrorField(ByVal msg As String, ByVal colName As String, ByVal rowNo As Integer)
            ' Flags both entities of the row first; rows outside the lists are ignored there but
            ' still fail below.
            SetErrorEntity(rowNo)
            'Field編集
            Dim errorItem As InputErrorInfoImport
            Dim buf As New System.Text.StringBuilder
            ' With IsAppendErrorFiledName the message starts with the field's display name, for
            ' example "( ViewName ) " before the message.
            If _fieldSettingCtrl.IsAppendErrorFiledName Then
                buf.Append("( ").Append(Me.FieldSetting(colName).ViewName).Append(" ) ")
            End If
            ' In Visual Basic "\n" is the two characters backslash and n, not a line break, so
            ' that literal text is removed from the message.
            buf.Append(msg.Replace("\n", ""))
            ' The same row and field reuse one entry, so several messages for a field collect
            ' under one error item.
            errorItem = InitImportErrorList(rowNo, colName, InputErrorInfoImport.ErrorTypeList.Field)
            errorItem.AddError(buf.ToString(), _fieldSetting(colName).ViewName)
            ' rowNo must be a row already registered by InitRecord; otherwise this index throws.
            Me._isErrorRow(rowNo - 1) = True
        End Sub

        ''' <summary>
        ''' 指定された、行エラーメッセージの設定を行います。
        ''' </summary>
        ''' <param name="msg">エラーとするメッセージ</param>
        ''' <param name="rowNo">エラーとする行</param>
        Public Sub SetErrorRow(ByVal msg As String, ByVal rowNo As Integer)
            ' Flags both entities of the row the same way a field error does.
            SetErrorEntity(rowNo)
            '固定値設定
            Dim errorRowTitle As String = _fieldSettingCtrl.RowErrorTitle
            Dim errorItem As InputErrorInfoImport
            Dim buf As New System.Text.StringBuilder
            If _fieldSettingCtrl.IsAppendErrorFiledName Then
                ' The row error title takes the place of a field name in the optional prefix.
                buf.Append("( ").Append(errorRowTitle).Append(" ) ")
            End If
            buf.Append(msg.Replace("\n", ""))
            ' Row errors are not merged: each call adds a new entry with an empty field key.
            errorItem = InitImportErrorList(rowNo, "", InputErrorInfoImport.ErrorTypeList.Row)
            errorItem.AddError(buf.ToString(), errorRowTitle, InputErrorInfoImport.ErrorTypeList.Row)
            ' rowNo must be a registered row, as for field errors.
            Me._isErrorRow(rowNo - 1) = True
        End Sub

        ''' <summary>
        ''' 指定された、テーブルエラーメッセージの設定を行います。
        ''' </summary>
        ''' <param name="msg">エラーとするメッセージ</param>
        Public Sub SetErrorTable(ByVal msg As String)
            '固定値設定
            Dim errorTableTitle As String = _fieldSettingCtrl.TableErrorTitle
            Dim errorItem As InputErrorInfoImport
            Dim buf As New System.Text.StringBuilder
            If _fieldSettingCtrl.IsAppendErrorFiledName Then
                buf.Append("( ").Append(errorTableTitle).Append(" ) ")
            End If
            buf.Append(msg.Replace("\n", ""))
            ' Table errors are stored under row Integer.MaxValue and change neither the entities
            ' nor the per-row error flags.
            errorItem = InitImportErrorList(Integer.MaxValue, "", InputErrorInfoImport.ErrorTypeList.Table)
            errorItem.AddError(buf.ToString(), errorTableTitle, InputErrorInfoImport.ErrorTypeList.Table)
        End Sub

        ''' <summary>引数で受け取ったレコード番号のエンティティにエラーを設定する</summary>
        ''' <param name="rowNo">レコード番号</param>
        Private Sub SetErrorEntity(ByVal rowNo As Integer)
            ' Only rows 1 to the import list's count are flagged, so a row outside the lists
            ' touches no entity.
            If 1 <= rowNo AndAlso rowNo <= _entityListForImport.Count Then
                For Each [Entity] As readEntity In GetEntityList(rowNo)
                    ' The import entity and the edit entity of the row both get IsErrorRow set.
                    [Entity].IsErrorRow = True
                Next
            End If
        End Sub

        ''' <summary>
        ''' FieldのErrorリストを初期化します。
        ''' </summary>
        Private Function InitImportErrorList(ByVal rowNo As Integer, ByVal colName As String, ByVal eType As InputErrorInfoImport.ErrorTypeList) As InputErrorInfoImport
            ' Only field errors are merged into an existing entry for the same row and key; row
            ' and table errors always get a new entry.
            If eType = InputErrorInfoImport.ErrorTypeList.Field Then
                Dim chkList = From x As InputErrorInfoImport In _importErrorList _
                                Where x.ErrorRowNo = rowNo _
                                And x.ErrorFieldKey = colName _
                                And x.ErrorType = eType
                If chkList.Count >= 1 Then
                    Return chkList.First()
                End If
            End If
            Dim workImportErrorList As New InputErrorInfoImport
            ' The sequence starts at 1 and follows insertion order: the third entry added gets 3.
            workImportErrorList.ErrorSeq = _importErrorList.Count + 1
            workImportErrorList.ErrorRowNo = rowNo
            workImportErrorList.ErrorFieldKey = colName
            ' Entries that are not field errors keep Int32.MaxValue as their column position.
            workImportErrorList.ErrorFieldIndex = Int32.MaxValue
            workImportErrorList.ErrorType = eType
            If eType = InputErrorInfoImport.ErrorTypeList.Field Then
                ' Field errors take the field's column position, so GetErrorList lists them in
                ' file column order within a row.
                workImportErrorList.ErrorFieldIndex = FieldSetting(colName).ColIndex
            End If
            _importErrorList.Add(workImportErrorList)

            Return workImportErrorList
        End Function

        ''' <summary>
        ''' トリム処理を行います。
        ''' </summary>
        ''' <param name="iValue">連番プロパティにセットする項目</param>
        ''' <param name="eValue">編集プロパティにセットする項目</param>
        Protected Sub FieldTrim(ByRef iValue As String, ByRef eValue As String, ByVal fldInfo As ImportDataField)
            'フォーム全体
            Me.FieldTrim(Me.FieldSettingCtrl.FieldsTrim, iValue, eValue)
            'フィールド単位
            Me.FieldTrim(fldInfo.FieldTrim, iValue, eValue)
        End Sub

        ''' <summary>
        ''' トリム処理を行います。
        ''' </summary>
        ''' <param name="trimType">トリムの対象</param>
        ''' <param name="iValue">連番プロパティにセットする項目</param>
        ''' <param name="eValue">編集プロパティにセットする項目</param>
        Protected Sub FieldTrim(ByVal trimType As ImportDataSetting.FieldTrimType, ByRef iValue As String, ByRef eValue As String)
            ' The Trim variants act on both values; the EditTrim variants change only the edit
            ' value and leave the as-read value untouched.
            Select Case trimType
                Case ImportDataSetting.FieldTrimType.None
                    'Nop
                Case ImportDataSetting.FieldTrimType.AllTrimEntity
                    iValue = iValue.Trim(" ").Trim("　")
                    eValue = eValue.Trim(" ").Trim("　")
                Case ImportDataSetting.FieldTrimType.AllTrimStartEntity
                    iValue = iValue.TrimStart(" ").TrimStart("　")
                    eValue = eValue.TrimStart(" ").TrimStart("　")
                Case ImportDataSetting.FieldTrimType.AllTrimEndEntity
                    iValue = iValue.TrimEnd(" ").TrimEnd("　")
                    eValue = eValue.TrimEnd(" ").TrimEnd("　")
                Case ImportDataSetting.FieldTrimType.EditTrimEntityOnly
                    ' Only the edit value is trimmed, so the as-read value keeps its spaces.
                    eValue = eValue.Trim(" ").Trim("　")
                Case ImportDataSetting.FieldTrimType.EditTrimStartEntityOnly
                    eValue = eValue.TrimStart(" ").TrimStart("　")
                Case ImportDataSetting.FieldTrimType.EditTrimEndEntityOnly
                    eValue = eValue.TrimEnd(" ").TrimEnd("　")
            End Select
        End Sub

#Region " IDisposable Support "

        ''' <summary>
        ''' Disposeメソッドのオーバーライドです。
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' After Dispose the lists and settings are Nothing, so any member that reads them
            ' throws NullReferenceException.
            Me._fieldSetting = Nothing
            Me._fieldSettingCtrl = Nothing
            Me._entityListForImport = Nothing
            Me._entityListForEdit = Nothing
            Me._importErrorList = Nothing
        End Sub

#End Region

#Region "共有関数"

        ''' <summary>
        ''' 行に応じたList(Of readEntity)を返す
        ''' </summary>
        ''' <param name="rowNo">行番号</param>
        Private Function GetEntityList(ByVal rowNo As Integer) As List(Of readEntity)
            ' The import entity comes first and the edit entity second; rowNo must be within both
            ' lists.
            Dim result As New List(Of readEntity)
            result.Add(_entityListForImport.Item(rowNo - 1))
            result.Add(_entityListForEdit.Item(rowNo - 1))
            Return result
        End Function

#End Region

    End Class
End Namespace
