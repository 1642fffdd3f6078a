Imports System.IO
Imports Norroto.Ss.Smartcat
Imports Npgsql
Imports Xunit

''' <summary>
''' The run button (btnExec1_Click) from the screen, on the SmartCat database stand-in: the user
''' types the company name, presses the button and answers the message boxes. test.sh runs the
''' suite where smtp.mail.example is this machine and a local SMTP sink prints each mail to
''' $SMARTCAT_MAIL_LOG.
''' </summary>
Public Class ProgramRunTests
    Implements IDisposable

    ' the Oracle side's tables are SPS_MAIN's own (stubs/smartcat-db)
    Private Const Db As String = "Host=127.0.0.1;Port=59626;Database=scmain;Username=scmain;Password=YOUR_DB_PASSWORD"
    ''' <summary>
    ''' Created empty before each test and deleted after it, so every run here sees the file in the
    ''' program folder.
    ''' </summary>
    Private ReadOnly _allowMail As String = Path.Combine(ProgramTests.Folder, "AllowSendMail.txt")

    Public Sub New()
        File.WriteAllText(_allowMail, "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_allowMail)
    End Sub

    ''' <summary>
    ''' The user replaces only the Username value, the one segment followed by ;Password, so the
    ''' database name stays. Convert.ToString turns a null or DBNull result into an empty string, so
    ''' statements with no result, as in the slip test, can run here too.
    ''' </summary>
    Private Shared Function Scalar(sql As String, Optional user As String = "scmain") As String
        Using cn As New NpgsqlConnection(Db.Replace("scmain;Password", user & ";Password"))
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                Return Convert.ToString(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>Runs the job from the screen and returns the texts of the message boxes answered.</summary>
    Private Shared Function Run(company As String, skipPostgres As Boolean, ParamArray answers() As String) As List(Of String)
        ' The answerer gets the answers for the boxes the run shows and records their texts; the
        ' form is hidden once the run is over, which is checked before the texts are returned.
        Using form = ProgramTests.OpenScreen(), answerer As New DialogAnswerer(answers)
            Find(Of TextBox)(form, "txtCompanyName").Text = company
            Find(Of CheckBox)(form, "chkSkipPostgres").Checked = skipPostgres
            Find(Of Button)(form, "btnExec1").PerformClick()
            Assert.False(form.Visible)
            Return answerer.Messages
        End Using
    End Function

    Private Shared Function ArchiveListing(company As String) As String
        ' Takes the greatest matching name, compared as a string, and lists that archive's
        ' contents with jlha, reading the output to its end.
        Dim archive = Directory.GetFiles(Path.Combine(ProgramTests.Folder, "GetDataSC"), "*_" & company & ".lzh").Max()
        Dim list As New ProcessStartInfo("jlha", "l """ & archive & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(list)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Shared Function MailLog() As String
        Dim log = Environment.GetEnvironmentVariable("SMARTCAT_MAIL_LOG")
        ' Empty when the variable is unset or the file is missing.
        Return If(log IsNot Nothing AndAlso File.Exists(log), File.ReadAllText(log), "")
    End Function

    <Theory>
    <InlineData(False, "PgCo")>
    <InlineData(True, "OraCo")>
    Public Sub RunReplacesServiceLevelsWithHistoryArchivesAndMails(skipPostgres As Boolean, company As String)
        ' Skipping PostgreSQL sends the run to the other database, whose tables belong to
        ' SPS_MAIN.
        Dim user = If(skipPostgres, "SPS_MAIN", "scmain")
        Dim count = Function(sql As String) CInt(Scalar("select count(*) from " & sql, user))
        Dim oldRows = count("m_hanyo_m where hanyo_code='SERVICE_LEVEL'")
        Dim before = count("l_hanyo_m where mst_data_stat_kbn='0'")
        Dim after = count("l_hanyo_m where mst_data_stat_kbn='1'")
        ' Only mail text written after this length is checked below.
        Dim mails = MailLog().Length

        Dim messages = Run(company, skipPostgres)

        Assert.Equal("処理が終了しました。", messages.Last())
        ' the pattern's six rows replace the old ones (a key2_char 'A' row stays); history holds
        ' the rows before and after
        Assert.Equal(6, count("m_hanyo_m where hanyo_code='SERVICE_LEVEL' and key2_char is distinct from 'A'"))
        Assert.Equal("19時～21時", Scalar("select naiyo1_char from m_hanyo_m where hanyo_code='SERVICE_LEVEL' and key1_char='5'", user))
        ' History gains the old rows with status 0, and with status 1 every service-level row
        ' present after the run, the A row included.
        Assert.Equal(before + oldRows, count("l_hanyo_m where mst_data_stat_kbn='0'"))
        Assert.Equal(after + count("m_hanyo_m where hanyo_code='SERVICE_LEVEL'"), count("l_hanyo_m where mst_data_stat_kbn='1'"))
        ' the diagnostics archive holds the work folder
        Dim listing = ArchiveListing(company)
        Assert.Contains("pcdata.txt", listing)
        Assert.Contains("statistics_by_time_kbn.csv", listing)
        Assert.Contains("CompanyName_" & company & ".txt", listing)
        ' This file is checked only when PostgreSQL is used.
        If Not skipPostgres Then Assert.Contains("m_hanyo_h.csv", listing)
        ' and it reached the mail sink
        Dim mail = MailLog().Substring(mails)
        Assert.Contains("support@mail.example", mail)
        Assert.Contains("_" & company & ".lzh", mail)
    End Sub

    <Fact>
    Public Sub NoToTheLastUseQuestionStopsBeforeAnyChange()
        Dim master = Scalar("select string_agg(naiyo1_char, ',' order by hanyo_key) from m_hanyo_m")
        Dim history = Scalar("select count(*) from l_hanyo_m")
        ' the last slip was issued long ago
        Scalar("create table keep_hako as select * from l_okurijo_hako; update l_okurijo_hako set okurijo_hako_date = '2000/01/01'")
        Try
            ' Answering No ends the run with the support-desk message.
            Dim messages = Run("NoCo", False, "No")
            Assert.Contains("1カ月以上ご利用が無いようです", messages(0))
            Assert.Contains("サポートデスクにてスマートCatを確認させてください。", messages(1))
        Finally
            ' Restores the slips even when an assert fails.
            Scalar("delete from l_okurijo_hako; insert into l_okurijo_hako select * from keep_hako; drop table keep_hako")
        End Try
        ' Master and history are unchanged by the stopped run.
        Assert.Equal(master, Scalar("select string_agg(naiyo1_char, ',' order by hanyo_key) from m_hanyo_m"))
        Assert.Equal(history, Scalar("select count(*) from l_hanyo_m"))
    End Sub

    <Fact>
    Public Sub FailedSendIsReportedAndLogged()
        ' inside test.sh's mount namespace /etc/hosts is the suite's own copy: point the mail host
        ' at an address where nothing listens
        Dim hosts = File.ReadAllText("/etc/hosts")
        Assert.Contains("127.0.0.1 smtp.mail.example", hosts)
        Dim logs = Directory.GetFiles(ProgramTests.Folder, "SendMail_*.log").Length
        ' The mail host now resolves to an address where nothing listens, so the send fails.
        File.WriteAllText("/etc/hosts", hosts.Replace("127.0.0.1 smtp.mail.example", "127.0.0.2 smtp.mail.example"))
        Try
            Dim messages = Run("FailCo", False)
            Assert.StartsWith("メール送信時にエラーが発生しました。", messages(0))
            Assert.Contains("実行結果メール送信処理で問題が発生しました。", messages(1))
        Finally
            ' Puts the hosts file back whatever happened.
            File.WriteAllText("/etc/hosts", hosts)
        End Try
        ' The failed send leaves one new SendMail log.
        Assert.Equal(logs + 1, Directory.GetFiles(ProgramTests.Folder, "SendMail_*.log").Length)
    End Sub

    <Fact>
    Public Sub ConnectionFileGivesTheEncryptedPasswordAndItsServer()
        Dim folder = Path.Combine(Path.GetTempPath(), "connect-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The file holds the password only in encrypted form.
        Dim secret = Utility.TripleDes.EncryptString("YOUR_DB_PASSWORD")
        File.WriteAllLines(Path.Combine(folder, "connect2.txt"), {
            "Server=127.0.0.1;Port=59626;Database=scmain;User Id=scmain;Password=" & secret & ";Encoding=UTF-8;",
            "scmain|" & secret & "|scmain|127.0.0.1|59626"}, Text.Encoding.GetEncoding("shift_jis"))
        ' connect2.txt sits in the folder given as ApplicationFolderPath, where MyOpen finds it.
        Dim info As New MyApplication.SharedInformation() With {.ApplicationFolderPath = folder}
        Dim manager As New DataAccess.MyPostgresManager()
        Try
            ' Opening through the file fills the decrypted password and the port into the shared
            ' information.
            Assert.True(manager.MyOpen(info))
            Assert.True(manager.UseConnectText)
            Assert.Equal("YOUR_DB_PASSWORD", info.DbPassWord)
            Assert.Equal("59626", info.DbPort)
        Finally
            manager.Close()
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
