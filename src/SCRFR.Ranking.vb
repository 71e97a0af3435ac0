' Computes students' totals, averages and tie-aware ranks from a table of subject marks, then
' formats the results for display. my_conndata_qs and allmy_conndata_qs1 sum the subject columns
' named in a subject table, rank the rows across the whole grade and, when a class is chosen,
' within that class, then retype the subject columns as text so negative marks can show as 缺考.
' allmy_conndata_qs2 takes a table that already holds 总分, 级名 and 班名 and rewrites each subject cell
' and rank cell according to the form's check boxes. MISHSTR is the shared last step: it turns a
' rank or a total into an A–E band or a plain rank number, reading CheckBox1, CheckBox2, the MF
' text boxes and the djfh values. All ranking depends on walking a DataView sorted by total,
' highest first.
Option Explicit On
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a new table sorted by 总分 descending, with 总分, 均分, 级名 and, when a class is chosen, 班名
    ''' filled in. The subject columns come back as text. The caller's my_dataset is modified in
    ''' place before it is copied.
    ''' </summary>
    Private Function my_conndata_qs(ByVal my_dataset As DataTable, ByVal KIMDATA As DataTable, ByVal NEJNAME As String, ByVal PBJNAME As String, ByVal allpbj As Boolean) As DataTable
        Dim i As Integer, j As Integer
        my_dataset.TableName = "NEWVIEWT"
        Dim e_source, myqsrew As DataTable
        Dim V As DataView
        ' Subject names are trimmed here and compared with trimmed column names below. A subject
        ' with no matching column is skipped instead of raising an error.
        Dim KIMARRY() As String = New String(KIMDATA.Rows.Count - 1) {}
        For i = 0 To KIMDATA.Rows.Count - 1
            KIMARRY(i) = Trim(KIMDATA.Rows(i)("科目"))
        Next i

        Dim zf_comp As Double
        Dim bj_comp, nj_comp As Integer
        bj_comp = 0 : nj_comp = 0 : zf_comp = 0
        Dim COMP_PBJNUM, ZF As Integer

        Dim KINDIDINDES As Integer, SCORE As Double, IDEXIT As Boolean
        For i = 0 To my_dataset.Rows.Count - 1
            SCORE = 0
            COMP_PBJNUM = 0
            j = 0
            ' For each row, every listed subject whose column exists is tested. A mark counts only
            ' if it is non-null, not blank, not 缺考 or 缺, and Val reads it as zero or more. Text
            ' that Val cannot parse reads as 0, so it counts as a zero-scored subject.
            Do Until j > KIMDATA.Rows.Count - 1
                IDEXIT = False
                For KINDIDINDES = 0 To my_dataset.Columns.Count - 1
                    If Trim(my_dataset.Columns(KINDIDINDES).ColumnName) = KIMARRY(j) Then
                        IDEXIT = True
                        Exit For
                    End If
                Next KINDIDINDES
                If IDEXIT = True Then
                    ' The DBNull test has to come first, because Trim cannot convert DBNull to a
                    ' string.
                    If IsDBNull(my_dataset.Rows(i).Item(KIMARRY(j))) Then

                    ElseIf Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "" Or _
                            Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "缺考" Or _
                            Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "缺" Then

                    Else
                        If Val(my_dataset.Rows(i).Item(KIMARRY(j))) >= 0 Then
                            SCORE = SCORE + Val(my_dataset.Rows(i).Item(KIMARRY(j)))
                            COMP_PBJNUM = COMP_PBJNUM + 1
                        End If
                    End If
                End If
                j = j + 1
            Loop

            my_dataset.Rows(i).Item("总分") = SCORE
            ' The average divides only by the subjects that counted. For example, 90, 缺考 and 80
            ' give a total of 170 over 2 subjects, so 85. With no counted subject, 均分 is left
            ' untouched.
            If COMP_PBJNUM > 0 Then my_dataset.Rows(i).Item("均分") = Math.Round((SCORE / COMP_PBJNUM), 2)

        Next i


        V = New DataView

        With V
            .Table = my_dataset
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
            .RowFilter = ""
        End With

        '级排名
        bj_comp = 1
        nj_comp = 0
        ' Competition ranking: tied totals share a rank and the next distinct total skips ahead.
        ' Totals 280, 270, 270, 250 give nj_comp values of 1, 2, 2 and then 2+2=4, because bj_comp
        ' counts how many rows share the current total.
        For ZF = 0 To V.Count - 1
            If (V(ZF)("总分")) >= 0 Then
                If zf_comp = Convert.ToDouble(V(ZF)("总分")) Then
                    bj_comp = bj_comp + 1
                    nj_comp = nj_comp
                Else
                    nj_comp = nj_comp + bj_comp
                    bj_comp = 1
                End If
            End If
            ' Writing 级名 does not change the sort key 总分, so the view keeps its order while the
            ' loop walks it.
            V(ZF)("级名") = nj_comp
            If (V(ZF)("总分")) >= 0 Then zf_comp = Convert.ToDouble(V(ZF)("总分"))
        Next ZF

        '班名
        If PBJNAME <> "全级" Then
            ' The class key is NEJNAME and PBJNAME joined with no separator. 班别 must match that
            ' exact text for the class's rows to pass the filter.
            V.RowFilter = " 班别= '" & NEJNAME & PBJNAME & "'"
            bj_comp = 1
            nj_comp = 0
            ' No total is negative, so the class's first total never ties with the grade's last.
            zf_comp = -1
            For ZF = 0 To V.Count - 1
                If (V(ZF)("总分")) >= 0 Then
                    If zf_comp = Convert.ToDouble(V(ZF)("总分")) Then
                        bj_comp = bj_comp + 1
                        nj_comp = nj_comp
                    Else
                        nj_comp = nj_comp + bj_comp
                        bj_comp = 1
                    End If
                End If
                V(ZF)("班名") = nj_comp
                If (V(ZF)("总分")) >= 0 Then zf_comp = Convert.ToDouble(V(ZF)("总分"))
            Next ZF
        End If
        ' With allpbj the whole grade is exported, and rows outside the class keep whatever 班名
        ' they had. Otherwise only the filtered class rows are exported.
        If allpbj = True Then V.RowFilter = ""
        '临时数据
        e_source = my_dataset.Clone
        For i = 0 To V.Count - 1
            e_source.ImportRow(V(i).Row)
        Next
        V.Dispose()
        my_dataset.Dispose()

        myqsrew = New DataTable("myqsrew")
        ' The clone has no rows yet, which is what lets the column DataType change below succeed.
        ' ADO.NET refuses a type change once a column holds data.
        myqsrew = e_source.Clone

        Dim HASKI As Boolean
        For i = 0 To KIMDATA.Rows.Count - 1
            HASKI = False
            For j = 0 To e_source.Columns.Count - 1
                If Trim(e_source.Columns(j).ColumnName) = KIMARRY(i) Then
                    HASKI = True : Exit For
                End If
            Next j
            If HASKI = True Then
                ' Subject columns become String so a numeric mark and the text 缺考 can share one
                ' column.
                myqsrew.Columns.Item((KIMARRY(i))).DataType = System.Type.GetType("System.String")
            End If
        Next i
        Dim NEWROW As DataRow
        For i = 0 To e_source.Rows.Count - 1
            NEWROW = myqsrew.NewRow
            For j = 0 To e_source.Columns.Count - 1
                ' Copying by ordinal works because myqsrew is a clone of e_source and the columns
                ' line up one to one.
                NEWROW(j) = e_source.Rows(i).Item(j)
            Next
            myqsrew.Rows.Add(NEWROW)
        Next
        e_source.Dispose()
        my_dataset.Dispose()
        For i = 0 To myqsrew.Rows.Count - 1
            j = 0
            Do Until j > KIMDATA.Rows.Count - 1

                IDEXIT = False
                For KINDIDINDES = 0 To my_dataset.Columns.Count - 1
                    If Trim(my_dataset.Columns(KINDIDINDES).ColumnName) = KIMARRY(j) Then
                        IDEXIT = True
                        Exit For
                    End If
                Next KINDIDINDES
                If IDEXIT = True Then
                    ' A negative mark such as -1 is shown as 缺考. Blank or unparsable text reads as
                    ' 0 and stays as it is.
                    If Val(myqsrew.Rows(i).Item(KIMARRY(j)).ToString) < 0 Then
                        myqsrew.Rows(i).Item(KIMARRY(j)) = "缺考"
                    End If

                End If
                j = j + 1
            Loop
        Next
        Dim DVMSG As New DataView
        With DVMSG
            .Table = myqsrew
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
            .RowFilter = ""
        End With

        ' ToTable produces a fresh table in 总分 descending order, so the caller does not depend on
        ' myqsrew.
        Return DVMSG.ToTable

    End Function
    ''' <summary>
    ''' Same summing and ranking as my_conndata_qs, but on 主科总分, 主科均分, 主科级名 and 主科班名. The rank
    ''' columns are then turned into MISHSTR output: bands judged against ALLCOUN for the grade and
    ''' against the returned row count for the class.
    ''' </summary>
    Private Function allmy_conndata_qs1(ByVal my_dataset As DataTable, ByVal KIMDATA As DataTable, ByVal NEJNAME As String, ByVal PBJNAME As String, ByVal ALLCOUN As Integer) As DataTable
        ' Any statement that fails is skipped and execution resumes at the next line. A missing
        ' column therefore leaves values unset instead of stopping the method.
        On Error Resume Next
        my_dataset.TableName = "NEWVIEWT"
        Dim i As Integer, j As Integer
        Dim a As Double = 0
        Dim w As Integer
        Dim V As DataView
        Dim KIMARRY() As String = New String(KIMDATA.Rows.Count - 1) {}
        '计算总分
        For i = 0 To KIMDATA.Rows.Count - 1
            KIMARRY(i) = Trim(KIMDATA.Rows(i)("科目"))
            ' a is the sum of 满分 for subjects that also appear as a caption in publdatatab. For
            ' example, 150, 150 and 100 give 400. MISHSTR uses it as the full score for its
            ' percentage bands.
            For w = 0 To publdatatab.Columns.Count - 1
                If Trim(publdatatab.Columns(w).Caption) = KIMARRY(i) Then
                    a = a + Val(KIMDATA.Rows(i)("满分"))
                    Exit For
                End If
            Next
        Next i

        Dim zf_comp As Double
        Dim bj_comp, nj_comp As Integer
        bj_comp = 0 : nj_comp = 0 : zf_comp = 0
        Dim COMP_PBJNUM, ZF As Integer
        Dim KINDIDINDES As Integer, SCORE As Double, IDEXIT As Boolean, HASKI As Boolean
        Dim ZFSCORE As Double

        For i = 0 To my_dataset.Rows.Count - 1
            SCORE = 0
            COMP_PBJNUM = 0
            j = 0
            Do Until j > KIMDATA.Rows.Count - 1
                IDEXIT = False
                For KINDIDINDES = 0 To my_dataset.Columns.Count - 1
                    If Trim(my_dataset.Columns(KINDIDINDES).ColumnName) = KIMARRY(j) Then
                        IDEXIT = True
                        Exit For
                    End If
                Next KINDIDINDES
                If IDEXIT = True Then
                    If IsDBNull(my_dataset.Rows(i).Item(KIMARRY(j))) Then

                    ElseIf Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "" Or _
                            Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "缺考" Or _
                            Trim(my_dataset.Rows(i).Item(KIMARRY(j))) = "缺" Then

                    Else
                        If Val(my_dataset.Rows(i).Item(KIMARRY(j))) >= 0 Then
                            SCORE = SCORE + Val(my_dataset.Rows(i).Item(KIMARRY(j)))
                            COMP_PBJNUM = COMP_PBJNUM + 1
                        End If
                    End If
                End If
                j = j + 1
            Loop

            my_dataset.Rows(i).Item("主科总分") = SCORE
            If COMP_PBJNUM > 0 Then
                my_dataset.Rows(i).Item("主科均分") = Math.Round((SCORE / COMP_PBJNUM), 2)
            End If
        Next i
        V = New DataView
        With V
            .Table = my_dataset
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "主科总分 DESC"
            .RowFilter = ""

        End With

        '级排名
        bj_comp = 1
        nj_comp = 0
        ZF = 0
        ' Same tie-aware ranking as in my_conndata_qs, written as a Do loop over the view sorted
        ' by 主科总分.
        Do Until ZF > V.Count - 1

            If (V(ZF)("主科总分")) >= 0 Then
                If zf_comp = Convert.ToDouble(V(ZF)("主科总分")) Then
                    bj_comp = bj_comp + 1
                    nj_comp = nj_comp
                Else
                    nj_comp = nj_comp + bj_comp
                    bj_comp = 1
                End If
            End If
            V(ZF)("主科级名") = nj_comp
            If (V(ZF)("主科总分")) >= 0 Then zf_comp = Convert.ToDouble(V(ZF)("主科总分"))

            ZF = ZF + 1
        Loop
        '班名
        If PBJNAME <> "全级" Then
            ' Unlike my_conndata_qs, this filter is never cleared. When a class is chosen, only
            ' that class's rows are copied onward.
            V.RowFilter = " 班别= '" & NEJNAME & PBJNAME & "'"
            bj_comp = 1
            nj_comp = 0
            ' No total is negative, so the class's first total never ties with the grade's last.
            zf_comp = -1
            ZF = 0
            Do Until ZF > V.Count - 1
                If (V(ZF)("主科总分")) >= 0 Then
                    If zf_comp = Convert.ToDouble(V(ZF)("主科总分")) Then
                        bj_comp = bj_comp + 1
                        nj_comp = nj_comp
                    Else
                        nj_comp = nj_comp + bj_comp
                        bj_comp = 1
                    End If
                End If
                V(ZF)("主科班名") = nj_comp
                If (V(ZF)("主科总分")) >= 0 Then zf_comp = Convert.ToDouble(V(ZF)("主科总分"))
                ZF = ZF + 1
            Loop
        End If
        '临时数据
        Dim e_source1 As DataTable = my_dataset.Clone

        For i = 0 To V.Count - 1
            e_source1.ImportRow(V(i).Row)
        Next

        ' The caller's rows are cleared only after every needed row has been imported into
        ' e_source1. The schema stays, so the column checks below still work.
        my_dataset.Rows.Clear()
        Dim myqsrew As New DataTable("myqsrew")
        myqsrew = e_source1.Clone
        '建立表
        For i = 0 To KIMDATA.Rows.Count - 1
            HASKI = False
            For KINDIDINDES = 0 To my_dataset.Columns.Count - 1
                If Trim(my_dataset.Columns(KINDIDINDES).ColumnName) = KIMARRY(i) Then
                    HASKI = True
                    Exit For
                End If
            Next KINDIDINDES
            If HASKI = True Then
                myqsrew.Columns.Item((KIMARRY(i))).DataType = System.Type.GetType("System.String")
            End If
            ' These two columns become String so MISHSTR text can replace the numeric ranks.
            ' Because the lines sit inside the subject loop, an empty KIMDATA leaves both columns
            ' numeric.
            myqsrew.Columns.Item(("主科级名")).DataType = System.Type.GetType("System.String")
            myqsrew.Columns.Item(("主科班名")).DataType = System.Type.GetType("System.String")
        Next i
        Dim NEWROW As DataRow
        For i = 0 To e_source1.Rows.Count - 1
            NEWROW = myqsrew.NewRow
            For j = 0 To e_source1.Columns.Count - 1
                NEWROW(j) = e_source1.Rows(i).Item(j)
            Next
            myqsrew.Rows.Add(NEWROW)
        Next i
        e_source1.Dispose()

        For i = 0 To myqsrew.Rows.Count - 1
            j = 0
            Do Until j > KIMDATA.Rows.Count - 1

                IDEXIT = False
                For KINDIDINDES = 0 To my_dataset.Columns.Count - 1
                    If Trim(my_dataset.Columns(KINDIDINDES).ColumnName) = KIMARRY(j) Then
                        IDEXIT = True
                        Exit For
                    End If
                Next KINDIDINDES
                If IDEXIT = True Then
                    If Val(myqsrew.Rows(i).Item(KIMARRY(j)).ToString) < 0 Then
                        myqsrew.Rows(i).Item(KIMARRY(j)) = "缺考"
                    End If
                End If

                j = j + 1
            Loop
            my_dataset.Dispose()

            ' The rank is read back from text with Val. The grade band uses ALLCOUN as the head
            ' count, while the class band below uses myqsrew.Rows.Count, the number of rows that
            ' passed the class filter.
            COMP_PBJNUM = Val(myqsrew.Rows(i).Item(("主科级名")))
            ZFSCORE = CDbl(myqsrew.Rows(i).Item(("主科总分")))
            myqsrew.Rows(i).Item("主科级名") = Me.MISHSTR(COMP_PBJNUM, ZFSCORE, a, ALLCOUN)
            ' 主科班名 is DBNull when no class ranking was done, so no class band is produced.
            If IsDBNull(myqsrew.Rows(i).Item(("主科班名"))) = False Then
                COMP_PBJNUM = Val(myqsrew.Rows(i).Item(("主科班名")))
                ZFSCORE = CDbl(myqsrew.Rows(i).Item(("主科总分")))
                myqsrew.Rows(i).Item("主科班名") = Me.MISHSTR(COMP_PBJNUM, ZFSCORE, a, myqsrew.Rows.Count)
            End If
        Next i


        ' V is reused on the new table. ToTable returns its rows sorted by 主科总分 descending.
        With V
            .Table = myqsrew
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "主科总分 DESC"
            .RowFilter = ""

        End With

        myqsrew.Dispose()

        Return V.ToTable


    End Function

    ''' <summary>
    ''' Expects my_dataset to carry 姓名, 总分, 级名, 班名 and the subject columns. Returns a copy in the
    ''' input order, with subject cells and rank cells rewritten as text.
    ''' </summary>
    Private Function allmy_conndata_qs2(ByVal my_dataset As DataTable, ByVal newkimda As DataTable, ByVal ALLCOUN As Integer, OBJPBJSTR As String) As DataTable
        On Error Resume Next

        Dim SCOREstr As String
        Dim ALLKIMMAXSCR As Double = 0
        Dim newds As DataTable
        '计算总分
        Dim ZCOLSSTR() As String = New String(newkimda.Rows.Count - 1) {}
        Dim ZCOLSSTR_KIMMAXsCORE() As String = New String(newkimda.Rows.Count - 1) {}
        Dim i, j As Integer, n As Integer
        For i = 0 To newkimda.Rows.Count - 1
            ZCOLSSTR(i) = Trim(newkimda.Rows(i)("科目"))
            ZCOLSSTR_KIMMAXsCORE(i) = Trim(newkimda.Rows(i)("满分"))
            ' Only subjects that also appear as a caption in publdatatab add their 满分 to
            ' ALLKIMMAXSCR, the full score passed to MISHSTR.
            For n = 0 To publdatatab.Columns.Count - 1
                If Trim(publdatatab.Columns(n).Caption) = ZCOLSSTR(i) Then
                    ALLKIMMAXSCR = ALLKIMMAXSCR + Val(ZCOLSSTR_KIMMAXsCORE(i))
                    Exit For
                End If
            Next
        Next i
        newds = New DataTable("myqsrew")
        newds = my_dataset.Clone

        ' Every listed subject is retyped without checking that its column exists. A missing one
        ' fails silently under On Error Resume Next.
        For j = 0 To newkimda.Rows.Count - 1
            newds.Columns.Item(ZCOLSSTR(j)).DataType = System.Type.GetType("System.String")
        Next j
        newds.Columns.Item(("级名")).DataType = System.Type.GetType("System.String")
        newds.Columns.Item(("班名")).DataType = System.Type.GetType("System.String")

        Dim NEWROW As DataRow
        For i = 0 To my_dataset.Rows.Count - 1
            NEWROW = newds.NewRow
            For j = 0 To my_dataset.Columns.Count - 1
                ' DBNull values are not copied, so those cells keep the new row's default.
                If IsDBNull(my_dataset.Rows(i).Item(j)) = False Then
                    NEWROW(j) = my_dataset.Rows(i).Item(j)
                End If
            Next
            newds.Rows.Add(NEWROW)
        Next
        my_dataset.Dispose()

        For i = 0 To newds.Rows.Count - 1
            For j = 0 To newkimda.Rows.Count - 1
                ' Negative marks become 缺考 before the formatting pass, which then treats them as
                ' absent.
                If IsDBNull(newds.Rows(i).Item(ZCOLSSTR(j))) = False Then
                    If Val(newds.Rows(i).Item(ZCOLSSTR(j)).ToString) < 0 Then
                        newds.Rows(i).Item(ZCOLSSTR(j)) = "缺考"
                    End If
                End If
            Next
        Next

        Dim COMP_PBJNUM As Integer, ZF As Double

        '总分、均分赋值

        For i = 0 To newds.Rows.Count - 1
            ' The student's name and the subject are passed together to kimtoint below.
            Dim SLNAME As String = newds.Rows(i).Item("姓名")

            For j = 0 To newkimda.Rows.Count - 1
                If IsDBNull(newds.Rows(i).Item(ZCOLSSTR(j))) = False Then
                    If newds.Rows(i).Item(ZCOLSSTR(j)) = "缺考" Then
                        SCOREstr = "缺考"
                    Else
                        If Val(newds.Rows(i).Item(ZCOLSSTR(j))) >= 0 Then
                            SCOREstr = Convert.ToString(newds.Rows(i).Item(ZCOLSSTR(j)))
                        Else
                            SCOREstr = "缺考"
                        End If

                    End If


                    Dim YFSCORE As String = ""
                    Dim BJSCORE As String = ""
                    Dim NJSCORE As String = ""
                    ' With CheckBox3 on, kimtoint gives a whole-grade result and, for a chosen
                    ' class, a class result. CheckBox6 joins them as "grade/class"; otherwise only
                    ' the class result is kept.
                    If Me.CheckBox3.Checked = True Then
                        YFSCORE = kimtoint(ZCOLSSTR(j), SLNAME, Val(ZCOLSSTR_KIMMAXsCORE(j)), "全级")

                        '----------
                        If Trim(OBJPBJSTR) <> "全级" Then
                            BJSCORE = kimtoint(ZCOLSSTR(j), SLNAME, Val(ZCOLSSTR_KIMMAXsCORE(j)), Trim(OBJPBJSTR))
                            If Me.CheckBox6.Checked = True Then
                                NJSCORE = YFSCORE & "/" & BJSCORE
                            Else
                                NJSCORE = BJSCORE
                            End If
                        End If
                        '-==========

                    End If

                    ' With CheckBox1 on, the cell is replaced by NJSCORE instead of the mark.
                    ' CheckBox2, or choosing 全级, forces the whole-grade result. If CheckBox3 is
                    ' off, YFSCORE and BJSCORE stay empty, so a non-absent cell becomes an empty
                    ' string.
                    If Me.CheckBox1.Checked = True Then
                        If Me.CheckBox2.Checked = True Then
                            NJSCORE = YFSCORE
                        Else
                            If Me.CheckBox6.Checked = True Then
                                NJSCORE = YFSCORE & "/" & BJSCORE
                            Else
                                NJSCORE = BJSCORE
                            End If
                        End If

                        If Trim(OBJPBJSTR) = "全级" Then
                            NJSCORE = YFSCORE
                        End If
                        '----------

                        If SCOREstr = "缺考" Then
                            newds.Rows(i).Item(ZCOLSSTR(j)) = Trim(SCOREstr)
                        Else
                            newds.Rows(i).Item(ZCOLSSTR(j)) = Trim(NJSCORE)
                        End If

                    Else

                        ' With CheckBox1 off, a mark of 85 with result r becomes "85(r)". The
                        ' check on CheckBox3 then reduces the cell to the plain mark when no
                        ' kimtoint result was gathered.
                        If Trim(OBJPBJSTR) = "全级" Then
                            NJSCORE = YFSCORE
                        End If
                        '----------

                        If SCOREstr = "缺考" Then
                            newds.Rows(i).Item(ZCOLSSTR(j)) = SCOREstr
                        Else
                            newds.Rows(i).Item(ZCOLSSTR(j)) = SCOREstr & "(" & Trim(NJSCORE) & ")"
                        End If
                        If Me.CheckBox3.Checked = False Then
                            newds.Rows(i).Item(ZCOLSSTR(j)) = SCOREstr
                        End If
                    End If

                End If
            Next


            ' The grade band is judged against ALLCOUN. The class band is judged against
            ' newds.Rows.Count, which is every row passed in.
            COMP_PBJNUM = Val(newds.Rows(i).Item(("级名")))
            ZF = CDbl(newds.Rows(i).Item(("总分")))
            newds.Rows(i).Item("级名") = Me.MISHSTR(COMP_PBJNUM, ZF, ALLKIMMAXSCR, ALLCOUN)

            If IsDBNull(newds.Rows(i).Item(("班名"))) = False Then
                COMP_PBJNUM = Val(newds.Rows(i).Item(("班名")))
                ZF = CDbl(newds.Rows(i).Item(("总分")))
                newds.Rows(i).Item("班名") = Me.MISHSTR(COMP_PBJNUM, ZF, ALLKIMMAXSCR, newds.Rows.Count)
            End If
            SLNAME = ""
        Next i
        Return newds

    End Function
    ''' <summary>
    ''' Returns a letter A to E when CheckBox1 is on. Otherwise it returns the rank number as text
    ''' from Str, which puts a leading space before a non-negative value, so 5 becomes " 5".
    ''' </summary>
    Public Function MISHSTR(ByVal XO_COMP1 As Integer, ByVal XO_SCR1 As Double, ByVal ALLKIMMAXSCR As Double, ByVal ALLCOUN As Integer) As String
        Dim xo_comp1str As String = ""
        If Me.CheckBox1.Checked = True Then
            If Me.CheckBox2.Checked = True Then '百分比

                Dim ZCOSCR1, ZCOSCR2, ZCOSCR3, ZCOSCR4 As Double
                ' The MF boxes are read as fractions of the full score. For example, 0.85 × 400 =
                ' 340, so a total of 345 falls in band A.
                ZCOSCR1 = Math.Round(Val(Me.MF1.Text) * ALLKIMMAXSCR, 1)
                ZCOSCR2 = Math.Round(Val(Me.MF2.Text) * ALLKIMMAXSCR, 1)
                ZCOSCR3 = Math.Round(Val(Me.MF3.Text) * ALLKIMMAXSCR, 1)
                ZCOSCR4 = Math.Round(Val(Me.MF4.Text) * ALLKIMMAXSCR, 1)
                '*****************************************************
                If XO_SCR1 >= ZCOSCR1 Then xo_comp1str = "A"
                If XO_SCR1 >= ZCOSCR2 And XO_SCR1 < ZCOSCR1 Then xo_comp1str = "B"
                If XO_SCR1 >= ZCOSCR3 And XO_SCR1 < ZCOSCR2 Then xo_comp1str = "C"
                If XO_SCR1 >= ZCOSCR4 And XO_SCR1 < ZCOSCR3 Then xo_comp1str = "D"
                If XO_SCR1 < ZCOSCR4 Then xo_comp1str = "E"
                '*****************************************************
            Else '人数

                ' The djfh values are divided by 100 and act as cumulative percentages of the head
                ' count. Math.Round rounds halves to even: 25% of 50 = 12.5 gives 12.
                Dim COMBPCOUN, COMBPCOUN1, COMBPCOUN2, COMBPCOUN3, COMBPCOUN4 As Integer
                COMBPCOUN = ALLCOUN
                COMBPCOUN1 = Math.Round(djfh1 / 100 * COMBPCOUN)
                COMBPCOUN2 = Math.Round(djfh2 / 100 * COMBPCOUN)
                COMBPCOUN3 = Math.Round(djfh3 / 100 * COMBPCOUN)
                COMBPCOUN4 = Math.Round(djfh4 / 100 * COMBPCOUN)
                '*****************************************************
                If XO_COMP1 <= COMBPCOUN1 Then xo_comp1str = "A"
                If XO_COMP1 > COMBPCOUN1 And XO_COMP1 <= COMBPCOUN2 Then xo_comp1str = "B"
                If XO_COMP1 > COMBPCOUN2 And XO_COMP1 <= COMBPCOUN3 Then xo_comp1str = "C"
                If XO_COMP1 > COMBPCOUN3 And XO_COMP1 <= COMBPCOUN4 Then xo_comp1str = "D"
                If XO_COMP1 > COMBPCOUN4 Then xo_comp1str = "E"
                '*****************************************************
            End If
        End If
        Dim outstr As String = ""
        If Me.CheckBox1.Checked = True Then
            outstr = xo_comp1str
        Else
            outstr = Str(XO_COMP1)
        End If

        Return outstr
    End Function
End Class
