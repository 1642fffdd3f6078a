' Wraps a FolderBrowserDialog in a component that can mirror the chosen folder into a Label or
' TextBox and keep it in an XML file between runs. ShowDialog seeds the dialog from the linked
' control's text, copies an OK selection back, and can then call SaveFolderSetting;
' ReadFileSetting restores the saved path into the control. Both persistence methods build the
' file location through MyFPathDirPath and MyFPathFileName, and they stop early when
' ExistsFolderSettingSaveDir reports a missing folder. The file name depends on the prefix, the
' access key and the linked control's name, so these must match between saving and reading.
Namespace Forms
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.FolderBrowserDialog))> _
Public Class FolderBrowserDialogExBase
  Inherits System.ComponentModel.Component

#Region " 公開定数 "
  ''' <summary>
  ''' フォルダパスの保存情報を保存するフォルダ指定を行うときの列挙体です。
  ''' </summary>
  Public Enum FolderPathSaveDirModeList
    ''' <summary>
    ''' フォルダ指定なし
    ''' </summary>
    Normal

    ''' <summary>
    ''' プログラム用データ保存フォルダ　Ex.[\Document And Settings\UserName\Application Data]
    ''' </summary>
    ApplicationData

    ''' <summary>
    ''' ローカルのみ有効な、プログラム用データ保存フォルダ　Ex.[\Document And Settings\UserName\Local Settings\Application Data]
    ''' </summary>
    LocalApplicationData

    ''' <summary>
    ''' プログラムフォルダ
    ''' </summary>
    MyProgram
  End Enum
#End Region

#Region " フィールド "
  ''' <summary>
  ''' オグジナルのコントロール
  ''' </summary>
  Private _myFolderBrowserDialog As New System.Windows.Forms.FolderBrowserDialog

  ''' <summary>
  ''' 表示、入力に使われるコントロール
  ''' </summary>
  Private _folderPathLinkControl As System.Windows.Forms.Control

  ''' <summary>
  ''' Part of the settings file name; different keys let several instances linked to controls with
  ''' the same name keep separate files.
  ''' </summary>
  Private _folderPathAccessKey As String = ""
#End Region

#Region " コンストラクタ "
  Public Sub New()
  End Sub

  Public Sub New(ByVal container As System.ComponentModel.IContainer)
    Me.New()
    ' Registering with the container lets the container dispose this component, which in turn
    ' disposes the inner dialog.
    container.Add(Me)
  End Sub
#End Region

#Region " Dispose "
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing = True Then
        If _myFolderBrowserDialog IsNot Nothing Then
          _myFolderBrowserDialog.Dispose()
        End If
        ' The linked control is only released, not disposed, so its lifetime stays with whoever
        ' owns it.
        _folderPathLinkControl = Nothing
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub
#End Region

#Region " 公開プロパティ "
  ''' <summary>
  ''' 使用するFolderBrowserDialogコントロールを設定します。
  ''' </summary>
  <System.ComponentModel.Description("使用するFolderBrowserDialogコントロールです。"), _
    System.ComponentModel.Category("連携"), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property MyFolderBrowserDialog() As System.Windows.Forms.FolderBrowserDialog
    Get
      Return _myFolderBrowserDialog
    End Get
  End Property

  ''' <summary>
  ''' フォルダパスの表示、入力に使用するコントロールを設定、取得します。
  ''' </summary>
  <System.ComponentModel.Description("フォルダパスの表示、入力に指定されているコントロールを" & _
                                     "設定します。現在は、TextBox、Labelのみ選択可能です。"), _
    System.ComponentModel.Category("連携"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.Control), "Nothing")> _
  Public Property FolderPathLinkControl() As System.Windows.Forms.Control
    Get
      Return _folderPathLinkControl
    End Get
    Set(ByVal value As System.Windows.Forms.Control)

      ' Nothing unlinks the control; after that, saving falls back to the dialog's SelectedPath
      ' and the file name carries no control name.
      If value Is Nothing Then
        _folderPathLinkControl = Nothing
        Exit Property
      End If

      If TypeOf value Is System.Windows.Forms.Label OrElse _
         TypeOf value Is System.Windows.Forms.TextBox Then

        _folderPathLinkControl = value
      Else
        ' Any other control type is refused with a message box, and the previous value stays in
        ' place.
        MessageBox.Show("このプロパティには、ラベル、テキストボックスしか" & _
                        "設定できません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Property
      End If
    End Set
  End Property

  <System.ComponentModel.Description("フォルダパスの保存情報へのアクセスキーを設定します。この文字列を使用してフォルダパス情報の保存、読込を行います。"), _
    System.ComponentModel.Category("Extend - 保存設定"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("")> _
  Public Property FolderPathAccessKey() As String
    Get
      Return _folderPathAccessKey
    End Get
    Set(ByVal value As String)
      _folderPathAccessKey = value
    End Set
  End Property

  ''' <summary>
  ''' フォルダパス保存先フォルダのモードを設定します。
  ''' </summary>
  <System.ComponentModel.Description("フォルダパス保存先フォルダのモードを設定します。ここで...UserName\Local Settings\Application Dataなどを保存先として指定できます。"), _
    System.ComponentModel.Category("Extend - 保存設定"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(GetType(FolderPathSaveDirModeList), "LocalApplicationData")> _
  Public Overridable Property FolderPathSaveDirMode() As FolderPathSaveDirModeList = FolderPathSaveDirModeList.LocalApplicationData

  ''' <summary>
  ''' フォルダパスの保存先フォルダのパスを設定します。相対パス(ディレクトリのみ)で設定します。
  ''' </summary>
  <System.ComponentModel.Description("フォルダパスの保存先フォルダのパス(ファイル名含まず)を設定します。相対パス" & _
          "での設定も可能です。Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。"), _
     System.ComponentModel.Category("Extend - 保存設定"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DefaultValue("")> _
  Public Overridable Property FolderPathSaveDir() As String = ""

  ''' <summary>
  ''' Example: prefix "FPath", access key "Proj" and a control named txtFolder give the file name
  ''' FPathProjtxtFolder.xml, as built in MyFPathFileName.
  ''' </summary>
  <System.ComponentModel.Description("フォルダパスの保存先ファイル名のプリフィックスを指定します。実際に保存されるファイル名は、" & _
                                     "[ FilePathSaveFilePf ]プロパティ + [ FilePathAccessKey ]プロパティ + " & _
                                     "[ FilePathLinkControl.Name ]プロパティ + [ .xml ]です。"), _
     System.ComponentModel.Category("Extend - 保存設定"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DefaultValue("FPath")> _
  Public Property FolderPathSaveFilePf() As String = "FPath"
#End Region

#Region " 公開メソッド "
  ''' <summary>
  ''' FilePathLinkControlプロパティで設定したコントロールのテキストをファイルへ
  ''' 保存します。
  ''' </summary>
  Public Sub SaveFolderSetting()

    If ExistsFolderSettingSaveDir() = False Then
      Exit Sub
    End If

    Dim entity As New ZenneNo.Entity.FolderBrowserDialogSaveEntity

    ' The linked control's text takes priority over the dialog's SelectedPath, so text typed into
    ' a linked TextBox is saved even if the dialog was never shown.
    If _folderPathLinkControl IsNot Nothing Then
      entity.FolderPath = _folderPathLinkControl.Text
    Else
      entity.FolderPath = MyFolderBrowserDialog.SelectedPath
    End If

    ZenneNo.Utility.SharedIO.XmlSerialize(MyFPathFullPath(), _
      GetType(ZenneNo.Entity.FolderBrowserDialogSaveEntity), entity)
  End Sub

  ''' <summary>
  ''' 設定ファイルを読込、保存しているコントロールへ書き出します。
  ''' </summary>
  Public Sub ReadFileSetting()

    If ExistsFolderSettingSaveDir() = False Then
      Exit Sub
    End If

    ' With no saved file the linked control is cleared, so it does not keep text from before the
    ' read.
    If System.IO.File.Exists(MyFPathFullPath()) = False Then
      If _folderPathLinkControl IsNot Nothing Then
        _folderPathLinkControl.Text = ""
      End If
      Exit Sub
    End If

    Dim entity As ZenneNo.Entity.FolderBrowserDialogSaveEntity

    entity = CType(ZenneNo.Utility.SharedIO.XmlDeSerialize(MyFPathFullPath(), _
                                                       GetType(ZenneNo.Entity.FolderBrowserDialogSaveEntity)),  _
                 ZenneNo.Entity.FolderBrowserDialogSaveEntity)

    ' Without a linked control the read value is discarded; the dialog's SelectedPath is not set
    ' here because ShowDialog clears and reseeds it anyway.
    If _folderPathLinkControl IsNot Nothing Then
      _folderPathLinkControl.Text = entity.FolderPath
    End If
  End Sub

  ''' <summary>
  ''' FolderBrowserDialogをShowしディレクトリ選択を行います。このメソッドは、
  ''' 選択したディレクトリを記憶、読込できます。
  ''' </summary>
  ''' <param name="isSave">選択したフォルダパスを保存する場合、Trueを設定します。</param>
  Public Function ShowDialog(ByVal isSave As Boolean) As System.Windows.Forms.DialogResult
    Return ShowDialog(isSave, Nothing)
  End Function

  Public Function ShowDialog(ByVal isSave As Boolean, _
                             ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult

    ' Cleared first so that a selection from an earlier call does not carry over when the linked
    ' control is empty or absent.
    MyFolderBrowserDialog.SelectedPath = ""

    If _folderPathLinkControl IsNot Nothing AndAlso _folderPathLinkControl.Text.Length <> 0 Then
      ' Anything the setter throws for unusable text is swallowed, which leaves the dialog with
      ' the empty starting folder set above.
      Try
        MyFolderBrowserDialog.SelectedPath = _folderPathLinkControl.Text
      Catch ex As Exception
      End Try
    End If

    Dim result As System.Windows.Forms.DialogResult

    If owner Is Nothing Then
      result = _myFolderBrowserDialog.ShowDialog()
    Else
      result = _myFolderBrowserDialog.ShowDialog(owner)
    End If

    ' Cancel or any other non-OK result returns before the linked control or the settings file is
    ' touched.
    If result <> DialogResult.OK Then
      Return result
    End If

    If _folderPathLinkControl IsNot Nothing Then
      _folderPathLinkControl.Text = MyFolderBrowserDialog.SelectedPath
    End If

    If isSave = True AndAlso result = DialogResult.OK Then
      SaveFolderSetting()
    End If

    Return result
  End Function
#End Region

#Region " 非公開メソッド "
  ''' <summary>
  ''' FilePathSaveDirプロパティとFilePathSaveDirModeプロパティから、FilePathLinkControlプロパティに表示されている
  ''' ファイルパスの保存先、読込先フォルダのフルパスを取得します。
  ''' </summary>
  Private Function MyFPathDirPath() As String
    Dim dirPath As String = ""
    ' Resets the process-wide current directory to the program folder. This makes relative paths
    ' such as .\Sample, and the bare file name in MyFPathFullPath, resolve against the
    ' executable's folder rather than wherever the process was started.
    System.Environment.CurrentDirectory = Application.StartupPath

    ' Reads the backing field of the FolderPathSaveDirMode auto-property, whose default is
    ' LocalApplicationData.
    Select Case _folderPathSaveDirMode

      Case FolderPathSaveDirModeList.Normal
        ' An empty value stores the file in the program folder.
        If FolderPathSaveDir = "" Then Return ""
        Return System.IO.Path.GetFullPath(FolderPathSaveDir)

      Case FolderPathSaveDirModeList.ApplicationData
        dirPath = ZenneNo.Utility.SharedApplication.GetSpFolderApplicationData()

      Case FolderPathSaveDirModeList.LocalApplicationData
        dirPath = ZenneNo.Utility.SharedApplication.GetSpFolderLocalApplicationData()

      Case FolderPathSaveDirModeList.MyProgram
        dirPath = Application.StartupPath
    End Select

    ' Example: in LocalApplicationData mode with FolderPathSaveDir "Sample", the result is the
    ' local application-data folder followed by \Sample.
    Return System.IO.Path.GetFullPath(dirPath & "\" & FolderPathSaveDir)

  End Function
#End Region

#Region " private "
  Private Function MyFPathFullPath() As String
    Dim dirPath As String = MyFPathDirPath()
    ' An empty directory means Normal mode with no FolderPathSaveDir. GetFullPath then resolves
    ' the bare file name against the current directory, which the call above has just set to the
    ' program folder.
    If dirPath = "" Then Return System.IO.Path.GetFullPath(MyFPathFileName())
    Return dirPath & "\" & MyFPathFileName()
  End Function

  Private Function MyFPathFileName() As String
    Dim controlName As String = ""
    If _folderPathLinkControl IsNot Nothing Then
      controlName = _folderPathLinkControl.Name
    End If
    ' The control name is read at call time, so renaming the linked control or changing the prefix
    ' or key points to a different file, and the earlier setting is no longer found.
    Return Me.FolderPathSaveFilePf & Me.FolderPathAccessKey & controlName & ".xml"
  End Function
#End Region

  Private Function ExistsFolderSettingSaveDir() As Boolean
    ' An empty directory skips the check because it resolves to the program folder. Otherwise a
    ' missing folder shows an error box and makes SaveFolderSetting and ReadFileSetting return
    ' without doing anything; the folder is never created here.
    If MyFPathDirPath() <> "" Then
      If System.IO.Directory.Exists(MyFPathDirPath()) = False Then
        Dim strb As New System.Text.StringBuilder
        strb.Append("フォルダパス等の設定保存先が見つかりません。").Append(ControlChars.CrLf)
        strb.Append("保存先のパスが正しいか確認してください。").Append(ControlChars.CrLf)
        strb.Append(ControlChars.CrLf)
        strb.Append("保存先のパス：").Append(MyFPathDirPath)
        MessageBox.Show(strb.ToString, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End If
    End If
    Return True
  End Function
End Class
End Namespace
