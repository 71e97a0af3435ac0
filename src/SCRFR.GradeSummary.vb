' Builds grade summary tables from the score table held in publdatatab. Each handler reads the
' threshold multipliers and the subject list (name plus full mark) from the form, passes them to
' allpbjdatatab and the report builders, and binds the result to DataGridView1. allsdt1 works per
' subject and per OBJPB entry. It computes the average and the pass, excellent and struggling
' counts and rates against multiples of the full mark, plus a weighted composite that compares
' each class with the whole grade. MFB1, MFB3 and MFB4 are shared fields that allsdt1 reads, so
' they must be set from MF1–MF4 before it runs. Button12 and Button13 switch to other forms.
Option Strict Off
Option Explicit On
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces the class report for the grade in NEJBOX and the class in OBJPB, using only the
    ''' subjects ticked in DataGridView2.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        Dim checkkimtab As DataTable
        Dim rightrow As DataRow
        Dim datatab1 As DataTable


        ' Val returns 0 for blank or non-numeric text, so an empty box gives a threshold of 0 for
        ' that band.
        MFB1 = Val(MF1.Text)
        MFB2 = Val(MF2.Text)
        MFB3 = Val(MF3.Text)
        MFB4 = Val(MF4.Text)


        If publdatatab.Rows.Count = 0 Then
            MsgBox("请打开EXCEL原成绩数据")
            Exit Sub
        End If

        checkkimtab = New DataTable("CHECKKIM")
        checkkimtab.Columns.Add("科目")
        checkkimtab.Columns.Add("满分")
        ' Only rows whose column 0 is ticked become subjects. A DBNull subject name becomes empty
        ' text, and a DBNull full mark defaults to "100", so 满分 is always filled for DBNull cells.
        For i = 0 To DataGridView2.Rows.Count - 1
            If DataGridView2.Rows(i).Cells(0).Value = True Then
                rightrow = checkkimtab.Rows.Add()
                If IsDBNull(DataGridView2.Rows(i).Cells(1).Value) = True Then
                    rightrow.Item("科目") = ""
                Else
                    rightrow.Item("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
                End If
                If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) = True Then
                    rightrow.Item("满分") = "100"
                Else
                    rightrow.Item("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                End If

            End If
        Next

        ' No ticked rows means there is nothing to summarise, so the handler stops before touching
        ' the grid.
        If checkkimtab.Rows.Count = 0 Then
            MsgBox("请选择统计成绩科目")
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ProgressBar1.Value = 50
        ' The whole-grade table is built first and handed to connecttodata1, whose return value is
        ' not used here. The grid is then cleared and rebound to the report for the single class
        ' named in OBJPB.
        datatab1 = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", checkkimtab)

        connecttodata1(datatab1, checkkimtab)
        DataGridView1.DataSource = Nothing

        datatab1 = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), Trim(OBJPB.Text), checkkimtab)

        DataGridView1.DataSource = connecttodata(datatab1, checkkimtab)

        Label9.Text = NEJBOX.Text + OBJPB.Text + "成绩统计表"


        Button3.Enabled = True


        ' Str puts a leading space before non-negative numbers and drops a leading zero, so a
        ' multiplier of 0.85 appears as " .85" in this legend.
        Label11.Text = "备注：1.优秀:满分X" + Str(MFB1) + "分 良好:满分X" + Str(MFB2) + "分 合格:满分X" + Str(MFB3) + "分 学困:满分X" + Str(MFB4) + "分以下 " + vbCr + "2.综合分=平均分/校平均分*" + Trim(pF1.Text) + " + 合格率/校合格率*" + Trim(pF2.Text) + " + 优秀率/校优秀率*" + Trim(pF3.Text) + " + 校学困率/学困率*" + Trim(pF4.Text)
        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
    End Sub
    ''' <summary>
    ''' Returns one string-typed row per subject and per OBJPB entry whose average is positive. Each
    ''' row pairs that class's figures with a composite score weighted by pF1–pF4 against the
    ''' whole-grade baseline in CNGTAB. KIMDATA must hold numeric 满分 text, because it is multiplied
    ''' implicitly under Option Strict Off.
    ''' </summary>
    Public Function allsdt1(ByVal ALLmy_dataset As DataTable, ByVal KIMDATA As DataTable) As DataTable
        Dim CNGTAB, QSBJTAB As DataTable
        Dim pjf, yxl, hgl, xkl As Double
        Dim bjpjf, bjhgl, bjyxl, bjxkl As Double
        Dim xcstr As String
        Dim rocp As DataRow
        Dim mytable As DataTable
        Dim setinx As Integer
        Dim yyfs, yyhg, yyxk As Single
        Dim kimstr As String
        ' Every column is typed String, so numbers are stored as the text produced by Str or by
        ' implicit conversion.
        mytable = New DataTable("MYNEW_QS")
        mytable.Columns.Add("班级", System.Type.GetType("System.String")).Caption = "班级"
        mytable.Columns.Add("科目", System.Type.GetType("System.String")).Caption = "科目"
        mytable.Columns.Add("应考", System.Type.GetType("System.String")).Caption = "应考"
        mytable.Columns.Add("实考", System.Type.GetType("System.String")).Caption = "实考"
        mytable.Columns.Add("平均分", System.Type.GetType("System.String")).Caption = "平均分"
        mytable.Columns.Add("合格", System.Type.GetType("System.String")).Caption = "合格"
        mytable.Columns.Add("合格率", System.Type.GetType("System.String")).Caption = "合格率"
        mytable.Columns.Add("优秀", System.Type.GetType("System.String")).Caption = "优秀"
        mytable.Columns.Add("优秀率", System.Type.GetType("System.String")).Caption = "优秀率"
        mytable.Columns.Add("学困", System.Type.GetType("System.String")).Caption = "学困"
        mytable.Columns.Add("学困率", System.Type.GetType("System.String")).Caption = "学困率"
        mytable.Columns.Add("四项综合分", System.Type.GetType("System.String")).Caption = "四项综合分"
        mytable.Columns.Add("任课教师", System.Type.GetType("System.String")).Caption = "任课教师"
        ' Baselines start at 1 so that the first composite can never divide by zero.
        pjf = 1
        hgl = 1
        yxl = 1
        xkl = 1
        xcstr = Trim(NEJBOX.Text)

        ' CNGTAB is the whole grade, the denominator side of every composite.
        CNGTAB = allpbjdatatab(ALLmy_dataset, Trim(NEJBOX.Text), "全级", KIMDATA)

        For setinx = 0 To KIMDATA.Rows.Count - 1
            kimstr = Trim(KIMDATA.Rows(setinx).Item("科目"))
            ' Thresholds scale with each subject's full mark. For example, a full mark of 150 with
            ' MFB1 0.85, MFB3 0.6 and MFB4 0.4 gives excellent at 127.5 or more, pass at 90 or
            ' more, and struggling below 60. MFB2 is not used here.
            yyfs = KIMDATA.Rows(setinx).Item("满分") * MFB1
            yyhg = KIMDATA.Rows(setinx).Item("满分") * MFB3
            yyxk = KIMDATA.Rows(setinx).Item("满分") * MFB4

            Dim rishu, naxk, bjrs, i As Integer
            Dim pjfb As Single

            ' The grade baseline below depends only on the subject, so every class of a subject is
            ' compared with the same values even though they are recomputed on each pass.
            For index = 0 To OBJPB.Items.Count - 1
                If CNGTAB.Rows.Count = 0 Then Exit For

                rishu = 0


                pjfb = 0


                i = 0

                ' A score is skipped when it is DBNull, blank, 缺考 or 缺. Otherwise Val reads its
                ' leading number, so other text counts as a sat score of 0.
                For i = 0 To CNGTAB.Rows.Count - 1
                    If IsDBNull(CNGTAB.Rows(i).Item(kimstr)) = True Then
                        Continue For
                    Else
                        If Trim(CNGTAB.Rows(i).Item(kimstr)) = "" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺" Then
                            Continue For
                        Else
                            If Val(CNGTAB.Rows(i).Item(kimstr).ToString) >= 0 Then
                                pjfb = pjfb + Val(CNGTAB.Rows(i).Item(kimstr).ToString)
                                rishu = rishu + 1

                            End If

                        End If
                    End If
                Next
                ' When no valid score exists, pjf keeps its value from the previous pass, which
                ' starts at 1.
                If rishu <> 0 Then
                    pjf = Math.Round(pjfb / rishu, 2)
                End If
                ' A zero baseline is raised to 1 because it is a divisor in the composite.
                If pjf = 0 Then
                    pjf = 1

                End If

                naxk = 0
                For i = 0 To CNGTAB.Rows.Count - 1
                    If IsDBNull(CNGTAB.Rows(i).Item(kimstr)) = True Then
                        Continue For
                    Else
                        If Trim(CNGTAB.Rows(i).Item(kimstr)) = "" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺" Then
                            Continue For
                        Else
                            If Val(CNGTAB.Rows(i).Item(kimstr).ToString) >= yyhg Then
                                naxk = naxk + 1

                            End If

                        End If
                    End If
                Next
                If rishu <> 0 Then
                    ' Rates are percentages rounded to one decimal. For example, 30 passes out of
                    ' 40 sat gives 75.0.
                    hgl = Math.Round(naxk / rishu * 100, 1)

                End If
                If hgl = 0 Then
                    hgl = 1

                End If

                naxk = 0
                For i = 0 To CNGTAB.Rows.Count - 1
                    If IsDBNull(CNGTAB.Rows(i).Item(kimstr)) = True Then
                        Continue For
                    Else
                        If Trim(CNGTAB.Rows(i).Item(kimstr)) = "" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺" Then
                            Continue For
                        Else

                            If Val(CNGTAB.Rows(i).Item(kimstr).ToString) >= yyfs Then
                                naxk = naxk + 1

                            End If

                        End If
                    End If
                Next
                If rishu <> 0 Then
                    yxl = Math.Round(naxk / rishu * 100, 1)

                End If

                If yxl = 0 Then
                    yxl = 1

                End If

                naxk = 0
                For i = 0 To CNGTAB.Rows.Count - 1
                    If IsDBNull(CNGTAB.Rows(i).Item(kimstr)) = True Then
                        Continue For
                    Else
                        If Trim(CNGTAB.Rows(i).Item(kimstr)) = "" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(CNGTAB.Rows(i).Item(kimstr)) = "缺" Then
                            Continue For
                        Else
                            ' Struggling means at least 0 and strictly below yyxk. With yyxk 60, a
                            ' score of 59.5 counts and 60 does not.
                            If Val(CNGTAB.Rows(i).Item(kimstr).ToString) < yyxk And Val(CNGTAB.Rows(i).Item(kimstr).ToString) >= 0 Then
                                naxk = naxk + 1

                            End If

                        End If
                    End If

                Next
                If rishu <> 0 Then
                    xkl = Math.Round(naxk / rishu * 100, 1)

                End If
                If xkl = 0 Then
                    xkl = 1

                End If


                ' Class accumulators are reset so nothing leaks from the previous class or
                ' subject.
                bjpjf = 0

                bjhgl = 0
                bjyxl = 0

                bjxkl = 0


                bjrs = 0

                QSBJTAB = New DataTable

                ' Both branches pass the entry's trimmed text as the class selector, so the
                ' grade-wide entry yields a whole-grade row in the output.
                If Trim(OBJPB.Items(index).ToString) = "全级" Then
                    QSBJTAB = allpbjdatatab(ALLmy_dataset, Trim(NEJBOX.Text), "全级", KIMDATA)

                Else
                    QSBJTAB = allpbjdatatab(ALLmy_dataset, Trim(NEJBOX.Text), Trim(OBJPB.Items(index).ToString), KIMDATA)

                End If
                ' A class with no rows produces no output row.
                If QSBJTAB.Rows.Count > 0 Then
                    pjfb = 0

                    For i = 0 To QSBJTAB.Rows.Count - 1
                        If IsDBNull(QSBJTAB.Rows(i).Item(kimstr)) = True Then
                            Continue For
                        Else
                            If Trim(QSBJTAB.Rows(i).Item(kimstr)) = "" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺" Then
                                Continue For
                            Else
                                If Val(QSBJTAB.Rows(i).Item(kimstr).ToString) >= 0 Then
                                    pjfb = pjfb + Val(QSBJTAB.Rows(i).Item(kimstr).ToString)
                                    bjrs = bjrs + 1

                                End If

                            End If
                        End If
                    Next
                    If bjrs <> 0 Then
                        bjpjf = Math.Round(pjfb / bjrs, 2)


                    End If
                    ' A row is emitted only for a positive average. This also guarantees bjrs is
                    ' at least 1 inside the block, so the bjrs <> 0 guards below always pass.
                    If bjpjf > 0 Then
                        rocp = mytable.NewRow()
                        rocp("班级") = xcstr & Trim(OBJPB.Items(index).ToString)
                        rocp("科目") = kimstr
                        rocp("平均分") = bjpjf
                        ' 应考 counts every row, including absences. 实考 counts only the scores that
                        ' were averaged.
                        rocp("应考") = Str(QSBJTAB.Rows.Count)
                        rocp("实考") = Str(bjrs)


                        naxk = 0


                        For i = 0 To QSBJTAB.Rows.Count - 1
                            If IsDBNull(QSBJTAB.Rows(i).Item(kimstr)) = True Then
                                Continue For
                            Else
                                If Trim(QSBJTAB.Rows(i).Item(kimstr)) = "" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺" Then
                                    Continue For
                                Else
                                    If Val(QSBJTAB.Rows(i).Item(kimstr).ToString) >= yyhg Then
                                        naxk = naxk + 1

                                    End If

                                End If
                            End If
                        Next
                        If bjrs <> 0 Then
                            bjhgl = Math.Round(naxk / bjrs * 100, 1)

                        End If
                        rocp("合格") = Str(naxk)
                        ' The displayed rate is text with a percent sign, while the numeric bjhgl
                        ' is kept for the composite.
                        rocp("合格率") = Str(bjhgl) + "%"
                        naxk = 0


                        For i = 0 To QSBJTAB.Rows.Count - 1
                            If IsDBNull(QSBJTAB.Rows(i).Item(kimstr)) = True Then
                                Continue For
                            Else
                                If Trim(QSBJTAB.Rows(i).Item(kimstr)) = "" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺" Then
                                    Continue For
                                Else
                                    If Val(QSBJTAB.Rows(i).Item(kimstr).ToString) >= yyfs Then
                                        naxk = naxk + 1

                                    End If

                                End If
                            End If
                        Next
                        If bjrs <> 0 Then
                            bjyxl = Math.Round(naxk / bjrs * 100, 1)

                        End If
                        rocp("优秀") = Str(naxk)
                        rocp("优秀率") = Str(bjyxl) + "%"

                        naxk = 0

                        For i = 0 To QSBJTAB.Rows.Count - 1
                            If IsDBNull(QSBJTAB.Rows(i).Item(kimstr)) = True Then
                                Continue For
                            Else
                                If Trim(QSBJTAB.Rows(i).Item(kimstr)) = "" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺考" Or Trim(QSBJTAB.Rows(i).Item(kimstr)) = "缺" Then
                                    Continue For
                                Else
                                    If Val(QSBJTAB.Rows(i).Item(kimstr).ToString) < yyxk And Val(QSBJTAB.Rows(i).Item(kimstr).ToString) >= 0 Then
                                        naxk = naxk + 1

                                    End If

                                End If
                            End If
                        Next
                        If bjrs <> 0 Then
                            bjxkl = Math.Round(naxk / bjrs * 100, 1)

                        End If
                        rocp("学困") = Str(naxk)
                        rocp("学困率") = Str(bjxkl) + "%"
                        ' The displayed struggling rate is written before a 0 is replaced with 1.
                        ' A class with no struggling students therefore shows 0% while the formula
                        ' divides by 1.
                        If bjxkl = 0 Then
                            bjxkl = 1
                            If xkl = 0 Then
                                xkl = 1
                            End If
                        End If

                        ' The struggling term is inverted, so fewer struggling students raise the
                        ' score. For example, with a class average of 80 against 75, pass rate 90
                        ' against 85, excellent rate 30 against 25, a grade struggling rate of 10
                        ' against a class rate of 5, pF1=40 and the other weights 20:
                        ' 42.67+21.18+24+40 gives 127.84.
                        rocp("四项综合分") = Str(Math.Round(bjpjf / pjf * Val(Trim(pF1.Text)) + bjhgl / hgl * Val(Trim(pF2.Text)) + bjyxl / yxl * Val(Trim(pF3.Text)) + xkl / bjxkl * Val(Trim(pF4.Text)), 2))
                        mytable.Rows.Add(rocp)


                    End If
                End If
            Next


        Next
        ' Returns an empty table when CNGTAB has no rows or no class has a positive average.
        Return mytable
    End Function
    ''' <summary>
    ''' Produces the whole-grade summary across every OBJPB entry by way of allsdt1.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        Dim checkkimtab As DataTable
        Dim rightrow As DataRow
        If publdatatab.Rows.Count = 0 Then
            MsgBox("请打开EXCEL原成绩数据")
            Exit Sub
        End If

        ' These must be set before allsdt1 runs, because it reads MFB1, MFB3 and MFB4 to build its
        ' thresholds.
        MFB1 = Val(MF1.Text)
        MFB2 = Val(MF2.Text)
        MFB3 = Val(MF3.Text)
        MFB4 = Val(MF4.Text)

        checkkimtab = New DataTable("CHECKKIM")
        checkkimtab.Columns.Add("科目")
        checkkimtab.Columns.Add("满分")

        ' Unlike the other handlers, every grid row is taken whether ticked or not. The empty
        ' check below therefore only fires when DataGridView2 has no rows.
        For i = 0 To DataGridView2.Rows.Count - 1

            rightrow = checkkimtab.Rows.Add()
            If IsDBNull(DataGridView2.Rows(i).Cells(1).Value) = True Then
                rightrow.Item("科目") = ""
            Else
                rightrow.Item("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
            End If
            If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) = True Then
                rightrow.Item("满分") = "100"
            Else
                rightrow.Item("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
            End If

        Next

        If checkkimtab.Rows.Count = 0 Then
            MsgBox("请选择统计成绩科目")
            Exit Sub
        End If
        ProgressBar1.Visible = True
        ProgressBar1.Value = 50
        DataGridView1.DataSource = Nothing
        ' Clearing DataSource first makes the grid drop the previous report's columns before
        ' binding the new table.
        DataGridView1.DataSource = allsdt1(publdatatab, checkkimtab)

        Label9.Text = NEJBOX.Text + "一分三率统计表"

        Label11.Text = "备注：综合分=平均分/校平均分*" + Trim(pF1.Text) + " + 合格率/校合格率*" + Trim(pF2.Text) + " + 优秀率/校优秀率*" + Trim(pF3.Text) + " + 校学困率/学困率*" + Trim(pF4.Text)
        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
        ' Button3 becomes usable only after a report has been bound.
        Button3.Enabled = True
    End Sub

    ''' <summary>
    ''' Hides this form instead of closing it, so its state stays available when it is shown again.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Me.Hide()
        SCRFR1.Show()
    End Sub

    ''' <summary>
    ''' The subject table is built only to confirm that at least one subject is ticked before
    ''' switching forms.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim checkkimtab As DataTable
        Dim rightrow As DataRow



        checkkimtab = New DataTable("CHECKKIM")
        checkkimtab.Columns.Add("科目")
        checkkimtab.Columns.Add("满分")
        For i = 0 To DataGridView2.Rows.Count - 1
            If DataGridView2.Rows(i).Cells(0).Value = True Then
                rightrow = checkkimtab.Rows.Add()
                If IsDBNull(DataGridView2.Rows(i).Cells(1).Value) = True Then
                    rightrow.Item("科目") = ""
                Else
                    rightrow.Item("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
                End If
                If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) = True Then
                    rightrow.Item("满分") = "100"
                Else
                    rightrow.Item("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                End If

            End If
        Next

        If checkkimtab.Rows.Count = 0 Then
            MsgBox("请选择统计成绩科目")
            Exit Sub
        End If

        ' This form is hidden rather than closed, so publdatatab and the grid contents survive
        ' while SCRFR2 is shown.
        Me.Hide()
        SCRFR2.Show()
    End Sub

End Class
