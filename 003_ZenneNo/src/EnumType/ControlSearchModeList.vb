Namespace EnumType
    ''' <summary>検索操作で開く画面・ダイアログを表します。</summary>
    Public Enum ControlSearchModeList
        ''' <summary>検索を行いません。</summary>
        None
        ''' <summary>簡易検索画面を開きます。</summary>
        EasySearch
        ''' <summary>UserControlSearchイベントを発生させます。</summary>
        UserSearch
        ''' <summary>カレンダーを開きます。</summary>
        CalendarSearch
        ''' <summary>ファイルを開くダイアログ（すべてのファイル）</summary>
        OpenFileSearchForAll
        ''' <summary>ファイルを開くダイアログ（CSVファイル）</summary>
        OpenFileSearchForCsv
        ''' <summary>ファイルを開くダイアログ（テキストファイル）</summary>
        OpenFileSearchForTxt
        ''' <summary>ファイルを開くダイアログ（ControlSearchingで渡された設定）</summary>
        OpenFileSearchForOrg
        ''' <summary>名前を付けて保存ダイアログ（すべてのファイル）</summary>
        SaveFileSearchForAll
        ''' <summary>名前を付けて保存ダイアログ（CSVファイル）</summary>
        SaveFileSearchForCsv
        ''' <summary>名前を付けて保存ダイアログ（テキストファイル）</summary>
        SaveFileSearchForTxt
        ''' <summary>名前を付けて保存ダイアログ（ControlSearchingで渡された設定）</summary>
        SaveFileSearchForOrg
        ''' <summary>フォルダ選択ダイアログ（読込用）</summary>
        FolderBrowserSearchForRaed
        ''' <summary>フォルダ選択ダイアログ（書込用）</summary>
        FolderBrowserSearchForWrite
        ''' <summary>フォルダ選択ダイアログ（ControlSearchingで渡された設定）</summary>
        FolderBrowserSearchForOrg
    End Enum
End Namespace
