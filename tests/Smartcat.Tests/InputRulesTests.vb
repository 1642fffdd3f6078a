Imports Xunit
Imports ZenneNo.DataAccess
Imports ZenneNo.Errors
Imports ZenneNo.Forms
Imports ZenneNo.Utility

''' <summary>
''' The rules the program's screen rests on: error messages gathered per control and over the
''' form, Shift_JIS byte handling, the value checks, SQL text built line by line, the ordered
''' dictionary of a checked list, and the round-ended shapes of labels.
''' </summary>
Public Class InputRulesTests

    <Fact>
    Public Sub ErrorInfoJoinsMessagesWithMarkerOrSeparator()
        Dim info As New InputErrorInfo
        Assert.Equal("", info.ErrorMessage)
        info.AddError("必須入力項目です。")
        ' The text holds a literal backslash-n, since VB strings don't escape it.
        info.AddError("桁数は5\n以下です。")
        Assert.Equal(2, info.ErrorCount)
        ' ErrorMessage joins the messages with that same marker.
        Assert.Equal("必須入力項目です。\n桁数は5\n以下です。", info.ErrorMessage)
        ' A given separator joins the messages but leaves their inner markers as they are.
        Assert.Equal("必須入力項目です。/桁数は5\n以下です。", info("/"))
        ' With True, the inner markers become the separator too.
        Assert.Equal("必須入力項目です。" & vbCrLf & "桁数は5" & vbCrLf & "以下です。", info(vbCrLf, True))
    End Sub

    <Fact>
    Public Sub FormCheckListsEmptyMustInputTextBox()
        Using form As New FormExBase, box As New TextBoxExBase With {.IsMustInput = True}
            box.ControlSetting.ViewItemName = "得意先"
            form.Controls.Add(box)
            form.Show()
            Assert.False(form.MyErrorCheck(form))
            Assert.Equal("必須入力項目です。", box.ErrorInfo.ErrorMessage)

            ' The error list is shown as the user sees it, then closed with its button; the error
            ' balloon on the empty box paints meanwhile (its clip region must stay alive under Mono).
            Dim shown As New List(Of String)
            ' The predicate sees each opened form: it leaves other forms alone, reads the error
            ' view's list and clicks its only button to close it.
            Using New DialogAnswerer(Function(f)
                                         If TypeOf f IsNot ZenneNo.MyErrorView Then Return False
                                         Dim list = f.Controls.OfType(Of ListBox)().Single()
                                         shown.AddRange(list.Items.Cast(Of FormErrorInfo)().Select(Function(i) i.Msg))
                                         f.Controls.OfType(Of Button)().Single().PerformClick()
                                         Return True
                                     End Function)
                form.MyErrorShow()
            End Using
            ' The listed message ends with the control's ViewItemName in brackets.
            Assert.Equal({"必須入力項目です。[ 得意先 ]"}, shown)
            Assert.False(form.IsMyError())

            box.Text = "A01"
            Assert.True(form.MyErrorCheck(form))
        End Using
    End Sub

    <Fact>
    Public Sub ShiftJisBytesCountedAndCutWithoutSplittingWideChars()
        ' 1 + 2 + 1 + 2 + 1 bytes.
        Assert.Equal(7, SharedString.GetByteCount("Aあｱ山B"))
        Assert.Equal(2, SharedString.GetByteCount("漢"c))
        ' "AあB" is A(0), あ(1-2), B(3).
        Assert.Equal("A", SharedString.ByteSubString("AあB", 2))
        Assert.Equal("Aあ", SharedString.ByteSubString("AあB", 3))
        Assert.Equal("あB", SharedString.ByteSubString("AあB", 1, 3))
        ' Byte 2 is inside あ, so the text starts at the next whole character.
        Assert.Equal("B", SharedString.ByteSubString("AあB", 2, 2))
    End Sub

    <Theory>
    <InlineData("ABCｱｲｳ 1-", True, False)>
    <InlineData("あア漢１　", False, True)>
    <InlineData("山田A", False, False)>
    Public Sub NarrowAndWideByShiftJisWidth(s As String, narrow As Boolean, wide As Boolean)
        ' Narrow means every character is one byte and wide means every character is two; a mix of
        ' both is neither.
        Assert.Equal(narrow, SharedCheck.IsNarrowChar(s))
        Assert.Equal(wide, SharedCheck.IsWideChar(s))
    End Sub

    <Theory>
    <InlineData("-12.5", True, 3, 1, True)>
    <InlineData("-12.5", False, 3, 1, False)>
    <InlineData("1234", True, 3, 1, False)>
    <InlineData("1.25", True, 3, 1, False)>
    <InlineData("1.5", True, 3, 0, False)>
    <InlineData("1,234", True, 9, 0, False)>
    <InlineData("１２", True, 9, 0, False)>
    <InlineData("1.", True, 9, 9, False)>
    <InlineData("", True, 9, 9, False)>
    Public Sub NumericSignAndDigitLimits(s As String, minus As Boolean, seisu As Integer, syosu As Integer, ok As Boolean)
        ' The limits count digits on each side of the point: 1234 has four integer digits against
        ' 3, 1.25 has two decimals against 1, and with 0 decimals no point is allowed. Commas,
        ' full-width digits, a trailing point and an empty string all fail.
        Assert.Equal(ok, SharedCheck.IsNumeric(s, minus, seisu, syosu))
    End Sub

    <Fact>
    Public Sub DatesMustExistInTheirExactFormat()
        ' Each date must exist and match its pattern exactly, zero padding included; 29 February
        ' passes in 2024 but not in 2023.
        Assert.True(SharedCheck.IsLongDateF("2024/02/29"))
        Assert.False(SharedCheck.IsLongDateF("2023/02/29"))
        Assert.False(SharedCheck.IsLongDateF("2024/2/29"))
        Assert.True(SharedCheck.IsShortDateF("2024/12"))
        Assert.False(SharedCheck.IsShortDateF("2024/13"))
        Assert.True(SharedCheck.IsLongDateUf("20240229"))
        Assert.False(SharedCheck.IsLongDateUf("2024/02/29"))
        Assert.False(SharedCheck.IsShortDateUf("202400"))
        Assert.True(SharedCheck.IsMonthDateUf("0229"))
        Assert.False(SharedCheck.IsMonthDateUf("0230"))
    End Sub

    <Fact>
    Public Sub SqlBuilderJoinsLinesAsWritten()
        Dim sql As New SqlBuilder
        sql.AddSqlLine("SELECT HANYO_KEY")
        sql.AddSqlLine("  FROM HANYO_MEISAI")
        sql.AddSqlLine(" WHERE HANYO_CODE = :code")
        ' Every line, the last one included, ends with CRLF.
        Assert.Equal("SELECT HANYO_KEY" & vbCrLf & "  FROM HANYO_MEISAI" & vbCrLf & " WHERE HANYO_CODE = :code" & vbCrLf, sql.ToSql())
        sql.Clear()
        sql.AddSqlLine("COMMIT")
        Assert.Equal("COMMIT" & vbCrLf, sql.ToSql())
    End Sub

    <Fact>
    Public Sub DictionaryListKeepsItsOrderWhenAKeyIsRemovedAndAddedAgain()
        Dim d As New ZenneNo.Collections.DictionaryList(Of String, Integer)
        d.Add("a", 1)
        d.Add("b", 2)
        d.Remove("a")
        d.Add("a", 3)
        ' Removing a key closes its gap, and adding it again puts it at the end with its new
        ' value.
        Assert.Equal("b", d.GetKey(0))
        Assert.Equal(1, d.GetIndex("a"))
        Assert.Equal(3, d(1))
    End Sub

    <Fact>
    Public Sub RoundEndedShapesKeepTheirHeightWhenMovedRight()
        Dim r As New Drawing.RectangleF(30, 0, 100, 20)
        ' The rectangle starts at x 30, yet each shape's bounds keep the top at 0 and the height
        ' at 20.
        For Each shape In {SharedGraphics.CreatePathCircleRectL(r), SharedGraphics.CreatePathCircleRectLR(r), SharedGraphics.CreatePathCircleRectR(r)}
            Assert.Equal(0.0F, shape.GetBounds().Top, 2)
            Assert.Equal(20.0F, shape.GetBounds().Height, 2)
        Next
    End Sub

End Class
