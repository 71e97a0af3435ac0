' Builds one Excel workbook holding every score report for the grade named in NEJBOX and saves it
' where the user picks. allgoexcel checks the loaded scores in publdatatab and the grade-band
' percentages. It then splits the subject grid DataGridView2 into checked, unchecked and all
' subjects. Sheets are filled in a fixed order: a summary sheet from allsdt1, a score sheet and an
' analysis sheet for each OBJPB entry that is 全级 or names a class found in the data, and one sheet
' per subject that is also a column of publdatatab. Each sheet has a title in row 0, captions in
' row 1, data from row 2 and a note row right after the data; the workbook stays in memory until
' it is written once at the end.
Imports System.IO
Imports System.Data.OleDb
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.XSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports NPOI.Util
Imports NPOI.SS.UserModel
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    Public Sub allgoexcel()
        ' Any exception raised anywhere below, including in the helper calls and in the file
        ' write, ends in the single generic error message with the progress bar hidden. No file is
        ' created unless the failure comes after the FileStream is opened.
        Try
            Dim i, j As Integer
            '导出原数据
            If publdatatab.Rows.Count = 0 Then
                MsgBox("请打开EXCEL原成绩数据")
                Exit Sub
            End If

            ' Val returns 0 for text that is not numeric, so a blank box gives a factor of 0
            ' instead of an error. These factors are only used later to print score thresholds in
            ' each subject sheet's note.
            MFB1 = Val(MF1.Text)
            MFB2 = Val(MF2.Text)
            MFB3 = Val(MF3.Text)
            MFB4 = Val(MF4.Text)

            ' djfh1 to djfh4 are running totals of the band percentages. For example, inputs 10,
            ' 20, 30, 20 and 20 give 10, 30, 60 and 80, and 80 + 20 passes the check against 100.
            djfh1 = Val(DJFB1.Text)
            djfh2 = djfh1 + Val(DJFB2.Text)
            djfh3 = djfh2 + Val(DJFB3.Text)
            djfh4 = djfh3 + Val(DJFB4.Text)
            If djfh4 + Val(DJFB5.Text) <> 100 Then
                MsgBox("等级参数不等于100")
                Exit Sub
            End If


            ' checkkim collects the subjects ticked in column 0 of the grid, with their full mark.
            ' It is passed to the ranking helpers for the class score sheets.
            Dim checkkim As New DataTable("CHECKKIM")
            checkkim.Columns.Add("科目")
            checkkim.Columns.Add("满分")
            Dim drr As DataRow
            For i = 0 To DataGridView2.Rows.Count - 1
                If DataGridView2.Rows(i).Cells(0).Value = True Then
                    ' Rows without a subject name are skipped. A missing full mark defaults to the
                    ' text 100, so later conversions of 满分 still find a number.
                    If Not IsDBNull(DataGridView2.Rows(i).Cells(1).Value) Then
                        drr = checkkim.Rows.Add()
                        drr("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
                        If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) Then
                            drr("满分") = "100"
                        Else
                            drr("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                        End If
                    End If

                End If
            Next
            ' At least one ticked subject is required, because the class score sheets are built
            ' from checkkim.
            If checkkim.Rows.Count = 0 Then
                MsgBox("1.请选择主科成绩排名的科目" & vbCr & "2.其它的按全科统计完成")
                Exit Sub
            End If

            '其它的科目
            Dim otherkim As New DataTable("CHECKKIM")
            otherkim.Columns.Add("科目")
            otherkim.Columns.Add("满分")
            Dim drr1 As DataRow
            ' otherkim gets the unticked rows under the same rules, so each named row lands in
            ' exactly one of checkkim or otherkim.
            For i = 0 To DataGridView2.Rows.Count - 1
                If DataGridView2.Rows(i).Cells(0).Value = False Then
                    If Not IsDBNull(DataGridView2.Rows(i).Cells(1).Value) Then
                        drr1 = otherkim.Rows.Add()
                        drr1("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
                        If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) Then
                            drr1("满分") = "100"
                        Else
                            drr1("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                        End If
                    End If
                End If
            Next
            '全部的科目

            Dim US_checkkim As New DataTable("ALLCHECKKIM")
            US_checkkim.Columns.Add("科目")
            US_checkkim.Columns.Add("满分")
            Dim allkim As DataRow
            ' US_checkkim lists every named subject regardless of the tick. It drives the summary
            ' sheet, the analysis sheets and the per-subject sheets.
            For i = 0 To DataGridView2.Rows.Count - 1
                If Not IsDBNull(DataGridView2.Rows(i).Cells(1).Value) Then
                    allkim = US_checkkim.Rows.Add()
                    allkim("科目") = Trim(DataGridView2.Rows(i).Cells(1).Value)
                    If IsDBNull(DataGridView2.Rows(i).Cells(2).Value) Then
                        allkim("满分") = "100"
                    Else
                        allkim("满分") = Trim(DataGridView2.Rows(i).Cells(2).Value)
                    End If
                End If

            Next

            Dim dig As New SaveFileDialog
            dig.Filter = "97-2003Excel(*.xls)|*.xls|2007Excel(*.xlsx)|*.xlsx"
            ' The suggested name joins year, month and day without zero padding, then the grade
            ' text.
            dig.FileName = Date.Now.Year & Date.Now.Month & Date.Now.Day & NEJBOX.Text & "考试成绩综合统计表"
            ' Cancelling disposes the dialog and returns before any workbook work starts.
            If dig.ShowDialog = DialogResult.Cancel Then
                dig.Dispose()
                Exit Sub
            End If
            Dim saveurl As String
            saveurl = dig.FileName
            dig.Dispose()
            '保存完成一个的excel

            Dim fileext, beizhu As String
            ' Repaints the form after the dialog closes, before the long export blocks the UI
            ' thread.
            Me.Refresh()

            ProgressBar1.Visible = True
            ' Progress bands used below: 10 to 30 for the summary sheet, 30 to 50 for score
            ' sheets, 50 to 70 for analysis sheets, 70 to 95 for subject sheets, then 100.
            ProgressBar1.Value = 10
            fileext = Path.GetExtension(saveurl).ToLower()
            Dim workbook As IWorkbook = Nothing
            ' Any extension containing xlsx gets the OOXML format; every other choice, including
            ' .xls, gets the binary 97-2003 format.
            If fileext.Contains("xlsx") Then
                workbook = New XSSFWorkbook()
            Else
                workbook = New HSSFWorkbook()
            End If
            Dim projdatatable As DataTable = allsdt1(publdatatab, US_checkkim)
            'sheet1  一分三率

            Dim sheet As ISheet = workbook.CreateSheet("一分三率统计表")
            Dim row As IRow = sheet.CreateRow(0)
            Dim cell As ICell = row.CreateCell(0)
            cell.SetCellType(CellType.String)
            cell.SetCellValue(NEJBOX.Text & "一分三率统计表")
            '写标题
            row = sheet.CreateRow(1)
            Dim nji As Integer
            nji = 0
            For Each column As DataColumn In projdatatable.Columns
                cell = row.CreateCell(nji)
                cell.SetCellType(CellType.String)
                cell.SetCellValue(column.Caption)
                nji = nji + 1
            Next
            '写内容  
            For i = 0 To projdatatable.Rows.Count - 1
                ' Dividing by Count + 1 keeps the value below 30 within this band. With 4 rows and
                ' i = 3 it is 10 + 60 / 5 = 22; the Double result is rounded when assigned.
                ProgressBar1.Value = 10 + 20 * i / (projdatatable.Rows.Count + 1)
                nji = 0
                row = sheet.CreateRow(i + 2)
                For Each column As DataColumn In projdatatable.Columns
                    cell = row.CreateCell(nji)
                    cell.SetCellType(CellType.String)
                    ' Every value is written as text through ToString, so DBNull becomes an empty
                    ' cell and numbers arrive in Excel as strings.
                    cell.SetCellValue(projdatatable.Rows(i)(column.Caption).ToString())
                    nji = nji + 1
                Next
            Next
            '写备注
            row = sheet.CreateRow(i + 2)
            beizhu = "备注：综合分=平均分/校平均分*" & Trim(pF1.Text) & " + 合格率/校合格率*" & Trim(pF2.Text) & " + 优秀率/校优秀率*" & Trim(pF3.Text) & " + 校学困率/学困率*" & Trim(pF4.Text)
            cell = row.CreateCell(0)
            cell.SetCellType(CellType.String)
            cell.SetCellValue(beizhu)
            projdatatable.Dispose()
            ProgressBar1.Value = 30
            '将班级的全部放在同一个sheet中
            Dim i1 As Integer
            i1 = 0
            For i1 = 0 To OBJPB.Items.Count - 1
                ProgressBar1.Value = 30 + 20 * i1 / (OBJPB.Items.Count + 1)
                Dim hasbj As Boolean = False
                Dim alldatatable As New DataTable
                ' The source table is always built for the whole grade (全级), whichever OBJPB entry
                ' is current; the entry only narrows the later helper calls.
                alldatatable = allpbjdatatabTF(publdatatab, Trim(NEJBOX.Text), "全级", checkkim, otherkim)

                ' 全级 always qualifies. Any other entry qualifies only when some row's 班别 equals
                ' the grade text followed by the entry, so grade G and entry 1 match 班别 G1.
                If Trim(OBJPB.Items(i1).ToString) = "全级" Then
                    hasbj = True
                Else
                    For i = 0 To publdatatab.Rows.Count - 1
                        If Trim(publdatatab.Rows(i)("班别")) = Trim(NEJBOX.Text) & Trim(OBJPB.Items(i1).ToString) Then
                            hasbj = True
                            Exit For
                        Else
                            hasbj = False
                        End If
                    Next
                End If
                If hasbj = True Then
                    '获取班级数据
                    '增加该班的相关信息
                    alldatatable = my_conndata_qs(alldatatable, US_checkkim, Trim(NEJBOX.Text), Trim(OBJPB.Items(i1).ToString), True)
                    ' The row count is taken before allmy_conndata_qs1 runs and is passed to both
                    ' later helpers as countsb, so it reflects the table returned by
                    ' my_conndata_qs.
                    Dim countsb As Integer = alldatatable.Rows.Count
                    alldatatable = allmy_conndata_qs1(alldatatable, checkkim, Trim(NEJBOX.Text), Trim(OBJPB.Items(i1).ToString), countsb)
                    Dim alldatatable1 As DataTable = allmy_conndata_qs2(alldatatable, US_checkkim, countsb, Trim(OBJPB.Items(i1).ToString))
                    alldatatable.Dispose()

                    ' Sheet names come straight from the OBJPB entry plus a suffix. NPOI rejects a
                    ' duplicate sheet name, and that lands in the Catch block.
                    sheet = workbook.CreateSheet(OBJPB.Items(i1).ToString & "成绩")
                    row = sheet.CreateRow(0)
                    cell = row.CreateCell(0)
                    cell.SetCellType(CellType.String)
                    cell.SetCellValue(NEJBOX.Text & OBJPB.Items(i1).ToString() & "成绩表")
                    '写标题
                    row = sheet.CreateRow(1)
                    Dim nji1 As Integer
                    nji1 = 0
                    For Each column As DataColumn In alldatatable1.Columns
                        cell = row.CreateCell(nji1)
                        cell.SetCellType(CellType.String)
                        cell.SetCellValue(column.Caption)
                        nji1 = nji1 + 1
                    Next
                    '写内容  
                    For i = 0 To alldatatable1.Rows.Count - 1
                        nji1 = 0
                        row = sheet.CreateRow(i + 2)
                        For Each column As DataColumn In alldatatable1.Columns
                            cell = row.CreateCell(nji1)
                            cell.SetCellType(CellType.String)
                            cell.SetCellValue(alldatatable1.Rows(i)(column.Caption).ToString())
                            nji1 = nji1 + 1
                        Next
                    Next
                    ' The note matches the grading mode: with CheckBox2 it describes score-based
                    ' letters, otherwise percentage bands from the running totals. With totals 10,
                    ' 30, 60 and 80, E covers the last 20 percent; Str puts a leading space before
                    ' positive numbers.
                    If CheckBox1.Checked = True Then
                        If CheckBox2.Checked = True Then
                            beizhu = "备注：(级名/班名) A 大(等于)优分；  B 大(等于)良分；  C 大合(等于)分；  D 大差(等于)分；  E 小于差分"
                        Else
                            beizhu = "备注：(级名/班名) A 前" & Str(djfh1) & "%   B 前" & Str(djfh2) & "%  C 前" & Str(djfh3) & "%  D 前" & Str(djfh4) & "%  E 后" & Str(100 - djfh4) & "%"
                        End If
                    Else
                        beizhu = "备注:(级名/班名)"
                    End If

                    '写备注
                    row = sheet.CreateRow(i + 2)
                    cell = row.CreateCell(0)
                    cell.SetCellType(CellType.String)
                    cell.SetCellValue(beizhu)
                    alldatatable1.Dispose()

                End If
            Next

            For i1 = 0 To OBJPB.Items.Count - 1
                ' Same qualifying test as the score-sheet loop, but the whole-grade table is built
                ' only for entries that pass.
                ProgressBar1.Value = 50 + 20 * i1 / (OBJPB.Items.Count + 1)
                Dim hasbj As Boolean = False
                If Trim(OBJPB.Items(i1).ToString) <> "全级" Then
                    For i = 0 To publdatatab.Rows.Count - 1
                        If Trim(publdatatab.Rows(i)("班别")) = Trim(NEJBOX.Text) & Trim(OBJPB.Items(i1).ToString) Then
                            hasbj = True
                            Exit For
                        Else
                            hasbj = False
                        End If
                    Next

                Else : hasbj = True
                End If
                If hasbj = True Then
                    '获取班级数据
                    Dim projdatatable1 As DataTable
                    ' connecttodata1 is called on the whole-grade table before the class-level
                    ' table is built. Its return value is not kept, so this call order is
                    ' preserved as it stands.
                    projdatatable1 = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", US_checkkim)
                    connecttodata1(projdatatable1, US_checkkim)
                    projdatatable1 = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), Trim(OBJPB.Items(i1).ToString), US_checkkim)
                    Dim projdatatable2 As DataTable
                    ' The sheet shows the table returned by connecttodata for the selected class;
                    ' the input table is disposed once that result exists.
                    projdatatable2 = connecttodata(projdatatable1, US_checkkim)
                    projdatatable1.Dispose()
                    sheet = workbook.CreateSheet(OBJPB.Items(i1).ToString & "分析")
                    row = sheet.CreateRow(0)
                    cell = row.CreateCell(0)
                    cell.SetCellType(CellType.String)
                    cell.SetCellValue(NEJBOX.Text & OBJPB.Items(i1).ToString() & "分析表")

                    '写标题
                    row = sheet.CreateRow(1)
                    Dim nji1 As Integer
                    nji1 = 0
                    For Each column As DataColumn In projdatatable2.Columns
                        cell = row.CreateCell(nji1)
                        cell.SetCellType(CellType.String)
                        cell.SetCellValue(column.Caption)
                        nji1 = nji1 + 1
                    Next
                    '写内容  
                    For i = 0 To projdatatable2.Rows.Count - 1
                        nji1 = 0
                        row = sheet.CreateRow(i + 2)
                        For Each column As DataColumn In projdatatable2.Columns
                            cell = row.CreateCell(nji1)
                            cell.SetCellType(CellType.String)
                            cell.SetCellValue(projdatatable2.Rows(i)(column.Caption).ToString())
                            nji1 = nji1 + 1
                        Next
                    Next

                    projdatatable2.Dispose()

                End If


            Next

            ' One sheet per subject in US_checkkim, written only when the subject name also
            ' appears among publdatatab's column names after trimming.
            For i = 0 To US_checkkim.Rows.Count - 1
                ProgressBar1.Value = 70 + 25 * i / (US_checkkim.Rows.Count + 1)
                Dim kim, manf As String
                kim = Trim(US_checkkim.Rows(i).Item("科目"))
                manf = Trim(US_checkkim.Rows(i).Item("满分"))

                ' The array bound is Columns.Count, so it holds one spare slot beyond the filled
                ' names; only indexes up to Count - 1 are read.
                Dim a(publdatatab.Columns.Count) As String
                For j = 0 To publdatatab.Columns.Count - 1
                    a(j) = Trim(publdatatab.Columns(j).ColumnName)
                Next
                '判断科目
                Dim hasresult As Boolean = False
                For colnum = 0 To publdatatab.Columns.Count - 1
                    If a(colnum) = kim Then
                        hasresult = True
                        Exit For
                    Else
                        hasresult = False
                    End If
                Next

                If hasresult = True Then
                    '存在
                    '创建科目的表
                    If publdatatab.Rows.Count > 0 Then
                        ' CType converts the full-mark text to Integer and throws on non-numeric
                        ' text, which reaches the Catch block. The default text 100 always
                        ' converts.
                        Dim newdt As DataTable = newcoun(kim, CType(manf, Integer))
                        sheet = workbook.CreateSheet(kim)
                        row = sheet.CreateRow(0)
                        cell = row.CreateCell(0)
                        cell.SetCellType(CellType.String)
                        cell.SetCellValue(NEJBOX.Text & kim & "科成绩分析表")
                        '写标题
                        row = sheet.CreateRow(1)
                        Dim nji1 As Integer
                        nji1 = 0
                        For Each column As DataColumn In newdt.Columns
                            cell = row.CreateCell(nji1)
                            cell.SetCellType(CellType.String)
                            cell.SetCellValue(column.Caption)
                            nji1 = nji1 + 1
                        Next
                        '写内容  
                        For j = 0 To newdt.Rows.Count - 1
                            nji1 = 0
                            row = sheet.CreateRow(j + 2)
                            For Each column As DataColumn In newdt.Columns
                                cell = row.CreateCell(nji1)
                                cell.SetCellType(CellType.String)
                                cell.SetCellValue(newdt.Rows(j)(column.Caption).ToString())
                                nji1 = nji1 + 1
                            Next
                        Next
                        ' j equals newdt's row count after the loop, putting the note right below
                        ' the data.
                        row = sheet.CreateRow(j + 2)
                        '写备注
                        Dim j1 As Single
                        ' Thresholds are full mark times each factor. For example, a full mark of
                        ' 150 and MFB1 of 0.85 print 127.5 as the excellent threshold.
                        j1 = Val(manf)

                        beizhu = "备注：1.优秀" & Str(j1 * MFB1) & "分 良好" & Str(j1 * MFB2) & "分 合格" & Str(j1 * MFB3) & "分 学困" & Str(j1 * MFB4) & "分以下 " & vbCr & "2.综合分=平均分/校平均分*" & Trim(pF1.Text) & " + 合格率/校合格率*" & Trim(pF2.Text) & " + 优秀率/校优秀率*" & Trim(pF3.Text) & " + 校学困率/学困率*" & Trim(pF4.Text)
                        cell = row.CreateCell(0)
                        cell.SetCellType(CellType.String)
                        cell.SetCellValue(beizhu)
                        newdt.Dispose()
                    End If
                End If
            Next
            checkkim.Dispose()
            US_checkkim.Dispose()
            ' The whole workbook is serialized into memory first, so the target file is opened
            ' only after every sheet was built without error.
            Dim ms As New MemoryStream()
            workbook.Write(ms)
            workbook = Nothing
            ' FileMode.Create replaces an existing file of that name. A file held open elsewhere
            ' makes this throw, which ends in the generic error message.
            Using fs As New FileStream(saveurl, FileMode.Create, FileAccess.Write)
                Dim data As Byte() = ms.ToArray()
                fs.Write(data, 0, data.Length)
                fs.Flush()
                ms.Close()
                ms.Dispose()
            End Using
            ProgressBar1.Value = 100
            ProgressBar1.Visible = False
            ' Only OK opens the saved file through openexcel; Cancel just leaves the exported file
            ' on disk.
            If MsgBox("成功导出！是否用EXCEL打开", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                openexcel(saveurl)
            End If
        Catch ex As Exception
            ProgressBar1.Value = 100
            ProgressBar1.Visible = False
            MsgBox("导出错误")
        End Try

    End Sub

End Class
