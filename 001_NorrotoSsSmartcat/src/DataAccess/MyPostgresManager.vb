' Connects the base database manager from a built connection string and keeps a resettable command
' timeout. When SharedInformation already holds a user name, MyOpen builds the string from it.
' Otherwise MyOpen fills local defaults and looks for a connection text file in three places, in
' order: the PathUserSetting folder named by SmartCat.Config.xml, ApplicationFolderPath, then
' GetAppDataRoot2. A file's first line becomes the connection string, with its Password value
' decrypted unless NoDecrypt is set. Its second line refills the shared credentials, address and
' port. UseConnectText reports whether the last MyOpen read such a file.
Imports Norroto.Ss.Smartcat.MyApplication
Imports Norroto.Ss.Smartcat.Entity
Imports System.IO
Imports System.Xml.Serialization
Imports Norroto.Ss.Smartcat.Utility
Imports Logger

Namespace DataAccess
Public Class MyPostgresManager
    Inherits QuaveTor.DataBaseManagerPostgres

    ''' <summary>
    ''' Captured once from the base class's value when the object is built, and restored by
    ''' ClearProperties.
    ''' </summary>
    Private _commandTimeoutDefault As Integer = MyBase.CommandTimeout()
    Private _noDecrypt As Boolean = False
    Private _useConnectText As Boolean = False

    Public Property CommandTimeoutDefault() As Integer
        Get
            Return _commandTimeoutDefault
        End Get
        Set(ByVal value As Integer)
            _commandTimeoutDefault = value
        End Set
    End Property

    Public Overrides Property CommandTimeout() As Integer
        Get
            Return MyBase.CommandTimeout
        End Get
        Set(ByVal value As Integer)
            MyBase.CommandTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Does not call the base ClearProperties; it only puts the base timeout back to
    ''' CommandTimeoutDefault.
    ''' </summary>
    Public Overrides Sub ClearProperties()
        MyBase.CommandTimeout = CommandTimeoutDefault
    End Sub

    ''' <summary>
    ''' When True, password values from the file are used as written instead of going through
    ''' TripleDes.DecryptString.
    ''' </summary>
    Public Property NoDecrypt() As Boolean
        Get
            Return _noDecrypt
        End Get
        Set(ByVal value As Boolean)
            _noDecrypt = value
        End Set
    End Property

    ''' <summary>
    ''' True only after a MyOpen call that actually read a connection file; nothing else sets it.
    ''' </summary>
    Public ReadOnly Property UseConnectText As Boolean
        Get
            Return _useConnectText
        End Get
    End Property

    ''' <summary>
    ''' データベース名に合わせた接続をする
    ''' </summary>
    ''' <returns>True：成功　False：失敗</returns>
    Public Function MyOpen(ByVal sharedInfo As SharedInformation) As Boolean
        ' Cleared first, so a call that skips the file or fails before reading it leaves it False;
        ' the port retry clears it again.
        Me._useConnectText = False
        Try
            Dim connectCustom As String = ""
            Dim connectDefault As String = ""
            Dim useFileName As String

            If sharedInfo.IsSpMode Then
                useFileName = "\connect2Sp.txt"
            Else
                useFileName = "\connect2.txt"
            End If
            ' IsExSps overrides the IsSpMode choice, so with both flags set the file is still
            ' connect.txt.
            If sharedInfo.IsExSps Then
                useFileName = "\connect.txt"
            End If
            ' pathXml starts as the config XML path and is later reused to hold the chosen
            ' connection file path.
            Dim pathXml = sharedInfo.ApplicationFolderPath & "\SmartCat.Config.xml"
            connectCustom = sharedInfo.ApplicationFolderPath & useFileName
            connectDefault = sharedInfo.GetAppDataRoot2 & useFileName
            Dim lastConStr As String = ""

            Dim readConText As Boolean = True
            ' A user name already present means no file is read, and the string is built from the
            ' shared values as they stand.
            If sharedInfo.DbUserName.Length > 0 Then
                readConText = False
            Else

                If sharedInfo.IsSpMode Then
                    sharedInfo.DbUserName = "scmain_sp"
                    sharedInfo.DbPassWord = "YOUR_SP_DB_PASSWORD"
                Else
                    sharedInfo.DbUserName = "scmain"
                    sharedInfo.DbPassWord = "YOUR_DB_PASSWORD"
                End If
                sharedInfo.DbAddress = "127.0.0.1"
                sharedInfo.DbPort = "59626"
                'UTF-8
                sharedInfo.DbName = "scmain"
                If sharedInfo.IsExSps Then
                    sharedInfo.DbName = "exmain"
                End If
            End If

            Dim sb As New System.Text.StringBuilder
            sb.Append("Server=").Append(sharedInfo.DbAddress)
            sb.Append(";Port=").Append(sharedInfo.DbPort)

            sb.Append(";Database=").Append(sharedInfo.DbName)
            ' The port alone selects the encoding: 59625 and 59626 get UTF-8 (PostgreSQL's
            ' UNICODE). Any other port gets no option.
            If sharedInfo.DbPort = "59625" Then
                sb.Append(";Encoding=UTF-8")
            ElseIf sharedInfo.DbPort = "59626" Then
                sb.Append(";Encoding=UTF-8")
            End If
            sb.Append(";User Id=").Append(sharedInfo.DbUserName)
            sb.Append(";Password=").Append(sharedInfo.DbPassWord)
            lastConStr = sb.ToString()

            Dim serializer As New XmlSerializer(GetType(WkEntityConfigFile))

            Dim readConfig As Boolean = False
            ' The XML's PathUserSetting folder is checked first. Its value is copied into
            ' sharedInfo even when that folder holds no connection file.
            If File.Exists(pathXml) Then
                Using stream = New FileStream(pathXml, FileMode.Open, FileAccess.Read)
                    Dim data As WkEntityConfigFile
                    data = serializer.Deserialize(stream)
                    stream.Close()

                    If System.IO.File.Exists(data.PathUserSetting & useFileName) Then
                        pathXml = data.PathUserSetting & useFileName
                        readConfig = True
                    End If
                    sharedInfo.PathUserSetting = data.PathUserSetting
                End Using
            End If

            ' Fallback order is ApplicationFolderPath, then GetAppDataRoot2. If neither file
            ' exists, the built string is used.
            If readConfig = False Then
                If System.IO.File.Exists(connectCustom) Then
                    readConfig = True
                    pathXml = connectCustom
                Else
                    If System.IO.File.Exists(connectDefault) Then
                        readConfig = True
                        pathXml = connectDefault
                    End If
                End If
            End If


            Dim useConnText As Boolean = readConfig
            If useConnText Then
                If readConText Then
                    _useConnectText = True
                    Using reader As New System.IO.StreamReader(pathXml, System.Text.Encoding.GetEncoding("Shift-JIS"))
                        Dim line As String
                        lastConStr = ""
                        line = reader.ReadLine()
                        Dim cons() As String = line.Split(New Char() {";"c})
                        ' The last split segment is skipped, so the line must end with ';'. For
                        ' example, "Server=h;Port=1;Password=x;" splits into four parts, the last
                        ' one empty, and indexes 0 to 2 rebuild "Server=h;Port=1;Password=" plus
                        ' the decrypted x plus ";". A line without the trailing ';' loses its
                        ' final pair, and a segment without '=' ends in the outer Catch.
                        For index As Integer = 0 To cons.Length - 2
                            Dim param As String = cons(index)
                            ' The limit of two keeps any '=' inside a value as part of that value.
                            Dim paramCopy() As String = param.Split(New Char() {"="c}, 2)
                            lastConStr += paramCopy(0) & "="
                            ' The key match is exact and case-sensitive, so a key written as
                            ' "password" is copied without decryption.
                            If paramCopy(0) = "Password" Then
                                If Not Me._noDecrypt Then
                                    Try
                                        lastConStr += TripleDes.DecryptString(paramCopy(1), Nothing, Nothing) & ";"
                                    Catch ex As Exception
                                        Dim intoHash As Hashtable = LogWriterUtility.LogAdd("エラー情報", LogMessageUtility.GetBaseExceptionInfo(ex, ""), Nothing)
                                        ' A value that cannot be decrypted is logged and then used
                                        ' as plain text, so the connection is still attempted.
                                        LogWriterUtility.LogWarn("復号化に失敗しました", intoHash)
                                        lastConStr += paramCopy(1) & ";"
                                    End Try
                                Else
                                    lastConStr += paramCopy(1) & ";"
                                End If
                            Else
                                lastConStr += paramCopy(1) & ";"
                            End If

                        Next

                        ' The second line needs five '|' fields: user, password, database, address
                        ' and port. These update sharedInfo only, not the connection string. The
                        ' port read here is the one the retry in the Catch tests.
                        line = reader.ReadLine()
                        Dim ids() As String = line.Split(New Char() {"|"c})
                        sharedInfo.DbUserName = ids(0)
                        If Not Me._noDecrypt Then
                            Try
                                sharedInfo.DbPassWord = TripleDes.DecryptString(ids(1), Nothing, Nothing)
                            Catch ex As Exception
                                Dim intoHash As Hashtable = LogWriterUtility.LogAdd("エラー情報", LogMessageUtility.GetBaseExceptionInfo(ex, ""), Nothing)
                                LogWriterUtility.LogWarn("復号化に失敗しました", intoHash)
                                sharedInfo.DbPassWord = ids(1)
                            End Try
                        Else
                            sharedInfo.DbPassWord = ids(1)
                        End If
                        sharedInfo.DbName = ids(2)
                        sharedInfo.DbAddress = ids(3)
                        sharedInfo.DbPort = ids(4)
                    End Using
                End If
            End If

            Me.ConnectionString = lastConStr

            ' The logged copy replaces the value after any "password=" with asterisks.
            LogWriterUtility.LogInfo("接続情報: " & System.Text.RegularExpressions.Regex.Replace(If(Me.ConnectionString(), ""), "(?i)(password\s*=)[^;]*", "$1****"))
            MyBase.Open()

            Return True
        Catch ex As Exception
            ' A failure on port 59626 retries once on 59625. By then DbUserName is set, so the
            ' retry skips the file and builds the string from sharedInfo. If the retry also fails,
            ' its exception propagates, the lines below do not run, and DbPort stays 59625.
            If sharedInfo.DbPort = "59626" Then
                sharedInfo.DbPort = "59625"
                If Me.MyOpen(sharedInfo) Then
                    Return True
                End If
            End If

            Dim intoHash As Hashtable = LogWriterUtility.LogAdd("エラー情報", LogMessageUtility.GetBaseExceptionInfo(ex, ""), Nothing)
            LogWriterUtility.LogWarn("DB接続処理で失敗しました。", intoHash)
            Throw
        End Try
    End Function
End Class
End Namespace
