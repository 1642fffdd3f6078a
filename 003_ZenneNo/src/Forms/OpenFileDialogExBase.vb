' A designer component that wraps an OpenFileDialog and remembers the chosen file path in an XML
' file. ShowDialog seeds the dialog from the linked TextBox or Label, writes the chosen path back
' to it, and can save it. ReadFileSetting restores that text later. The storage file name is built
' from a prefix, an access key and the linked control's name. Its folder is resolved from
' FilePathSaveDirMode and FilePathSaveDir, and both storage methods first check that the folder
' exists.
Imports System.ComponentModel
Imports ZenneNo.Utility
Imports ZenneNo.Entity

Namespace Forms

    ''' <summary>オープンファイルダイアログ制御</summary>
    ''' <remarks>読込に特化(書込は未実装)</remarks>
    <ToolboxBitmap(GetType(OpenFileDialog))> _
    Public Class OpenFileDialogExBase
        Inherits System.ComponentModel.Component

        ''' <summary>ファイルパスディレクトリのパスダイアログ作成モード</summary>
        ''' <remarks></remarks>
        Public Enum FilePathSaveDirModeList As Integer
            ''' <summary>フォルダのパス情報をそのまま使用する</summary>
            ''' <remarks></remarks>
            Normal = 0
            ''' <summary>Applicationフォルダ - C:\Users\ %UserName% \AppData\Roaming </summary>
            ''' <remarks></remarks>
            ApplicationData
            ''' <summary>Application(Local)フォルダ - C:\Users\ %UserName% \AppData\Local </summary>
            ''' <remarks></remarks>
            LocalApplicationData
            ''' <summary>呼び出し元のプログラムのパス</summary>
            ''' <remarks></remarks>
            MyProgram
        End Enum

#Region "Constractor"

        ''' <summary>
        ''' Nothing extra to set up; the inner dialog is created with the field.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.New()
            ' Registering with the container lets the form's designer-generated components
            ' container dispose this component with the form.
            container.Add(Me)
        End Sub

#End Region


#Region "Disposeパターン"

        ''' <summary>
        ''' Disposes the owned dialog and drops the link reference; the linked control itself
        ''' belongs to the form and is not disposed here.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing = True Then
                    If _myOpenFileDialog Is Nothing = False Then
                        _myOpenFileDialog.Dispose()
                    End If
                    _filePathLinkControl = Nothing
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

#End Region


#Region "プロパティ"

#Region "Public - 内包プロパティ"

        ''' <summary>
        ''' Owned by this component and exposed with Content serialization, so the designer saves
        ''' settings such as Filter on this same instance.
        ''' </summary>
        Private _myOpenFileDialog As New OpenFileDialog

        ''' <summary>内部に保有するOpenFileDialogを取得します。</summary>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("連携"), _
         Description("使用するオープンファイルダイアログコントロールです。"), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property MyOpenFileDialog() As OpenFileDialog
            Get
                Return _myOpenFileDialog
            End Get
        End Property

#End Region

#Region "Public - パス取得先ファイルパスコントロール"

        ''' <summary>
        ''' Source and target of the path text, and its Name also becomes part of the storage file
        ''' name.
        ''' </summary>
        Private _filePathLinkControl As Control

        ''' <summary>ファイルパス参照コントロール(TextBox,Label)を設定してください</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("連携"), _
         Description("ファイルパスの表示、入力に指定されているコントロールを設定します。現在は、TextBox、Labelのみ選択可能です。"), _
         DefaultValue(GetType(Control), "Nothing")> _
        Public Property FilePathLinkControl() As Control
            Get
                Return _filePathLinkControl
            End Get
            Set(ByVal value As Control)

                ' Nothing is accepted and unlinks the control.
                If value Is Nothing Then
                    _filePathLinkControl = Nothing
                    Exit Property
                End If

                If TypeOf (value) Is Label OrElse TypeOf (value) Is TextBox Then
                    _filePathLinkControl = value
                Else
                    ' Any other control type is rejected with a message box, and the previous
                    ' value is kept.
                    MessageBox.Show("このプロパティには、ラベル、テキストボックスしか設定できません。", _
                                    "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Property
                End If

            End Set
        End Property
#End Region

#End Region


#Region "Public - StorageProperty"

        ''' <summary>
        ''' Part of the storage file name; distinct keys let several dialogs on one form keep
        ''' separate saved paths.
        ''' </summary>
        Private _filePathAccessKey As String = "" 'ファイルパス設定の保存・読込に関する情報
        ''' <summary>ファイルパスの保存情報アクセスキー</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("Extend - 保存設定"), _
         Description("ファイルパスの保存情報へのアクセスキーを設定します。この文字列を使用してファイルパス情報の保存、読込を行います。"), _
         DefaultValue("")> _
        Public Property FilePathAccessKey() As String
            Get
                Return _filePathAccessKey
            End Get
            Set(ByVal value As String)
                _filePathAccessKey = value
            End Set
        End Property

        ''' <summary>
        ''' Decides which base folder FilePathSaveDir is combined with; see MyFPathDirPath.
        ''' </summary>
        Private _filePathSaveDirMode As FilePathSaveDirModeList = FilePathSaveDirModeList.LocalApplicationData
        ''' <summary>フォルダのパス再現モード</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("Extend - 保存設定"), _
         Description("ファイルパス保存先フォルダのモードを設定します。ここで...UserName\Local Settings\Application Dataなどを保存先として指定できます。"), _
         DefaultValue(GetType(FilePathSaveDirModeList), "LocalApplicationData")> _
        Public Overridable Property FilePathSaveDirMode() As FilePathSaveDirModeList
            Get
                Return _filePathSaveDirMode
            End Get
            Set(ByVal value As FilePathSaveDirModeList)
                _filePathSaveDirMode = value
            End Set
        End Property

        ''' <summary>
        ''' Relative values resolve against the program folder, because MyFPathDirPath sets the
        ''' current directory to the startup path first.
        ''' </summary>
        Private _filePathSaveDir As String = "" 'フォルダパス
        ''' <summary>ファイルパス保存先フォルダのパス</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("Extend - 保存設定"), _
         Description("ファイルパスの保存先フォルダのパス(ファイル名含まず)を設定します。相対パスでの設定も可能です。" _
                    & "Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。"), _
         DefaultValue("")> _
        Public Overridable Property FilePathSaveDir() As String
            Get
                Return _filePathSaveDir
            End Get
            Set(ByVal value As String)
                _filePathSaveDir = value
            End Set
        End Property

        ''' <summary>
        ''' The first part of the storage file name, before FilePathAccessKey and the link control's
        ''' name.
        ''' </summary>
        Private _filePathSaveFilePf As String = "FPath" '保存ファイル名の付属文字
        ''' <summary>ファイルパスの保存先ファイル名のプリフィックス</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True), _
         Category("Extend - 保存設定"), _
         Description("ファイルパスの保存先ファイル名のプリフィックスを指定します。実際に保存されるファイル名は、" _
                     & "[ FilePathSaveFilePf ]プロパティ + [ FilePathAccessKey ]プロパティ + [ FilePathLinkControl.Name ]プロパティ + " _
                     & "[ .xml ]です。"), _
         DefaultValue("FPath")> _
        Public Property FilePathSaveFilePf() As String
            Get
                Return _filePathSaveFilePf
            End Get
            Set(ByVal value As String)
                _filePathSaveFilePf = value
            End Set
        End Property

#End Region


#Region "Public - Storage用関数 : SaveFileSetting - ReadFileSetting"

        ''' <summary>FilePathControlのTextを保存する</summary>
        ''' <remarks></remarks>
        Public Sub SaveFileSetting()

            ' Saving is skipped when the target folder does not exist; the user has already been
            ' warned by a message box.
            If ExistsPrintSettingSaveDir() = False Then Exit Sub

            Dim myEntity As New OpenFileDialogSaveEntity
            If Me._filePathLinkControl Is Nothing = False Then
                ' The link control's text is preferred, so a path the user typed by hand is saved;
                ' without a link control, the dialog's last FileName is used.
                myEntity.FilePath = Me._filePathLinkControl.Text
            Else
                myEntity.FilePath = Me.MyOpenFileDialog.FileName
            End If
            SharedIO.XmlSerialize(MyFPathFullPath, GetType(OpenFileDialogSaveEntity), myEntity)

        End Sub

        ''' <summary>FilePathControlのTextを読み込む</summary>
        ''' <remarks></remarks>
        Public Sub ReadFileSetting()

            ' The folder check runs first; if it fails, the link control keeps its current text.
            If ExistsPrintSettingSaveDir() = False Then Exit Sub

            If System.IO.File.Exists(MyFPathFullPath) = False Then
                ' A missing storage file means nothing was saved yet, so the linked text is
                ' cleared rather than left stale.
                If Me._filePathLinkControl Is Nothing = False Then
                    Me._filePathLinkControl.Text = ""
                End If
                Exit Sub
            End If

            Dim myEntity As OpenFileDialogSaveEntity = DirectCast(SharedIO.XmlDeSerialize(MyFPathFullPath, _
                                                                   GetType(OpenFileDialogSaveEntity)), OpenFileDialogSaveEntity)
            ' The loaded path is applied only to a link control; the dialog's FileName is not
            ' restored.
            If Me._filePathLinkControl Is Nothing = False Then
                Me._filePathLinkControl.Text = myEntity.FilePath
            End If

        End Sub

#End Region


#Region "Public - Method"

        ''' <summary>ShowDialogを呼び出します</summary>
        ''' <param name="isSave">Savaが可能ならばSaveを行います</param>
        ''' <returns>ダイアログの結果を返却します</returns>
        ''' <remarks></remarks>
        Public Function ShowDialog(ByVal isSave As Boolean) As DialogResult
            Return Me.ShowDialog(isSave, Nothing)
        End Function

        ''' <summary>ShowDialogを呼び出します</summary>
        ''' <param name="isSave">Savaが可能ならばSaveを行います</param>
        ''' <returns>ダイアログの結果を返却します</returns>
        ''' <remarks></remarks>
        Public Function ShowDialog(ByVal isSave As Boolean, ByVal owner As System.Windows.Forms.IWin32Window) As DialogResult

            ' Reset on every call so a previous call's folder does not carry over when the link
            ' control is empty.
            Me.MyOpenFileDialog.InitialDirectory = ""
            If Me._filePathLinkControl Is Nothing = False AndAlso Me._filePathLinkControl.Text.Length <> 0 Then
                ' GetDirectoryName and GetFileName throw on paths with invalid characters; the
                ' exception is swallowed so the dialog still opens without a starting folder.
                Try
                    'ここでコードが変更している場合には、FullPath設定出来ないので
                    Me.MyOpenFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(Me._filePathLinkControl.Text)
                    Me.MyOpenFileDialog.FileName = System.IO.Path.GetFileName(Me._filePathLinkControl.Text)
                Catch ex As Exception

                End Try
            End If

            ' The owner overload keeps the dialog modal to the given window; without an owner, the
            ' default ShowDialog is used.
            Dim ret As DialogResult
            If owner Is Nothing Then
                ret = Me._myOpenFileDialog.ShowDialog()
            Else
                ret = Me._myOpenFileDialog.ShowDialog(owner)
            End If

            ' Cancel or any other non-OK result leaves the linked text and the saved file
            ' unchanged.
            If ret <> Windows.Forms.DialogResult.OK Then Return ret

            If Me._filePathLinkControl Is Nothing = False Then
                ' The chosen full path overwrites the linked text, and SaveFileSetting reads that
                ' text when saving.
                Me._filePathLinkControl.Text = Me.MyOpenFileDialog.FileName
            End If

            If isSave = True AndAlso ret = Windows.Forms.DialogResult.OK Then
                SaveFileSetting()
            End If

            Return ret

        End Function

#End Region


#Region "付随関数"

        ''' <summary>フォルダパスを実パスに変換する</summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function MyFPathDirPath() As String

            Dim myDirPath As String = ""

            ' Changes the process-wide current directory so that relative FilePathSaveDir values
            ' and GetFullPath resolve against the program folder.
            System.Environment.CurrentDirectory = Application.StartupPath
            Select Case _filePathSaveDirMode
                Case FilePathSaveDirModeList.Normal
                    ' In Normal mode FilePathSaveDir is used on its own; an empty value
                    ' stores the file in the program folder.
                    If Me.FilePathSaveDir = "" Then Return ""
                    ' Example: with a startup path of C:\App and FilePathSaveDir .\Sample, the
                    ' result is C:\App\Sample.
                    Return System.IO.Path.GetFullPath(Me.FilePathSaveDir)
                Case FilePathSaveDirModeList.ApplicationData
                    myDirPath = SharedApplication.GetSpFolderApplicationData
                Case FilePathSaveDirModeList.LocalApplicationData
                    myDirPath = SharedApplication.GetSpFolderLocalApplicationData
                Case FilePathSaveDirModeList.MyProgram
                    myDirPath = Application.StartupPath
            End Select

            ' In the other modes FilePathSaveDir is a subfolder under the chosen base. Example:
            ' MyProgram with Sample under C:\App gives C:\App\Sample.
            Return System.IO.Path.GetFullPath(myDirPath & "\" & Me.FilePathSaveDir)

        End Function

        Private Function MyFPathFullPath() As String
            Dim dirPath As String = MyFPathDirPath()
            ' An empty folder means the program folder, because the relative file name resolves
            ' against the current directory set by MyFPathDirPath.
            If dirPath = "" Then Return System.IO.Path.GetFullPath(MyFPathFileName())
            Return dirPath & "\" & MyFPathFileName()
        End Function

        Private Function MyFPathFileName() As String
            Dim linkName As String = ""
            If _filePathLinkControl Is Nothing = False Then linkName = _filePathLinkControl.Name
            ' Example: prefix FPath, key Main and link control txtPath give FPathMaintxtPath.xml;
            ' without a link control, the name part is left out.
            Return FilePathSaveFilePf & FilePathAccessKey & linkName & ".xml"
        End Function

        ''' <summary>ファイルパス設定の保存に必要なフォルダがあるか？</summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ExistsPrintSettingSaveDir() As Boolean

            ' An empty folder path stands for the program folder, which exists, so no check is
            ' needed.
            If Me.MyFPathDirPath = "" Then Return True
            ' The folder is not created here; a missing folder is reported to the user and stops
            ' both save and load.
            If System.IO.Directory.Exists(MyFPathDirPath()) = False Then
                Dim sb As New System.Text.StringBuilder
                sb.Append("ファイルパス等の設定保存先が見つかりません。").Append(ControlChars.CrLf)
                sb.Append("保存先のパスが正しいか確認してください。").Append(ControlChars.CrLf)
                sb.Append(ControlChars.CrLf)
                sb.Append("保存先のパス：").Append(MyFPathDirPath())
                MessageBox.Show(sb.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Return True

        End Function

#End Region

    End Class

End Namespace
