Imports Xunit
Imports ZenneNo.Forms
Imports Smartcat.Tests.FormExBaseInput
Imports ZenneNo.Forms.DataGridViewColumn

''' <summary>
''' Each test builds its form in code and drives it with the FormExBaseInput helpers, through
''' keystrokes or the exec button.
''' </summary>
Public Class DataGridViewExBaseTests

    ''' <summary>A grid with three lines to fill: code (2 to 4 characters, required, unique) and quantity (1 to 100).</summary>
    Private Shared Function NewGrid(f As Form) As DataGridViewExBase
        ' With AllowUserToAddRows False the three added rows are the only rows, so RowCount counts
        ' exactly them.
        Dim g As New DataGridViewExBase With {.Name = "grdLines", .ViewItemName = "明細", .Width = 500, .Height = 200, .AllowUserToAddRows = False}
        g.Columns.Add(New DataGridViewTextBoxColumnExBase With {.Name = "colCode", .HeaderText = "コード", .IsMustInput = True, .MinInputLength = 2, .MaxInputLength = 4, .IsUniqueInput = True})
        ' Quantity is numeric with the range 1 to 100. The range message checked later applies
        ' this.
        g.Columns.Add(New DataGridViewTextBoxColumnExBase With {.Name = "colQty", .HeaderText = "数量", .ErrorCheckType = DataGridViewTextBoxColumnExBase.ErrorCheckTypeList.Numeric, .MaxNumericSeisu = 3, .RangeMinValue = "1", .RangeMaxValue = "100"})
        f.Controls.Add(g)
        g.Rows.Add(3)
        Return g
    End Function

    <Fact>
    Public Sub RowRemoveAtAsksAndKeepsTheRowOnNo()
        ' "No" answers the first removal question and "Yes" the second.
        Using f As New FormExBase With {.Name = "FormGrid"}, answers As New DialogAnswerer("No", "Yes")
            Dim g = NewGrid(f)
            ' Answering No keeps the row, and RowRemoveAt returns False.
            Assert.False(g.RowRemoveAt(1, False, False))
            Assert.Equal(3, g.RowCount)
            Assert.True(g.RowRemoveAt(1, False, False))
            Assert.Equal(2, g.RowCount)
            Assert.Equal(2, answers.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseNullCellsOfATableReadAsEmptyInTheDuplicateCheck()
        Using f As New FormExBase With {.Name = "FormGridTable"}, t As New DataTable
            t.Columns.Add("code")
            t.Rows.Add("11")
            t.Rows.Add(DBNull.Value)
            Dim g As New DataGridViewExBase With {.Name = "grdTable", .ViewItemName = "明細", .AutoGenerateColumns = False, .AllowUserToAddRows = False}
            g.Columns.Add(New DataGridViewTextBoxColumnExBase With {.Name = "colCode", .HeaderText = "コード", .DataPropertyName = "code", .IsUniqueInput = True})
            f.Controls.Add(g)
            g.DataSource = t
            ' Showing the form lets the grid create its rows from the bound table.
            f.Show()
            ' Checking "12" on row 0 compares it with row 1's DBNull, and the check passes.
            Assert.True(g.ErrorCheckCell(0, 0, "12", True))
        End Using
    End Sub

    <Fact>
    Public Sub EnterChecksTheTypedCellAndMovesOnOnlyWhenItPasses()
        Using f As New FormExBase With {.Name = "FormGrid"}
            Dim g = NewGrid(f)
            Dim userErrors As New List(Of String)
            ' Collects each error caused while editing. By the end there are 3: the short code,
            ' the out-of-range quantity and the duplicate code.
            AddHandler g.CellUserEditError, Sub(s, e) userErrors.Add(e.Cell.ErrorText)
            Dim at = Function() g.CurrentCellAddress
            ' Each step checks the state left by the keys of the step before it.
            Drive(f, Sub()
                         g.Focus()
                         g.CurrentCell = g.Item(0, 0)
                     End Sub,
                  Sub() TypeThen("1", "{ENTER}"),
                  Sub()
                      ' "1" is below the minimum length of 2, so Enter is refused and the cell
                      ' stays at (0, 0).
                      Assert.Equal(New Point(0, 0), at())
                      Assert.Equal("桁数は2 Byte～4 Byteで入力してください。", g.Item(0, 0).ErrorText)
                      TypeThen("12", "{ENTER}")
                  End Sub,
                  Sub()
                      Assert.Equal(New Point(1, 0), at())
                      Assert.Equal("", g.Item(0, 0).ErrorText)
                      ' The typed "a500" is stored as "500", and 500 is above the range of 1 to
                      ' 100.
                      TypeThen("a500", "{ENTER}")
                  End Sub,
                  Sub()
                      Assert.Equal("500", g.Item(1, 0).Value)
                      Assert.Equal("1以上、100以下の値を入力してください。", g.Item(1, 0).ErrorText)
                      TypeThen("50", "{ENTER}")
                  End Sub,
                  Sub()
                      ' After a valid quantity, Enter moves on to the next row's code column.
                      Assert.Equal(New Point(0, 1), at())
                      TypeThen("12", "{ENTER}")
                  End Sub,
                  Sub()
                      ' "12" repeats row 0's code, so Enter is refused and the cell keeps the
                      ' duplicate error.
                      Assert.Equal(New Point(0, 1), at())
                      Assert.Equal("同じ値が他の行に入力されています。", g.Item(0, 1).ErrorText)
                      ' Tab also moves on once the value is valid.
                      TypeThen("13", "{TAB}")
                  End Sub,
                  Sub()
                      Assert.Equal(New Point(1, 1), at())
                      Assert.Equal(3, userErrors.Count)
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ExecListsCellRowAndGridErrorsAfterDroppingEmptyLines()
        Using f As New FormExBase With {.Name = "FormGridCheck"}
            Dim g = NewGrid(f)
            ' Empty rows are dropped before the checks, which is why the grid is left with 0 rows
            ' and then 2 rows below.
            g.DeleteEmptyRows = DataGridViewExBase.DeleteEmptyRowsType.ForErrorCheckAll
            g.IsMustLineInput = True
            ' IsDupeInput names the column whose values are compared across rows.
            g.IsDupeInput = "colCode"
            AddHandler g.RowErrorChecked, Sub(s, e)
                                              If g("colQty", e.Row.Index) = "99" Then e.ErrorMessage.Add("数量は50以下にしてください。")
                                          End Sub
            AddHandler g.GridEndErrorChecked, Sub(s, e)
                                                  ' The sum of the first two quantities: 5 + 9 = 14 is
                                                  ' under 20 and fails, while 5 + 19 = 24 passes.
                                                  If g.ItemInt("colQty", 0, 0) + g.ItemInt("colQty", 1, 0) < 20 Then e.ErrorMessage.Add("合計数量が足りません。")
                                              End Sub
            Dim exec = NewExecButton(f, 1)
            exec.Top = 220
            ShowForKeys(f)
            Dim fill = Sub(rows As String(,))
                           g.Rows.Clear()
                           ' GetUpperBound(0) is the last row index, so every row of the array is
                           ' added.
                           For r = 0 To rows.GetUpperBound(0)
                               g.Rows.Add(rows(r, 0), rows(r, 1))
                           Next
                       End Sub

            ' Both "" and Nothing count as empty, so both lines are dropped.
            fill({{"", ""}, {Nothing, Nothing}})
            Assert.Equal({"1行以上入力してください。[ 明細 ]"}, ClickReadErrors(exec))
            Assert.Equal(0, g.RowCount)

            fill({{"", "99"}, {"", ""}, {"11", "99"}})
            Assert.Equal({"必須入力項目です。[ 明細 - コード ] (1行目)", "数量は50以下にしてください。[ 明細 ] (2行目)"}, ClickReadErrors(exec))
            Assert.Equal(2, g.RowCount)
            ' After the errors are listed the grid holds the focus.
            Assert.Same(g, f.ActiveControl)

            fill({{"11", "5"}, {"11", "9"}})
            ' Only the duplicate message appears, although the sum 5 + 9 is also under 20.
            Assert.Equal({"コードが重複しています。(1行目、2行目)[ 明細 ]"}, ClickReadErrors(exec))

            fill({{"11", "5"}, {"12", "9"}})
            Assert.Equal({"合計数量が足りません。[ 明細 ]"}, ClickReadErrors(exec))

            fill({{"11", "5"}, {"12", "19"}})
            Assert.Empty(ClickReadErrors(exec))
        End Using
    End Sub

    <Fact>
    Public Sub TypedCodeSelectsTheLinkedComboOrIsRejected()
        Using f As New FormExBase With {.Name = "FormLink"}
            Dim g As New DataGridViewExBase With {.Name = "grdArea", .ViewItemName = "地域", .Width = 500, .Height = 200, .AllowUserToAddRows = False}
            ' Typing a code into this column selects the matching item in colArea.
            g.Columns.Add(New DataGridViewTextBoxColumnExBase With {.Name = "colCode", .HeaderText = "コード", .LinkComboColumnName = "colArea"})
            ' Enter skips the combo (Mono's grid cannot edit a combo cell bound through ValueMember).
            g.Columns.Add(New DataGridViewComboBoxColumnExBase With {.Name = "colArea", .HeaderText = "地域", .LinkTextColumnName = "colCode", .CellTabStop = False,
                                                                   .DisplayMember = "Name", .ValueMember = "Code",
                                                                   .DataSource = New List(Of FormExBaseTests.Item) From {New FormExBaseTests.Item With {.Code = "01", .Name = "東京"}, New FormExBaseTests.Item With {.Code = "02", .Name = "大阪"}}})
            f.Controls.Add(g)
            g.Rows.Add(2)
            ' Row 1 starts with area "01", so the rejected code can be seen clearing it.
            g.Item(1, 1).Value = "01"
            Drive(f, Sub()
                         g.Focus()
                         g.CurrentCell = g.Item(0, 0)
                     End Sub,
                  Sub() TypeThen("02", "{ENTER}"),
                  Sub()
                      ' "02" selects the second item. Enter then skips the combo column, whose
                      ' CellTabStop is False, and moves to the next row.
                      Assert.Equal("02", g.Item(1, 0).Value)
                      Assert.Equal(New Point(0, 1), g.CurrentCellAddress)
                      TypeThen("09", "{ENTER}")
                  End Sub,
                  Sub()
                      ' "09" matches no item. The cell gets the error, the combo is cleared, and
                      ' the current cell does not move.
                      Assert.Equal("該当するデータが存在しません。", g.Item(0, 1).ErrorText)
                      Assert.Null(g.Item(1, 1).Value)
                      Assert.Equal(New Point(0, 1), g.CurrentCellAddress)
                  End Sub)
        End Using
    End Sub
End Class
