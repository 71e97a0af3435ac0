''' <summary>
''' Merges score sheets. One sheet is loaded as the source into DataGridView1, and another sheet, or
''' the empty layout built at load, is the destination in DataGridView2. gosumdata copies the
''' source's subject values into the destination, matching rows by class and name. The subject list
''' comes from SCRFR.KIMSC1 at load and is kept in newkimda, which both the destination layout and
''' the merge use to pick columns. The destination table is edited in place, rebound and can then be
''' exported; closing the form unbinds both grids and shows SCRFR again.
''' </summary>
Public Class SCRFR1
    ''' <summary>
    ''' Subject table whose 科目 column names the score columns; it is replaced by
    ''' SCRFR.KIMSC1.Tables(0) on load.
    ''' </summary>
    Dim newkimda As New DataTable("newkim")
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dertab As DataTable
        dertab = SCRFR.OPEXCELGODATATAB
        ' An empty sheet leaves the current grid contents unchanged.
        If dertab.Rows.Count = 0 Then Exit Sub

        DataGridView1.DataSource = SCRFR.repldatanej(dertab)

    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim dertab As DataTable
        dertab = SCRFR.OPEXCELGODATATAB
        If dertab.Rows.Count = 0 Then Exit Sub
        dertab.Dispose()

        ' Clearing the binding first makes the grid drop its old columns before the new table is
        ' bound.
        DataGridView2.DataSource = Nothing
        DataGridView2.DataSource = SCRFR.repldatanej(dertab)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        If IsNothing(DataGridView2.DataSource) Then
            MsgBox("无数据导出")
        Else
            ' The bound table itself is exported, so any merged or added rows are included.
            Dim dertab As DataTable = DataGridView2.DataSource
            SCRFR.datatabgotoexcel2(dertab, "新成绩数据", "")
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim newddata, imporddata As DataTable

        Try
            If IsNothing(DataGridView1.DataSource) Then
                MsgBox("请打开需导入源数据文件")
                Exit Sub
            End If
            If IsNothing(DataGridView2.DataSource) Then
                MsgBox("请打开目的地数据文件")
                Exit Sub
            End If

            imporddata = DataGridView1.DataSource
            newddata = DataGridView2.DataSource
            If imporddata.Rows.Count = 0 Then
                MsgBox("请打开需导入的数据文件")
                Exit Sub
            End If
            ' gosumdata returns the same destination table it edits. Unbinding and then rebinding
            ' makes the grid show the rows that were added.
            DataGridView2.DataSource = Nothing
            DataGridView2.DataSource = gosumdata(imporddata, newddata)
            MsgBox("成功汇总")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Runs after success or after a caught error, so the progress bar is hidden even when
        ' gosumdata stopped partway.
        ProgressBar1.Visible = False
    End Sub

    Private Sub SCRFR1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        DataGridView2.DataSource = Nothing
        DataGridView1.DataSource = Nothing
        SCRFR.Show()
    End Sub


    Private Sub SCRFR1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim datan As DataTable
        Dim datas1 As DataTable
        datan = SCRFR.KIMSC1.Tables(0)
        datas1 = New DataTable
        ' Destination layout: 姓名 and 班别, then one text column per subject row, in subject-table
        ' order. A repeated subject name would make Columns.Add throw.
        datas1.Columns.Add("姓名", GetType(String))
        datas1.Columns.Add("班别", GetType(String))

        For n = 0 To datan.Rows.Count - 1
            datas1.Columns.Add(Trim(datan.Rows(n)("科目")), GetType(String))
        Next
        DataGridView2.DataSource = datas1

        newkimda = datan
    End Sub
    ''' <summary>
    ''' For each source row, scans GODARE for a row with the same trimmed 班别 and 姓名. On a match,
    ''' each subject that is also a source column and holds a non-null value overwrites the
    ''' destination cell; empty source cells keep the old value. With no match, a new row is added
    ''' with class, name and the same subject copy. Rows added earlier are searched too, so a
    ''' repeated student in INDARE merges into the row added for it.
    ''' </summary>
    Public Function gosumdata(ByVal INDARE As DataTable, ByVal GODARE As DataTable) As DataTable
        Try
            Dim i, j, z, z2 As Integer
            Dim banbie, xingming, banbie1, xingming1 As String
            Dim ziduanm As String
            Dim zhuangtai, zhuangtai2 As Boolean
            Dim datar As DataRow

            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            '=====================
            For i = 0 To INDARE.Rows.Count - 1
                ' Example: with 200 source rows, row 50 sets the bar to 25 percent.
                ProgressBar1.Value = (100 / INDARE.Rows.Count) * i
                banbie = Trim(INDARE.Rows(i)("班别"))
                xingming = Trim(INDARE.Rows(i)("姓名"))
                zhuangtai = False
                If GODARE.Rows.Count > 0 Then
                    j = 0
                    For j = 0 To GODARE.Rows.Count - 1
                        banbie1 = Trim(GODARE.Rows(j)("班别"))
                        xingming1 = Trim(GODARE.Rows(j)("姓名"))

                        zhuangtai2 = False
                        ' A mismatch sets both flags True and the scan goes on; a match clears
                        ' both and stops it. So zhuangtai stays True only when no row matched.
                        If banbie = banbie1 And xingming = xingming1 Then
                            zhuangtai = False
                            For z = 0 To newkimda.Rows.Count - 1
                                ziduanm = Trim(newkimda.Rows(z)("科目"))
                                For z2 = 0 To INDARE.Columns.Count - 1
                                    ' Subjects missing from the source sheet are skipped. A
                                    ' subject missing from GODARE throws to the caller, which
                                    ' shows the error; rows merged before that stay changed.
                                    If ziduanm = Trim(INDARE.Columns(z2).ColumnName) Then
                                        If Not IsDBNull(INDARE.Rows(i)(ziduanm)) Then
                                            GODARE.Rows(j)(ziduanm) = INDARE.Rows(i)(ziduanm)
                                        End If
                                        zhuangtai2 = False
                                        zhuangtai = False

                                        Exit For
                                    End If
                                Next
                            Next
                        Else
                            zhuangtai2 = True
                            zhuangtai = True
                        End If
                        If zhuangtai2 = False Then
                            Exit For
                        End If
                    Next


                Else

                    zhuangtai = True
                End If

                ' Rows with no match in GODARE are added here, as is every row when GODARE starts
                ' empty.
                If zhuangtai = True Then

                    datar = GODARE.Rows.Add()
                    datar("班别") = banbie
                    datar("姓名") = xingming
                    For z = 0 To newkimda.Rows.Count - 1
                        ziduanm = Trim(newkimda.Rows(z)("科目"))
                        For z2 = 0 To INDARE.Columns.Count - 1
                            If ziduanm = Trim(INDARE.Columns(z2).ColumnName) Then
                                If Not IsDBNull(INDARE.Rows(i)(ziduanm)) Then
                                    datar(ziduanm) = INDARE.Rows(i)(ziduanm)
                                End If

                                Exit For
                            End If
                        Next
                    Next
                    zhuangtai = False

                End If
            Next
            ProgressBar1.Value = 100
            ProgressBar1.Visible = False
            Return GODARE
        Catch ex As Exception
            ' Rethrows to Button3_Click, which shows the message. The progress bar is left visible
            ' for the caller to hide.
            Throw
        End Try

        Return GODARE
    End Function
End Class
