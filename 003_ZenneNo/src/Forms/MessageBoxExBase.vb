' Static helpers that show standard message boxes in four kinds: question, information, warning
' and error. Each kind takes either raw text or a message enum; the enum is turned into text by
' SharedMsg, and that text goes to the string overload, which calls MessageBox.Show. The enum
' overloads can add one line below the message, or optional lines above and below it. The warning
' Subs that take an enum send their text to ShowError, while the warning Functions show a Yes/No
' box. Two private helpers turn an MsbButtons layout into button captions for an MsgBoxForm and
' map the clicked position back to an MsbResult.
Imports System.Text
Imports System.Windows.Forms

Imports ZenneNo.Utility
Imports ZenneNo.EnumType

Namespace Forms
Public Class MessageBoxExBase


#Region "質問メッセージの表示"

    ''' <summary>質問メッセージを表示します</summary>
    Public Overloads Shared Function ShowQues(ByVal msg As MsgEnumQuestion, _
                                               ByVal isDefaultButtonNo As Boolean) As DialogResult
        ' Turns the enum into text, then uses the string overload, which shows the Yes/No box.
        Return ShowQues(SharedMsg.GetMsgQuestion(msg), _
                        isDefaultButtonNo)
    End Function

    ''' <summary>質問メッセージを表示します</summary>
    Public Overloads Shared Function ShowQues(ByVal msg As MsgEnumQuestion, _
                                               ByVal isDefaultButtonNo As Boolean, _
                                               ByVal subMsg As String) As DialogResult
        ' The line break is added even when subMsg is empty, which leaves a blank final line.
        Return ShowQues(SharedMsg.GetMsgQuestion(msg) & vbCrLf & subMsg, _
                        isDefaultButtonNo)
    End Function

    ''' <summary>質問メッセージを表示します</summary>
    Public Overloads Shared Function ShowQues(ByVal msg As MsgEnumQuestion, _
                                               ByVal isDefaultButtonNo As Boolean, _
                                               ByVal subMsgTop As String, _
                                               ByVal subMsgBottom As String) As DialogResult
        ' Top and bottom lines are added only when they are non-empty, and both must be
        ' non-Nothing because Length is read. Example: top "A" with an empty bottom gives "A", a
        ' line break, then the question text.
        Dim mMsg As New StringBuilder
        If subMsgTop.Length > 0 Then mMsg.Append(subMsgTop).AppendLine()
        mMsg.Append(SharedMsg.GetMsgQuestion(msg))
        If subMsgBottom.Length > 0 Then mMsg.AppendLine().Append(subMsgBottom)

        Return ShowQues(mMsg.ToString, isDefaultButtonNo)
    End Function

    ''' <summary>質問メッセージを表示します</summary>
    Public Overloads Shared Function ShowQues(ByVal msg As String, _
                                               ByVal isDefaultButtonNo As Boolean) As DialogResult
        ' In a YesNo box Button1 is Yes and Button2 is No. Passing True makes No the default, so
        ' pressing Enter does not confirm.
        Dim chkDefAlways As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
        If isDefaultButtonNo = True Then
            chkDefAlways = MessageBoxDefaultButton.Button2
        End If

        ' Returns DialogResult.Yes or DialogResult.No.
        Return MessageBox.Show(msg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, chkDefAlways)
    End Function

#End Region

#Region "情報メッセージの表示"

    ''' <summary>情報メッセージを表示します</summary>
    Public Overloads Shared Sub ShowInformation(ByVal msg As MsgEnumInformation)
        ' Resolves the information text and shows it with an OK button.
        ShowInformation(SharedMsg.GetMsgInformation(msg))
    End Sub

    ''' <summary>情報メッセージを表示します</summary>
    Public Overloads Shared Sub ShowInformation(ByVal msg As MsgEnumInformation, _
                                                 ByVal subMsg As String)
        ' An empty subMsg still adds a trailing line break.
        ShowInformation(SharedMsg.GetMsgInformation(msg) & vbCrLf & subMsg)
    End Sub

    ''' <summary>情報メッセージを表示します</summary>
    Public Overloads Shared Sub ShowInformation(ByVal msg As MsgEnumInformation, _
                                                 ByVal subMsgTop As String, _
                                                 ByVal subMsgBottom As String)
        ' Builds the text as in the question overload: each side line is used only when it is not
        ' empty.
        Dim mMsg As New StringBuilder
        If subMsgTop.Length > 0 Then mMsg.Append(subMsgTop).AppendLine()
        mMsg.Append(SharedMsg.GetMsgInformation(msg))
        If subMsgBottom.Length > 0 Then mMsg.AppendLine().Append(subMsgBottom)

        ShowInformation(mMsg.ToString)
    End Sub

    ''' <summary>情報メッセージを表示します</summary>
    Public Overloads Shared Sub ShowInformation(ByVal msg As String)
        ' OK-only box; nothing is returned, so the caller only learns that it was closed.
        MessageBox.Show(msg, "情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "警告メッセージの表示(警告はショートカット)"

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Sub ShowWarning(ByVal msg As MsgEnumWarning)
        ' Sent to ShowError, so an enum warning appears with the error icon and the error caption,
        ' not the warning icon.
        ShowError(SharedMsg.GetMsgWarning(msg))
    End Sub

    ''' <summary>警告メッセージを表示します</summary>
    Public Shared Overloads Sub ShowWarning(ByVal msg As MsgEnumWarning, _
                                             ByVal subMsg As String)
        ' Also shown as an error box, with subMsg on the line after the warning text.
        ShowError(SharedMsg.GetMsgWarning(msg) & vbCrLf & subMsg)
    End Sub

    ''' <summary>警告メッセージを表示します</summary>
    Public Shared Overloads Sub ShowWarning(ByVal msg As MsgEnumWarning, _
                                             ByVal subMsgTop As String, _
                                             ByVal subMsgBottom As String)
        ' Puts the lines together as in the other three-part overloads, then shows the result as
        ' an error box.
        Dim mMsg As New StringBuilder
        If subMsgTop.Length > 0 Then mMsg.Append(subMsgTop).AppendLine()
        mMsg.Append(SharedMsg.GetMsgWarning(msg))
        If subMsgBottom.Length > 0 Then mMsg.AppendLine().Append(subMsgBottom)

        ShowError(mMsg.ToString)
    End Sub

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Sub ShowWarning(ByVal msg As String)
        ' Only a direct call with raw text gets the warning icon and warning caption with an OK
        ' button.
        MessageBox.Show(msg, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Function ShowWarning(ByVal msg As MsgEnumWarning, _
                                                  ByVal isDefaultButtonNo As Boolean) As DialogResult
        ' These Function overloads differ from the Subs by taking isDefaultButtonNo, and they show
        ' a Yes/No warning box.
        Return ShowWarning(SharedMsg.GetMsgWarning(msg), _
                        isDefaultButtonNo)
    End Function

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Function ShowWarning(ByVal msg As MsgEnumWarning, _
                                                  ByVal isDefaultButtonNo As Boolean, _
                                                  ByVal subMsg As String) As DialogResult
        ' An empty subMsg still leaves a trailing line break.
        Return ShowWarning(SharedMsg.GetMsgWarning(msg) & vbCrLf & subMsg, _
                        isDefaultButtonNo)
    End Function

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Function ShowWarning(ByVal msg As MsgEnumWarning, _
                                                  ByVal isDefaultButtonNo As Boolean, _
                                                  ByVal subMsgTop As String, _
                                                  ByVal subMsgBottom As String) As DialogResult
        ' Same text layout as the other three-part overloads, leading to a Yes/No warning box.
        Dim mMsg As New StringBuilder
        If subMsgTop.Length > 0 Then mMsg.Append(subMsgTop).AppendLine()
        mMsg.Append(SharedMsg.GetMsgWarning(msg))
        If subMsgBottom.Length > 0 Then mMsg.AppendLine().Append(subMsgBottom)

        Return ShowWarning(mMsg.ToString, isDefaultButtonNo)
    End Function

    ''' <summary>警告メッセージを表示します</summary>
    Public Overloads Shared Function ShowWarning(ByVal msg As String, _
                                                  ByVal isDefaultButtonNo As Boolean) As DialogResult
        ' Same default-button rule as ShowQues: True makes No the default.
        Dim chkDefulateButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
        If isDefaultButtonNo = True Then
            chkDefulateButton = MessageBoxDefaultButton.Button2
        End If

        ' Returns DialogResult.Yes or DialogResult.No.
        Return MessageBox.Show(msg, "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, chkDefulateButton)
    End Function

#End Region

#Region "エラーメッセージの表示(エラーもショートカット)"

    ''' <summary>エラーメッセージを表示します</summary>
    Public Overloads Shared Sub ShowError(ByVal msg As MsgEnumError)
        ' Resolves the error text through SharedMsg and shows it with an OK button.
        ShowError(SharedMsg.GetMsgError(msg))
    End Sub

    ''' <summary>エラーメッセージを表示します</summary>
    Public Overloads Shared Sub ShowError(ByVal msg As MsgEnumError, _
                                           ByVal subMsg As String)
        ' The line break is added even when subMsg is empty.
        ShowError(SharedMsg.GetMsgError(msg) & vbCrLf & subMsg)
    End Sub

    ''' <summary>エラーメッセージを表示します</summary>
    Public Overloads Shared Sub ShowError(ByVal msg As MsgEnumError, _
                                           ByVal subMsgTop As String, _
                                           ByVal subMsgBottom As String)
        ' Top and bottom lines are added only when they are non-empty.
        Dim mMsg As New StringBuilder
        If subMsgTop.Length > 0 Then mMsg.Append(subMsgTop).AppendLine()
        mMsg.Append(SharedMsg.GetMsgError(msg))
        If subMsgBottom.Length > 0 Then mMsg.AppendLine().Append(subMsgBottom)

        ShowError(mMsg.ToString)
    End Sub

    ''' <summary>エラーメッセージを表示します</summary>
    Public Overloads Shared Sub ShowError(ByVal msg As String)
        ' Error icon and OK button; the warning Subs that take an enum also end up here.
        MessageBox.Show(msg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

#Region "汎用メッセージの表示"

    ''' <summary>
    ''' Captions are added in the order they appear, Button1 first, so their positions match what
    ''' GetClickButton expects. The &amp; marks give Alt-key shortcuts. A layout not listed adds no
    ''' captions and never calls InitButtons.
    ''' </summary>
    Private Shared Sub SetupButtonList(ByVal mForm As MsgBoxForm, _
                                              ByVal showButton As MsbButtons, _
                                              ByVal defaultButton As MsbDefaultButton)
        Dim usBtn As New List(Of String)

        Select Case showButton
            Case MsbButtons.OK
                usBtn.Add("OK")
                mForm.InitButtons(usBtn, defaultButton)

            Case MsbButtons.OKCancel
                usBtn.Add("OK")
                usBtn.Add("キャンセル")
                mForm.InitButtons(usBtn, defaultButton)

            Case MsbButtons.AbortRetryIgnore
                usBtn.Add("中止(&A)")
                usBtn.Add("再試行(&R)")
                usBtn.Add("無視(&I)")
                mForm.InitButtons(usBtn, defaultButton)

            Case MsbButtons.YesNoCancel
                usBtn.Add("はい(&Y)")
                usBtn.Add("いいえ(&N)")
                usBtn.Add("キャンセル")
                mForm.InitButtons(usBtn, defaultButton)

            Case MsbButtons.YesNo
                usBtn.Add("はい(&Y)")
                usBtn.Add("いいえ(&N)")
                mForm.InitButtons(usBtn, defaultButton)

            Case MsbButtons.RetryCancel
                usBtn.Add("再試行(&R)")
                usBtn.Add("キャンセル")
                mForm.InitButtons(usBtn, defaultButton)

        End Select
    End Sub

    ''' <summary>
    ''' Turns the position the user clicked into a result for the layout that was shown. Example:
    ''' with YesNoCancel, Button3 gives Cancel. An OK layout returns OK whatever was clicked. A
    ''' position that its layout does not list reaches no Return and yields MsbResult's zero value.
    ''' </summary>
    Private Shared Function GetClickButton(ByVal mForm As MsgBoxForm, _
                                           ByVal showButton As MsbButtons) As MsbResult
        Select Case showButton
            Case MsbButtons.OK
                Return MsbResult.OK

            Case MsbButtons.OKCancel
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.OK

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.Cancel
                End Select

            Case MsbButtons.AbortRetryIgnore
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.Abort

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.Retry

                    Case MsgBoxForm.ClickButtonList.Button3
                        Return MsbResult.Ignore

                End Select

            Case MsbButtons.YesNoCancel
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.Yes

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.No

                    Case MsgBoxForm.ClickButtonList.Button3
                        Return MsbResult.Cancel

                End Select

            Case MsbButtons.YesNo
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.Yes

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.No

                End Select
            Case MsbButtons.RetryCancel
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.Retry

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.Cancel

                End Select

            ' Any other layout reports the raw position as the generic Button1 to Button5 results.
            Case Else
                Select Case mForm.ClickButton
                    Case MsgBoxForm.ClickButtonList.Button1
                        Return MsbResult.Button1

                    Case MsgBoxForm.ClickButtonList.Button2
                        Return MsbResult.Button2

                    Case MsgBoxForm.ClickButtonList.Button3
                        Return MsbResult.Button3

                    Case MsgBoxForm.ClickButtonList.Button4
                        Return MsbResult.Button4

                    Case MsgBoxForm.ClickButtonList.Button5
                        Return MsbResult.Button5

                End Select

        End Select
    End Function

#End Region

End Class
End Namespace
