' Builds a score statistics table for the selected subjects and computes summary rates for each
' subject. The Button9 handler checks that score data is loaded and that the five grade-band
' percentages total at most 100. It collects the checked subjects and their full marks into a
' table, passes that table through allpbjdatatab, my_conndata_qs and allmy_conndata_qs2, and binds
' the result to DataGridView1. The cumulative band limits djfh1–djfh4 it stores are class-level
' state that the legend text also uses. connecttodata1 takes a score table and the same subject
' table and fills the class-level arrays BALL_PJF, BALL_ISL, BALL_HGL, BALL_ZXR and BALL_QSKZCOUN
' with each subject's average and rates.
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        Dim daiyanjido, kskcount As Integer

        ' Every later step reads publdatatab, so nothing runs until a score sheet has been loaded
        ' into it.
        If publdatatab.Rows.Count = 0 Then
            MsgBox("请打开EXCEL原成绩数据", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' djfh1–djfh4 hold running totals of the band percentages, not the single values: bands of
        ' 20, 30, 30 and 15 become 20, 50, 80 and 95.
        djfh1 = Val(DJFB1.Text)
        djfh2 = djfh1 + Val(DJFB2.Text)
        djfh3 = djfh2 + Val(DJFB3.Text)
        djfh4 = djfh3 + Val(DJFB4.Text)

        ' The fifth band enters only this check. With 95 so far and a fifth band of 10, the total
        ' is 105 and the run stops. Val reads non-numeric text as 0.
        If djfh4 + Val(DJFB5.Text) > 100 Then
            MsgBox("等级参数超过100", MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        daiyanjido = 0
        Dim KIMDATA As DataTable = New DataTable("CHECKKIM")
        KIMDATA.Columns.Add("科目")
        KIMDATA.Columns.Add("满分")

        ' Only checked rows that have a subject name become entries, and a blank full mark
        ' defaults to "100". Both columns are untyped, so names and marks are stored as strings.
        For i = 0 To DataGridView2.Rows.Count - 1
            If DataGridView2.Rows(i).Cells(0).Value = True Then
                If Not IsDBNull(DataGridView2.Rows(i).Cells(1).Value) Then '科目名不为空
                    Dim DRWROW As DataRow = KIMDATA.Rows.Add
                    DRWROW("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)

                    If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) Then '满分
                        DRWROW("满分") = "100"
                    Else
                        DRWROW("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                    End If
                End If
            End If
        Next i

        If KIMDATA.Rows.Count = 0 Then '未选择统计科目
            MsgBox("请选择统计成绩科目", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim tableall As DataTable

        DataGridView1.DataSource = Nothing
        ProgressBar1.Visible = True
        ProgressBar1.Value = 10

        tableall = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", KIMDATA)
        ' Four numeric result columns (total, average, grade rank, class rank) are added here for
        ' the later steps to fill.
        tableall.Columns.Add("总分", GetType(Single))
        tableall.Columns.Add("均分", GetType(Single))
        tableall.Columns.Add("级名", GetType(Integer))
        tableall.Columns.Add("班名", GetType(Integer))

        ' The row count is taken before my_conndata_qs replaces tableall, and it is then passed on
        ' to allmy_conndata_qs2.
        kskcount = tableall.Rows.Count

        ProgressBar1.Value = 50
        DataGridView1.DataSource = Nothing
        ProgressBar1.Value = 70
        tableall = my_conndata_qs(tableall, KIMDATA, Trim(NEJBOX.Text), Trim(OBJPB.Text), False)
        DataGridView1.DataSource = allmy_conndata_qs2(tableall, KIMDATA, kskcount, Trim(OBJPB.Text))
        ' The grid is bound to the table that allmy_conndata_qs2 returns, which is why tableall is
        ' disposed only after that call.
        tableall.Dispose()
        Label9.Text = NEJBOX.Text + OBJPB.Text + "成绩统计表"

        If CheckBox1.Checked = True Then
            If CheckBox2.Checked = True Then
                Label11.Text = "备注：(级名/班名) A 大(等于)优分；  B 大(等于)良分；  C 大合(等于)分；  D 大差(等于)分；  E 小于差分"
            Else
                ' Shows the cumulative limits as "top x%" labels. With limits of 20, 50, 80 and
                ' 95, the last band reads as the bottom 5%.
                Label11.Text = "备注：(级名/班名) A 前" + Str(djfh1) + "%   B 前" + Str(djfh2) + "%  C 前" + Str(djfh3) + "%  D 前" + Str(djfh4) + "%  E 后" + Str(100 - djfh4) + "%"
            End If
        Else
            Label11.Text = "备注:(级名/班名)"
        End If

        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
        ' Button3 is enabled only after a completed run, because every early exit above returns
        ' before this line.
        Button3.Enabled = True

    End Sub
    Sub connecttodata1(ByVal my_dataset As DataTable, ByVal KIMDATA As DataTable)

        ' With this in place, a failing statement, such as a subject column missing from
        ' my_dataset, is skipped and execution moves on to the next one. The affected value keeps
        ' its default.
        On Error Resume Next


        Dim i, y, tempvalue As Integer
        Dim BALL(,) As Single

        ' The thresholds are stored as Integer, so the full mark times the factor is rounded: a
        ' full mark of 150 with a factor of 0.85 gives 127.5, which becomes 128.
        Dim BALL_QSKZULF(KIMDATA.Rows.Count - 1) As Integer '优分
        Dim BALL_QSKZLFS(KIMDATA.Rows.Count - 1) As Integer '良分
        Dim BALL_QSKZHGF(KIMDATA.Rows.Count - 1) As Integer '合格分
        Dim BALL_QSKZCHAF(KIMDATA.Rows.Count - 1) As Integer '差分
        ' These class-level arrays are re-created on each call, which discards the previous
        ' results. They are how the method returns its results.
        ReDim BALL_PJF(KIMDATA.Rows.Count - 1) '各科平均分
        ReDim BALL_HGL(KIMDATA.Rows.Count - 1) '各科合格率
        ReDim BALL_ISL(KIMDATA.Rows.Count - 1) '各科优秀率
        ReDim BALL_ZXR(KIMDATA.Rows.Count - 1) '各科低分率
        ReDim BALL_QSKZCOUN(KIMDATA.Rows.Count - 1) '人数统计
        Dim KEMUNAME() As String
        i = 0
        y = 0

        For i = 0 To KIMDATA.Rows.Count - 1 '各科优分
            BALL_QSKZULF(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB1
        Next
        For i = 0 To KIMDATA.Rows.Count - 1 '取各科的良分
            BALL_QSKZLFS(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB2
        Next
        For i = 0 To KIMDATA.Rows.Count - 1 '合格分
            BALL_QSKZHGF(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB3
        Next
        For i = 0 To KIMDATA.Rows.Count - 1 '做差分
            BALL_QSKZCHAF(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB4
        Next
        ReDim KEMUNAME(KIMDATA.Rows.Count - 1)

        For i = 0 To KIMDATA.Rows.Count - 1 '取各科名

            KEMUNAME(i) = KIMDATA.Rows(i).Item("科目")
        Next

        '各科人数统计
        For i = 0 To KIMDATA.Rows.Count - 1
            ' A score counts as sat when it is not null, not blank, not one of the absence markers
            ' and not negative. The same filter is repeated in every loop below.
            For y = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(y).Item(KEMUNAME(i))) = True Then
                ElseIf Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺考" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺" Then
                ElseIf my_dataset.Rows(y).Item(KEMUNAME(i)) >= 0 Then
                    BALL_QSKZCOUN(i) = BALL_QSKZCOUN(i) + 1
                End If
            Next
            ' A subject nobody sat gets a divisor of 1, so its average and rates come out as 0
            ' instead of failing.
            If BALL_QSKZCOUN(i) = 0 Then BALL_QSKZCOUN(i) = 1 '排除分母为0 的错误
        Next


        ' Only the second row of BALL is used. It holds the sum of valid scores for each subject.
        ReDim BALL(1, KIMDATA.Rows.Count - 1)

        '求总分总均分
        For i = 0 To KIMDATA.Rows.Count - 1
            For y = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(y).Item(KEMUNAME(i))) = True Then
                ElseIf Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺考" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺" Then
                ElseIf my_dataset.Rows(y).Item(KEMUNAME(i)) >= 0 Then
                    BALL(1, i) = BALL(1, i) + Val(my_dataset.Rows(y).Item(KEMUNAME(i)).ToString)
                End If
            Next
        Next
        '求PJF
        For i = 0 To KIMDATA.Rows.Count - 1
            If my_dataset.Rows.Count <> 0 Then
                If BALL_QSKZCOUN(i) <> 0 Then
                    ' The average is taken over takers only: a sum of 450 over 5 takers gives
                    ' 90.00.
                    BALL_PJF(i) = Math.Round((BALL(1, i) / BALL_QSKZCOUN(i)), 2)
                End If
            End If
        Next

        '求ISL
        For i = 0 To KIMDATA.Rows.Count - 1
            tempvalue = 0
            For y = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(y).Item(KEMUNAME(i))) = True Then '有空格跳出
                ElseIf Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺考" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺" Then  '考号不统计
                ElseIf Val(my_dataset.Rows(y).Item(KEMUNAME(i)).ToString) >= BALL_QSKZULF(i) Then
                    tempvalue = tempvalue + 1
                End If
            Next
            If my_dataset.Rows.Count <> 0 Then
                If BALL_QSKZCOUN(i) <> 0 Then
                    ' Gives the percentage of takers at or above the excellent threshold, to one
                    ' decimal: 3 of 8 gives 37.5.
                    BALL_ISL(i) = Math.Round(((tempvalue) / BALL_QSKZCOUN(i)) * 100, 1)
                End If
            End If
        Next
        '求HGL
        For i = 0 To KIMDATA.Rows.Count - 1
            tempvalue = 0
            For y = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(y).Item(KEMUNAME(i))) = True Then
                ElseIf Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺考" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺" Then
                ElseIf Val(my_dataset.Rows(y).Item(KEMUNAME(i)).ToString) >= BALL_QSKZHGF(i) Then
                    tempvalue = tempvalue + 1
                End If
            Next
            If my_dataset.Rows.Count <> 0 Then
                If BALL_QSKZCOUN(i) <> 0 Then
                    ' The pass rate uses the MFB3 threshold with the same formula and the same
                    ' rounding.
                    BALL_HGL(i) = Math.Round(((tempvalue) / BALL_QSKZCOUN(i)) * 100, 1)
                End If
            End If
        Next

        '求ZXR
        For i = 0 To KIMDATA.Rows.Count - 1
            tempvalue = 0
            For y = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(y).Item(KEMUNAME(i))) = True Then
                ElseIf Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺考" Or Trim(my_dataset.Rows(y).Item(KEMUNAME(i))) = "缺" Then
                ElseIf Val(my_dataset.Rows(y).Item(KEMUNAME(i)).ToString) < BALL_QSKZCHAF(i) And Val(my_dataset.Rows(y).Item(KEMUNAME(i)).ToString) >= 0 Then
                    tempvalue = tempvalue + 1
                End If
            Next
            If my_dataset.Rows.Count <> 0 Then
                If BALL_QSKZCOUN(i) <> 0 Then
                    BALL_ZXR(i) = Math.Round((tempvalue / BALL_QSKZCOUN(i)) * 100, 1)
                End If
            End If
        Next
    End Sub
End Class
