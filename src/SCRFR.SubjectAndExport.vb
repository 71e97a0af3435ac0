' Turns an imported score spreadsheet into per-class score tables and writes tables out as Excel
' workbooks. Button2_Click checks that exactly one ticked subject in DataGridView2 exists as a
' column of publdatatab. It then stores that subject in DKKIMNAME, binds DataGridView1 to
' newcoun's result, fills the title (Label9) and footnote (Label11), and enables Button3.
' Button3_Click therefore depends on Button2_Click having run: it exports DataGridView1's table
' with those two labels through datatabgotoexcel2, falling back to an XML file when a failure
' occurs outside that routine. Separately, allpbjdatatabTF builds a per-student score table for a
' whole grade or one class, and both export routines share the same save-dialog, NPOI workbook and
' file-write sequence.
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    '全部年级所有班的各班主科排名
    Public Function allpbjdatatabTF(ByVal soudata As DataTable, ByVal nejstr As String, ByVal pbjstr As String, ByVal kimdata1 As DataTable, ByVal kimdata2 As DataTable) As DataTable
        ' Builds one row per selected student, with scores stored as Single. Blank or absent
        ' scores become -999, and subjects with no matching source column stay DBNull. Column
        ' order is 姓名, 班别, the kimdata1 subjects, four main-subject total/average/rank columns,
        ' the kimdata2 subjects, then four overall total/average/rank columns. The total, average
        ' and rank columns are created but left empty here. Subject names must differ across both
        ' lists and from the fixed column names, because adding a duplicate column name throws.
        Dim datatab As New DataTable()
        Dim tatrow As DataRow
        datatab.Columns.Add("姓名")
        datatab.Columns.Add("班别")


        Dim i1 As Integer
        Dim k1 As Integer

        Dim j1 As Integer
        Dim j2 As Integer

        Dim kim As String

        Dim panduanTF As Boolean

        Dim kim2 As String

        Dim j3 As Integer


        For k1 = 0 To kimdata1.Rows.Count - 1
            datatab.Columns.Add(kimdata1.Rows(k1)("科目"), GetType(System.Single))
        Next
        datatab.Columns.Add("主科总分", GetType(System.Single))
        datatab.Columns.Add("主科均分", GetType(System.Single))

        datatab.Columns.Add("主科级名", GetType(System.Single))
        datatab.Columns.Add("主科班名", GetType(System.Single))

        For k1 = 0 To kimdata2.Rows.Count - 1
            datatab.Columns.Add(kimdata2.Rows(k1)("科目"), GetType(System.Single))
        Next
        datatab.Columns.Add("总分", GetType(System.Single))
        datatab.Columns.Add("均分", GetType(System.Single))

        datatab.Columns.Add("级名", GetType(System.Single))
        datatab.Columns.Add("班名", GetType(System.Single))

        ' "全级" selects every class of the grade by prefix. Any other pbjstr selects one class by
        ' exact name nejstr + pbjstr, e.g. "高一" + "3班" matches only "高一3班".
        If pbjstr = "全级" Then
            For j1 = 0 To soudata.Rows.Count - 1
                ' Prefix test: with nejstr "高一", the class value "高一3班" passes because Mid takes
                ' its first Len("高一") = 2 characters.
                If Mid(soudata.Rows(j1)("班别").ToString, 1, Len(nejstr)) = nejstr Then
                    tatrow = datatab.NewRow
                    tatrow("班别") = soudata.Rows(j1)("班别")
                    tatrow("姓名") = soudata.Rows(j1)("姓名")
                    For j2 = 0 To kimdata1.Rows.Count - 1
                        kim = kimdata1.Rows(j2)("科目")
                        panduanTF = False

                        ' The subject is used only if a source column has that name after
                        ' trimming. Otherwise the cell stays DBNull rather than -999, so a subject
                        ' missing from the sheet stays distinguishable from an absent student.
                        For i1 = 0 To soudata.Columns.Count - 1
                            If Trim(soudata.Columns(i1).ColumnName) = kim Then
                                panduanTF = True
                                Exit For
                            End If
                        Next
                        If panduanTF Then
                            If IsDBNull(soudata.Rows(j1)(kim)) Then
                                tatrow(kim) = -999
                            Else
                                ' -999 marks blank, "缺考" or "缺" entries so they are not confused
                                ' with a real zero. Val reads a leading number and stops at other
                                ' text: "85.5" gives 85.5, "85分" gives 85, and text with no
                                ' leading digits gives 0.
                                If Trim(soudata.Rows(j1)(kim)) = "" Or Trim(soudata.Rows(j1)(kim)) = "缺考" Or Trim(soudata.Rows(j1)(kim)) = "缺" Then
                                    tatrow(kim) = -999
                                Else
                                    tatrow(kim) = Val(soudata.Rows(j1)(kim))
                                End If
                            End If
                        Else
                        End If
                    Next

                    ' Same conversion for the second subject list; these values land after the
                    ' main-subject summary columns.
                    For j3 = 0 To kimdata2.Rows.Count - 1
                        kim2 = kimdata2.Rows(j3)("科目")
                        panduanTF = False

                        For i1 = 0 To soudata.Columns.Count - 1
                            If Trim(soudata.Columns(i1).ColumnName) = kim2 Then
                                panduanTF = True
                                Exit For
                            End If
                        Next
                        If panduanTF Then
                            If IsDBNull(soudata.Rows(j1)(kim2)) Then
                                tatrow(kim2) = -999
                            Else
                                If Trim(soudata.Rows(j1)(kim2)) = "" Or Trim(soudata.Rows(j1)(kim2)) = "缺考" Or Trim(soudata.Rows(j1)(kim2)) = "缺" Then
                                    tatrow(kim2) = -999
                                Else
                                    tatrow(kim2) = Val(soudata.Rows(j1)(kim2))
                                End If
                            End If
                        Else
                        End If
                    Next

                    datatab.Rows.Add(tatrow)
                End If
            Next
        Else

            ' The single-class branch repeats the conversion above with only the row filter
            ' changed, so any change to score parsing has to be made in all four subject loops.
            For j1 = 0 To soudata.Rows.Count - 1
                If soudata.Rows(j1)("班别").ToString = nejstr + pbjstr Then
                    tatrow = datatab.NewRow
                    tatrow("班别") = soudata.Rows(j1)("班别")
                    tatrow("姓名") = soudata.Rows(j1)("姓名")

                    For j2 = 0 To kimdata1.Rows.Count - 1
                        kim = kimdata1.Rows(j2)("科目")
                        panduanTF = False

                        For i1 = 0 To soudata.Columns.Count - 1
                            If Trim(soudata.Columns(i1).ColumnName) = kim Then
                                panduanTF = True
                                Exit For
                            End If
                        Next
                        If panduanTF Then
                            If IsDBNull(soudata.Rows(j1)(kim)) Then
                                tatrow(kim) = -999
                            Else
                                If Trim(soudata.Rows(j1)(kim)) = "" Or Trim(soudata.Rows(j1)(kim)) = "缺考" Or Trim(soudata.Rows(j1)(kim)) = "缺" Then
                                    tatrow(kim) = -999
                                Else
                                    tatrow(kim) = Val(soudata.Rows(j1)(kim))
                                End If
                            End If
                        Else
                        End If
                    Next


                    For j3 = 0 To kimdata2.Rows.Count - 1
                        kim2 = kimdata2.Rows(j3)("科目")
                        panduanTF = False

                        For i1 = 0 To soudata.Columns.Count - 1
                            If Trim(soudata.Columns(i1).ColumnName) = kim2 Then
                                panduanTF = True
                                Exit For
                            End If
                        Next
                        If panduanTF Then
                            If IsDBNull(soudata.Rows(j1)(kim2)) Then
                                tatrow(kim2) = -999
                            Else
                                If Trim(soudata.Rows(j1)(kim2)) = "" Or Trim(soudata.Rows(j1)(kim2)) = "缺考" Or Trim(soudata.Rows(j1)(kim2)) = "缺" Then
                                    tatrow(kim2) = -999
                                Else
                                    tatrow(kim2) = Val(soudata.Rows(j1)(kim2))
                                End If
                            End If
                        Else
                        End If
                    Next


                    datatab.Rows.Add(tatrow)
                End If
            Next
        End If
        ' Rows keep the source order; nothing is sorted or ranked here.
        Return datatab
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' These four ratios are later multiplied by the subject's full mark to give the excellent,
        ' good, pass and struggling thresholds. Val turns non-numeric text into 0.
        MFB1 = Val(MF1.Text)
        MFB2 = Val(MF2.Text)
        MFB3 = Val(MF3.Text)
        MFB4 = Val(MF4.Text)

        Dim kimdatatab As DataTable

        ' publdatatab holds the imported spreadsheet; with no rows there is nothing to check the
        ' subject against.
        If publdatatab.Rows.Count = 0 Then
            MsgBox("请打开EXCEL原成绩数据")
            Exit Sub
        End If

        ' Collects ticked subjects from DataGridView2. Column 0 is the tick box, column 1 the
        ' subject name (DBNull becomes ""), and column 2 the full mark (DBNull becomes "100").
        kimdatatab = New DataTable("CHECKKIM")
        kimdatatab.Columns.Add("科目")
        kimdatatab.Columns.Add("满分")

        Dim j1 As Integer

        Dim TATROW As DataRow
        '------取出要统计的科目------


        For j1 = 0 To DataGridView2.Rows.Count - 1
            If DataGridView2.Rows(j1).Cells(0).Value = True Then
                TATROW = kimdatatab.Rows.Add
                If IsDBNull(DataGridView2.Rows(j1).Cells(1).Value) Then
                    TATROW("科目") = ""
                Else
                    TATROW("科目") = Trim(DataGridView2.Rows(j1).Cells(1).Value)
                End If

                If IsDBNull(DataGridView2.Rows(j1).Cells(2).Value) Then
                    TATROW("满分") = "100"
                Else
                    TATROW("满分") = Trim(DataGridView2.Rows(j1).Cells(2).Value)
                End If

            End If
        Next

        ' Exactly one subject is accepted because DKKIMNAME, the labels and the newcoun call each
        ' handle a single subject.
        If kimdatatab.Rows.Count = 0 Then
            MsgBox("请选择统计成绩科目")
            Exit Sub
        ElseIf kimdatatab.Rows.Count > 1 Then
            MsgBox("请选择 1 科统计成绩科目")
            Exit Sub

        End If
        Dim TF1 As Boolean
        If Trim(kimdatatab.Rows(0)("科目")) = "" Then
            MsgBox("科目是空白")
            Exit Sub
        End If
        '------判断表格中是否有科目所在的列------
        Dim exceltabname(publdatatab.Columns.Count) As String
        ' Column names are compared after trimming, so stray spaces in the spreadsheet header do
        ' not hide a subject column.
        For j1 = 0 To publdatatab.Columns.Count - 1
            exceltabname(j1) = Trim(publdatatab.Columns(j1).ColumnName)
        Next

        TF1 = False

        For j1 = 0 To publdatatab.Columns.Count - 1
            If exceltabname(j1) = Trim(kimdatatab.Rows(0)("科目")) Then
                TF1 = True
                Exit For
            Else
                TF1 = False
            End If
        Next

        If TF1 = False Then
            MsgBox("电子表格中没有 " & Trim(kimdatatab.Rows(0)("科目")) & " 列")
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ProgressBar1.Value = 50
        '------取出科目数据到TEMPDATA------
        Dim TODKMF As Single
        If publdatatab.Rows.Count > 0 Then

            ' DKKIMNAME is kept on the form for the export title and the XML fallback file name,
            ' so Button3 relies on this assignment having happened.
            DKKIMNAME = Trim(kimdatatab.Rows(0)("科目"))
            TODKMF = Val(Trim(kimdatatab.Rows(0)("满分")))

            ' newcoun receives the subject name and the full-mark text. Its result becomes
            ' DataGridView1's source, which is what Button3 exports.
            DataGridView1.DataSource = newcoun(Trim(kimdatatab.Rows(0)("科目")), Trim(kimdatatab.Rows(0)("满分")))

            Label9.Text = NEJBOX.Text + Trim(kimdatatab.Rows(0)("科目")) + "科各班成绩统计表"

            ' Thresholds are full mark times ratio, e.g. a full mark of 150 with a ratio of 0.9
            ' gives 135. Str puts a leading space before non-negative numbers. The second note
            ' spells out the composite-score weights read from pF1 to pF4.
            Label11.Text = "备注：1." & "优秀" & Str(TODKMF * MFB1) & "分 " & "良好" & Str(TODKMF * MFB2) & "分 " & "合格" & Str(TODKMF * MFB3) & "分 " & "学困" & Str(TODKMF * MFB4) & "分以下" & " " & vbCr & "2.综合分=平均分/校平均分*" & Trim(pF1.Text) & " + 合格率/校合格率*" & Trim(pF2.Text) & " + 优秀率/校优秀率*" & Trim(pF3.Text) & " + 校学困率/学困率*" & Trim(pF4.Text)

            ' Export is enabled only once a table has been bound.
            Button3.Enabled = True
        Else
            MsgBox("请打开Excel格式文件的原成绩表")
        End If


        ProgressBar1.Value = 100
        ProgressBar1.Visible = False

    End Sub

    '导出数据到EXCEL XML格式文件
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dabzjd As DataTable

        Try
            ' The DataSource Object is converted to DataTable here. datatabgotoexcel2 catches its
            ' own errors, so the Catch below runs only for failures raised outside it, such as
            ' this conversion.
            dabzjd = DataGridView1.DataSource
            ' Label9's title serves as both the suggested file name and the sheet name, and
            ' Label11's notes become the footer row.
            datatabgotoexcel2(dabzjd, Label9.Text, Label11.Text)
        Catch ex As Exception
            If MsgBox("是否用EXCEL打开,若是后再选<作为XML表>项,最后另保存XLS保存", vbYesNo) = vbYes Then


                Dim PATH As String
                Dim outexceldt As DataTable
                ' The fallback file is written beside the executable, named from NEJBOX, DKKIMNAME
                ' and a fixed suffix.
                PATH = Application.StartupPath + "\" + NEJBOX.Text + DKKIMNAME + "科各班成绩统计表" + ".xml"

                outexceldt = DataGridView1.DataSource
                outexceldt.WriteXml(PATH, True)
                openexcel(PATH)
            End If
        End Try

    End Sub

    '导出数据到EXCEL XLS格式文件
    Public Sub datatabgotoexcel(ByVal outdatatab As DataTable, ByVal excelfile As String, ByVal PZQSTR As String)

        ' Writes a title row at row 0, column captions at row 1, the table's rows from row 2, and
        ' PZQSTR in the row after them. Every cell is written as text, so numbers arrive in Excel
        ' as strings. Any exception is shown in a message box and ends the export.
        Try

            Dim hssfworkbook As NPOI.SS.UserModel.IWorkbook
            Dim jdt As Integer

            Dim Icell As NPOI.SS.UserModel.ICell
            Dim ct1 As NPOI.SS.UserModel.ICell
            Dim row As NPOI.SS.UserModel.IRow

            Dim saveFileDialog1 As System.Windows.Forms.SaveFileDialog
            Dim sheet1 As NPOI.SS.UserModel.ISheet
            Dim cell As NPOI.SS.UserModel.ICell

            ' ''''--------写多行开始
            Dim xcell As NPOI.SS.UserModel.ICell

            Dim datacolumna As System.Data.DataColumn
            Dim jdt2 As Integer

            saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
            saveFileDialog1.Filter = "97-2003Excel(*.xls)|*.xls|2007Excel(*.xlsx)|*.xlsx"
            saveFileDialog1.FileName = excelfile

            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            hssfworkbook = Nothing

            ' FilterIndex is 1-based. The first filter entry yields an .xls HSSF workbook and any
            ' other an .xlsx XSSF workbook, whatever extension the user typed.
            If saveFileDialog1.FilterIndex = 1 Then
                hssfworkbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Else
                hssfworkbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
            End If

            ' The passed name is used both as the sheet name and as the suggested file name.
            sheet1 = hssfworkbook.CreateSheet(excelfile)
            row = sheet1.CreateRow(0)

            Icell = row.CreateCell(0)
            Icell.SetCellType(NPOI.SS.UserModel.CellType.STRING)
            ' The title comes from form state (NEJBOX and DKKIMNAME), not from the parameters.
            Icell.SetCellValue(NEJBOX.Text + DKKIMNAME + "科成绩分析表")

            row = sheet1.CreateRow(1)

            jdt2 = 0
            For Each datacolumna In outdatatab.Columns

                ct1 = row.CreateCell(jdt2)
                ct1.SetCellType(NPOI.SS.UserModel.CellType.STRING)
                ct1.SetCellValue(datacolumna.Caption)

                jdt2 = jdt2 + 1

            Next
            For jdt = 0 To outdatatab.Rows.Count - 1
                jdt2 = 0
                row = sheet1.CreateRow(jdt + 2)
                For Each datacolumna In outdatatab.Columns

                    xcell = row.CreateCell(jdt2)
                    xcell.SetCellType(NPOI.SS.UserModel.CellType.STRING)

                    ' Cells are looked up by Caption, which equals ColumnName unless a caption was
                    ' set separately.
                    xcell.SetCellValue(outdatatab.Rows(jdt)(datacolumna.Caption).ToString)

                    jdt2 = jdt2 + 1

                Next
            Next

            ' After the loop jdt equals Rows.Count, so the footer lands right after the data: 3
            ' data rows occupy rows 2 to 4 and the footer goes in row 5. With no rows, the footer
            ' is row 2.
            row = sheet1.CreateRow(jdt + 2)

            cell = row.CreateCell(0)
            cell.SetCellType(NPOI.SS.UserModel.CellType.STRING)
            cell.SetCellValue(PZQSTR)


            ' The workbook is serialized to memory first, then copied to disk in one write.
            ' FileMode.Create replaces any existing file of that name.
            Dim file As System.IO.MemoryStream = New System.IO.MemoryStream()

            hssfworkbook.Write(file)
            hssfworkbook = Nothing

            ' The file is closed before it is offered to Excel.
            Using fs As System.IO.FileStream = New System.IO.FileStream(saveFileDialog1.FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)

                Dim data As Byte() = file.ToArray()
                fs.Write(data, 0, data.Length)
                fs.Flush()
            End Using
            file.Close()
            file.Dispose()


            ' The file stream is already closed at this point, so Excel can open the finished
            ' file.
            If MsgBox("成功导出！是否用EXCEL打开", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                openexcel(saveFileDialog1.FileName)
            End If
            saveFileDialog1.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
    End Sub

    '导出数据到EXCEL XLS格式文件-------不写首行
    Public Sub datatabgotoexcel2(ByVal outdatatab As DataTable, ByVal excelfile As String, ByVal PZQSTR As String)

        ' Same export as datatabgotoexcel but without the title row: captions go in row 0, data
        ' starts at row 1, and PZQSTR goes in row Rows.Count + 1.
        Try

            Dim hssfworkbook As NPOI.SS.UserModel.IWorkbook
            Dim jdt As Integer


            Dim ct1 As NPOI.SS.UserModel.ICell
            Dim row As NPOI.SS.UserModel.IRow

            Dim saveFileDialog1 As System.Windows.Forms.SaveFileDialog
            Dim sheet1 As NPOI.SS.UserModel.ISheet
            Dim cell As NPOI.SS.UserModel.ICell

            ' ''''--------写多行开始
            Dim xcell As NPOI.SS.UserModel.ICell

            Dim datacolumna As System.Data.DataColumn
            Dim jdt2 As Integer


            saveFileDialog1 = New SaveFileDialog()
            saveFileDialog1.Filter = "97-2003Excel(*.xls)|*.xls|2007Excel(*.xlsx)|*.xlsx"
            saveFileDialog1.FileName = excelfile

            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            hssfworkbook = Nothing

            ' As in datatabgotoexcel, the first filter entry gives HSSF (.xls) and any other gives
            ' XSSF (.xlsx).
            If saveFileDialog1.FilterIndex = 1 Then
                hssfworkbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Else
                hssfworkbook = New NPOI.XSSF.UserModel.XSSFWorkbook()
            End If

            sheet1 = hssfworkbook.CreateSheet(excelfile)
            row = sheet1.CreateRow(0)
            row = sheet1.CreateRow(0)

            jdt2 = 0
            For Each datacolumna In outdatatab.Columns

                ct1 = row.CreateCell(jdt2)
                ct1.SetCellType(NPOI.SS.UserModel.CellType.STRING)
                ct1.SetCellValue(datacolumna.Caption)

                jdt2 = jdt2 + 1

            Next
            For jdt = 0 To outdatatab.Rows.Count - 1
                jdt2 = 0
                row = sheet1.CreateRow(jdt + 1)
                For Each datacolumna In outdatatab.Columns

                    xcell = row.CreateCell(jdt2)
                    xcell.SetCellType(NPOI.SS.UserModel.CellType.STRING)

                    xcell.SetCellValue(outdatatab.Rows(jdt)(datacolumna.Caption).ToString)

                    jdt2 = jdt2 + 1

                Next
            Next

            ' For example, 3 data rows fill rows 1 to 3 and the footer goes in row 4. An empty
            ' table puts the footer in row 1.
            row = sheet1.CreateRow(jdt + 1)

            cell = row.CreateCell(0)
            cell.SetCellType(NPOI.SS.UserModel.CellType.STRING)
            cell.SetCellValue(PZQSTR)


            ' The workbook goes to memory, then its bytes replace the chosen file through
            ' FileMode.Create.
            Dim file As System.IO.MemoryStream = New System.IO.MemoryStream()

            hssfworkbook.Write(file)
            hssfworkbook = Nothing

            ' The file is closed before it is offered to Excel.
            Using fs As System.IO.FileStream = New System.IO.FileStream(saveFileDialog1.FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)

                Dim data As Byte() = file.ToArray()
                fs.Write(data, 0, data.Length)
                fs.Flush()
            End Using
            file.Close()
            file.Dispose()


            If MsgBox("成功导出！是否用EXCEL打开", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                openexcel(saveFileDialog1.FileName)
            End If
            saveFileDialog1.Dispose()


        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' CheckBox4 alone decides which of the two export routines runs.
        If CheckBox4.Checked Then
            allgoexcel()
        Else
            checkgoexcel()
        End If

    End Sub

End Class
