' Connects the base database manager using credentials held in SharedInformation or, when that
' object has no user name yet, read from a connection text file. IsSpMode picks both the file name
' and the built-in default credentials. A file under GetAppDataRoot1 wins over one under
' ApplicationFolderPath. Reading a file writes DbUserName, DbPassWord and DbName back into the
' shared object, so a later call that finds a non-empty user name skips the file. The method
' either returns True or logs and rethrows.
Imports Norroto.Ss.Smartcat.MyApplication
Imports Norroto.Ss.Smartcat.Utility
Imports Logger

Namespace DataAccess
Public Class MyOracleManager
    Inherits DorriNix.DataBaseManagerOracle

    ''' <summary>
    ''' データベース名に合わせた接続をする
    ''' </summary>
    ''' <returns>True：成功　False：失敗</returns>
    Public Function MyOpen(ByVal sharedInfo As SharedInformation) As Boolean
        Try
            Dim connectText As String = ""
            Dim connectCustom As String = ""
            Dim connectDefault As String = ""
            Dim useFileName As String

            If sharedInfo.IsSpMode Then
                useFileName = "\connectSp.txt"
            Else
                useFileName = "\connect.txt"
            End If
            connectCustom = sharedInfo.GetAppDataRoot1() & useFileName
            connectDefault = sharedInfo.ApplicationFolderPath & useFileName

            Dim lastConStr As String = ""

            Dim readConText As Boolean = True
            ' A caller-supplied user name means no file is read, although the file search below
            ' still runs.
            If sharedInfo.DbUserName.Length > 0 Then
                readConText = False
            Else

                If sharedInfo.IsSpMode Then
                    sharedInfo.DbUserName = "SPS_MAIN_SP"
                    sharedInfo.DbPassWord = "YOUR_DB_PASSWORD"
                Else
                    sharedInfo.DbUserName = "SPS_MAIN"
                    sharedInfo.DbPassWord = "YOUR_DB_PASSWORD"
                End If
                ' An empty DbName leaves the data source clause out of the built string.
                sharedInfo.DbName = ""
            End If

            Dim sb As New System.Text.StringBuilder
            sb.Append("user id=").Append(sharedInfo.DbUserName)
            sb.Append(";password=").Append(sharedInfo.DbPassWord)

            Dim dataSource As String = sharedInfo.DbName
            If Not String.IsNullOrEmpty(dataSource) Then
                sb.Append(";data source=").Append(dataSource)
            End If
            ' Pooling is turned off only in the built string; a string taken from a file keeps
            ' whatever that file says.
            sb.Append(";Pooling=false")
            lastConStr = sb.ToString()

            Dim useConnText As Boolean = False
            If useConnText = False Then
                If System.IO.File.Exists(connectCustom) Then
                    useConnText = True
                    connectText = connectCustom
                Else
                    If System.IO.File.Exists(connectDefault) Then
                        useConnText = True
                        connectText = connectDefault
                        ' This runs whether or not the file is then read, so finding only the
                        ' default file repoints ApplicationFolderPath to GetAppDataRoot1 for every
                        ' later user of the shared object.
                        sharedInfo.ApplicationFolderPath = sharedInfo.GetAppDataRoot1()
                    End If
                End If
            End If

            If useConnText Then
                If readConText Then
                    Using reader As New System.IO.StreamReader(connectText, System.Text.Encoding.GetEncoding("Shift-JIS"))
                        Dim line As String
                        ' The first line replaces the built connection string as is. The second
                        ' line, split on '|', only updates the shared values and must hold at
                        ' least three fields, or the index throws into the Catch.
                        lastConStr = reader.ReadLine()
                        line = reader.ReadLine()
                        Dim ids() As String = line.Split(New Char() {"|"c})
                        sharedInfo.DbUserName = ids(0)
                        sharedInfo.DbPassWord = ids(1)
                        sharedInfo.DbName = ids(2)
                    End Using
                End If
            End If

            Me.ConnectionString = lastConStr

            ' The regex keeps "password=" in any letter case, with optional spaces before the '=',
            ' and replaces the value up to the next ';' with asterisks.
            LogWriterUtility.LogInfo("接続情報: " & System.Text.RegularExpressions.Regex.Replace(If(Me.ConnectionString(), ""), "(?i)(password\s*=)[^;]*", "$1****"))
            MyBase.Open()

            Return True
        Catch ex As Exception
            Dim intoHash As Hashtable = LogWriterUtility.LogAdd("エラー情報", LogMessageUtility.GetBaseExceptionInfo(ex, ""), Nothing)
            LogWriterUtility.LogWarn("DB接続処理で失敗しました。", intoHash)
            Throw
        End Try

    End Function
End Class
End Namespace
