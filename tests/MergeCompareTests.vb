Imports System.IO

Public Class MergeCompareTests
    ''' <summary>
    ''' Gives the path of a workbook in the shared test data folder, which is passed straight to the
    ''' file dialogs.
    ''' </summary>
    Private Shared Function Data(name As String) As String
        Return Path.Combine(UI.Data, name)
    End Function

    <Fact> Sub MergeUpdatesMatchesAndAppendsTheRest()
        Dim f = Program.Analysis()
        ' Button12 opens the merge window, whose right grid starts with no rows but already has
        ' the 姓名, 班别 and subject columns.
        UI.Run(Sub() f.Button12.PerformClick())
        Dim m = Program.Forms.SCRFR1
        Dim right = CType(m.DataGridView2.DataSource, DataTable)
        Assert.Equal(0, right.Rows.Count)
        Assert.Equal({"姓名", "班别", "语文", "数学", "英语"}, right.Columns.Cast(Of DataColumn).Take(5).Select(Function(c) c.ColumnName))
        ' scores2.xlsx goes to the first side and scores1.xls to the second; the merge yields 7
        ' rows, as many as scores2.xlsx has, with 班别 now before 姓名 and 周九 last.
        Assert.Empty(UI.Run(Sub() m.Button1.PerformClick(), Data("scores2.xlsx")))
        Assert.Empty(UI.Run(Sub() m.Button2.PerformClick(), Data("scores1.xls")))
        Assert.Equal({"成功汇总"}, UI.Run(Sub() m.Button3.PerformClick(), "OK"))
        Dim merged = CType(m.DataGridView2.DataSource, DataTable)
        Assert.Equal(7, merged.Rows.Count)
        Assert.Equal({"初三(1)", "王五", "80", "90", "100"}, merged.Rows(2).ItemArray)
        Assert.Equal({"初三(2)", "周九", "90", "80", "90"}, merged.Rows(6).ItemArray)
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xls")
        Assert.Equal({"成功导出！是否用EXCEL打开"}, UI.Run(Sub() m.Button4.PerformClick(), file, "Cancel"))
        ' The exported sheet 新成绩数据 has its header in row 0, so 周九, the seventh data row, sits at
        ' row 7.
        Dim wb = NPOI.SS.UserModel.WorkbookFactory.Create(file)
        Assert.Equal("新成绩数据", wb.GetSheetAt(0).SheetName)
        Assert.Equal("周九", wb.GetSheetAt(0).GetRow(7).GetCell(1).StringCellValue)
        ' Closing the merge window leaves the analysis window showing.
        UI.Run(Sub() m.Close())
        Assert.True(f.Visible)
    End Sub

    <Fact> Sub CompareTwoExams()
        Dim f = Program.Analysis()
        Program.Tick(f)
        ' Comparison also refuses to start with no subject ticked.
        Assert.Equal({"请选择统计成绩科目"}, UI.Run(Sub() f.Button13.PerformClick(), "OK"))
        Program.Tick(f, "语文", "数学", "英语")
        UI.Run(Sub() f.Button13.PerformClick())
        Dim c = Program.Forms.SCRFR2
        Assert.Empty(UI.Run(Sub() c.Button1.PerformClick(), Data("scores1.xls")))
        Assert.Empty(UI.Run(Sub() c.Button2.PerformClick(), Data("scores2.xlsx")))
        UI.Run(Sub() c.Button3.PerformClick())
        ' New totals 320, 300, 270, 270, 260, 220, 210 rank 钱七 1, 张三 2, 李四 and 王五 3, 周九 5, 赵六 6, 孙八 7;
        ' old totals 300, 300, 270, 230, 178, 176 rank 张三 and 钱七 1, 王五 3, 孙八 4, 赵六 5, 李四 6.
        Dim rows = CType(c.DataGridView3.DataSource, DataView).Cast(Of DataRowView).ToList
        ' 进步 is the old rank minus the new rank, so 李四 gets 6 − 3 = 3 and 孙八 gets 4 − 7 = −3; rows
        ' are ordered by it, and 周九, who has no old rank, gets no value and comes last.
        Assert.Equal({"李四", "钱七", "王五", "张三", "赵六", "孙八", "周九"}, rows.Select(Function(r) r("姓名")))
        Assert.Equal({3, 0, 0, -1, -1, -3, Nothing}, rows.Select(Function(r) If(IsDBNull(r("进步")), Nothing, r("进步"))))
        ' 李四: 语文 100 ranked 2 (old 96 ranked 3), 数学 90 ranked 3 (old 80 ranked 4), 英语 80 ranked 6 (old 缺考 after 5 others).
        Assert.Equal({"100(2)/96(3)/(1)", "90(3)/80(4)/(1)", "80(6)/缺考(5)/(-1)", "270/176", "90/88", "3/6"},
                     {"语文", "数学", "英语", "总分", "均分", "级名"}.Select(Function(k) rows(0)(k)))
        ' With CheckBox2 off, the cells lose their ranks and the 级名 column is dropped.
        UI.Run(Sub()
                   c.CheckBox2.Checked = False
                   c.Button3.PerformClick()
               End Sub)
        Dim shown = CType(c.DataGridView3.DataSource, DataView)
        Assert.Equal("100/96/(1)", shown(0)("语文"))
        Assert.False(shown.Table.Columns.Contains("级名"))
        ' Choosing (2) in OBJPB2 filters the shown view to that class, in the same order.
        UI.Run(Sub() c.OBJPB2.Text = "(2)")
        Assert.Equal({"钱七", "赵六", "孙八", "周九"}, CType(c.DataGridView3.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("姓名")))
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xlsx")
        Assert.Equal({"成功导出！是否用EXCEL打开"}, UI.Run(Sub() c.Button4.PerformClick(), file, "Cancel"))
        Dim wb = NPOI.SS.UserModel.WorkbookFactory.Create(file)
        Assert.Equal("李四", wb.GetSheetAt(0).GetRow(1).GetCell(0).StringCellValue)
        ' The comparison preview fits on 1 page, counted through AnalysisTests.Pages.
        Assert.Equal({"PrintPreviewDialog"}, UI.Run(Sub() c.Button6.PerformClick(), "close"))
        Assert.Equal(1, AnalysisTests.Pages())
        UI.Run(Sub() c.Close())
        Assert.True(f.Visible)
    End Sub
End Class
