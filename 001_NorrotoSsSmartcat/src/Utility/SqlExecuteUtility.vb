Imports Norroto.Ss.Smartcat.Entity.DatabaseEntity
Imports ZenneNo.DataAccess

Namespace Utility
  ''' <summary>
  ''' Static builders that return SQL statements as text, one string per statement, for the
  ''' m_hanyo_h, m_hanyo_m and l_hanyo_m tables. Nothing is executed here, so the caller must run
  ''' the returned statements in list order, because later statements depend on the effects of
  ''' earlier ones.
  ''' </summary>
  Public Class SqlExecuteUtility
    ''' <summary>
    ''' For each header code, this adds three statements: delete the header, delete that code's
    ''' detail rows except those with key2_char 'A', and insert a fresh header. It then adds one
    ''' insert-select per detail record. The header deletes come first in the list, so detail rows
    ''' inserted afterwards are not removed by them.
    ''' </summary>
    Public Shared Function GetSql(ByVal hanyoHList As List(Of MHanyoHDbEntity), _
                                  ByVal hanyoMList As List(Of MHanyoMDbEntity)) As List(Of String)
      Dim sqlList As New List(Of String)
      Dim strSQL As SqlBuilder
      Dim wkHanyoCode As String

      wkHanyoCode = ""
      For Each rec In hanyoHList
        ' Only adjacent repeats are skipped. Codes X, X, Y give statements for X once and Y once,
        ' but X, Y, X give X's three statements twice.
        If wkHanyoCode = rec.HanyoCode Then
          Continue For
        End If

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("delete")
        strSQL.AddSqlLine("from m_hanyo_h")
        strSQL.AddSqlLine("where hanyo_code = '" & EscapeSqlString(rec.HanyoCode) & "'")
        sqlList.Add(strSQL.ToSql)

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("delete")
        strSQL.AddSqlLine("from m_hanyo_m")
        strSQL.AddSqlLine("where hanyo_code = '" & EscapeSqlString(rec.HanyoCode) & "'")
        ' A null key2_char is mapped to ' ' because in SQL the test NULL <> 'A' is not true, so
        ' without the CASE those rows would survive the delete. As written, only rows whose
        ' key2_char is exactly 'A' are kept.
        strSQL.AddSqlLine("and (case when key2_char is Null then ' ' else key2_char end) <> 'A'")
        sqlList.Add(strSQL.ToSql)

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("INSERT INTO m_hanyo_h(hanyo_code, add_date_time, upd_date_time, hanyo_name)")
        strSQL.AddSqlLine("values (")
        strSQL.AddSqlLine(" '" & EscapeSqlString(rec.HanyoCode) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.AddDateTime) & "'")
        ' add_date_time is copied from the record, while upd_date_time is the local clock at build
        ' time in yyyy/MM/dd HH:mm:ss form. The same pattern is used for detail inserts below.
        strSQL.AddSqlLine(", '" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.HanyoName) & "'")
        strSQL.AddSqlLine(")")
        sqlList.Add(strSQL.ToSql)

        wkHanyoCode = rec.HanyoCode
      Next
      wkHanyoCode = ""
      For Each rec In hanyoMList

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("INSERT INTO m_hanyo_m(hanyo_code, hanyo_key, add_date_time, upd_date_time, key1_char, key2_char, key3_char, key1_number, key2_number, key3_number, naiyo1_char, naiyo2_char, naiyo3_char, naiyo4_char, naiyo5_char, naiyo1_number, naiyo2_number, naiyo3_number, naiyo4_number, naiyo5_number, naiyo1_float, naiyo2_float, naiyo3_float, naiyo4_float, naiyo5_float, naiyo1_kbn, naiyo2_kbn, naiyo3_kbn, naiyo4_kbn, naiyo5_kbn)")

        ' An aggregate SELECT without GROUP BY yields exactly one row even when no rows match. So
        ' each statement inserts one row, and the new hanyo_key is one past the current maximum
        ' for the code, with an empty code starting at 1. For example, existing keys 1, 2 and 5
        ' give 6. When the statements run in list order, each insert sees the rows added before
        ' it, so keys climb by one.
        strSQL.AddSqlLine("select ")
        strSQL.AddSqlLine(" '" & EscapeSqlString(rec.HanyoCode) & "'")
        strSQL.AddSqlLine(", (case when max(hanyo_key) is null then 0 else max(hanyo_key) end) + 1")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.AddDateTime) & "'")
        strSQL.AddSqlLine(", '" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "'")
        ' The order of these calls must match the column list above. Each call appends a leading
        ' comma and then a value or Null, so reordering or skipping one shifts every later column.
        IsNullOrEmptySql(strSQL, rec.Key1Char)
        IsNullOrEmptySql(strSQL, rec.Key2Char)
        IsNullOrEmptySql(strSQL, rec.Key3Char)
        ' Style 1 writes the value unquoted as a numeric literal. An empty value becomes Null, not
        ' 0.
        IsNullOrEmptySql(strSQL, rec.Key1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Kbn)
        strSQL.AddSqlLine("from m_hanyo_m")
        strSQL.AddSqlLine("where hanyo_code = '" & EscapeSqlString(rec.HanyoCode) & "'")

        sqlList.Add(strSQL.ToSql)

      Next

      Return sqlList
    End Function

    ''' <summary>
    ''' Rebuilds m_hanyo_m from the records whose MstDataStatKbn is "1". For each code, it deletes
    ''' all existing rows, with no 'A' exemption here, and inserts the records renumbered from 1.
    ''' The new key is also written back into each record's HanyoKey and HanyoKeyToString.
    ''' </summary>
    Public Shared Function GetKeySaibanSql(ByVal lHanyoMList As List(Of LHanyoMDbEntity)) As List(Of String)
      Dim sqlList As New List(Of String)
      Dim strSQL As SqlBuilder
      Dim wkHanyoCode As String
      Dim wkHanyoKey As Integer

      wkHanyoCode = ""
      wkHanyoKey = 0
      ' Sorting by code keeps each code's records contiguous, so its delete is emitted once,
      ' before its inserts. Within a code, key2_char and then key1_char decide the numbering.
      ' Codes that only have records with other statuses get neither a delete nor inserts.
      For Each rec In (From lHanyoM In lHanyoMList Where lHanyoM.MstDataStatKbn = "1" Order By lHanyoM.HanyoCode, lHanyoM.Key2Char, lHanyoM.Key1Char)
        ' The counter is incremented before the code check and forced to 1 on a new code. Codes A,
        ' A, A, B therefore get keys 1, 2, 3, 1.
        wkHanyoKey += 1
        If wkHanyoCode <> rec.HanyoCode Then
          wkHanyoCode = rec.HanyoCode
          wkHanyoKey = 1

          strSQL = New SqlBuilder
          strSQL.AddSqlLine("delete")
          strSQL.AddSqlLine("from m_hanyo_m")
          strSQL.AddSqlLine("where hanyo_code = '" & EscapeSqlString(wkHanyoCode) & "'")

          sqlList.Add(strSQL.ToSql)
        End If

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("INSERT INTO m_hanyo_m(hanyo_code, hanyo_key, add_date_time, upd_date_time, key1_char, key2_char, key3_char, key1_number, key2_number, key3_number, naiyo1_char, naiyo2_char, naiyo3_char, naiyo4_char, naiyo5_char, naiyo1_number, naiyo2_number, naiyo3_number, naiyo4_number, naiyo5_number, naiyo1_float, naiyo2_float, naiyo3_float, naiyo4_float, naiyo5_float, naiyo1_kbn, naiyo2_kbn, naiyo3_kbn, naiyo4_kbn, naiyo5_kbn)")

        strSQL.AddSqlLine("values (")
        rec.HanyoKey = wkHanyoKey
        rec.HanyoKeyToString = wkHanyoKey.ToString
        strSQL.AddSqlLine("  '" & EscapeSqlString(rec.HanyoCode) & "'")
        ' The key is sent as a quoted string, not a numeric literal.
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.HanyoKeyToString) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.AddDateTime) & "'")
        ' Unlike GetSql, upd_date_time comes from the record rather than the clock.
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.UpdDateTime) & "'")
        IsNullOrEmptySql(strSQL, rec.Key1Char)
        IsNullOrEmptySql(strSQL, rec.Key2Char)
        IsNullOrEmptySql(strSQL, rec.Key3Char)
        IsNullOrEmptySql(strSQL, rec.Key1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Kbn)
        strSQL.AddSqlLine(")")

        sqlList.Add(strSQL.ToSql)

      Next

      Return sqlList
    End Function

    ''' <summary>
    ''' Adds one l_hanyo_m insert per record, unfiltered and in list order, copying every value as
    ''' held. The hanyo_key written is whatever HanyoKeyToString contains at call time. If
    ''' GetKeySaibanSql has already run over the same record instances, status "1" records carry
    ''' their renumbered keys.
    ''' </summary>
    Public Shared Function GetLSql(ByVal lHanyoMList As List(Of LHanyoMDbEntity)) As List(Of String)
      Dim sqlList As New List(Of String)
      Dim strSQL As SqlBuilder

      For Each rec In lHanyoMList

        strSQL = New SqlBuilder
        strSQL.AddSqlLine("INSERT INTO l_hanyo_m(m_hanyo_m_upd_seq, mst_upd_kbn, mst_data_stat_kbn, add_date_time, upd_date_time, hanyo_code, hanyo_key, key1_char, key2_char, key3_char, key1_number, key2_number, key3_number, naiyo1_char, naiyo2_char, naiyo3_char, naiyo4_char, naiyo5_char, naiyo1_number, naiyo2_number, naiyo3_number, naiyo4_number, naiyo5_number, naiyo1_float, naiyo2_float, naiyo3_float, naiyo4_float, naiyo5_float, naiyo1_kbn, naiyo2_kbn, naiyo3_kbn, naiyo4_kbn, naiyo5_kbn)")

        strSQL.AddSqlLine("values (")
        ' The sequence value is quoted like a string. A null or empty value becomes '' here rather
        ' than Null, because this line does not go through IsNullOrEmptySql.
        strSQL.AddSqlLine("  '" & EscapeSqlString(rec.MHanyoMUpdSeqToString) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.MstUpdKbn) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.MstDataStatKbn) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.AddDateTime) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.UpdDateTime) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.HanyoCode) & "'")
        strSQL.AddSqlLine(", '" & EscapeSqlString(rec.HanyoKeyToString) & "'")
        IsNullOrEmptySql(strSQL, rec.Key1Char)
        IsNullOrEmptySql(strSQL, rec.Key2Char)
        IsNullOrEmptySql(strSQL, rec.Key3Char)
        IsNullOrEmptySql(strSQL, rec.Key1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Key3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Char)
        IsNullOrEmptySql(strSQL, rec.Naiyo1NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5NumberToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo2FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo3FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo4FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo5FloatToString, 1)
        IsNullOrEmptySql(strSQL, rec.Naiyo1Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo2Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo3Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo4Kbn)
        IsNullOrEmptySql(strSQL, rec.Naiyo5Kbn)
        strSQL.AddSqlLine(")")

        sqlList.Add(strSQL.ToSql)

      Next

      Return sqlList
    End Function

    ''' <summary>
    ''' Returns a single delete for one fixed report entry, matched on both hanyo_code and
    ''' naiyo1_char. Other REPORT_CLASS_NAME_LIST rows are untouched. It returns a list so it can be
    ''' run the same way as the other builders.
    ''' </summary>
    Public Shared Function GetSqlDeleteComKoreA4Tate() As List(Of String)
      Dim sqlList As New List(Of String)
      Dim strSQL As SqlBuilder

      strSQL = New SqlBuilder
      strSQL.AddSqlLine("delete")
      strSQL.AddSqlLine("from m_hanyo_m")
      strSQL.AddSqlLine("where hanyo_code = 'REPORT_CLASS_NAME_LIST'")
      strSQL.AddSqlLine("and naiyo1_char = 'RptLaserCompactCollect_A4ECNohinsyo_Tate'")
      sqlList.Add(strSQL.ToSql)

      Return sqlList
    End Function
    ''' <summary>
    ''' Appends one ", value" line to the builder. A null or empty value becomes the SQL keyword
    ''' Null. Style 0, or any style other than 1, gives an escaped, quoted string, and style 1 gives
    ''' the value verbatim. For example, "O'Neil" with style 0 gives ,  'O''Neil', and "12" with
    ''' style 1 gives ,  12.
    ''' </summary>
    Private Shared Sub IsNullOrEmptySql( _
                    ByRef strSQL As SqlBuilder _
                    , ByVal strValue As String _
                    , Optional ByVal pStyle As Integer = 0)
      If String.IsNullOrEmpty(strValue) OrElse strValue = "" Then
        'null挿入
        strSQL.AddSqlLine(", Null")
      Else
        Select Case pStyle
          Case 0 '文字列
            strSQL.AddSqlLine(",  '" + EscapeSqlString(strValue) + "'")
          Case 1 '数値
            ' The value is appended without quotes or escaping, so it must already be valid
            ' numeric SQL text.
            strSQL.AddSqlLine(",  " + strValue)
          Case Else
            '文字列
            strSQL.AddSqlLine(",  '" + EscapeSqlString(strValue) + "'")
        End Select
      End If
    End Sub

    'シングルクォートをエスケープ
    Private Shared Function EscapeSqlString(ByVal strValue As String) As String
      ' Nothing is returned unchanged instead of calling Replace on it, which would throw.
      ' Concatenation at the call sites then treats it as an empty string.
      If strValue Is Nothing Then
        Return strValue
      End If
      ' Doubling each single quote keeps the value inside its SQL literal. For example, it's
      ' becomes it''s.
      Return strValue.Replace("'", "''")
    End Function
  End Class
End Namespace
