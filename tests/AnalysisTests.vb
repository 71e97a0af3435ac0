Imports System.IO
Imports System.Drawing.Printing
Imports NPOI.SS.UserModel

Public Class AnalysisTests
    ''' <summary>
    ''' Path of the parameter file where the analysis window keeps its subject list and box values;
    ''' the first test reads it directly as a DataSet to check what was written.
    ''' </summary>
    Private Shared ReadOnly Params As String = Path.Combine(UI.Here, "参数.xml")

    ''' <summary>
    ''' Flattens every sheet of a workbook into text lines: a "== " line with the sheet name, then
    ''' one line per row with its cell texts joined by "|", so the export tests can compare titles,
    ''' headers and line counts as plain strings.
    ''' </summary>
    Private Shared Function Rows(file As String) As List(Of String)
        Dim all As New List(Of String)
        Dim wb = WorkbookFactory.Create(file)
        For s = 0 To wb.NumberOfSheets - 1
            all.Add("== " & wb.GetSheetAt(s).SheetName)
            For Each r As IRow In wb.GetSheetAt(s)
                all.Add(String.Join("|", r.Cells.Select(Function(c) c.ToString)))
            Next
        Next
        ' The workbook is closed once read, since the caller only uses the collected lines.
        wb.Close()
        Return all
    End Function

    Private Shared Function Temp(name As String) As String
        ' Each call makes a new directory named by a GUID in "N" form (32 hex digits), so a file
        ' of the same name from an earlier call or run is never already there.
        Dim d = Path.Combine(Path.GetTempPath(), "成绩分析-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, name)
    End Function

    ''' <summary>The analysis window showing 单科统计 of 语文 in scores1.xls.</summary>
    Private Shared Function 语文Statistics() As SCRFR
        ' Uses the shared analysis window rather than a fresh one, then opens scores1.xls, ticks
        ' only 语文 and runs the single-subject statistics, leaving 初三语文科各班成绩统计表 shown for the
        ' export and print tests.
        Dim f = Program.Analysis()
        Program.Open(f, "scores1.xls")
        Program.Tick(f, "语文")
        UI.Run(Sub() f.Button2.PerformClick())
        Return f
    End Function

    <Fact> Sub SubjectsAndParametersAreKeptIn参数xml()
        Dim f = Program.Analysis()
        Dim saved As New DataSet
        saved.ReadXml(Params)
        ' The saved file holds 15 subject rows, the first being 语文 with full mark 120, which the
        ' later statistics build their score lines on.
        Assert.Equal(15, saved.Tables(0).Rows.Count)
        Assert.Equal({"语文", "120"}, saved.Tables(0).Rows(0).ItemArray)
        ' Button7 unlocks the subject-name column and Button8 adds one row, which the test fills
        ' with PE and full mark 50.
        UI.Run(Sub() f.Button7.PerformClick())
        Assert.False(f.DataGridView2.Columns(1).ReadOnly)
        Dim n = f.DataGridView2.Rows.Count
        UI.Run(Sub() f.Button8.PerformClick())
        Assert.Equal(n + 1, f.DataGridView2.Rows.Count)
        UI.Run(Sub()
                   f.DataGridView2.Rows(n).Cells(1).Value = "PE"
                   f.DataGridView2.Rows(n).Cells(2).Value = "50"
               End Sub)
        ' With nothing ticked, the delete button refuses; ticking 文综 then deletes it, so adding PE
        ' and removing 文综 leaves 15 rows again with PE last at index 14, as the reopened window
        ' shows.
        Program.Tick(f)
        Assert.Equal({"请选择删除的科目"}, UI.Run(Sub() f.Button6.PerformClick(), "OK"))
        Program.Tick(f, "文综")
        Assert.Equal({"成功删除"}, UI.Run(Sub() f.Button6.PerformClick(), "OK"))
        Assert.Equal({"成功保存"}, UI.Run(Sub()
                                          f.YSPFB.Text = "25"
                                          f.PBJBOX.Text = "3"
                                          f.Button5.PerformClick()
                                      End Sub, "OK"))
        ' The class count 3 in PBJBOX gives 全级 plus one entry per class, (1) to (3).
        Assert.Equal({"全级", "(1)", "(2)", "(3)"}, f.OBJPB.Items.Cast(Of String))
        Assert.False(f.DataGridView2.AllowUserToAddRows)
        ' Reopening fresh reads the values back from 参数.xml, but the unlocked column is locked
        ' again, so only the values persist and not the editing state.
        f = Program.Analysis(fresh:=True)
        Assert.Equal(15, f.DataGridView2.Rows.Count)
        Assert.Equal("PE", f.DataGridView2.Rows(14).Cells(1).Value)
        Assert.Equal("50", f.DataGridView2.Rows(14).Cells(2).Value)
        Assert.Equal("25", f.YSPFB.Text)
        Assert.Equal("3", f.PBJBOX.Text)
        Assert.True(f.DataGridView2.Columns(1).ReadOnly)
    End Sub

    <Fact> Sub BoxesCheckTheirInput()
        Dim f = Program.Analysis()
        ' An out-of-range value is refused with a message, and the box goes back to its previous
        ' value, 30 for pF1.
        Assert.Equal({"格式不对，应为大于1小于100"}, UI.Run(Sub() f.pF1.Text = "200", "OK"))
        Assert.Equal("30", f.pF1.Text)
        ' pF4 at 30 breaks the four-part sum while 20 passes silently, so the other three boxes
        ' hold 80 between them.
        Assert.Equal({"四项参数之和不等于100"}, UI.Run(Sub() f.pF4.Text = "30", "OK"))
        Assert.Empty(UI.Run(Sub() f.pF4.Text = "20"))
        Assert.Equal({"格式不对，应为大于0小于1"}, UI.Run(Sub() f.MF1.Text = "2", "OK"))
        Assert.Equal("0.85", f.MF1.Text)
        Assert.Equal({"格式不对，应为大于1小于100"}, UI.Run(Sub() f.YSPFB.Text = "0", "OK"))
        Assert.Equal("20", f.YSPFB.Text)
        ' Likewise DJFB5 at 10 fails and 5 passes, so the other four level shares hold 95.
        Assert.Equal({"五项参数之和不等于100"}, UI.Run(Sub() f.DJFB5.Text = "10", "OK"))
        Assert.Empty(UI.Run(Sub() f.DJFB5.Text = "5"))
        ' Setting the top line sc1 to 100 fills sc2 to sc11 in steps of 10 down to 0; sc1 is then
        ' set to 110, matching the 110分以上 row checked in OneSubjectStatistics.
        UI.Run(Sub() f.sc1.Text = "100")
        Assert.Equal({"90", "80", "70", "60", "50", "40", "30", "20", "10", "0"},
                     {f.sc2.Text, f.sc3.Text, f.sc4.Text, f.sc5.Text, f.sc6.Text, f.sc7.Text, f.sc8.Text, f.sc9.Text, f.sc10.Text, f.sc11.Text})
        UI.Run(Sub() f.sc1.Text = "110")
        Dim classes = f.PBJBOX.Text
        ' Even a class count of 0 lists 全级 and (1); the saved count is put back afterwards because
        ' later tests share this window.
        UI.Run(Sub() f.PBJBOX.Text = "0")
        Assert.Equal({"全级", "(1)"}, f.OBJPB.Items.Cast(Of String))
        UI.Run(Sub() f.PBJBOX.Text = classes)
    End Sub

    <Fact> Sub OpenWorkbookNormalisesClassesAndNeedsClassAndName()
        Dim f = Program.Analysis()
        ' scores2.xlsx gives 7 rows; scores1.xls then replaces it, and its 班别 values come out in
        ' the form 初三(n).
        Assert.Empty(Program.Open(f, "scores2.xlsx"))
        Assert.Equal(7, Program.Shown(f).Rows.Count)
        Assert.Empty(Program.Open(f, "scores1.xls"))
        Assert.Equal("原成绩表", f.Label9.Text)
        Dim t = Program.Shown(f)
        Assert.Equal({"初三(1)", "初三(1)", "初三(1)", "初三(2)", "初三(2)", "初三(2)"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("班别")))
        Assert.Equal("缺考", t.Rows(1)("英语"))
        ' A workbook missing 班别 or 姓名 is refused with a message, and Assert.Same shows that the
        ' table from scores1.xls stays bound to the grid.
        Assert.Equal({"电子表格中第一行中没有 班别 列,请增加此列.请注意班别的录入如:初三(1),高二(12),不是初三[1]等"}, Program.Open(f, "no_class.xls"))
        Assert.Equal({"电子表格第一行中没有 姓名 列,请增加此列"}, Program.Open(f, "no_name.xls"))
        Assert.Same(t, Program.Shown(f))
        ' A cell left empty keeps the next cell's score out of its column.
        Assert.Empty(Program.Open(f, "blank_cell.xls"))
        Assert.Equal({"初三(1)", "张三", " ", "80"}, Program.Shown(f).Rows(0).ItemArray)
        ' A macro-enabled workbook whose header row starts in column B, with " 班别 " padded and one
        ' header cell blank: that column is left out and the rest keep their cells.
        Assert.Empty(Program.Open(f, "layout.xlsm"))
        Assert.Equal({"班别", "语文", "数学", "化学", "物理 实验", "姓名"}, Program.Shown(f).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"初三(1)", "96", "80", "50", "70", "张三"}, Program.Shown(f).Rows(0).ItemArray)
        ' A file that is no workbook fails to open and is left closed.
        Dim broken = Temp("broken.xlsx")
        File.WriteAllText(broken, "no workbook")
        Assert.ThrowsAny(Of Exception)(Function() UI.Run(Sub() f.Button1.PerformClick(), broken))
        File.Open(broken, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub

    <Fact> Sub OneSubjectStatistics()
        Dim f = Program.Analysis(fresh:=True)
        ' The fresh window has no workbook loaded yet, so the first press only asks for one.
        Assert.Equal({"请打开EXCEL原成绩数据"}, UI.Run(Sub() f.Button2.PerformClick(), "OK"))
        Program.Open(f, "scores1.xls")
        ' The refusals come in turn: no subject ticked, two subjects ticked, then a ticked subject
        ' with no column in scores1.xls.
        Program.Tick(f)
        Assert.Equal({"请选择统计成绩科目"}, UI.Run(Sub() f.Button2.PerformClick(), "OK"))
        Program.Tick(f, "语文", "数学")
        Assert.Equal({"请选择 1 科统计成绩科目"}, UI.Run(Sub() f.Button2.PerformClick(), "OK"))
        Program.Tick(f, "物理")
        Assert.Equal({"电子表格中没有 物理 列"}, UI.Run(Sub() f.Button2.PerformClick(), "OK"))
        ' Row 3 holds 物理 here; its name is blanked for one press and restored within the same
        ' action.
        Assert.Equal({"科目是空白"}, UI.Run(Sub()
                                           f.DataGridView2.Rows(3).Cells(1).Value = " "
                                           f.Button2.PerformClick()
                                           f.DataGridView2.Rows(3).Cells(1).Value = "物理"
                                       End Sub, "OK"))
        Program.Tick(f, "语文")
        Assert.Empty(UI.Run(Sub() f.Button2.PerformClick()))
        Assert.Equal("初三语文科各班成绩统计表", f.Label9.Text)
        ' 102, 90, 72 and 36 are 85%, 75%, 60% and 30% of 语文's full mark 120, and 85% matches
        ' MF1's 0.85.
        Assert.StartsWith("备注：1.优秀 102分 良好 90分 合格 72分 学困 36分以下", f.Label11.Text)
        Dim t = Program.Shown(f)
        Assert.Equal({"项目", "初三全级", "初三(1)", "初三(2)"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' 语文: (1) 110, 96, 70; (2) 60, 105, 85.
        Assert.Equal({"应考人数", " 6", " 3", " 3"}, Program.Row(t, "应考人数").ItemArray)
        Assert.Equal({"总  分", " 526", " 276", " 250"}, Program.Row(t, "总  分").ItemArray)
        Assert.Equal({"平均分", " 87.67", " 92", " 83.33"}, Program.Row(t, "平均分").ItemArray)
        Assert.Equal({"标准差", " 18.04", " 16.57", " 18.41"}, Program.Row(t, "标准差").ItemArray)
        ' The sorted grade scores 60, 70, 85, 96, 105, 110 give the median (85 + 96)/2 = 90.5; 110
        ' itself counts in 110分以上, and 优秀率 counts 102 and above, so 110 and 105 make 2 of 6, one
        ' in each class of 3.
        Assert.Equal({"中位数", " 90.5", " 96", " 85"}, Program.Row(t, "中位数").ItemArray)
        Assert.Equal({"最低分", " 60", " 70", " 60"}, Program.Row(t, "最低分").ItemArray)
        Assert.Equal({"110分以上", " 1", " 1", " 0"}, Program.Row(t, "110分以上").ItemArray)
        Assert.Equal({"优秀率", " 33.3%", " 33.3%", " 33.3%"}, Program.Row(t, "优秀率").ItemArray)
        Assert.Equal(" 100", Program.Row(t, "四项综合分")(1))
        ' 英语: (1) 90, 缺考, 105; the spread is taken about the mean of those who sat.
        Program.Tick(f, "英语")
        UI.Run(Sub() f.Button2.PerformClick())
        ' For (1), 90 and 105 average 97.5 and each lies 7.5 from it, giving 7.5.
        Assert.Equal({"标准差", " 10.25", " 7.5", " 5.35"}, Program.Row(Program.Shown(f), "标准差").ItemArray)
    End Sub

    <Fact> Sub ClassStatistics()
        Dim f = Program.Analysis()
        Program.Open(f, "scores1.xls")
        Program.Tick(f, "语文", "数学", "英语")
        Assert.Empty(UI.Run(Sub()
                                f.OBJPB.Text = "(1)"
                                f.Button10.PerformClick()
                            End Sub))
        Assert.Equal("初三(1)成绩统计表", f.Label9.Text)
        Dim t = Program.Shown(f)
        ' Class (1) has 3 sitters in 语文 and 数学 but 2 in 英语, where 缺考 is left out; 语文's 及格率 is 2 of
        ' 3 because 70 is below the 72 pass line, and 英语's 97.5 and 100% are over the 2 who sat.
        Assert.Equal({"实考人数", " 3", " 3", " 2"}, Program.Row(t, "实考人数").ItemArray)
        Assert.Equal({"平均分", " 92", " 91.67", " 97.5"}, Program.Row(t, "平均分").ItemArray)
        Assert.Equal({"及格率", " 66.7%", " 100%", " 100%"}, Program.Row(t, "及格率").ItemArray)
    End Sub

    <Fact> Sub GradeSummary()
        Dim f = Program.Analysis()
        Program.Open(f, "scores1.xls")
        ' The summary is built from the opened workbook, and its rows are looked up below by 班级
        ' and 科目 rather than by position.
        Assert.Empty(UI.Run(Sub() f.Button11.PerformClick()))
        Assert.Equal("初三一分三率统计表", f.Label9.Text)
        Dim t = Program.Shown(f)
        Assert.Equal(9, t.Rows.Count)
        Dim maths = t.Select("班级 = '初三(2)' AND 科目 = '数学'").Single
        ' Only the first 11 cells are compared; 71.67 is the one number there without a leading
        ' space.
        Assert.Equal({"初三(2)", "数学", " 3", " 3", "71.67", " 1", " 33.3%", " 1", " 33.3%", " 1", " 33.3%"}, maths.ItemArray.Take(11))
        Assert.Equal(" 100", t.Select("班级 = '初三全级' AND 科目 = '英语'").Single()("四项综合分"))
    End Sub

    <Fact> Sub RankedTotals()
        Dim f = Program.Analysis()
        Program.Open(f, "scores1.xls")
        Program.Tick(f, "语文", "数学", "英语")
        ' DJFB5 at 10 raises the sum message as the box changes, then Button9 refuses with
        ' 等级参数超过100, and both are answered OK.
        Assert.Equal({"五项参数之和不等于100", "等级参数超过100"}, UI.Run(Sub()
                                                                     f.DJFB5.Text = "10"
                                                                     f.Button9.PerformClick()
                                                                 End Sub, "OK", "OK"))
        UI.Run(Sub() f.DJFB5.Text = "5")
        ' With both level options off, 级名 is a plain rank over the totals 300, 300, 270, 230, 178
        ' and 176, so tied totals share a rank and the next rank skips: 1, 1, 3, 4, 5, 6.
        UI.Run(Sub()
                   f.OBJPB.Text = "全级"
                   f.CheckBox1.Checked = False
                   f.CheckBox3.Checked = False
                   f.Button9.PerformClick()
               End Sub)
        Assert.Equal("初三全级成绩统计表", f.Label9.Text)
        Dim t = Program.Shown(f)
        Assert.Equal({"张三", "钱七", "王五", "孙八", "赵六", "李四"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("姓名")))
        Assert.Equal({" 1", " 1", " 3", " 4", " 5", " 6"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("级名")))
        ' 李四's total of 176 is averaged over the two subjects sat, giving 88, with 缺考 kept as text
        ' and the last column empty.
        Assert.Equal({"李四", "初三(1)", "96", "80", "缺考", "176", "88", " 6", Nothing}, t.Rows(5).ItemArray.Select(Function(v) If(IsDBNull(v), Nothing, v.ToString)))
        ' Levels by the 等级比例 shares 15/30/30/20/5 of 6 students: A to rank 1, B to 3, C to 4, D to 6.
        UI.Run(Sub()
                   f.CheckBox1.Checked = True
                   f.CheckBox2.Checked = False
                   f.Button9.PerformClick()
               End Sub)
        Assert.Equal({"A", "A", "B", "C", "D", "D"}, Program.Shown(f).Rows.Cast(Of DataRow).Select(Function(r) r("级名")))
        Assert.Equal("备注：(级名/班名) A 前 15%   B 前 45%  C 前 75%  D 前 95%  E 后 5%", f.Label11.Text)
        ' Levels by the 四分值 lines of 360: A 306, B 270, C 216, D 108; 语文 by its own lines of 120.
        UI.Run(Sub()
                   ' Totals 300 and 270 reach B's 270 but not A's 306, 230 reaches C's 216, and
                   ' 178 and 176 reach D's 108; for 语文 the lines scale to 102, 90, 72 and 36, so
                   ' 王五's 70 is a D and 李四's 96 a B.
                   f.CheckBox2.Checked = True
                   f.Button9.PerformClick()
               End Sub)
        t = Program.Shown(f)
        Assert.Equal({"B", "B", "B", "C", "D", "D"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("级名")))
        Assert.Equal({"A", "A", "D", "C", "D", "B"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("语文")))
        ' One class, with each subject's grade and class rank.
        UI.Run(Sub()
                   f.CheckBox1.Checked = False
                   f.CheckBox3.Checked = True
                   f.CheckBox6.Checked = True
                   f.OBJPB.Text = "(1)"
                   f.Button9.PerformClick()
               End Sub)
        t = Program.Shown(f)
        Assert.Equal({"张三", "王五", "李四"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("姓名")))
        Assert.Equal({"110(1/1)", "70(5/3)", "96(3/2)"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("语文")))
        Assert.Equal({" 1", " 2", " 3"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("班名")))
        ' These options are put back so later tests on the shared window start from 全级 with them
        ' off.
        UI.Run(Sub()
                   f.CheckBox6.Checked = False
                   f.CheckBox3.Checked = False
                   f.OBJPB.Text = "全级"
               End Sub)
    End Sub

    <Fact> Sub ExportShownTable()
        Dim f = 语文Statistics()
        ' The same export goes to both file types, and each sheet has the title as its name, then
        ' the header, the rows and the 备注 line last, 34 lines in all.
        For Each name In {"单科.xls", "单科.xlsx"}
            Dim file = Temp(name)
            Assert.Equal({"成功导出！是否用EXCEL打开"}, UI.Run(Sub() f.Button3.PerformClick(), file, "Cancel"))
            Dim sheet = Rows(file)
            Assert.Equal("== 初三语文科各班成绩统计表", sheet(0))
            Assert.Equal("项目|初三全级|初三(1)|初三(2)", sheet(1))
            Assert.Equal("平均分| 87.67| 92| 83.33", sheet(5))
            Assert.StartsWith("备注：1.优秀 102分", sheet.Last)
            Assert.Equal(34, sheet.Count)
            ' An .xlsx file is a zip package, whose bytes start with "PK", while the older .xls
            ' format must not start with "P".
            Assert.Equal(name.EndsWith("x"), IO.File.ReadAllBytes(file)(0) = Asc("P"))
        Next
    End Sub

    <Fact> Sub ExportWholeWorkbookWithAndWithout全科()
        Dim f = Program.Analysis()
        Program.Open(f, "scores1.xls")
        Program.Tick(f, "语文")
        ' In both runs the seven summary sheets come first; with CheckBox4 on, every subject gets
        ' its own sheet, and with it off only the ticked 语文 does.
        Dim classes = {"一分三率统计表", "全级成绩", "(1)成绩", "(2)成绩", "全级分析", "(1)分析", "(2)分析"}
        For Each all In {True, False}
            Dim file = Temp("一键.xls")
            Assert.Equal({"成功导出！是否用EXCEL打开"}, UI.Run(Sub()
                                                           f.CheckBox4.Checked = all
                                                           f.Button4.PerformClick()
                                                       End Sub, file, "Cancel"))
            Dim sheets = Rows(file).Where(Function(r) r.StartsWith("== ")).Select(Function(r) r.Substring(3))
            Assert.Equal(classes.Concat(If(all, {"语文", "数学", "英语"}, {"语文"})), sheets)
        Next
        ' CheckBox4 is turned back on for later tests.
        UI.Run(Sub() f.CheckBox4.Checked = True)
    End Sub

    <Fact> Sub ExportIsHandedToTheSpreadsheetProgram()
        Dim f = 语文Statistics()
        Dim file = Temp("打开.xls")
        Dim log = Temp("et.log")
        ' After OK, the exported file is expected to reach a program that writes its name, the
        ' file path and the size to the file named by ET_LOG; the test waits up to 50 × 100 ms,
        ' five seconds, for that log to appear.
        Environment.SetEnvironmentVariable("ET_LOG", log)
        Assert.Equal({"成功导出！是否用EXCEL打开"}, UI.Run(Sub() f.Button3.PerformClick(), file, "OK"))
        For i = 1 To 50
            If IO.File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("et.exe: " & file & " " & New FileInfo(file).Length & " bytes", IO.File.ReadAllText(log).Trim)
    End Sub

    ''' <summary>The pages that the preview's document draws, through the program's own handler.</summary>
    Public Shared Function Pages() As Integer
        ' Printing the last preview's document again through a PreviewPrintController runs the
        ' program's page handler without a printer, and the captured page list gives the count.
        Dim doc = CType(UI.LastDialog, PrintPreviewDialog).Document
        Dim c As New PreviewPrintController
        doc.PrintController = c
        UI.Run(Sub() doc.Print())
        Return c.GetPreviewPageInfo().Length
    End Function

    <Fact> Sub PrintPreviewOfTableAndScoreStrips()
        Dim f = 语文Statistics()
        ' The table alone fits on 1 page, while with CheckBox5 on the score strips must take more.
        Assert.Equal({"PrintPreviewDialog"}, UI.Run(Sub() f.Button16.PerformClick(), "close"))
        Dim table = Pages()
        Assert.Equal({"PrintPreviewDialog"}, UI.Run(Sub()
                                                        f.CheckBox5.Checked = True
                                                        f.Button16.PerformClick()
                                                    End Sub, "close"))
        Dim strips = Pages()
        Assert.Equal(1, table)
        Assert.True(strips > table, strips & " pages of strips")
        ' Buttons 14, 15 and 17 each raise one message, answered OK, and CheckBox5 is cleared
        ' afterwards.
        Assert.Equal(3, UI.Run(Sub()
                                   f.Button14.PerformClick()
                                   f.Button15.PerformClick()
                                   f.Button17.PerformClick()
                                   f.CheckBox5.Checked = False
                               End Sub, "OK", "OK", "OK").Count)
    End Sub
End Class
