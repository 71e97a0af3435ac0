''' <summary>
''' Compares an old and a new exam score sheet for the subjects ticked on the SCRFR form, and shows
''' how each student's marks and ranks changed. Load builds the subject list newkimda. Button1 loads
''' the old sheet into DataGridView1 and Button2 loads the new sheet into DataGridView2, both
''' through CHECKDATAKIM. Button3 runs COMPQSDATA once both grids are bound. COMPQSDATA converts
''' both grids with CHECKDATA, totals and ranks each sheet, matches students by name, asks kimtoint
''' for per-subject ranks, and builds "new/old/(rank change)" cells. Its result goes to
''' DataGridView3 and to COPYDATA, which export, class filtering and printing then read.
''' </summary>
Public Class SCRFR2
    ''' <summary>
    ''' Holds the chosen subjects as 科目 (name) and 满分 (full mark) columns. If Load finds no ticked
    ''' subject, it stays this empty table with no columns, and every conversion then yields only 姓名
    ''' and 班别.
    ''' </summary>
    Dim newkimda As New DataTable("newkim")
    ''' <summary>
    ''' Holds the last comparison result. It is Nothing until COMPQSDATA finishes, and Button4 and
    ''' OBJPB2_SelectedIndexChanged test for that before using it.
    ''' </summary>
    Dim COPYDATA As DataTable = Nothing
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The sheet is reduced by CHECKDATAKIM to 姓名, 班别 and the chosen subjects as text. An empty
        ' sheet leaves the grid's previous binding untouched.
        Dim soutable1 As DataTable = 成绩分析.SCRFR.OPEXCELGODATATAB
        If soutable1.Rows.Count = 0 Then Exit Sub
        DataGridView1.DataSource = CHECKDATAKIM(成绩分析.SCRFR.repldatanej(soutable1), newkimda)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Uses the same pipeline as Button1, but this grid is the new sheet that COMPQSDATA ranks
        ' as DTA.
        Dim soutable1 As DataTable = 成绩分析.SCRFR.OPEXCELGODATATAB
        If soutable1.Rows.Count = 0 Then Exit Sub
        DataGridView2.DataSource = CHECKDATAKIM(成绩分析.SCRFR.repldatanej(soutable1), newkimda)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Exports the whole comparison held in COPYDATA, not the class subset that OBJPB2 may be
        ' showing.
        If IsNothing(COPYDATA) Then
            MsgBox("无数据导出")
        Else
            成绩分析.SCRFR.datatabgotoexcel2(COPYDATA, "新比较进步成绩", "")
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' COMPQSDATA reads both grids' DataSource as tables, so it runs only when both sheets have
        ' been loaded.
        If IsNothing(DataGridView1.DataSource) Then
            MsgBox("请打开需导入源数据文件")
        ElseIf IsNothing(DataGridView2.DataSource) Then
            MsgBox("请打开目的地数据文件")
        Else
            Call COMPQSDATA()
        End If

    End Sub

    Private Sub SCRFR2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Unbinds all three grids before the SCRFR form is shown again.
        DataGridView3.DataSource = Nothing
        DataGridView1.DataSource = Nothing
        DataGridView2.DataSource = Nothing
        成绩分析.SCRFR.Show()
    End Sub

    Private Sub SCRFR2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A blank or non-numeric class count is forced to 1, so the list always offers at least
        ' "(1)".
        If Val(SCRFR.PBJBOX.Text) < 1 Then SCRFR.PBJBOX.Text = 1
        OBJPB2.Items.Clear()
        OBJPB2.Items.Add("全级")
        ' Entries look like "(3)" to match the bracketed class suffix that
        ' OBJPB2_SelectedIndexChanged appends to the grade prefix.
        For S As Double = 1 To Val(Trim(SCRFR.PBJBOX.Text))
            OBJPB2.Items.Add("(" & Trim(Str(S)) & ")")

        Next
        OBJPB2.SelectedIndex = 0
        Dim NEWTAB As DataTable = New DataTable("CHECKKIM")
        NEWTAB.Columns.Add("科目")
        NEWTAB.Columns.Add("满分")
        For s As Integer = 0 To SCRFR.DataGridView2.Rows.Count - 1
            ' Only ticked rows become subjects. A null name becomes "" and a null full mark
            ' defaults to "100".
            If SCRFR.DataGridView2.Rows(s).Cells(0).Value = True Then

                Dim objrow1 As DataRow = NEWTAB.Rows.Add

                If IsDBNull(SCRFR.DataGridView2.Rows(s).Cells(1).Value) Then
                    objrow1("科目") = ""
                Else
                    objrow1("科目") = Trim(SCRFR.DataGridView2.Rows(s).Cells(1).Value)
                End If

                If IsDBNull(SCRFR.DataGridView2.Rows(s).Cells(2).Value) Then
                    objrow1("满分") = "100"
                Else
                    objrow1("满分") = Trim(SCRFR.DataGridView2.Rows(s).Cells(2).Value)
                End If

            End If
        Next

        ' With nothing ticked, the form stays open and newkimda keeps its previous value.
        If NEWTAB.Rows.Count = 0 Then
            MsgBox("请选择统计成绩科目")
            Exit Sub
        End If
        newkimda = NEWTAB

    End Sub

    Private Sub COMPQSDATA()
        ' Any statement below that throws is skipped and execution continues with the next one. A
        ' bad cell therefore leaves its target unchanged instead of stopping the comparison.
        On Error Resume Next
        '先将数据统计源数据
        Dim orderstring As String = ""
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ' DTA is the new sheet and DTB the old one. CHECKDATA turns blank or absent marks into
        ' -999 and adds empty 总分, 均分 and 级名 columns for this method to fill.
        Dim DTA As DataTable = CHECKDATA(DataGridView2.DataSource, newkimda)
        DTA.TableName = "NEWQS11"
        Dim DTB As DataTable = CHECKDATA(DataGridView1.DataSource, newkimda)
        DTB.TableName = "NEWQS12"
        ' Will hold old rank minus new rank, so a positive value means the student moved up. It
        ' stays DBNull for a student whose name is absent from the old sheet.
        DTA.Columns.Add("进步", Type.GetType("System.Int32"))

        ProgressBar1.Value = 5
        ' Caches the trimmed subject names, which later serve as column keys in every table built
        ' here.
        Dim mykimver(newkimda.Rows.Count - 1) As String
        For I As Integer = 0 To newkimda.Rows.Count - 1
            mykimver(I) = Trim(newkimda.Rows(I).Item("科目"))
        Next
        Dim nameobj As String = "!@#"
        Dim sumobj As Double = 0
        Dim kimobj As Integer = 0
        For A As Integer = 0 To DTA.Rows.Count - 1
            ' Progress bands: 5–30 for the new sheet, 30–60 for the old one, and 60–100 for
            ' building the output.
            ProgressBar1.Value = 5 + (25 / DTA.Rows.Count * A)
            sumobj = 0
            kimobj = 0
            For u As Integer = 0 To newkimda.Rows.Count - 1
                Dim mybolkim As Boolean = False
                For I As Integer = 0 To DTA.Columns.Count - 1
                    If Trim(DTA.Columns(I).ColumnName) = mykimver(u) Then
                        mybolkim = True
                        Exit For
                    End If
                Next

                If mybolkim Then
                    If IsDBNull(DTA.Rows(A).Item(mykimver(u))) Then
                    Else
                        If Trim(DTA.Rows(A).Item(mykimver(u))) = "" Or Trim(DTA.Rows(A).Item(mykimver(u))) = "缺考" Or Trim(DTA.Rows(A).Item(mykimver(u))) = "缺" Then
                        Else
                            ' Only non-negative marks are counted, so the -999 sentinel never
                            ' enters a total. For example, marks 90, -999 and 80 give 总分 170 and
                            ' 均分 85.0 from two subjects.
                            If Val(DTA.Rows(A).Item(mykimver(u))) >= 0 Then
                                sumobj = sumobj + Val(DTA.Rows(A).Item(mykimver(u)))
                                kimobj = kimobj + 1
                            End If
                        End If
                    End If
                End If

            Next
            DTA.Rows(A).Item("总分") = sumobj
            ' When no subject counted, 总分 is 0 and 均分 stays DBNull.
            If kimobj > 0 Then DTA.Rows(A).Item("均分") = Math.Round(sumobj / kimobj, 1)
        Next

        Dim mydataView As DataView = New DataView
        With mydataView
            .Table = DTA
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
        End With

        Dim Lprivouesum As Double
        Dim H As Integer = 1
        Dim Ll As Integer = 0
        ' Assigns competition ranks in descending total order, so ties share a rank and the next
        ' rank skips. Totals 300, 280, 280, 250 become 1, 2, 2, 4: H counts the tied group and is
        ' added to Ll when the total changes.
        For A As Integer = 0 To mydataView.Count - 1
            If Lprivouesum = Convert.ToDouble(mydataView(A).Item("总分")) Then
                H = H + 1
                Ll = Ll + 0
            Else
                Ll = Ll + H
                H = 1
            End If
            mydataView(A).Item("级名") = Ll
            Lprivouesum = Convert.ToDouble(mydataView(A).Item("总分"))
        Next

        ' Repeats the totalling for the old sheet so both sheets are ranked on the same subjects
        ' and rules.
        For A As Integer = 0 To DTB.Rows.Count - 1
            ProgressBar1.Value = 30 + (30 / DTB.Rows.Count * A)
            sumobj = 0
            kimobj = 0
            For u As Integer = 0 To newkimda.Rows.Count - 1
                Dim mybolkim As Boolean = False
                For I As Integer = 0 To DTB.Columns.Count - 1
                    If Trim(DTB.Columns(I).ColumnName) = mykimver(u) Then
                        mybolkim = True
                        Exit For
                    End If
                Next

                If mybolkim Then
                    If IsDBNull(DTB.Rows(A).Item(mykimver(u))) Then
                    Else
                        If Trim(DTB.Rows(A).Item(mykimver(u))) = "" Or Trim(DTB.Rows(A).Item(mykimver(u))) = "缺考" Or Trim(DTB.Rows(A).Item(mykimver(u))) = "缺" Then
                        Else
                            If Val(DTB.Rows(A).Item(mykimver(u))) >= 0 Then
                                sumobj = sumobj + Val(DTB.Rows(A).Item(mykimver(u)))
                                kimobj = kimobj + 1
                            End If
                        End If
                    End If
                End If

            Next

            DTB.Rows(A).Item("总分") = sumobj
            If kimobj > 0 Then DTB.Rows(A).Item("均分") = Math.Round(sumobj / kimobj, 1)
        Next


        Dim mydataView1 As DataView = New DataView
        With mydataView1
            .Table = DTB
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            .Sort = "总分 DESC"
        End With

        H = 1
        Ll = 0
        ' No total is negative, so the old exam's first total never counts as a tie.
        Lprivouesum = -1
        For A As Integer = 0 To mydataView1.Count - 1
            If Lprivouesum = Convert.ToDouble(mydataView1(A).Item("总分")) Then
                H = H + 1
                Ll = Ll + 0
            Else
                Ll = Ll + H
                H = 1
            End If
            mydataView1(A).Item("级名") = Ll
            Lprivouesum = Convert.ToDouble(mydataView1(A).Item("总分"))
        Next
        Dim objjb As Integer
        ' Students are matched on 姓名 alone, using the first old-sheet row with that name. A new
        ' rank of 5 against an old rank of 12 gives 进步 7.
        For A As Integer = 0 To mydataView.Count - 1
            nameobj = mydataView(A).Item("姓名")
            For I As Integer = 0 To mydataView1.Count - 1
                If mydataView1(I).Item("姓名") = nameobj Then
                    objjb = mydataView1(I).Item("级名") - mydataView(A).Item("级名")
                    mydataView(A).Item("进步") = objjb
                    objjb = 0
                    Exit For
                End If
            Next
            nameobj = ""
        Next

        orderstring = "进步 DESC"


        ' Importing row by row from the sorted view fixes the rows in new-total-descending order.
        Dim newmydatabuss1 As DataTable = DTA.Clone
        For I As Integer = 0 To mydataView.Count - 1
            newmydatabuss1.ImportRow(mydataView(I).Row)
        Next


        '将合并的单元计算出

        Dim newdata As DataTable = New DataTable("myqsrew") '统计当前的表
        ' Clone copies the schema without any rows. That is why the numeric columns below can
        ' still be switched to String to hold combined "new/old" text.
        newdata = newmydatabuss1.Clone

        For I As Integer = 0 To newkimda.Rows.Count - 1
            newdata.Columns(mykimver(I)).DataType = Type.GetType("System.String")
        Next
        newdata.Columns("级名").DataType = Type.GetType("System.String")
        newdata.Columns("总分").DataType = Type.GetType("System.String")
        newdata.Columns("均分").DataType = Type.GetType("System.String")


        For I As Integer = 0 To newmydatabuss1.Rows.Count - 1
            Dim newrow As DataRow = newdata.NewRow
            For col As Integer = 0 To newmydatabuss1.Columns.Count - 1
                newrow.Item(col) = newmydatabuss1.Rows(I).Item(col)
            Next
            newdata.Rows.Add(newrow)
        Next

        '将等于或小于-999项
        For I As Integer = 0 To newdata.Rows.Count - 1
            For U As Integer = 0 To newkimda.Rows.Count - 1
                ' Turns the -999 sentinel back into 缺考 for display. A DBNull subject reads as an
                ' empty string, Val gives 0, and the cell is left empty.
                If Val(newdata.Rows(I).Item(mykimver(U)).ToString) < 0 Then newdata.Rows(I).Item(mykimver(U)) = "缺考"
            Next
        Next

        Dim kimno As Integer
        nameobj = "!@#"
        Dim newscore As String
        Dim oldscore As String
        Dim newrank As String
        ' For each student found in the old sheet, this loop rewrites every subject cell and the
        ' rank, total and average cells into combined old-and-new text.
        For A As Integer = 0 To newdata.Rows.Count - 1
            ProgressBar1.Value = 60 + (40 / newdata.Rows.Count * A)
            nameobj = newdata.Rows(A).Item("姓名")
            For I As Integer = 0 To mydataView1.Count - 1
                If mydataView1(I).Item("姓名") = nameobj Then

                    For kimno = 0 To newkimda.Rows.Count - 1
                        If newdata.Rows(A).Item(mykimver(kimno)) = "缺考" Then
                            newscore = "缺考"
                        Else
                            If newdata.Rows(A).Item(mykimver(kimno)) >= 0 Then
                                newscore = newdata.Rows(A).Item(mykimver(kimno))
                            Else
                                newscore = "缺考"
                            End If
                        End If
                        If mydataView1(I).Item(mykimver(kimno)) >= 0 Then
                            oldscore = mydataView1(I).Item(mykimver(kimno))
                        Else
                            oldscore = "缺考"
                        End If

                        ' Each kimtoint call rebuilds and re-ranks a whole sheet for one subject,
                        ' so this loop does that twice per student per subject.
                        newrank = kimtoint(mykimver(kimno), nameobj, CType(DataGridView2.DataSource, DataTable))
                        Dim oldrank As String = kimtoint(mykimver(kimno), nameobj, CType(DataGridView1.DataSource, DataTable))
                        If CheckBox2.Checked = False Then
                            ' A new mark of 85 ranked 3 and an old mark of 78 ranked 7 give
                            ' "85/78/(4)". With CheckBox2 ticked, they give "85(3)/78(7)/(4)".
                            newdata.Rows(A).Item(mykimver(kimno)) = newscore & "/" & oldscore & "/(" & Trim(Str(Val(oldrank) - Val(newrank))) & ")"
                        Else
                            newdata.Rows(A).Item(mykimver(kimno)) = newscore & "(" & Trim(newrank) & ")" & "/" & oldscore & "(" & Trim(oldrank) & ")" & "/(" & Trim(Str(Val(oldrank) - Val(newrank))) & ")"
                        End If



                    Next

                    ' Overall rank, total and average become "new/old" strings, for example "3/8"
                    ' for rank.
                    newdata.Rows(A).Item("级名") = Convert.ToString(newdata.Rows(A).Item("级名")) & "/" & Convert.ToString(mydataView1(I).Item("级名"))
                    newdata.Rows(A).Item("总分") = Convert.ToString(newdata.Rows(A).Item("总分")) & "/" & Convert.ToString(mydataView1(I).Item("总分"))
                    newdata.Rows(A).Item("均分") = Convert.ToString(newdata.Rows(A).Item("均分")) & "/" & Convert.ToString(mydataView1(I).Item("均分"))


                    Exit For
                End If
            Next
            nameobj = ""
        Next
        ' The combined rank column is kept only when CheckBox2 asks for ranks to be shown.
        If CheckBox2.Checked = False Then newdata.Columns.Remove("级名")
        Dim mydataView2 As DataView = New DataView
        With mydataView2
            .Table = newdata
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False
            ' 进步 kept its Int32 type in newdata, so this sort is numeric and puts the biggest gain
            ' first.
            .Sort = orderstring
        End With
        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
        DataGridView3.DataSource = mydataView2
        ' ToTable copies rows in the view's sorted order, so COPYDATA stays in 进步 order even when
        ' it is later rebound without a sort.
        COPYDATA = mydataView2.ToTable

    End Sub


    ''' <summary>
    ''' Builds a numeric working table: 姓名, 班别, one Single column per chosen subject, then 总分, 均分
    ''' and 级名. The last three are left for the caller to fill. Blank, 缺考 or 缺 marks become -999,
    ''' and other text is converted with Val.
    ''' </summary>
    Public Function CHECKDATA(ByVal soudata As DataTable, ByVal kimdata As DataTable) As DataTable
        '数据检验转换函数
        Dim objdata As New DataTable
        objdata.Columns.Add("姓名")
        objdata.Columns.Add("班别")
        For I As Integer = 0 To kimdata.Rows.Count - 1
            ' Subject names become column names, so a name repeated in kimdata would make
            ' Columns.Add throw.
            objdata.Columns.Add(kimdata.Rows(I).Item("科目"), GetType(Single))
        Next
        objdata.Columns.Add("总分", GetType(Single))
        objdata.Columns.Add("均分", GetType(Single))
        objdata.Columns.Add("级名", GetType(Integer))
        For I As Integer = 0 To soudata.Rows.Count - 1
            Dim objrows As DataRow = objdata.NewRow

            objrows.Item("班别") = soudata.Rows(I).Item("班别")
            objrows.Item("姓名") = soudata.Rows(I).Item("姓名")

            For U As Integer = 0 To kimdata.Rows.Count - 1
                Dim objkimobj As String = kimdata.Rows(U).Item("科目")
                Dim kimbol As Boolean = False

                For M As Integer = 0 To soudata.Columns.Count - 1
                    If Trim(soudata.Columns(M).ColumnName) = objkimobj Then
                        kimbol = True
                        Exit For
                    End If

                Next
                ' A subject that the source sheet lacks leaves the cell DBNull rather than -999.
                If kimbol Then
                    If IsDBNull(soudata.Rows(I).Item(objkimobj)) Then
                        objrows(objkimobj) = -999
                    Else
                        If Trim(soudata.Rows(I).Item(objkimobj)) = "" Or Trim(soudata.Rows(I).Item(objkimobj)) = "缺考" Or Trim(soudata.Rows(I).Item(objkimobj)) = "缺" Then
                            objrows(objkimobj) = -999
                        Else
                            objrows(objkimobj) = Val(soudata.Rows(I).Item(objkimobj))
                        End If

                    End If
                Else

                End If

            Next

            objdata.Rows.Add(objrows)
        Next
        Return objdata
    End Function

    ''' <summary>
    ''' Produces the same shape as CHECKDATA but keeps marks as text and adds no total columns. A
    ''' DBNull mark becomes "", while a blank, 缺考 or 缺 mark is left unset as DBNull.
    ''' </summary>
    Public Function CHECKDATAKIM(ByVal soudata As DataTable, ByVal kimdata As DataTable) As DataTable
        '数据检验转换函数
        Dim objdata As New DataTable
        objdata.Columns.Add("姓名")
        objdata.Columns.Add("班别")
        For I As Integer = 0 To kimdata.Rows.Count - 1
            objdata.Columns.Add(kimdata.Rows(I).Item("科目"), GetType(String))
        Next

        For I As Integer = 0 To soudata.Rows.Count - 1
            Dim objrows As DataRow = objdata.NewRow

            objrows.Item("班别") = soudata.Rows(I).Item("班别")
            objrows.Item("姓名") = soudata.Rows(I).Item("姓名")

            For U As Integer = 0 To kimdata.Rows.Count - 1
                Dim objkimobj As String = kimdata.Rows(U).Item("科目")
                Dim kimbol As Boolean = False

                For M As Integer = 0 To soudata.Columns.Count - 1
                    If Trim(soudata.Columns(M).ColumnName) = objkimobj Then
                        kimbol = True
                        Exit For
                    End If

                Next
                If kimbol Then
                    If IsDBNull(soudata.Rows(I).Item(objkimobj)) Then
                        objrows(objkimobj) = ""
                    Else
                        If Trim(soudata.Rows(I).Item(objkimobj)) = "" Or Trim(soudata.Rows(I).Item(objkimobj)) = "缺考" Or Trim(soudata.Rows(I).Item(objkimobj)) = "缺" Then
                        Else
                            objrows(objkimobj) = Convert.ToString(soudata.Rows(I).Item(objkimobj))
                        End If
                    End If
                Else

                End If

            Next

            objdata.Rows.Add(objrows)
        Next
        Return objdata
    End Function

    ''' <summary>
    ''' Returns as text the rank of the first student named nameobj in subject mykim of MYSOU, using
    ''' the tie rule from COMPQSDATA. It returns "0" when the name is not found or the rank cannot
    ''' be read.
    ''' </summary>
    Private Function kimtoint(ByVal mykim As String, ByVal nameobj As String, ByVal MYSOU As DataTable) As String
        On Error Resume Next
        Dim NEWCKIM As DataTable = New DataTable("kim")
        NEWCKIM.Columns.Add("科目")
        NEWCKIM.Columns.Add("满分")
        ' Builds a one-subject list so CHECKDATA converts only this subject; the "100" full mark
        ' is a placeholder.
        Dim NEROW As DataRow = NEWCKIM.Rows.Add
        NEROW.Item("科目") = mykim
        NEROW.Item("满分") = "100"
        Dim datadate As DataTable = CHECKDATA(MYSOU, NEWCKIM)
        datadate.TableName = "KKIIMI"
        Dim mybol As Boolean = False
        Dim i As Integer = 0
        For i = 0 To datadate.Columns.Count - 1
            If Trim(datadate.Columns(i).ColumnName) = "级名" Then
                mybol = True
                Exit For
            Else
                mybol = False
            End If
        Next
        ' The 级名 column from CHECKDATA is dropped and then added again as a fresh Int32 column at
        ' the end of the column list.
        If mybol Then datadate.Columns.RemoveAt(i)

        datadate.Columns.Add("级名", Type.GetType("System.Int32"))
        Dim mydataView As DataView = New DataView
        With mydataView
            .Table = datadate
            .Sort = mykim & " DESC"
            .RowFilter = ""
        End With
        Dim H As Integer = 1
        Dim Ll As Integer = 0
        Dim Lprivouesum As Single = 0

        ' Marks below zero do not advance the rank but still receive the current Ll. After
        ' sorting, absent students therefore share the rank of the last scored group: 95, 90, 90,
        ' -999 become 1, 2, 2, 2.
        For i = 0 To mydataView.Count - 1
            If Not IsDBNull(mydataView(i).Item(mykim)) Then
                If mydataView(i).Item(mykim) >= 0 Then
                    If Lprivouesum = Convert.ToDouble(mydataView(i).Item(mykim)) Then
                        H = H + 1
                        Ll = Ll + 0
                    Else
                        Ll = Ll + H
                        H = 1
                    End If

                End If
                mydataView(i).Item("级名") = Ll
                If mydataView(i).Item(mykim) >= 0 Then
                    Lprivouesum = Convert.ToDouble(mydataView(i).Item(mykim))
                End If


            End If
        Next

        '获取当前姓名的级名
        Dim Rkimint As Integer = 0
        ' As in COMPQSDATA, only the first row with a matching name is used.
        For i = 0 To mydataView.Count - 1
            If mydataView(i).Item("姓名") = nameobj Then
                Rkimint = mydataView(i).Item("级名")
                Exit For
            End If
        Next
        Return Trim(Str(Rkimint))
    End Function

    ''' <summary>
    ''' Draws COPYDATA as plain text lines starting 20 units above the top margin, advancing one
    ''' font height per line.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Ptable As DataTable = COPYDATA
        Dim FF As New FontFamily("arial")
        Dim MYFONT As New Font(FF, 10, FontStyle.Regular)
        Dim Pleftmargin As Single = 10
        Dim Ptopmargin As Single = e.MarginBounds.Top - 20
        Dim mmargin As Single = MYFONT.GetHeight(e.Graphics)
        Dim PCOL As Integer = Ptable.Columns.Count
        Dim PCO As Integer = Ptable.Rows.Count
        Dim STR As String = ""
        ' Column 0 is skipped, the same as in each row string built below.
        For L As Integer = 1 To PCOL - 1
            Dim stringcol As String = Ptable.Columns(L).ColumnName.ToString
            STR = STR & stringcol & Space(1)
        Next
        Dim myver(PCO - 1) As String

        For L As Integer = 0 To PCO - 1
            Dim Rstring As String = ""
            ' Each row's text drops column 0 and separates the remaining values with three spaces.
            For i As Integer = 1 To PCOL - 1
                Dim ss As String = Ptable.Rows(L).Item(i).ToString
                Rstring = Rstring & ss & Space(3)
            Next
            myver(L) = Rstring
        Next

        Dim intn As Integer = 0
        ' Drawing stops when the next line would pass the bottom margin, or when intn reaches the
        ' row count minus one.
        Do
            e.Graphics.DrawString(myver(intn), MYFONT, Brushes.Black, Pleftmargin, Ptopmargin) '列
            intn = intn + 1
            Ptopmargin += mmargin
        Loop Until Ptopmargin > e.MarginBounds.Bottom Or intn >= Ptable.Rows.Count - 1

        ' Another page is requested while intn is still below that same limit.
        If intn < Ptable.Rows.Count - 1 Then
            e.HasMorePages = True '设置是否还有新页
        Else
            e.HasMorePages = False
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' CheckBox1 selects which of MYP2 and MYP gets the settings. Row zoom is parsed with Val,
        ' so non-numeric text gives 0.
        If CheckBox1.Checked Then
            MYP2.Rowzoom = Val(Trim(ComboBox1.Text))
            MYP2.Title = Trim(TextBox1.Text)
            MYP2.MyDataGridView = DataGridView3
            MYP2.PrintPreview()
        Else
            MYP.Rowzoom = Val(Trim(ComboBox1.Text))
            MYP.Title = Trim(TextBox1.Text)
            MYP.MyDataGridView = DataGridView3
            MYP.PrintPreview()
        End If


    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If CheckBox1.Checked Then
            MYP2.PrintPreviewFont()
        Else
            MYP.PrintPreviewFont()
        End If


    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If CheckBox1.Checked Then
            MYP2.PageSetup()
        Else
            MYP.PageSetup()
        End If


    End Sub

    Private Sub OBJPB2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OBJPB2.SelectedIndexChanged
        If IsNothing(COPYDATA) Then Exit Sub
        If COPYDATA.Rows.Count = 0 Then Exit Sub

        ' The grade prefix is the first two characters of the first row's 班别, so every class is
        ' assumed to share it. A first 班别 of "G7(3)" with "(2)" selected filters on "G7(2)".
        Dim obja1 As String = Mid(COPYDATA.Rows(0).Item("班别"), 1, 2)
        If OBJPB2.Text <> "全级" Then obja1 = obja1 & Trim(OBJPB2.Text)
        Dim mydataView As DataView = New DataView
        With mydataView
            .Table = COPYDATA
            .AllowDelete = False
            .AllowEdit = True
            .AllowNew = False

            If OBJPB2.Text <> "全级" Then
                ' The filter is an exact match on the whole 班别 value.
                .RowFilter = "班别='" & obja1 & "'"
            Else
                .RowFilter = ""
            End If
        End With
        ' The grid now shows a view over COPYDATA, so the rows still appear in 进步 order.
        DataGridView3.DataSource = mydataView
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If CheckBox1.Checked Then
            MYP2.PrintName()
        Else
            MYP.PrintName()
        End If
    End Sub
End Class
