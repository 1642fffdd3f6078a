' Wraps a standard save file dialog as a designer component. It can mirror the chosen path into a
' linked Label or TextBox and store that path in an XML file. ShowDialog seeds the dialog's folder
' and name from the linked control's text, shows it, writes the result back, and can call
' SaveFileSetting. ReadFileSetting restores the saved path into the linked control. The settings
' file location comes from FilePathSaveDirMode and FilePathSaveDir, and its name from the prefix,
' the access key and the linked control's name. Each location lookup sets the process current
' directory to the program folder.
Imports ZenneNo.Utility
Imports System.IO
Imports System.Text

Namespace Forms

    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.SaveFileDialog))> _
    Public Class SaveFileDialogExBase
        Inherits System.ComponentModel.Component

        Sub New()
            MyBase.New()
        End Sub

        Sub New(ByVal container As System.ComponentModel.IContainer)

            ' Chains to the parameterless constructor, then registers with the container so the
            ' component is disposed together with the form's other components.
            MyClass.New()

            container.Add(Me)

        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    If _mySaveFileDialog IsNot Nothing Then
                        ' The inner dialog belongs to this component and is disposed with it. The
                        ' linked control is only released, not disposed, because it belongs to the
                        ' form.
                        _mySaveFileDialog.Dispose()
                    End If

                    _filePathLinkControl = Nothing
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub


        <System.ComponentModel.Category("連携"), _
         System.ComponentModel.Description("使用するセーブファイルダイアログコントロールです。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property MySaveFileDialog() As System.Windows.Forms.SaveFileDialog
            Get
                Return _mySaveFileDialog

            End Get
        End Property
        Private _mySaveFileDialog As New System.Windows.Forms.SaveFileDialog


        <System.ComponentModel.Category("連携"), _
         System.ComponentModel.Description("ファイルパスの表示、入力に指定されているコントロールを設定します。現在は、TextBox、Labelのみ選択可能です。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.Control), "Nothing")> _
        Public Property FilePathLinkControl() As System.Windows.Forms.Control
            Get
                Return _filePathLinkControl
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                ' An unsupported control type shows a warning and leaves the previous link
                ' unchanged.
                If value Is Nothing Then
                    _filePathLinkControl = Nothing
                ElseIf TypeOf value Is Label OrElse _
                    TypeOf value Is TextBox Then
                    _filePathLinkControl = value
                Else
                    System.Windows.Forms.MessageBox. _
                        Show("このプロパティには、ラベル、テキストボックスしか設定できません。", _
                             "確認", _
                             MessageBoxButtons.OK, _
                             MessageBoxIcon.Exclamation)
                End If
            End Set
        End Property
        Private _filePathLinkControl As System.Windows.Forms.Control

        <System.ComponentModel.Category("Extend - 保存設定"), _
         System.ComponentModel.Description("ファイルパスの保存情報へのアクセスキーを設定します。" & _
                                           "この文字列を使用してファイルパス情報の保存、読込を行います。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue("")> _
        Public Property FilePathAccessKey() As String
            Get
                Return _filePathAccessKey
            End Get
            Set(ByVal value As String)
                _filePathAccessKey = value
            End Set
        End Property
        Private _filePathAccessKey As String = ""

        Public Enum FilePathSaveDirModeList As Integer
            Normal = 0
            ApplicationData = 1
            LocalApplicationData = 2
            MyProgram = 3
        End Enum

        <System.ComponentModel.Category("Extend - 保存設定"), _
         System.ComponentModel.Description("ファイルパス保存先フォルダのモードを設定します。ここで...UserName\Local Settings\Application Dataなどを保存先として指定できます。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue(GetType(FilePathSaveDirModeList), "LocalApplicationData")> _
        Public Overridable Property FilePathSaveDirMode() As FilePathSaveDirModeList
            Get
                Return _filePathSaveDirMode
            End Get
            Set(ByVal value As FilePathSaveDirModeList)
                _filePathSaveDirMode = value
            End Set
        End Property
        Private _filePathSaveDirMode As FilePathSaveDirModeList = FilePathSaveDirModeList.LocalApplicationData

        <System.ComponentModel.Category("Extend - 保存設定"), _
         System.ComponentModel.Description("ファイルパスの保存先フォルダのパス(ファイル名含まず)を設定します。相対パスでの設定も可能です。Ex.[ .\Sample ]と指定するとカレント直下のSampleフォルダが保存先となります。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue("")> _
        Public Overridable Property FilePathSaveDir() As String
            Get
                Return _filePathSaveDir
            End Get
            Set(ByVal value As String)
                _filePathSaveDir = value
            End Set
        End Property
        Private _filePathSaveDir As String = ""


        <System.ComponentModel.Category("Extend - 保存設定"), _
         System.ComponentModel.Description("ファイルパスの保存先ファイル名のプリフィックスを指定します。実際に保存されるファイル名は、[ FilePathSaveFilePf ]プロパティ + [ FilePathAccessKey ]プロパティ + [ FilePathLinkControl.Name ]プロパティ + [ .xml ]です。"), _
         System.ComponentModel.Browsable(True), _
         System.ComponentModel.DefaultValue("FPath")> _
        Public Property FilePathSaveFilePf() As String
            Get
                Return _filePathSaveFilePf
            End Get
            Set(ByVal value As String)
                _filePathSaveFilePf = value
            End Set
        End Property
        Private _filePathSaveFilePf As String = "FPath"

        ''' <summary>
        ''' The linked control's text takes priority over the dialog's FileName, so a path the user
        ''' typed or edited in a TextBox is the one stored.
        ''' </summary>
        Public Sub SaveFileSetting()

            ' 設定保存場所が有るかを確認
            If Not ExistsPrintSettingSaveDir() Then
                ' The folder check shows its own error message, so a missing folder ends the save
                ' silently here without an exception.
                Exit Sub
            End If

            Dim mySaveValue As New ZenneNo.Entity.OpenFileDialogSaveEntity

            ' ファイル名の取得
            If _filePathLinkControl IsNot Nothing Then
                mySaveValue.FilePath = _filePathLinkControl.Text
            Else
                mySaveValue.FilePath = MySaveFileDialog.FileName
            End If

            SharedIO.XmlSerialize(MyFPathFullPath, _
                                  GetType(ZenneNo.Entity.OpenFileDialogSaveEntity), _
                                  mySaveValue)
        End Sub


        ''' <summary>
        ''' The loaded path goes only to the linked control; the dialog's FileName is not restored.
        ''' With no linked control, reading has no visible effect.
        ''' </summary>
        Public Sub ReadFileSetting()

            ' 設定保存場所が有るかを確認
            If Not ExistsPrintSettingSaveDir() Then
                Exit Sub
            End If

            ' 設定保存場所に設定が存在しない場合は、処理を抜ける
            If Not File.Exists(MyFPathFullPath) Then
                If _filePathLinkControl IsNot Nothing Then
                    ' An absent settings file blanks the linked control, so stale text does not
                    ' stay after a reload.
                    _filePathLinkControl.Text = ""
                End If

                Exit Sub
            End If

            ' 設定情報の読込
            Dim myReadValue As ZenneNo.Entity.OpenFileDialogSaveEntity = _
                CType(SharedIO.XmlDeSerialize(MyFPathFullPath, _
                                              GetType(ZenneNo.Entity.OpenFileDialogSaveEntity)), _
                      ZenneNo.Entity.OpenFileDialogSaveEntity)

            If _filePathLinkControl IsNot Nothing Then
                _filePathLinkControl.Text = myReadValue.FilePath
            End If

        End Sub

        Public Function ShowDialog(ByVal isSave As Boolean) As System.Windows.Forms.DialogResult
            Return ShowDialog(isSave, Nothing)
        End Function

        ''' <summary>
        ''' With isSave True, a confirmed dialog also stores the chosen path through
        ''' SaveFileSetting. Cancel or any other result returns early, leaving the linked control
        ''' and the settings file unchanged.
        ''' </summary>
        Public Function ShowDialog(ByVal isSave As Boolean, ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult

            '「指定されたディレクトリは存在しません。」という警告が表示される場合があるため対応

            Me.MySaveFileDialog.InitialDirectory = ""

            If _filePathLinkControl IsNot Nothing AndAlso Not _filePathLinkControl.Text.Length = 0 _
               Then

                Try

                    ' For example, text "C:\out\a.csv" opens the dialog in "C:\out" with "a.csv"
                    ' pre-filled. If the text is not a usable path, the Path calls throw; the
                    ' catch swallows the error, and the dialog opens with the defaults set above.
                    Me.MySaveFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(_filePathLinkControl.Text)
                    Me.MySaveFileDialog.FileName = System.IO.Path.GetFileName(_filePathLinkControl.Text)

                Catch ex As Exception

                End Try

            End If

            Dim result As DialogResult
            If owner Is Nothing Then
                result = _mySaveFileDialog.ShowDialog()
            Else
                result = _mySaveFileDialog.ShowDialog(owner)
            End If

            ' Any result other than OK is returned at once, so the write-back and save below only
            ' happen after OK.
            If result <> DialogResult.OK Then
                Return result
            End If

            ' ファイルパスが設定されている場合は、名称を反映させる
            If _filePathLinkControl IsNot Nothing Then
                _filePathLinkControl.Text = Me.MySaveFileDialog.FileName
            End If

            ' ファイル設定保存
            If isSave AndAlso _
               result = Windows.Forms.DialogResult.OK Then
                SaveFileSetting()
            End If

            Return result
        End Function

#Region "保存場所"
        Private Function MyFPathDirPath() As String

            Dim myDirPath As String = ""

            ' Relative FilePathSaveDir values, and the bare file name used when this returns "",
            ' resolve against the current directory. Resetting it here makes them resolve against
            ' the program folder rather than whatever folder another dialog last left.
            Environment.CurrentDirectory = _
            System.Windows.Forms.Application.StartupPath

            Select Case _filePathSaveDirMode

                ' In Normal mode FilePathSaveDir is the whole path. An empty value stores the
                ' file in the program folder.
                Case FilePathSaveDirModeList.Normal

                    If String.IsNullOrEmpty(FilePathSaveDir) Then
                        Return ""
                    End If
                    Return Path.GetFullPath(FilePathSaveDir)

                Case FilePathSaveDirModeList.ApplicationData

                    myDirPath = SharedApplication.GetSpFolderApplicationData

                Case FilePathSaveDirModeList.LocalApplicationData

                    myDirPath = SharedApplication.GetSpFolderLocalApplicationData

                Case FilePathSaveDirModeList.MyProgram

                    myDirPath = System.Windows.Forms.Application.StartupPath
            End Select

            ' The configured folder is appended under the chosen base folder. For example, in
            ' ApplicationData mode with FilePathSaveDir "Sample", the result is the "Sample"
            ' folder under the roaming application data folder.
            Return Path.GetFullPath(myDirPath & "\" & FilePathSaveDir)
        End Function

        ''' <summary>
        ''' An empty folder path, possible only in Normal mode, resolves the bare file name against
        ''' the program folder set in MyFPathDirPath.
        ''' </summary>
        Private Function MyFPathFullPath() As String
            Dim dirPath As String = MyFPathDirPath()
            If dirPath = "" Then Return Path.GetFullPath(MyFPathFileName())
            Return dirPath & "\" & MyFPathFileName()
        End Function

        Private Function MyFPathFileName() As String
            Dim myLinkName As String = ""
            If _filePathLinkControl IsNot Nothing Then
                myLinkName = _filePathLinkControl.Name
            End If
            ' For example, prefix "FPath", access key "Out" and a linked control named "txtPath"
            ' give "FPathOuttxtPath.xml". Each linked control and key pair therefore gets its own
            ' file.
            Return FilePathSaveFilePf() & FilePathAccessKey & myLinkName & ".xml"
        End Function

        Private Function ExistsPrintSettingSaveDir() As Boolean
            ' An empty folder path is accepted as present, because it means the program folder.
            ' Any other folder must already exist; it is never created here.
            If Not MyFPathDirPath() = "" AndAlso _
               Not Directory.Exists(MyFPathDirPath()) Then
                Dim mySEMsg As New StringBuilder
                mySEMsg.Append("ファイルパス等の設定保存先が見つかりません。").Append(vbCrLf)
                mySEMsg.Append("保存先のパスが正しいか確認してください。").Append(vbCrLf)
                mySEMsg.Append(vbCrLf)
                mySEMsg.Append("保存先のパス：").Append(MyFPathDirPath())

                Windows.Forms.MessageBox.Show(mySEMsg.ToString, _
                                              "エラー", _
                                              Windows.Forms.MessageBoxButtons.OK, _
                                              Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
