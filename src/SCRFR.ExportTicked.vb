' Builds one Excel workbook of exam statistics from the loaded score table publdatatab and saves
' it to a path the user picks. First, checkgoexcel reads the score-band factors and the five grade
' shares from the form into shared fields. It then collects the ticked subjects from DataGridView2
' into a subject and full-mark table, and stops with a message if the scores, the shares or the
' subject choice cannot be used. Next it fills, in order, a summary sheet from allsdt1, a score
' sheet and an analysis sheet for each OBJPB entry found in the data, and one sheet for each
' ticked subject that is a column of the score table. Finally the workbook is serialized to
' memory, written to disk, and can be opened through openexcel.
Imports System.IO
Imports NPOI
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.SS
Imports NPOI.XSSF
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    '等级富比设置

    '检查科目
    Sub checkgoexcel()
        ' Any exception during the export lands in the Catch at the end. Nothing reaches disk
        ' unless the failure happens during the final file write.
        Try
            ' The message shown here treats an empty shared score table as meaning no score file
            ' has been opened yet.
            If publdatatab.Rows.Count = 0 Then
                MsgBox("请打开EXCEL原成绩数据")
                Exit Sub
            End If

            '等级设置
            MFB1 = Val(MF1.Text)
            ' The MFB values are kept in shared fields and later multiplied by each subject's full
            ' mark for the subject-sheet note. Val gives 0 for text that does not start with a
            ' number.
            MFB2 = Val(MF2.Text)
            MFB3 = Val(MF3.Text)
            MFB4 = Val(MF4.Text)

            '等级富比设置
            djfh1 = Val(DJFB1.Text)
            ' djfh values are running totals of the grade shares, so each one is the cumulative
            ' percent up to that grade. For example, shares 20, 30, 30, 15 and 5 give 20, 50, 80
            ' and 95, and they pass because 95 + 5 = 100.
            djfh2 = djfh1 + Val(DJFB2.Text)
            djfh3 = djfh2 + Val(DJFB3.Text)
            djfh4 = djfh3 + Val(DJFB4.Text)
            ' The five shares must add up to exactly 100, or the export stops before the save
            ' dialog appears.
            If djfh4 + Val(DJFB5.Text) <> 100 Then
                MsgBox("等级参数不等于100")
                Exit Sub
            End If


            ' CHECKKIM holds one row per ticked subject, with its name and full mark as text. It
            ' is passed to every table builder below and drives the subject-sheet loop.
            Dim CHECKKIM As New DataTable("CHECKKIM")
            CHECKKIM.Columns.Add("科目")
            CHECKKIM.Columns.Add("满分")
            Dim XIANGNN As DataRow
            For R As Integer = 0 To DataGridView2.Rows.Count - 1
                ' Column 0 is the tick box, column 1 the subject name and column 2 the full mark.
                ' Unticked rows and rows whose name is DBNull are skipped.
                If DataGridView2.Rows(R).Cells(0).Value = True Then
                    If IsDBNull(DataGridView2.Rows(R).Cells(1).Value) = False Then
                        XIANGNN = CHECKKIM.Rows.Add()
                        XIANGNN("科目") = Trim(DataGridView2.Rows(R).Cells(1).Value)
                        ' A DBNull full mark falls back to 100.
                        If IsDBNull(DataGridView2.Rows(R).Cells(2).Value) Then
                            XIANGNN("满分") = "100"
                        Else
                            XIANGNN("满分") = Trim(DataGridView2.Rows(R).Cells(2).Value)
                        End If
                    End If
                End If
            Next
            ' With no usable ticked subject there is nothing to export, so the code stops before
            ' asking for a file name.
            If CHECKKIM.Rows.Count = 0 Then
                MsgBox("请选择科目")
                Exit Sub
            End If

            Dim UsersSaveFilePath As String
            Dim UsersSaveFileDialog As SaveFileDialog = New SaveFileDialog
            ' The user can choose .xls or .xlsx here, and the chosen extension later decides the
            ' workbook format.
            UsersSaveFileDialog.Filter = "97-2003Excel(*.xls)|*.xls|2007Excel(*.xlsx)|*.xlsx"
            ' The default name joins year, month and day without zero padding, followed by the
            ' grade text from NEJBOX.
            UsersSaveFileDialog.FileName = Date.Now.Year & Date.Now.Month & Date.Now.Day & NEJBOX.Text & "考试成绩综合统计表" '获取或设置保存文件的默认文件名
            ' Only Cancel aborts. The dialog is disposed on both paths.
            If UsersSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                UsersSaveFileDialog.Dispose()
                Exit Sub
            End If
            UsersSaveFilePath = UsersSaveFileDialog.FileName
            UsersSaveFileDialog.Dispose()

            ' Repaints the form after the dialog closes and before the long build starts.
            Me.Refresh()

            ProgressBar1.Visible = True

            ' Progress marks 10, 30, 50, 70 and 100 show the start of each build phase.
            ProgressBar1.Value = 10

            '导出每班的成绩
            Dim fileext As String

            fileext = IO.Path.GetExtension(UsersSaveFilePath).ToLower
            Dim wb As IWorkbook = Nothing
            ' A .xlsx extension gets an XSSF workbook. .xls or any other extension gets the older
            ' HSSF format.
            If fileext.Contains("xlsx") Then
                wb = New XSSFWorkbook()
            Else
                wb = New HSSFWorkbook()
            End If

            '生成一分三率  
            Dim dtr As DataTable = allsdt1(publdatatab, CHECKKIM) '先生成总表统计

            Dim sheet1 As ISheet
            ' Every sheet below uses the same layout: row 0 holds a title, row 1 the column
            ' captions, rows from 2 the table rows, and then one note row right after the data.
            sheet1 = wb.CreateSheet("一分三率统计表")
            Dim row1 As IRow
            row1 = sheet1.CreateRow(0)
            Dim cell1 As ICell
            cell1 = row1.CreateCell(0)
            cell1.SetCellType(CellType.STRING)
            cell1.SetCellValue(NEJBOX.Text + "一分三率统计表")

            row1 = sheet1.CreateRow(1)
            Dim columnN As Integer = 0
            For Each dc As DataColumn In dtr.Columns
                cell1 = row1.CreateCell(columnN)
                cell1.SetCellType(CellType.STRING)
                cell1.SetCellValue(dc.Caption)
                columnN = columnN + 1
            Next
            Dim I As Integer
            For I = 0 To dtr.Rows.Count - 1
                columnN = 0
                row1 = sheet1.CreateRow(I + 2)
                For Each dc As DataColumn In dtr.Columns
                    cell1 = row1.CreateCell(columnN)
                    cell1.SetCellType(CellType.STRING)
                    ' Values are looked up by caption, so each caption must match its column name.
                    ' Every cell is written as text, so numbers arrive in Excel as strings.
                    cell1.SetCellValue(dtr.Rows(I)(dc.Caption).ToString)
                    columnN = columnN + 1
                Next
            Next
            row1 = sheet1.CreateRow(I + 2)
            ' The note only spells out the combined-score formula, using the weights typed in pF1
            ' to pF4; nothing is computed from it.
            Dim beizhu As String = "备注：综合分=平均分/校平均分*" + Trim(pF1.Text) + " + 合格率/校合格率*" + Trim(pF2.Text) + " + 优秀率/校优秀率*" + Trim(pF3.Text) + " + 校学困率/学困率*" + Trim(pF4.Text)
            cell1 = row1.CreateCell(0)
            cell1.SetCellType(CellType.STRING)
            cell1.SetCellValue(beizhu)

            ProgressBar1.Value = 30
            '生成成绩表
            Dim N As Integer = 0
            For N = 0 To OBJPB.Items.Count - 1
                ' Progress moves from 30 toward 50 across the items. With 4 items, N = 2 gives 30
                ' + 40 / 5 = 38, which is rounded into the Integer Value.
                ProgressBar1.Value = 30 + (20 * N) / (OBJPB.Items.Count + 1)
                Dim HCZ As Boolean = False
                Dim tmpDataTable As New DataTable
                ' The working table is built from whole-grade data on every pass, whatever the
                ' current item is. The item name is first handed over in the my_conndata_qs call
                ' below.
                tmpDataTable = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", CHECKKIM)

                Dim EE As Boolean = False '总分重名判断
                Dim MM As Integer = 0
                ' If a 总分 column already exists, MM stops at its index and that column is removed,
                ' so the one re-added below is the only one, typed Single and placed last. If none
                ' exists, MM runs past the end and nothing is removed. 均分, 级名 and 班名 follow the
                ' same pattern.
                For MM = 0 To tmpDataTable.Columns.Count - 1
                    If Trim(tmpDataTable.Columns(MM).ColumnName) = "总分" Then
                        EE = True
                        Exit For
                    Else
                        EE = False
                    End If
                Next
                If EE = True Then
                    tmpDataTable.Columns.RemoveAt(MM)
                End If

                tmpDataTable.Columns.Add("总分", GetType(Single))

                EE = False '均分重名判断
                For MM = 0 To tmpDataTable.Columns.Count - 1
                    If Trim(tmpDataTable.Columns(MM).ColumnName) = "均分" Then
                        EE = True
                        Exit For
                    Else
                        EE = False
                    End If
                Next
                If EE = True Then
                    tmpDataTable.Columns.RemoveAt(MM)
                End If

                tmpDataTable.Columns.Add("均分", GetType(Single))

                EE = False '级名重名判断
                For MM = 0 To tmpDataTable.Columns.Count - 1
                    If Trim(tmpDataTable.Columns(MM).ColumnName) = "级名" Then
                        EE = True
                        Exit For
                    Else
                        EE = False
                    End If
                Next
                If EE = True Then
                    tmpDataTable.Columns.RemoveAt(MM)
                End If
                tmpDataTable.Columns.Add("级名", GetType(Integer))

                EE = False '班名重名判断
                For MM = 0 To tmpDataTable.Columns.Count - 1
                    If Trim(tmpDataTable.Columns(MM).ColumnName) = "班名" Then
                        EE = True
                        Exit For
                    Else
                        EE = False
                    End If
                Next
                If EE = True Then
                    tmpDataTable.Columns.RemoveAt(MM)
                End If
                tmpDataTable.Columns.Add("班名", GetType(Integer))


                ' The whole-grade entry always qualifies. A class qualifies only if some 班别 value
                ' equals the grade text plus the trimmed item name; for example, grade A and item
                ' 3 must match A3.
                If Trim(OBJPB.Items(N).ToString) = "全级" Then '全级
                    HCZ = True
                Else '判断班级是否存在
                    For myC As Integer = 0 To publdatatab.Rows.Count - 1
                        If Trim(publdatatab.Rows(myC)("班别")) = Trim(NEJBOX.Text) + Trim(OBJPB.Items(N).ToString) Then
                            HCZ = True
                            Exit For
                        Else
                            HCZ = False
                        End If
                    Next
                End If

                ' Items with no matching 班别 rows get no score sheet. The row count taken after
                ' my_conndata_qs is passed on to allmy_conndata_qs2.
                If HCZ = True Then '判断年级是否存在
                    tmpDataTable = my_conndata_qs(tmpDataTable, CHECKKIM, Trim(NEJBOX.Text), Trim(OBJPB.Items(N).ToString), False)
                    Dim countsb As Integer = tmpDataTable.Rows.Count
                    '生成数据
                    Dim dtrb As DataTable = allmy_conndata_qs2(tmpDataTable, CHECKKIM, countsb, Trim(OBJPB.Items(N).ToString))

                    Dim sheet2 As ISheet
                    ' Sheet names come from the item text. NPOI throws on a repeated sheet name,
                    ' and that ends in the generic export error.
                    sheet2 = wb.CreateSheet(OBJPB.Items(N).ToString + "成绩")

                    Dim row2 As IRow
                    row2 = sheet2.CreateRow(0)
                    Dim cell2 As ICell
                    cell2 = row2.CreateCell(0)
                    cell2.SetCellType(CellType.STRING)
                    cell2.SetCellValue(NEJBOX.Text + OBJPB.Items(N).ToString + "成绩表")

                    row2 = sheet2.CreateRow(1)
                    Dim columnQ As Integer = 0
                    For Each dc As DataColumn In dtrb.Columns
                        cell2 = row2.CreateCell(columnQ)
                        cell2.SetCellType(CellType.STRING)
                        cell2.SetCellValue(dc.Caption)
                        columnQ = columnQ + 1
                    Next
                    For I = 0 To dtrb.Rows.Count - 1
                        columnQ = 0
                        row2 = sheet2.CreateRow(I + 2)
                        For Each dc As DataColumn In dtrb.Columns
                            cell2 = row2.CreateCell(columnQ)
                            cell2.SetCellType(CellType.STRING)
                            cell2.SetCellValue(dtrb.Rows(I)(dc.Caption).ToString)
                            columnQ = columnQ + 1
                        Next
                    Next
                    ' The note depends on the check boxes. With both ticked it shows a fixed
                    ' score-band legend; with only CheckBox1 it shows the cumulative grade shares,
                    ' and with shares 20, 50, 80, 95 the E band reads the last 5 percent.
                    ' Otherwise it shows just the column label.
                    If CheckBox1.Checked = True Then
                        If CheckBox2.Checked = True Then
                            beizhu = "备注：(级名/班名) A 大(等于)优分；  B 大(等于)良分；  C 大合(等于)分；  D 大差(等于)分；  E 小于差分"
                        Else
                            beizhu = "备注：(级名/班名) A 前" + Str(djfh1) + "%   B 前" + Str(djfh2) + "%  C 前" + Str(djfh3) + "%  D 前" + Str(djfh4) + "%  E 后" + Str((100 - djfh4)) + "%"
                        End If
                    Else
                        beizhu = "备注:(级名/班名)"
                    End If
                    row2 = sheet2.CreateRow(I + 2)
                    cell2 = row2.CreateCell(0)
                    cell2.SetCellType(CellType.STRING)
                    cell2.SetCellValue(beizhu)

                End If

            Next

            '生成分析表
            For N = 0 To OBJPB.Items.Count - 1
                ProgressBar1.Value = 50 + (20 * N) / (OBJPB.Items.Count + 1)
                Dim HCZ As Boolean = False

                ' This uses the same existence test as the score sheets, so an item gets an
                ' analysis sheet exactly when it got a score sheet.
                If Trim(OBJPB.Items(N).ToString) <> "全级" Then '判断班级是否存在
                    For myC As Integer = 0 To publdatatab.Rows.Count - 1
                        If Trim(publdatatab.Rows(myC)("班别")) = Trim(NEJBOX.Text) + Trim(OBJPB.Items(N).ToString) Then
                            HCZ = True
                            Exit For
                        End If
                    Next
                Else
                    HCZ = True
                End If
                If HCZ = True Then
                    '生成全级数据
                    Dim dty As DataTable = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", CHECKKIM)
                    ' connecttodata1 is called on the whole-grade table before the current item's
                    ' table goes through connecttodata. Keep that order when changing this block.
                    connecttodata1(dty, CHECKKIM)
                    Dim dt As DataTable = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), Trim(OBJPB.Items(N).ToString), CHECKKIM)
                    Dim dtra As DataTable = connecttodata(dt, CHECKKIM)


                    Dim sheet3 As ISheet
                    sheet3 = wb.CreateSheet(OBJPB.Items(N).ToString + "分析")

                    Dim row3 As IRow
                    row3 = sheet3.CreateRow(0)
                    Dim cell3 As ICell
                    cell3 = row3.CreateCell(0)
                    cell3.SetCellType(CellType.STRING)
                    cell3.SetCellValue(NEJBOX.Text + OBJPB.Items(N).ToString + "分析表")

                    row3 = sheet3.CreateRow(1)
                    Dim columnQ As Integer = 0
                    For Each dc As DataColumn In dtra.Columns
                        cell3 = row3.CreateCell(columnQ)
                        cell3.SetCellType(CellType.STRING)
                        cell3.SetCellValue(dc.Caption)
                        columnQ = columnQ + 1
                    Next
                    For I = 0 To dtra.Rows.Count - 1
                        columnQ = 0
                        row3 = sheet3.CreateRow(I + 2)
                        For Each dc As DataColumn In dtra.Columns
                            cell3 = row3.CreateCell(columnQ)
                            cell3.SetCellType(CellType.STRING)
                            cell3.SetCellValue(dtra.Rows(I)(dc.Caption).ToString)
                            columnQ = columnQ + 1
                        Next
                    Next
                End If

            Next
            '生成科目分析表

            Dim Xmmfb As Single
            For K As Integer = 0 To CHECKKIM.Rows.Count - 1
                ' Progress moves from 70 toward 95 across the subjects.
                ProgressBar1.Value = 70 + (25 * K) / (CHECKKIM.Rows.Count + 1)

                Dim OBJMC As String = Trim(CHECKKIM.Rows(K)("科目"))
                Dim mf As String = Trim(CHECKKIM.Rows(K)("满分"))

                ' The array is declared with upper bound Count, so it has Count + 1 slots. The
                ' loops only touch indices 0 to Count - 1.
                Dim CPCIA(publdatatab.Columns.Count) As String

                For I = 0 To publdatatab.Columns.Count - 1
                    CPCIA(I) = Trim(publdatatab.Columns(I).ColumnName)
                Next

                Dim BZHCZ As Boolean = False
                ' A ticked subject whose name is not a column of the score table gets no sheet.
                For I = 0 To publdatatab.Columns.Count - 1
                    If CPCIA(I) = OBJMC Then
                        BZHCZ = True
                        Exit For
                    Else
                        BZHCZ = False
                    End If
                Next
                If BZHCZ = True Then '判断科目是否存在
                    If publdatatab.Rows.Count > 0 Then
                        ' newcoun receives the subject name and its full-mark text. The sheet is
                        ' named after the subject, so a subject name equal to an earlier sheet
                        ' name hits NPOI's duplicate-name exception.
                        Dim dtrc As DataTable = newcoun(OBJMC, mf)

                        Dim sheet5 As ISheet
                        sheet5 = wb.CreateSheet(OBJMC)
                        Dim row5 As IRow
                        row5 = sheet5.CreateRow(0)
                        Dim cell5 As ICell
                        cell5 = row5.CreateCell(0)
                        cell5.SetCellType(CellType.STRING)
                        cell5.SetCellValue(NEJBOX.Text + OBJMC + "科成绩分析表")

                        row5 = sheet5.CreateRow(1)
                        Dim columnQ As Integer = 0
                        For Each dc As DataColumn In dtrc.Columns
                            cell5 = row5.CreateCell(columnQ)
                            cell5.SetCellType(CellType.STRING)
                            cell5.SetCellValue(dc.Caption)
                            columnQ = columnQ + 1
                        Next
                        For I = 0 To dtrc.Rows.Count - 1
                            columnQ = 0
                            row5 = sheet5.CreateRow(I + 2)
                            For Each dc As DataColumn In dtrc.Columns
                                cell5 = row5.CreateCell(columnQ)
                                cell5.SetCellType(CellType.STRING)
                                cell5.SetCellValue(dtrc.Rows(I)(dc.Caption).ToString)
                                columnQ = columnQ + 1
                            Next
                        Next

                        row5 = sheet5.CreateRow(I + 2)


                        ' Val turns the full-mark text into a number, or 0 if it is not numeric.
                        Xmmfb = Val(mf)


                        ' Each band line is the full mark times its MFB factor; for example, full
                        ' mark 120 and MF1 0.85 give 102. Str puts a leading space before positive
                        ' numbers, and vbCr starts the second note line inside the same cell.
                        beizhu = "备注：1.优秀" + Str(Xmmfb * MFB1) + "分 良好" + Str(Xmmfb * MFB2) + "分 合格" + Str(Xmmfb * MFB3) + "分 学困" + Str(Xmmfb * MFB4) + "分以下 " + vbCr + "2.综合分=平均分/校平均分*" + Trim(pF1.Text) + " + 合格率/校合格率*" + Trim(pF2.Text) + " + 优秀率/校优秀率*" + Trim(pF3.Text) + " + 校学困率/学困率*" + Trim(pF4.Text)
                        cell5 = row5.CreateCell(0)
                        cell5.SetCellType(CellType.STRING)
                        cell5.SetCellValue(beizhu)
                    End If
                End If
            Next

            ' CHECKKIM is no longer needed once every subject sheet is built.
            CHECKKIM.Dispose()

            Dim UserMemoryStream As MemoryStream = New MemoryStream
            ' The whole workbook is serialized to memory first, so the target file is opened only
            ' once the bytes are ready.
            wb.Write(UserMemoryStream)

            wb = Nothing

            ' FileMode.Create replaces an existing file of the same name.
            Using UserFileStream As New FileStream(UsersSaveFilePath, FileMode.Create, FileAccess.Write) '写入文件
                Dim UserFileContent() As Byte = UserMemoryStream.ToArray()

                UserFileStream.Write(UserFileContent, 0, UserFileContent.Length)
                UserFileStream.Flush()
                UserMemoryStream.Close()
                UserMemoryStream.Dispose()
            End Using

            ProgressBar1.Value = 100
            ProgressBar1.Visible = False
            If MsgBox("成功导出！是否用EXCEL打开", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                ' openexcel receives the path just written.
                Call openexcel(UsersSaveFilePath)
            End If

        Catch ex As Exception
            ' Every failure ends here with the same message and no detail, for example an
            ' unwritable target or a repeated sheet name.
            ProgressBar1.Value = 100
            ProgressBar1.Visible = False
            MsgBox("导出错误")
        End Try

    End Sub

End Class
