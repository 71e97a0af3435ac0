''' <summary>The rules the jobs rest on, through the analysis window's own functions.</summary>
Public Class RuleTests
    <Fact> Sub NodeWithChildren()
        Dim root As New TreeNode("全级")
        Dim leaf = root.Nodes.Add("(1)")
        ' MYCHNODE is true for the node that has a child and false for the leaf.
        Assert.True(MYCHNODE(root))
        Assert.False(MYCHNODE(leaf))
    End Sub

    <Fact> Sub ClassNamesFoldBracketsDigitsAndSpaces()
        Dim f = Program.Analysis()
        Dim t As New DataTable
        t.Columns.Add("班别")
        ' Full-width, square and angle brackets become round, full-width digits become ASCII, the
        ' space in 初三 〈1〉 is removed, and a null name becomes an empty string.
        For Each name In {"初三（３）", "初三[12]", "初三 〈1〉", "初三《2》", "初三<４>", Nothing}
            t.Rows.Add(name)
        Next
        Dim folded = f.repldatanej(t).Rows.Cast(Of DataRow).Select(Function(r) r("班别"))
        Assert.Equal({"初三(3)", "初三(12)", "初三(1)", "初三(2)", "初三(4)", ""}, folded)
    End Sub

    <Fact> Sub AbsentMarksCountAsNoScoreAndSortLast()
        Dim f = Program.Analysis()
        Dim t As New DataTable
        For Each c In {"班别", "姓名", "语文"}
            t.Columns.Add(c)
        Next
        For Each mark In {"缺", "80", "", "缺考", Nothing, "0"}
            t.Rows.Add("初三(1)", "学生" & mark, mark)
        Next
        ' Scores come out in descending order; every absent form (缺, 缺考, empty and null) becomes
        ' −999 and sorts last, while a real 0 stays a score.
        Dim one = f.pbjdatatab(t, "初三", "(1)", "语文")
        Assert.Equal({80, 0, -999, -999, -999, -999}, one.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("语文"))))
        Dim kim As New DataTable
        kim.Columns.Add("科目")
        kim.Columns.Add("满分")
        kim.Rows.Add("语文", "120")
        ' Only 80 and 0 count as sat, so 2 students and a mean of 40.
        Dim stats = f.connecttodata(f.allpbjdatatab(t, "初三", "全级", kim), kim)
        Assert.Equal(" 2", Program.Row(stats, "实考人数")(1))
        Assert.Equal(" 40", Program.Row(stats, "平均分")(1))
    End Sub
End Class
