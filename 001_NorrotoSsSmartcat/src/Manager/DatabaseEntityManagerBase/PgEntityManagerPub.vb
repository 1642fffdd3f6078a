' Wraps a PostgreSQL manager with a set of one-off queries and commands against the
' general-purpose master table (m_hanyo_m), the label-issue log, the office table and named
' sequences. Each method either builds SQL with SqlBuilder or takes caller SQL, runs it through
' MyDatabase, and reads results through a DataReaderPostgres that a Using block disposes.
' GetRowSql relies on GetNextSequence to number the master rows it copies, and OutputCsvBySql
' streams any query straight to a file. The database manager comes from the shared information
' object or from the caller, and Dispose releases it.
Imports Norroto.Ss.Smartcat.DataAccess
Imports ZenneNo
Imports ZenneNo.DataAccess
Imports QuaveTor
Imports Norroto.Ss.Smartcat.MyApplication
Imports Norroto.Ss.Smartcat.Errors.ExceptionHandlerEx
Imports Norroto.Ss.Smartcat.Define
Imports Norroto.Ss.Smartcat.Utility
Imports Norroto.Ss.Smartcat.Entity.DatabaseEntity

Namespace Manager.DatabaseEntityManagerBase

    ''' <summary>
    ''' Holds no state besides the two references set at construction, so one instance can run its
    ''' methods repeatedly and in any order until Dispose.
    ''' </summary>
    Public Class PgEntityManagerPub
        Implements IDisposable
        '============================================================================================================================================
        ' Attribute
        '============================================================================================================================================
        Private _sharedInfo As SharedInformation
        ''' <summary>
        ''' Every query in this class goes through this manager; after Dispose it is Nothing, and a
        ''' later method call fails on the Nothing reference.
        ''' </summary>
        Private _myDatabase As MyPostgresManager

        '============================================================================================================================================
        ' Constructor
        '============================================================================================================================================
        Public Sub New(sInfo As SharedInformation)
            Me._sharedInfo = sInfo
            ' Shares the very object held in sInfo.MyPostgres, so this instance and anything else
            ' reading that property work on the same database manager.
            Me._myDatabase = sInfo.MyPostgres
        End Sub

        ''' <summary>
        ''' Uses db instead of sInfo.MyPostgres; sInfo is still kept for the SharedInfo property.
        ''' </summary>
        Public Sub New(sInfo As SharedInformation, db As MyPostgresManager)
            Me._sharedInfo = sInfo
            Me._myDatabase = db
        End Sub

        '============================================================================================================================================
        ' Property
        '============================================================================================================================================
        Public ReadOnly Property SharedInfo() As SharedInformation
            Get
                Return Me._sharedInfo
            End Get
        End Property

        Public ReadOnly Property MyDatabase() As MyPostgresManager
            Get
                Return Me._myDatabase
            End Get
        End Property

        '============================================================================================================================================
        ' Method
        '============================================================================================================================================
        '------------------------------------------------------------------------------------------------------------
        ' Dispose
        '------------------------------------------------------------------------------------------------------------
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only the reference is dropped; the shared information object itself is not released
            ' here.
            Me._sharedInfo = Nothing
            If Me._myDatabase IsNot Nothing Then
                ' Releases the database manager. With the one-argument constructor this is the
                ' same object as sInfo.MyPostgres, so the shared manager is released too. Setting
                ' the field to Nothing makes a second Dispose skip this step.
                Me._myDatabase.Disposable()
                Me._myDatabase = Nothing
            End If
        End Sub

        '------------------------------------------------------------------------------------------------------------
        ' 環境によるB2のURLを設定する
        '------------------------------------------------------------------------------------------------------------
        Public Sub UpdateB2URL()
            ' Points the B2_URL row of m_hanyo_m at one fixed service address. The log lines and
            ' the SQL value have no condition around them, so every call writes the same value.
            Dim sql As New SqlBuilder
            sql.AddSqlLine("UPDATE M_HANYO_M SET")

            LogMessageUtility.InfoMessage("RELEASE MODEで動いています。", False)
            LogMessageUtility.InfoMessage("設定値: https://b2.kuronekoyamato.co.jp/b2pro/ClientService", False)
            sql.AddSqlLine("NAIYO1_CHAR = 'https://b2.kuronekoyamato.co.jp/b2pro/ClientService'")

            sql.AddSqlLine(" WHERE HANYO_CODE = 'B2_URL'")

            ' Any CRLF line breaks in the built SQL are replaced with spaces, so the statement
            ' reaches the server as a single line.
            Me.MyDatabase.ExecuteNonQuery(sql.ToSql.Replace(vbCrLf, " "), EnumType.DbExecuteMode.DatabaseReturn)
        End Sub

        '------------------------------------------------------------------------------------------------------------
        ' 集約出荷＿クロネコヤマト出荷日で使用する
        '------------------------------------------------------------------------------------------------------------
        Public Function GetHakoDate() As String
            Dim sql As New SqlBuilder
            ' Sorting by date and then time, both descending, and taking one row from offset 0
            ' gives the date of the most recent label issue; when two rows share a date, the later
            ' time decides.
            sql.AddSqlLine("select okurijo_hako_date")
            sql.AddSqlLine("from l_okurijo_hako")
            sql.AddSqlLine("order by okurijo_hako_date desc,okurijo_hako_time desc")
            sql.AddSqlLine("offset 0")
            sql.AddSqlLine("limit 1")

            Me.MyDatabase.AddBindInfo(sql)

            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql.ToSql(), EnumType.DbExecuteMode.HasReturn)
                ' An empty log table gives String.Empty rather than Nothing.
                If rowReader.HasRows = False Then
                    Return String.Empty
                End If
                rowReader.Read()

                ' Only the date column is returned; the time used for ordering is not.
                Return rowReader.ItemStr("okurijo_hako_date")
            End Using
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' 汎用データの更新等に使用する
        '------------------------------------------------------------------------------------------------------------
        Public Function HasRowBySql(sql As String) As Boolean
            ' Runs caller-supplied SQL unchanged and reports only whether it produced at least one
            ' row; no row is read.
            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql, EnumType.DbExecuteMode.DatabaseReturn)
                If rowReader.HasRows Then
                    Return True
                End If
                Return False
            End Using
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' 汎用データの更新等に使用する
        '------------------------------------------------------------------------------------------------------------
        Public Function GetRowSql(sql As String, strMstDataStatKbn As String, ByRef lhanyoMList As List(Of LHanyoMDbEntity)) As Boolean

            Dim andSql As New SqlBuilder
            Me.MyDatabase.AddBindInfo(andSql)
            ' The caller's SQL must return, by name, every column read below: ADD_DATE_TIME,
            ' HANYO_CODE, HANYO_KEY and the KEY and NAIYO columns.
            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql, EnumType.DbExecuteMode.HasReturn)
                ' With no rows the method returns False at once, leaving lhanyoMList as it was
                ' passed in and drawing no sequence numbers.
                If rowReader.HasRows Then
                    Dim li As LHanyoMDbEntity
                    While (rowReader.Read)

                        li = New LHanyoMDbEntity()

                        With rowReader
                            ' Each row becomes an update record. The sequence starts at "0" as a
                            ' placeholder until it is numbered after the loop. MstUpdKbn is fixed
                            ' at "1" and the status comes from strMstDataStatKbn. UpdDateTime is
                            ' stamped with local time as yyyy/MM/dd HH:mm:ss, while AddDateTime
                            ' keeps the row's original value.
                            li.MHanyoMUpdSeqToString = "0"
                            li.MstUpdKbn = "1"
                            li.MstDataStatKbn = strMstDataStatKbn
                            li.AddDateTime = .Item("ADD_DATE_TIME").ToString
                            li.UpdDateTime = Now.ToString("yyyy/MM/dd HH:mm:ss")
                            li.HanyoCode = .Item("HANYO_CODE").ToString
                            li.HanyoKeyToString = .Item("HANYO_KEY").ToString
                            li.Key1Char = .Item("KEY1_CHAR").ToString
                            li.Key2Char = .Item("KEY2_CHAR").ToString
                            li.Key3Char = .Item("KEY3_CHAR").ToString


                            ' Numeric and float columns go in through the ...ToString setters, so
                            ' the entity receives each value as text.
                            li.Key1NumberToString = .Item("KEY1_NUMBER").ToString
                            li.Key2NumberToString = .Item("KEY2_NUMBER").ToString
                            li.Key3NumberToString = .Item("KEY3_NUMBER").ToString


                            li.Naiyo1Char = .Item("NAIYO1_CHAR").ToString
                            li.Naiyo2Char = .Item("NAIYO2_CHAR").ToString
                            li.Naiyo3Char = .Item("NAIYO3_CHAR").ToString
                            li.Naiyo4Char = .Item("NAIYO4_CHAR").ToString
                            li.Naiyo5Char = .Item("NAIYO5_CHAR").ToString

                            li.Naiyo1NumberToString = .Item("NAIYO1_NUMBER").ToString
                            li.Naiyo2NumberToString = .Item("NAIYO2_NUMBER").ToString
                            li.Naiyo3NumberToString = .Item("NAIYO3_NUMBER").ToString
                            li.Naiyo4NumberToString = .Item("NAIYO4_NUMBER").ToString
                            li.Naiyo5NumberToString = .Item("NAIYO5_NUMBER").ToString

                            li.Naiyo1FloatToString = .Item("NAIYO1_FLOAT").ToString
                            li.Naiyo2FloatToString = .Item("NAIYO2_FLOAT").ToString
                            li.Naiyo3FloatToString = .Item("NAIYO3_FLOAT").ToString
                            li.Naiyo4FloatToString = .Item("NAIYO4_FLOAT").ToString
                            li.Naiyo5FloatToString = .Item("NAIYO5_FLOAT").ToString

                            li.Naiyo1Kbn = .Item("NAIYO1_KBN").ToString
                            li.Naiyo2Kbn = .Item("NAIYO2_KBN").ToString
                            li.Naiyo3Kbn = .Item("NAIYO3_KBN").ToString
                            li.Naiyo4Kbn = .Item("NAIYO4_KBN").ToString
                            li.Naiyo5Kbn = .Item("NAIYO5_KBN").ToString

                        End With

                        ' Rows are appended, so any items the caller already placed in lhanyoMList
                        ' stay ahead of them.
                        lhanyoMList.Add(li)
                    End While
                Else
                    '本体作業なし
                    Return False
                End If
            End Using


            ' Numbering runs after the Using block, so each nextval query starts only after the
            ' row reader has been disposed. It covers the whole list, including items that were in
            ' it before this call, and draws one value of M_HANYO_M_UPD_SEQ per item. For example,
            ' with three items, a sequence last at 10 and an increment of 1, the items get 11, 12
            ' and 13.
            For Each rowItem As LHanyoMDbEntity In lhanyoMList
                ' 汎用マスタ更新Seq採番
                rowItem.MHanyoMUpdSeqToString = Me.GetNextSequence("M_HANYO_M_UPD_SEQ").ToString

            Next

            ' True means at least one row was read from sql and every item in the list now carries
            ' a fresh sequence value.
            Return True
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' 汎用データの更新等に使用する
        '------------------------------------------------------------------------------------------------------------
        Public Sub ExecuteSql(sql As String)
            ' Executes caller-supplied SQL without reading results; the text is sent unchanged, so
            ' any quoting of values is up to the caller.
            Me.MyDatabase.ExecuteNonQuery(sql, EnumType.DbExecuteMode.DatabaseReturn)
        End Sub

        '------------------------------------------------------------------------------------------------------------
        ' m_eigyoshoから更新日付を取得する
        '------------------------------------------------------------------------------------------------------------
        Public Function GetAcceptDate() As String
            ' 最新レコードを取得
            Dim sql As New SqlBuilder
            ' DISTINCT collapses repeated dates and the query has no ORDER BY, so when offices
            ' hold different accept_date values, the result is whichever row the server returns
            ' first.
            sql.AddSqlLine("SELECT distinct accept_date")
            sql.AddSqlLine("  FROM m_eigyosho")

            Me.MyDatabase.AddBindInfo(sql)

            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql.ToSql(), EnumType.DbExecuteMode.HasReturn)
                If rowReader.HasRows = False Then
                    Return String.Empty
                End If
                rowReader.Read()

                ' Only the first row is read; an empty table gives String.Empty.
                Return rowReader.ItemStr("accept_date")
            End Using
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' SEQの次の値を取得。更新値取得も兼ねている
        '------------------------------------------------------------------------------------------------------------
        Public Function GetNextSequence(seqName As String) As Integer
            Dim sql As New SqlBuilder
            ' The name is embedded as a string literal with its single quotes doubled, so a'b
            ' becomes 'a''b'; Nothing is treated as an empty name. nextval advances the sequence
            ' on every call.
            sql.AddSqlLine("SELECT nextval('" + If(seqName, "").Replace("'", "''") + "') AS VAL")
            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql.ToSql(), EnumType.DbExecuteMode.DatabaseReturn)
                If rowReader.HasRows Then
                    rowReader.Read()
                    Return rowReader.ItemInt("VAL")
                End If
            End Using
            ' Reached only when the SELECT returns no row; the result is then 0.
            Return 0
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' MAX（汎用キー）取得。NULLの場合0を返す
        '------------------------------------------------------------------------------------------------------------
        Public Function GetMaxHanyoKey(strHanyoCode As String) As String
            ' Returns the largest hanyo_key under strHanyoCode as text, or "0" when no key
            ' exists for it.
            Dim KEY As String = "0"     ' 返却キー

            ' 最新レコードを取得
            Dim sql As New SqlBuilder
            sql.AddSqlLine("SELECT max(hanyo_key) as maxKey")
            sql.AddSqlLine("  FROM m_hanyo_m")
            ' hanyo_code is inlined with its single quotes doubled, so O'K becomes 'O''K'; Nothing
            ' is matched as an empty code.
            sql.AddSqlLine(" WHERE hanyo_code = '" + If(strHanyoCode, "").Replace("'", "''") + "'")

            Me.MyDatabase.AddBindInfo(sql)

            Using rowReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql.ToSql(), EnumType.DbExecuteMode.HasReturn)
                ' MAX is an aggregate, so the query returns one row even when no key matches; this
                ' branch only covers the case where no row comes back at all.
                If rowReader.HasRows = False Then
                    Return KEY
                End If
                rowReader.Read()

                KEY = rowReader.ItemStr("maxKey")
                ' When no rows match, MAX yields NULL; if the value read for it is null or empty,
                ' it is mapped to "0".
                If String.IsNullOrEmpty(KEY) Then
                    KEY = "0"
                End If
            End Using

            Return KEY
        End Function

        '------------------------------------------------------------------------------------------------------------
        ' データ取得CSV出力
        '------------------------------------------------------------------------------------------------------------
        Public Sub OutputCsvBySql(path As String, sql As String)
            ' Streams the rows of caller-supplied SQL to a CSV file at path. The writer is opened
            ' before the row check, so an empty result still opens the file and writes no records.
            Using dataReader As DataReaderPostgres = Me.MyDatabase.ExecuteReader(sql, EnumType.DbExecuteMode.DatabaseReturn)
                Using csvWriter As New ZenneNo.IO.ExportCsvWriter
                    ' IsEncircle is set to False before Open, so every field is written under that
                    ' setting.
                    csvWriter.IsEncircle = False
                    csvWriter.Open(path, False)
                    If dataReader.HasRows Then
                        While (dataReader.Read())
                            ' Columns are written by ordinal from 0 to FieldCount - 1, so the CSV
                            ' column order follows the SELECT list. No header row is written, and
                            ' WriteFieldEnd closes each record.
                            For i = 0 To dataReader.FieldCount - 1
                                csvWriter.WriteFieldAppend(dataReader.ItemStr(i))
                            Next
                            csvWriter.WriteFieldEnd()
                        End While
                    End If
                End Using
            End Using
        End Sub

    End Class

End Namespace
