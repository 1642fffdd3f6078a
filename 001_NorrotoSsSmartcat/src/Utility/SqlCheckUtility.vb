' Supplies check queries as SQL text. Most of them read rows of m_hanyo_m for a given hanyo_code,
' and one aggregates t_syuka_siji for statistics. Each method builds its own SqlBuilder and
' returns new objects, so callers can freely add to or change the lists they get back.
Option Strict On
Option Explicit On
Option Infer On

Imports ZenneNo.DataAccess

Namespace Utility
Public Class SqlCheckUtility

    ''' <summary>
    ''' Returns a new empty list on every call. The before and after lists therefore start empty,
    ''' and adding to one never affects the other.
    ''' </summary>
    Public Shared Function GetCommonCheckSql() As List(Of String)
        Dim sqllist As New List(Of String)


        Return sqllist
    End Function

    Public Shared Function GetBeforeCheckSql() As List(Of String)

        Dim sqllist As List(Of String) = SqlCheckUtility.GetCommonCheckSql

        Dim bd As New SqlBuilder


        bd.AddSqlLine("SELECT * FROM M_HANYO_M where hanyo_code = 'SERVICE_LEVEL'")
        sqllist.Add(bd.ToSql)

        Return sqllist
    End Function

    ''' <summary>
    ''' Reads the same rows as the before check, but ordered by hanyo_key so that the output of
    ''' separate runs can be lined up row by row.
    ''' </summary>
    Public Shared Function GetAfterCheckSql() As List(Of String)

        Dim sqllist As List(Of String) = SqlCheckUtility.GetCommonCheckSql

        Dim bd As New SqlBuilder

        bd.AddSqlLine("select *")
        bd.AddSqlLine("from m_hanyo_m")
        bd.AddSqlLine("where hanyo_code = 'SERVICE_LEVEL'")
        bd.AddSqlLine("order by hanyo_key")
        sqllist.Add(bd.ToSql)

        Return sqllist
    End Function

    '■新同封-格納秘
    Public Shared Function GetSqlCheckUseComKoreA4Tate() As List(Of String)
        Dim sqllist As New List(Of String)
        Dim bd As New SqlBuilder
        bd.AddSqlLine("select *")
        bd.AddSqlLine("from m_hanyo_m")
        bd.AddSqlLine("where hanyo_code = 'OKURIJO_TYPE_LASER'")
        bd.AddSqlLine("and naiyo2_char = 'RptLaserCompactCollect_A4ECNohinsyo_Tate'")
        bd.AddSqlLine("and naiyo4_char = '1'")
        bd.AddSqlLine("and exists (")
        bd.AddSqlLine("    select *")
        bd.AddSqlLine("    from m_hanyo_m")
        bd.AddSqlLine("    where hanyo_code = 'USE_PRINTER_TYPE'")
        bd.AddSqlLine("    and naiyo1_char = '0'")
        bd.AddSqlLine(")")
        sqllist.Add(bd.ToSql)

        ' A new builder is needed here, because reusing the old one would append the second
        ' query's lines onto the first query.
        bd = New SqlBuilder
        bd.AddSqlLine("select *")
        bd.AddSqlLine("from m_hanyo_m")
        bd.AddSqlLine("where hanyo_code = 'OKURIJO_TYPE_THERMAL'")
        bd.AddSqlLine("and naiyo2_char = 'RptLaserCompactCollect_A4ECNohinsyo_Tate'")
        bd.AddSqlLine("and naiyo4_char = '1'")
        bd.AddSqlLine("and exists (")
        bd.AddSqlLine("    select *")
        bd.AddSqlLine("    from m_hanyo_m")
        bd.AddSqlLine("    where hanyo_code = 'USE_PRINTER_TYPE'")
        bd.AddSqlLine("    and naiyo1_char = '1'")
        bd.AddSqlLine(")")
        sqllist.Add(bd.ToSql)

        Return sqllist
    End Function
    Public Shared Function GetSqlCheckDeleteComKoreA4TateAfter() As List(Of String)
        Dim sqllist As New List(Of String)
        Dim bd As New SqlBuilder
        bd.AddSqlLine("select *")
        bd.AddSqlLine("from m_hanyo_m")
        bd.AddSqlLine("where hanyo_code = 'REPORT_CLASS_NAME_LIST'")
        bd.AddSqlLine("and naiyo1_char = 'RptLaserCompactCollect_A4ECNohinsyo_Tate'")
        sqllist.Add(bd.ToSql)
        Return sqllist
    End Function

    ''' <summary>
    ''' Counts shipment boxes by summing takuhai_denpyo_maisu. It groups them by the first seven
    ''' characters of torikomi_date, then by okurijo_syubetu and nohin_sitei_time_kbn, and counts
    ''' only rows whose syuka_siji_muko_flag is '0'. The same substr expression is repeated in the
    ''' group by and order by clauses so that it matches the selected ym column.
    ''' </summary>
    Public Shared Function GetSqlStatisticsByTimeKbn() As String
        Dim bd As New SqlBuilder
        bd.AddSqlLine("select")
        bd.AddSqlLine("    substr( torikomi_date, 1,7 ) as ym,")
        bd.AddSqlLine("    okurijo_syubetu,")
        bd.AddSqlLine("    nohin_sitei_time_kbn,")
        bd.AddSqlLine("    sum(takuhai_denpyo_maisu) as hako_count")
        bd.AddSqlLine("from")
        bd.AddSqlLine("    t_syuka_siji")
        bd.AddSqlLine("where")
        bd.AddSqlLine("    syuka_siji_muko_flag = '0'")
        bd.AddSqlLine("group by")
        bd.AddSqlLine("    substr( torikomi_date, 1,7 ),")
        bd.AddSqlLine("    okurijo_syubetu,")
        bd.AddSqlLine("    nohin_sitei_time_kbn")
        bd.AddSqlLine("order by")
        bd.AddSqlLine("    substr( torikomi_date, 1,7 ),")
        bd.AddSqlLine("    okurijo_syubetu,")
        bd.AddSqlLine("    nohin_sitei_time_kbn")
        Return bd.ToSql
    End Function

End Class
End Namespace
