' Reads and updates Oracle tables through a MyOracleManager and exports query results to CSV.
' Callers build it from shared information or pass in a manager, call its methods, then dispose
' it, which also disposes that manager. Each lookup builds SQL with SqlBuilder and reads through a
' Using-scoped reader. It returns an empty string or False when no row comes back. GetRowSql maps
' each row of a caller's query into an LHanyoMDbEntity, numbering rows from a counter that
' GetNextSequence seeds once per instance and that then advances in memory.
Imports Norroto.Ss.Smartcat.DataAccess
Imports Norroto.Ss.Smartcat.Entity.DatabaseEntity
Imports ZenneNo.DataAccess
Imports DorriNix
Imports ZenneNo.IO
Imports ZenneNo.EnumType
Namespace Manager.DatabaseEntityManagerBase
    Public Class OraEntityManagerPub : Implements IDisposable
        ''' <summary>
        ''' Dispose sets both fields to Nothing, so any method that goes through MyDatabase fails
        ''' after disposal.
        ''' </summary>
        Private _sharedInfo As MyApplication.SharedInformation
        Private _myDatabase As MyOracleManager

        ''' <summary>
        ''' Sequence counter for GetRowSql, where -1 means it has not yet been read from the
        ''' database. After the first read it only advances in memory for the life of the instance.
        ''' </summary>
        Private _lngSeq As Long = -1

        ''' <summary>
        ''' Takes the Oracle manager held by the shared information, so Dispose on this object also
        ''' calls Disposable on that shared manager.
        ''' </summary>
        Public Sub New(ByVal sInfo As MyApplication.SharedInformation)
            _sharedInfo = sInfo
            _myDatabase = sInfo.MyOracle
        End Sub

        ''' <summary>
        ''' Lets the caller supply the manager, which Dispose still disposes.
        ''' </summary>
        Public Sub New(ByVal sInfo As MyApplication.SharedInformation, ByVal db As MyOracleManager)
            _sharedInfo = sInfo
            _myDatabase = db
        End Sub

        Public ReadOnly Property SharedInfo As MyApplication.SharedInformation
            Get
                Return _sharedInfo
            End Get
        End Property

        Public ReadOnly Property MyDatabase As MyOracleManager
            Get
                Return _myDatabase
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _sharedInfo = Nothing

            If _myDatabase IsNot Nothing Then
                _myDatabase.Disposable()
                _myDatabase = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Sets NAIYO1_CHAR to a fixed value on every M_HANYO_M row whose HANYO_CODE is B2_URL;
        ''' with no matching row nothing changes.
        ''' </summary>
        Public Sub UpdateB2URL()
            Dim EstCmd As New SqlBuilder
            EstCmd.AddSqlLine("UPDATE M_HANYO_M SET")
            EstCmd.AddSqlLine("NAIYO1_CHAR = 'https://b2.kuronekoyamato.co.jp/b2pro/ClientService'")
            EstCmd.AddSqlLine(" WHERE HANYO_CODE = 'B2_URL'")

            ' Line breaks are replaced with spaces so the statement is sent as one line, and
            ' Normal mode runs it without bind information.
            MyDatabase.ExecuteNonQuery(EstCmd.ToSql().Replace(vbCrLf, " "), DbExecuteMode.Normal)
        End Sub

        ''' <summary>
        ''' Returns the OKURIJO_HAKO_DATE of the newest L_OKURIJO_HAKO row, ordered by date and then
        ''' by time, or an empty string when the table has no rows.
        ''' </summary>
        Public Function GetHakoDate() As String
            Dim cmd As New SqlBuilder
            cmd.AddSqlLine("SELECT OKURIJO_HAKO_DATE")
            cmd.AddSqlLine("FROM (")
            cmd.AddSqlLine("    SELECT OKURIJO_HAKO_DATE")
            cmd.AddSqlLine("    FROM L_OKURIJO_HAKO")
            cmd.AddSqlLine("    ORDER BY OKURIJO_HAKO_DATE DESC,OKURIJO_HAKO_TIME DESC")
            cmd.AddSqlLine(")")
            ' ROWNUM is filtered outside the subquery because Oracle assigns it before ORDER BY at
            ' the same level, so filtering inside would not pick the newest row.
            cmd.AddSqlLine("WHERE ROWNUM <= 1")
            MyDatabase.AddBindInfo(cmd)

            Using readers As DataReaderOracle = MyDatabase.ExecuteReader(cmd.ToSql, DbExecuteMode.Bind)
                If readers.HasRows() = False Then
                    Return String.Empty
                Else
                    readers.Read()
                    Return readers.ItemStr("OKURIJO_HAKO_DATE")
                End If
            End Using
        End Function

        ''' <summary>
        ''' 存在チェック
        ''' </summary>
        ''' <param name="sql">チェックSQL</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function HasRowBySql(ByVal sql As String) As Boolean
            ' True when the caller's SQL returns at least one row. No row is read, and the SQL
            ' runs without bind information.
            Using readers As DataReaderOracle = MyDatabase.ExecuteReader(sql, DbExecuteMode.Normal)
                If readers.HasRows = False Then
                    Return False
                Else
                    Return True
                End If
            End Using
        End Function

        ''' <summary>
        ''' データ抽出
        ''' </summary>
        ''' <param name="sql">チェックSQL</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetRowSql(ByVal sql As String, ByVal strMstDataStatKbn As String, ByRef lhanyoMList As List(Of LHanyoMDbEntity)) As Boolean
            ' Appends one entity per row of sql to lhanyoMList, which is never cleared, and
            ' returns True. With no rows the list is left alone and False is returned. The query
            ' must supply every column name read below.
            Dim cmd As New SqlBuilder

            MyDatabase.AddBindInfo(cmd)

            Using readers As DataReaderOracle = MyDatabase.ExecuteReader(sql, DbExecuteMode.Bind)
                If readers.HasRows = True Then
                    While readers.Read()
                        Dim lhanyoM As New LHanyoMDbEntity

                        ' Besides the sequence, MstUpdKbn is always "1", MstDataStatKbn comes from
                        ' the argument and UpdDateTime is the current local time. Every other
                        ' field is copied as text from the column of the same name.
                        With readers
                            'シーケンス
                            If _lngSeq < 0 Then
                                ' The first row this instance handles takes GetNextSequence, for
                                ' example 42 when the largest M_HANYO_M_UPD_SEQ in L_HANYO_M is
                                ' 41. Each later row, in this call or a later one, takes the
                                ' previous value plus one, giving 43, 44 and so on.
                                _lngSeq = GetNextSequence()
                                lhanyoM.MHanyoMUpdSeqToString = _lngSeq.ToString
                            Else
                                _lngSeq = _lngSeq + 1
                                lhanyoM.MHanyoMUpdSeqToString = _lngSeq.ToString
                            End If
                            'レコード区分
                            lhanyoM.MstUpdKbn = "1"
                            'マスタデータ状態区分
                            lhanyoM.MstDataStatKbn = strMstDataStatKbn
                            '追加日時
                            lhanyoM.AddDateTime = .Item("ADD_DATE_TIME").ToString
                            '更新日時
                            lhanyoM.UpdDateTime = Now.ToString("yyyy/MM/dd HH:mm:ss")
                            '汎用コード
                            lhanyoM.HanyoCode = .Item("HANYO_CODE").ToString
                            '汎用キー
                            lhanyoM.HanyoKeyToString = .Item("HANYO_KEY").ToString
                            'キー１(CHAR)
                            lhanyoM.Key1Char = .Item("KEY1_CHAR").ToString
                            'キー２(CHAR)
                            lhanyoM.Key2Char = .Item("KEY2_CHAR").ToString
                            'キー３(CHAR)
                            lhanyoM.Key3Char = .Item("KEY3_CHAR").ToString
                            'キー１(NUMBER)
                            lhanyoM.Key1NumberToString = .Item("KEY1_NUMBER").ToString
                            'キー２(NUMBER)
                            lhanyoM.Key2NumberToString = .Item("KEY2_NUMBER").ToString
                            'キー３(NUMBER)
                            lhanyoM.Key3NumberToString = .Item("KEY3_NUMBER").ToString
                            '内容１(CHAR)
                            lhanyoM.Naiyo1Char = .Item("NAIYO1_CHAR").ToString
                            '内容２(CHAR)
                            lhanyoM.Naiyo2Char = .Item("NAIYO2_CHAR").ToString
                            '内容３(CHAR)
                            lhanyoM.Naiyo3Char = .Item("NAIYO3_CHAR").ToString
                            '内容４(CHAR)
                            lhanyoM.Naiyo4Char = .Item("NAIYO4_CHAR").ToString
                            '内容５(CHAR)
                            lhanyoM.Naiyo5Char = .Item("NAIYO5_CHAR").ToString
                            '内容１(NUMBER)
                            lhanyoM.Naiyo1NumberToString = .Item("NAIYO1_NUMBER").ToString
                            '内容２(NUMBER)
                            lhanyoM.Naiyo2NumberToString = .Item("NAIYO2_NUMBER").ToString
                            '内容３(NUMBER)
                            lhanyoM.Naiyo3NumberToString = .Item("NAIYO3_NUMBER").ToString
                            '内容４(NUMBER)
                            lhanyoM.Naiyo4NumberToString = .Item("NAIYO4_NUMBER").ToString
                            '内容５(NUMBER)
                            lhanyoM.Naiyo5NumberToString = .Item("NAIYO5_NUMBER").ToString
                            '内容１(FLAOT)
                            lhanyoM.Naiyo1FloatToString = .Item("NAIYO1_FLOAT").ToString
                            '内容２(FLAOT)
                            lhanyoM.Naiyo2FloatToString = .Item("NAIYO2_FLOAT").ToString
                            '内容３(FLAOT)
                            lhanyoM.Naiyo3FloatToString = .Item("NAIYO3_FLOAT").ToString
                            '内容４(FLAOT)
                            lhanyoM.Naiyo4FloatToString = .Item("NAIYO4_FLOAT").ToString
                            '内容５(FLAOT)
                            lhanyoM.Naiyo5FloatToString = .Item("NAIYO5_FLOAT").ToString
                            '内容区分１
                            lhanyoM.Naiyo1Kbn = .Item("NAIYO1_KBN").ToString
                            '内容区分２
                            lhanyoM.Naiyo2Kbn = .Item("NAIYO2_KBN").ToString
                            '内容区分３
                            lhanyoM.Naiyo3Kbn = .Item("NAIYO3_KBN").ToString
                            '内容区分４
                            lhanyoM.Naiyo4Kbn = .Item("NAIYO4_KBN").ToString
                            '内容区分５
                            lhanyoM.Naiyo5Kbn = .Item("NAIYO5_KBN").ToString
                        End With

                        lhanyoMList.Add(lhanyoM)
                    End While

                    Return True
                End If
            End Using

            Return False
        End Function

        '''  <summary>
        ''' SQL実行
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Public Overloads Sub ExecuteSql(ByVal sql As String)
            ' Runs the caller's statement as a non-query without bind information, and the
            ' affected row count is not returned.
            MyDatabase.ExecuteNonQuery(sql, DbExecuteMode.Normal)
        End Sub


        ''' <summary>
        ''' Returns one accept_date from m_eigyosho, or an empty string if the table has no rows.
        ''' When rows hold different dates, only the first value the reader yields is used, since
        ''' the query sets no order.
        ''' </summary>
        Public Function GetAcceptDate() As String
            Dim cmd As New SqlBuilder
            cmd.AddSqlLine("SELECT distinct accept_date")
            cmd.AddSqlLine("  FROM m_eigyosho")
            MyDatabase.AddBindInfo(cmd)

            Using readers As DataReaderOracle = MyDatabase.ExecuteReader(cmd.ToSql, DbExecuteMode.Bind)
                If readers.HasRows() = False Then
                    Return String.Empty
                Else
                    readers.Read()
                    Return readers.ItemStr("accept_date")
                End If
            End Using
        End Function

        ''' <summary>
        ''' Returns one more than the largest M_HANYO_M_UPD_SEQ in L_HANYO_M. An empty table gives
        ''' 1, because NVL turns the null MAX into 0.
        ''' </summary>
        Public Function GetNextSequence() As Integer

            Dim cmd As New SqlBuilder

            With cmd
                .AddSqlLine("SELECT ")
                .AddSqlLine("     NVL(MAX(M_HANYO_M_UPD_SEQ), 0) + 1 AS VAL  ")
                .AddSqlLine("FROM ")
                .AddSqlLine("     L_HANYO_M  ")
            End With

            ' An aggregate without GROUP BY yields one row even on an empty table, so the HasRows
            ' branch supplies the result.
            Using readers As DataReaderOracle = MyDatabase.ExecuteReader(cmd.ToSql(), DbExecuteMode.Normal)
                If readers.HasRows = True Then
                    readers.Read()
                    Return readers.ItemInt("VAL")
                End If
            End Using
        End Function


        ''' <summary>
        ''' CSV出力
        ''' </summary>
        ''' <param name="path"></param>
        ''' <param name="tableName"></param>
        ''' <remarks></remarks>
        Public Sub OutputCsvByTableName(ByVal path As String, ByVal tableName As String)
            ' Writes every row of the named table to path, one line per row, with columns in table
            ' order and no header line. tableName is placed directly into the SQL text, so it must
            ' be a plain table name.
            Dim cmd As New SqlBuilder
            cmd.AddSqlLine("SELECT * FROM " & tableName)

            Using db_reader As DataReaderOracle = MyDatabase.ExecuteReader(cmd.ToSql, DbExecuteMode.Normal)
                Using csvWriter As New ExportCsvWriter

                    csvWriter.IsEncircle = False
                    csvWriter.Open(path, False)
                    While db_reader.Read()

                        ' Each field is read as text and appended, and WriteFieldEnd closes the
                        ' line, so a query with no rows writes no lines.
                        For i As Integer = 0 To db_reader.FieldCount - 1
                            csvWriter.WriteFieldAppend(db_reader.ItemStr(i))
                        Next
                        csvWriter.WriteFieldEnd()
                    End While
                End Using

            End Using
        End Sub

        ''' <summary>
        ''' Same export as OutputCsvByTableName but for the caller's own query, so column order and
        ''' content follow its SELECT list.
        ''' </summary>
        Public Sub OutputCsvBySql(ByVal path As String, ByVal sql As String)
            Using db_reader As DataReaderOracle = MyDatabase.ExecuteReader(sql, DbExecuteMode.Normal)
                Using csvWriter As New ExportCsvWriter

                    csvWriter.IsEncircle = False
                    csvWriter.Open(path, False)
                    While db_reader.Read()

                        For i As Integer = 0 To db_reader.FieldCount - 1
                            csvWriter.WriteFieldAppend(db_reader.ItemStr(i))
                        Next
                        csvWriter.WriteFieldEnd()
                    End While
                End Using

            End Using
        End Sub
    End Class
End Namespace
