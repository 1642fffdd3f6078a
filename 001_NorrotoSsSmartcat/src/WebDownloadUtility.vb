' Downloads one file over HTTP into a local folder through a single shared WebClient, reporting
' progress and outcome through shared fields. Callers set the URL, file name, save folder, message
' text and proxy settings, then call DownloadFg. DownloadFg starts Download and keeps processing
' window messages until the completion handler moves the result out of Running. Download builds
' the URI, creates the client and attaches its two handlers once, applies the proxy mode, and
' starts an asynchronous transfer. The progress handler rewrites StatusDisp, and the completion
' handler sets DLResult and ErrMsg.
Imports System.Net

Public Class WebDownloadUtility

    ' DLResult
    Public Enum menmResult
        OK = 0
        Running = 1
        Err = -1
        Warn = 9
    End Enum


#Region "プロパティ"

    Private Shared _statusDisp As String
    Public Shared Property StatusDisp() As String
        Get
            Return _statusDisp
        End Get
        Set(ByVal value As String)
            _statusDisp = value
        End Set
    End Property

    Public Shared WriteOnly Property DLURL() As String
        Set(ByVal value As String)
            mstrDLURL = value
        End Set
    End Property
    Public Shared WriteOnly Property DLFileName() As String
        Set(ByVal value As String)
            mstrDLFileName = value
        End Set
    End Property
    Public Shared WriteOnly Property DLFileSavePath() As String
        Set(ByVal value As String)
            mstrDLFileSavePath = value
        End Set
    End Property
    Public Shared WriteOnly Property Message() As String
        Set(ByVal value As String)
            mstrMessage = value
        End Set
    End Property

    Public Shared ReadOnly Property DLResult() As menmResult
        Get
            Return mintResult
        End Get
    End Property
    Public Shared ReadOnly Property ErrMsg() As String
        Get
            Return mstrErrMsg
        End Get
    End Property

    ''' <summary>
    ''' These values match the integer kept in _proxyAuthType; the default of 1 (InternetOption)
    ''' leaves the client's proxy untouched.
    ''' </summary>
    Public Enum menmProxyAuthType
        NoProxy = 0
        InternetOption = 1
        Windows = 2
        Application = 3
    End Enum
    Private Shared _proxyAuthType As Integer = 1
    Public Shared Property ProxyAuthType() As Integer
        Get
            Return _proxyAuthType
        End Get
        Set(ByVal value As Integer)
            _proxyAuthType = value
        End Set
    End Property
    ''' <summary>
    ''' A non-numeric string leaves the mode unchanged; CInt rounds, so "2.6" becomes 3
    ''' (Application), and any number outside 0–3 falls to Case Else in Download and acts like
    ''' InternetOption.
    ''' </summary>
    Public Shared Sub SetProxyAuthType(ByVal value As String)
        If IsNumeric(value) Then
            _proxyAuthType = CInt(value)
        End If
    End Sub
    ''' <summary>
    ''' Reads true only for mode 0; setting false always selects Application (3), so a previous
    ''' InternetOption or Windows mode is lost.
    ''' </summary>
    Public Shared Property NoProxy() As Boolean
        Get
            If _proxyAuthType = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                _proxyAuthType = 0
            Else
                _proxyAuthType = 3
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the exact string "1" selects NoProxy; "0", an empty string or any other text selects
    ''' Application.
    ''' </summary>
    Public Shared Sub SetNoProxy(ByVal value As String)
        If value = "1" Then
            _proxyAuthType = 0
        Else
            _proxyAuthType = 3
        End If
    End Sub
    Private Shared _proxyUser As String = String.Empty
    Public Shared Property ProxyUser() As String
        Get
            Return _proxyUser
        End Get
        Set(ByVal value As String)
            _proxyUser = value
        End Set
    End Property
    Private Shared _proxyPassword As String = String.Empty
    Public Shared Property ProxyPassword() As String
        Get
            Return _proxyPassword
        End Get
        Set(ByVal value As String)
            _proxyPassword = value
        End Set
    End Property

    Private Shared _urlTimestamp As Boolean = True
    ''' <summary>
    ''' Only "1" turns the timestamp query on; any other string turns it off.
    ''' </summary>
    Public Shared Property UrlTimestamp() As String
        Get
            If _urlTimestamp Then
                Return "1"
            Else

                Return "0"
            End If
        End Get
        Set(ByVal value As String)
            If value = "1" Then
                _urlTimestamp = True
            Else
                _urlTimestamp = False
            End If
        End Set
    End Property

#End Region


#Region "メンバー変数"

    Private Shared mDownloadClient As WebClient = Nothing
    Private Shared mstrDLURL As String = String.Empty
    Private Shared mstrDLFileName As String = String.Empty
    Private Shared mstrDLFileSavePath As String = String.Empty
    Private Shared mstrMessage As String = String.Empty
    Private Shared mintResult As menmResult = menmResult.Running
    Private Shared mstrErrMsg As String = String.Empty

    Private Const mcstrMsg_INIMst_DLURL As String = "ダウンロード元URL未設定"
    Private Const mcstrMsg_End As String = "ダウンロード完了"

#End Region

#Region "ダウンロード処理"

    ''' <summary>
    ''' Blocks the caller until the transfer ends, calling DoEvents so that queued messages and
    ''' events are processed while it waits. Any result other than OK becomes a BaseException
    ''' listing the error, URL, file name and folder, and the Catch below wraps it again.
    ''' </summary>
    Public Shared Sub DownloadFg()
        Dim blnError As Boolean = False
        Dim ds As New DataSet
        Try

            Download()

            ' When Download returns early because the URL is empty, DLResult is already Err, so
            ' this loop is skipped.
            Do While DLResult = menmResult.Running
                Application.DoEvents()
            Loop

            Select Case DLResult
                Case menmResult.OK
                    '正常

                Case Else
                    Dim strMsg As String
                    strMsg = "エラー内容：" & ErrMsg
                    strMsg = strMsg & ControlChars.NewLine & "ダウンロードサーバ：" & mstrDLURL
                    strMsg = strMsg & ControlChars.NewLine & "ダウンロードファイル名：" & mstrDLFileName
                    strMsg = strMsg & ControlChars.NewLine & "ダウンロード先フォルダ：" & mstrDLFileSavePath
                    Throw New ZenneNo.Exceptions.BaseException(strMsg, True)
            End Select
        Catch ex As Exception
            Throw New ZenneNo.Exceptions.BaseException(ex, True)
        Finally
            ' The client is disposed after every run, so the next call to Download creates a new
            ' one and attaches its handlers again.
            If mDownloadClient IsNot Nothing Then
                mDownloadClient.Dispose()
                mDownloadClient = Nothing
            End If
        End Try
    End Sub

    Public Shared Sub Download()

        Dim uri As Uri
        Dim strFilePath As String

        Try

            strFilePath = System.IO.Path.Combine(mstrDLFileSavePath, mstrDLFileName)

            ' An empty URL sets Err and the missing-URL text and returns before ClearStatus, so
            ' StatusDisp keeps its earlier text.
            If mstrDLURL.Length.Equals(0) Then
                mintResult = menmResult.Err
                mstrErrMsg = mcstrMsg_INIMst_DLURL
                Exit Sub
            End If

            ClearStatus()

            ' The 17-digit stamp (year through milliseconds) goes in a query string, so every
            ' request URL differs. The file name is joined to DLURL with no separator, so DLURL
            ' must already end with one.
            Dim strDate As String = Now.ToString("yyyyMMddHHmmssfff")
            If _urlTimestamp Then
                uri = New Uri(mstrDLURL & mstrDLFileName & "?" & strDate)
            Else
                uri = New Uri(mstrDLURL & mstrDLFileName)
            End If

            ' Handlers are attached only when the client is created, so a reused client never gets
            ' them twice.
            If mDownloadClient Is Nothing Then
                mDownloadClient = New WebClient()
                AddHandler mDownloadClient.DownloadProgressChanged, AddressOf DownloadClient_DownloadProgressChanged
                AddHandler mDownloadClient.DownloadFileCompleted, AddressOf DownloadClient_DownloadFileCompleted
            End If
            ' Windows and Application modes set credentials on the client's existing default
            ' proxy. In Application mode an empty user name leaves the credentials unchanged.
            Select Case ProxyAuthType
                Case menmProxyAuthType.NoProxy
                    mDownloadClient.Proxy = Nothing
                Case menmProxyAuthType.Windows
                    mDownloadClient.Proxy.Credentials = CredentialCache.DefaultCredentials
                Case menmProxyAuthType.Application
                    If ProxyUser.Length > 0 Then
                        mDownloadClient.Proxy.Credentials = New NetworkCredential(ProxyUser, ProxyPassword)
                    End If
                Case Else
                    '"InternetOption"
            End Select

            ' Returns at once; the outcome arrives later through DownloadFileCompleted.
            mDownloadClient.DownloadFileAsync(uri, strFilePath)

        Catch ex As Exception
            Throw New ZenneNo.Exceptions.BaseException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the result is Running; after cancellation the completion handler records the
    ''' outcome.
    ''' </summary>
    Public Shared Sub CancelDownload()
        Try
            Select Case DLResult
                Case menmResult.Running
                    mDownloadClient.CancelAsync()
                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception
            Throw New ZenneNo.Exceptions.BaseException(ex, True)
        End Try
    End Sub

    Private Shared Sub ClearStatus()
        mintResult = menmResult.Running
        _statusDisp = ""
    End Sub
    Private Shared Sub DownloadClient_DownloadProgressChanged(ByVal sender As System.Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' For example, the message "DL" at 50% with 512 of 1024 bytes gives "DL…50%(512/1024)".
        _statusDisp = mstrMessage & "…" & e.ProgressPercentage & "%(" & e.BytesReceived & "/" & e.TotalBytesToReceive & ")"
    End Sub
    ''' <summary>
    ''' On success ErrMsg holds the completion text rather than an error.
    ''' </summary>
    Private Shared Sub DownloadClient_DownloadFileCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then
            mintResult = menmResult.Err
            mstrErrMsg = e.Error.Message
        Else
            mintResult = menmResult.OK
            mstrErrMsg = mcstrMsg_End
        End If
    End Sub
    Public Shared Sub Dispose()
        If mDownloadClient IsNot Nothing Then
            mDownloadClient.Dispose()
            mDownloadClient = Nothing
        End If
    End Sub

#End Region

End Class
