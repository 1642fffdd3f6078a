Namespace EnumType
    ''' <summary>入力コントロールのエラーチェックを行う契機を表します。</summary>
    Public Enum ControlErrorCheckMode
        ''' <summary>自動チェックとユーザー呼び出しの両方でチェックします。</summary>
        AllCheck
        ''' <summary>チェックを行いません。</summary>
        NoCheck
        ''' <summary>ErrorCheckが呼ばれた時のみチェックします。</summary>
        UserCallOnly
    End Enum
End Namespace
