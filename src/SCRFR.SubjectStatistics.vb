' Builds a statistics table comparing the whole grade and each numbered class on one list of
' subjects. The form's text boxes supply the number of classes, the mark-band limits, the top and
' bottom share percentage and the composite weights. pbjdatatab supplies the rows for each class.
' Every figure is first stored as a string in the matrix mynewp, with one statistic per row and
' one class per column, and is then copied into the DataTable that is returned. newcoun11 is
' called before anything else. Along the way the band labels and counts are written into the
' shared arrays MYPPPSTRING and MYPPPDATA.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports NPOI
Imports NPOI.HSSF
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.UserModel
Imports NPOI.POIFS.FileSystem


Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' maxscr multiplies the MFB1 to MFB4 factors to give threshold marks. mykim is a
    ''' comma-separated list of subjects whose names are used as column names in each class table.
    ''' The result has a 项目 label column plus one column per class that returned rows.
    ''' </summary>
    Function newcoun(ByVal mykim As String, ByVal maxscr As Integer) As DataTable
        ' Any runtime error jumps to the next statement, for example a name in mykim that is not a
        ' column of datatable2. The affected cell is then left empty instead of the whole table
        ' failing.
        On Error Resume Next

        Dim apc As Integer
        ' newcoun11 runs with the same arguments before any figure below is computed.
        Call newcoun11(mykim, maxscr)

        ' n0, n1, n2 and n11 carry the current class's average, pass rate, excellent rate and
        ' struggling rate into the composite on row 30. They are not reset per class, so a class
        ' with no sitters reuses the previous class's values.
        Dim n1, n2 As Double
        Dim n0 As Double = 0
        n1 = 0
        n2 = 0
        Dim n11 As Double = 0

        Dim i, t As Integer
        Dim mynewp(,) As String
        Dim rsc() As Integer
        Dim m, n As Integer
        Dim j As Integer
        Dim bjstr As String
        Dim mybjcon As String = Trim(NEJBOX.Text)
        bjstr = ""
        Dim bjcoun As Integer = 0
        Dim [myclass]() As String
        Dim dr As DataRow
        Dim datatable2, mytable, mytable1 As DataTable
        mytable = New DataTable
        mytable.Columns.Add("班级")
        ' Candidate labels are "全级" first, then "(1)" to "(N)" with N = Val(PBJBOX.Text). For
        ' example, "3" gives 全级, (1), (2), (3). An empty box gives 0, which leaves only 全级.
        dr = mytable.NewRow
        dr.Item("班级") = "全级"
        mytable.Rows.Add(dr)

        Dim hcsz As Integer = 1

        For m = hcsz To Val(Trim(PBJBOX.Text))
            dr = mytable.NewRow
            dr.Item("班级") = "(" & Trim(Str(m)) & ")"
            mytable.Rows.Add(dr)
        Next

        ' This first pass only counts the labels whose table has rows. bjcoun sizes mynewp and
        ' myclass before they are filled.
        For n = 0 To mytable.Rows.Count - 1
            datatable2 = pbjdatatab(publdatatab, Trim(NEJBOX.Text), mytable.Rows(n).Item("班级"), Trim(mykim))
            If datatable2.Rows.Count <> 0 Then
                bjcoun = bjcoun + 1
                If bjstr = "" Then
                    bjstr = mytable.Rows(n).Item("班级") & ","
                Else
                    bjstr = bjstr & mytable.Rows(n).Item("班级") & ","
                End If
            End If
        Next
        ' Row indexes 0 to 30 are the statistics. Column 0 holds their labels and column m holds
        ' the m-th non-empty class.
        ReDim mynewp(30, bjcoun)

        ReDim [myclass](bjcoun)
        ReDim rsc(bjcoun)
        i = 1
        ' The second pass stores the non-empty labels in myclass(1) to myclass(bjcoun), in mytable
        ' order. Index 0 is left unused so that m lines up with the mynewp column.
        For n = 0 To mytable.Rows.Count - 1
            mytable1 = pbjdatatab(publdatatab, Trim(NEJBOX.Text), mytable.Rows(n).Item("班级"), Trim(mykim))
            If mytable1.Rows.Count <> 0 Then
                [myclass](i) = mytable.Rows(n).Item("班级")
                i = i + 1
            End If

        Next

        For m = 1 To bjcoun
            datatable2 = pbjdatatab(publdatatab, Trim(NEJBOX.Text), [myclass](m), Trim(mykim))

            Dim rs(), rs1(), rs2(), rs4() As Integer
            ReDim rs(kimcoun)
            ReDim rs1(kimcoun)
            ReDim rs2(kimcoun)
            ReDim rs4(kimcoun)

            Dim r0() As Integer
            Dim r00 As String
            ReDim r0(kimcoun)

            ' Each threshold string is split on commas, one field per subject. r0(0) is never
            ' assigned and stays 0, so the first field's length is r0(1) - 1. For example, maxscr
            ' 100 and MFB1 0.9 give "90,", so r0(1) = 3, Mid takes 2 characters and rs(1) = 90. rs
            ' is the excellent mark, rs2 (from MFB3) the good mark and rs4 (from MFB4) the pass
            ' mark.
            r00 = Trim(Str(maxscr * MFB1)) & ","
            i = 1
            For t = 1 To kimcoun
                r0(t) = InStr(i, r00, ",")
                rs(t) = Val(Mid(r00, i, r0(t) - r0(t - 1) - 1))
                i = r0(t) + 1
            Next

            r00 = Trim(Str(maxscr * MFB2)) & ","
            i = 1
            For t = 1 To kimcoun
                r0(t) = InStr(i, r00, ",")
                rs1(t) = Val(Mid(r00, i, r0(t) - r0(t - 1) - 1))
                i = r0(t) + 1
            Next

            r00 = Trim(Str(maxscr * MFB3)) & ","
            i = 1

            For t = 1 To kimcoun
                r0(t) = InStr(i, r00, ",")
                rs2(t) = Val(Mid(r00, i, r0(t) - r0(t - 1) - 1))
                i = r0(t) + 1
            Next

            r00 = Trim(Str(maxscr * MFB4)) & ","
            i = 1
            For t = 1 To kimcoun
                r0(t) = InStr(i, r00, ",")
                rs4(t) = Val(Mid(r00, i, r0(t) - r0(t - 1) - 1))
                i = r0(t) + 1
            Next

            Dim mynewu(,) As Single
            Dim strxm() As String
            ReDim mynewu(22, kimcoun)
            ReDim strxm(kimcoun)

            ' The same split applied to the subject list: "语文,数学," gives r0(1) = 3 and strxm(1) =
            ' "语文", then i = 4, r0(2) = 6 and a length of 6 - 3 - 1 = 2, so strxm(2) = "数学".
            r00 = Trim(mykim) & ","
            i = 1
            For t = 1 To kimcoun
                r0(t) = InStr(i, r00, ",")
                strxm(t) = Mid(r00, i, r0(t) - r0(t - 1) - 1)
                i = r0(t) + 1
            Next

            mynewp(0, 0) = "应考人数"
            ' The expected count is every row returned for the class, including rows with negative
            ' marks.
            mynewp(0, m) = Str(datatable2.Rows.Count)

            mynewp(1, 0) = "实考人数"
            Dim sskr As Integer = 0
            mynewp(2, 0) = "总  分"
            Dim sum0 As Double = 0
            ' A cell counts as sat when Val is at least 0, so negative marks stand for absence. A
            ' blank cell becomes 0 under Val and counts as a sitter scoring zero. The count is per
            ' cell, so with two subjects each student adds two.
            For j = 1 To kimcoun
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum0 = sum0 + Val(datatable2.Rows(i).Item(strxm(j)).ToString)
                        sskr = sskr + 1
                    End If
                Next
            Next
            mynewp(1, m) = Str(sskr)
            mynewp(2, m) = Str(sum0)
            mynewp(3, 0) = "平均分"
            If sskr <> 0 Then
                ' For example, sum0 170 over sskr 2 gives an average of 85.00. The same rounded
                ' value goes into n0 for the composite.
                mynewp(3, m) = Str(Math.Round(sum0 / Val(sskr), 2))
                n0 = Math.Round(sum0 / Val(sskr), 2)
            End If

            mynewp(4, 0) = "标准差"
            Dim sum1 As Single
            For j = 1 To kimcoun
                sum1 = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        ' Deviations are measured from the mean of the sitters, sum0 / sskr. sum1
                        ' restarts for each subject. For example, marks 80 and 90 in two rows give
                        ' 25 + 25 = 50, then 50 / 2 = 25, and the spread is 5.
                        sum1 = sum1 + (Val(datatable2.Rows(i).Item(strxm(j)).ToString) - sum0 / sskr) ^ 2
                    End If
                Next
            Next

            If sskr <> 0 Then
                ' This is the population spread: it divides by sskr, not sskr - 1, and is rounded
                ' to 2 places.
                mynewp(4, m) = Str(Math.Round((sum1 / sskr) ^ 0.5, 2))
            End If

            mynewp(5, 0) = "中位数"
            ' za starts with one slot. The first qualifying mark fills za(0), and each later one
            ' is copied into an array one slot longer and appended at the end. ff restarts at 1
            ' for each subject.
            Dim za(0) As Single
            Dim ff As Integer
            For j = 1 To kimcoun
                ff = 1
                For i = 0 To datatable2.Rows.Count - 1

                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then


                        If ff = 1 Then
                            za(0) = datatable2.Rows(i).Item(strxm(j)).ToString
                        Else
                            Dim za1((za.Length)) As Single
                            Dim k As Integer
                            For k = 0 To za.Length - 1
                                za1(k) = za(k)
                            Next
                            ReDim za(za1.Length - 1)
                            For k = 0 To za.Length - 1
                                za(k) = za1(k)
                            Next

                            za(za1.Length - 1) = datatable2.Rows(i).Item(strxm(j)).ToString

                        End If

                        ff = ff + 1

                    End If
                Next
            Next
            ' The collected marks go to zws. With no sitters, za still has its single slot holding
            ' 0.
            mynewp(5, m) = zws(za)


            mynewp(6, 0) = "最高分"
            Dim aa As Single
            Dim dd As Single
            ' aa keeps the last non-negative mark, so a row with a negative mark repeats the
            ' previous mark and cannot raise dd. dd starts at 0 and is reset per subject, so the
            ' stored value is the last subject's maximum.
            For j = 1 To kimcoun
                aa = 0
                dd = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        aa = Val(datatable2.Rows(i).Item(strxm(j)).ToString)
                    End If
                    If aa >= dd Then
                        dd = aa
                    End If
                Next
            Next
            mynewp(6, m) = Str(Math.Round(dd, 1))

            mynewp(7, 0) = "最低分"
            For j = 1 To kimcoun
                aa = 0
                dd = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        aa = Val(datatable2.Rows(i).Item(strxm(j)).ToString)
                    End If
                    ' dd is seeded from row 0's aa, which is still 0 if row 0 holds a negative
                    ' mark. Later rows lower dd only when aa is no larger.
                    If i = 0 Then
                        dd = aa
                    Else
                        If aa <= dd Then
                            dd = aa
                        End If
                    End If
                Next
            Next
            mynewp(7, m) = Str(Math.Round(dd, 1))

            ' sc1 to sc11 are descending band limits. Row 8 counts marks at or above sc1, rows 9
            ' to 18 count marks from sc(k+1) up to but not including sc(k), and row 19 counts
            ' marks from 0 up to sc11. sum restarts for each subject, like sum1 above.
            mynewp(8, 0) = sc1.Text & "分以上"
            Dim sum As Integer

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc1.Text)) Then

                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(8, m) = Str(sum)
            ' Slots 1 to 12 of MYPPPSTRING and MYPPPDATA get each band's label and count. They are
            ' overwritten for every class, so after the loop they hold the last class's figures.
            MYPPPSTRING(1) = Trim(sc1.Text) & "分以上"
            MYPPPDATA(1) = sum
            mynewp(9, 0) = Trim(sc1.Text) & "--" & Trim(sc2.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' With sc1 = 90 and sc2 = 80, a mark of 85 passes both tests and is counted in
                    ' row 9 under the label "90--80". A mark of exactly 90 goes to row 8 instead.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc2.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc1.Text)) Then

                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(9, m) = Str(sum)
            MYPPPSTRING(2) = Trim(sc1.Text) & "--" & Trim(sc2.Text)
            MYPPPDATA(2) = sum
            mynewp(10, 0) = Trim(sc2.Text) & "--" & Trim(sc3.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc3.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc2.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(10, m) = Str(sum)
            MYPPPSTRING(3) = Trim(sc2.Text) & "--" & Trim(sc3.Text)
            MYPPPDATA(3) = sum
            mynewp(11, 0) = Trim(sc3.Text) & "--" & Trim(sc4.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc4.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc3.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(11, m) = Str(sum)
            MYPPPSTRING(4) = Trim(sc3.Text) & "--" & Trim(sc4.Text)
            MYPPPDATA(4) = sum
            mynewp(12, 0) = Trim(sc4.Text) & "--" & Trim(sc5.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc5.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc4.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(12, m) = Str(sum)
            MYPPPSTRING(5) = Trim(sc4.Text) & "--" & Trim(sc5.Text)
            MYPPPDATA(5) = sum
            mynewp(13, 0) = Trim(sc5.Text) & "--" & Trim(sc6.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc6.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc5.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(13, m) = Str(sum)
            MYPPPSTRING(6) = Trim(sc5.Text) & "--" & Trim(sc6.Text)
            MYPPPDATA(6) = sum
            mynewp(14, 0) = Trim(sc6.Text) & "--" & Trim(sc7.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc7.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc6.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(14, m) = Str(sum)
            MYPPPSTRING(7) = Trim(sc6.Text) & "--" & Trim(sc7.Text)
            MYPPPDATA(7) = sum
            mynewp(15, 0) = Trim(sc7.Text) & "--" & Trim(sc8.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc8.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc7.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(15, m) = Str(sum)
            MYPPPSTRING(8) = Trim(sc7.Text) & "--" & Trim(sc8.Text)
            MYPPPDATA(8) = sum
            mynewp(16, 0) = Trim(sc8.Text) & "--" & Trim(sc9.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc9.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc8.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(16, m) = Str(sum)
            MYPPPSTRING(9) = Trim(sc8.Text) & "--" & Trim(sc9.Text)
            MYPPPDATA(9) = sum
            mynewp(17, 0) = Trim(sc9.Text) & "--" & Trim(sc10.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc10.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc9.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(17, m) = Str(sum)
            MYPPPSTRING(10) = Trim(sc9.Text) & "--" & Trim(sc10.Text)
            MYPPPDATA(10) = sum

            mynewp(18, 0) = Trim(sc10.Text) & "--" & Trim(sc11.Text)

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= Val(Trim(sc11.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc10.Text)) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(18, m) = Str(sum)
            MYPPPSTRING(11) = Trim(sc10.Text) & "--" & Trim(sc11.Text)
            MYPPPDATA(11) = sum
            mynewp(19, 0) = Trim(sc11.Text) & "分以下"

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' Only this lowest band excludes negative marks explicitly. The bands above
                    ' rely on their lower limit being at least 0.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) < Val(Trim(sc11.Text)) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(19, m) = Str(sum)
            MYPPPSTRING(12) = Trim(sc11.Text) & "分以下"
            MYPPPDATA(12) = sum

            mynewp(20, 0) = "及格人数"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' The pass count compares against rs4 with no test for negative marks. An
                    ' absent row is counted only if rs4(j) is itself negative.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs4(j) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(20, m) = Str(sum)

            mynewp(21, 0) = "及格率"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs4(j) Then
                        sum = sum + 1
                    End If
                Next
            Next

            If sskr <> 0 Then
                ' For example, 45 passes out of sskr 50 gives " 90%" after rounding to one
                ' decimal. n1 keeps the number 90 for the composite.
                mynewp(21, m) = Str(Math.Round(sum / sskr * 100, 1)) & "%"
                n1 = Math.Round(sum / sskr * 100, 1)
            End If

            mynewp(22, 0) = "良好人数"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' The good count uses the MFB3-based threshold, and rows 22 and 23 repeat the
                    ' pass-rate pattern with it.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs2(j) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(22, m) = Str(sum)

            mynewp(23, 0) = "良好率"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs2(j) Then
                        sum = sum + 1
                    End If
                Next
            Next
            If sskr <> 0 Then
                mynewp(23, m) = Str(Math.Round(sum / sskr * 100, 1)) & "%"

            End If


            mynewp(24, 0) = "优秀人数"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' The excellent count uses the MFB1-based threshold. Its rate feeds n2.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs(j) Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(24, m) = Str(sum)

            mynewp(25, 0) = "优秀率"


            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= rs(j) Then
                        sum = sum + 1
                    End If
                Next
            Next

            If sskr <> 0 Then
                mynewp(25, m) = Str(Math.Round(sum / sskr * 100, 1)) & "%"
                n2 = Math.Round(sum / sskr * 100, 1)
            End If

            mynewp(26, 0) = "学困人数"

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    ' The struggling count includes sitters below the pass mark and excludes
                    ' negative marks. Its rate feeds n11.
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) < rs4(j) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum = sum + 1
                    End If
                Next
            Next
            mynewp(26, m) = Str(sum)

            mynewp(27, 0) = "学困率"

            For j = 1 To kimcoun
                sum = 0
                For i = 0 To datatable2.Rows.Count - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) < rs4(j) And Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum = sum + 1
                    End If
                Next
            Next

            If sskr <> 0 Then
                mynewp(27, m) = Str(Math.Round(sum / sskr * 100, 1)) & "%"
                n11 = Math.Round(sum / sskr * 100, 1)
            End If

            ' The composite divides ALL_ZXR by n11. A zero struggling rate is therefore replaced
            ' by 1, and a zero ALL_ZXR is also raised to 1.
            If n11 = 0 Then
                n11 = 1
                If ALL_ZXR = 0 Then
                    ALL_ZXR = 1
                End If
            End If


            Dim pfb As Single

            ' YSPFB holds a percentage, for example "30" becomes 0.3.
            pfb = Val(YSPFB.Text) / 100


            mynewp(28, 0) = "前" & Trim(Str(pfb * 100)) & "%平均"

            sum0 = 0
            apc = 0

            ' The share is rounded up only when its fraction exceeds 0.5. For example, 49 sitters
            ' × 0.3 = 14.7 gives 15, and 47 × 0.3 = 14.1 gives 14.
            If sskr * pfb - Int(sskr * pfb) > 0.5 Then
                apc = Int(sskr * pfb) + 1
            Else
                apc = Int(sskr * pfb)
            End If
            For j = 1 To kimcoun
                ' The first apc rows are taken as they come, without any sorting here. The result
                ' is a top group only if datatable2 arrives ordered best first.
                For i = 0 To Int(apc) - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum0 = sum0 + Val(datatable2.Rows(i).Item(strxm(j)).ToString)
                    End If
                Next
            Next
            If apc <> 0 Then
                mynewp(28, m) = Str(Math.Round(sum0 / apc, 2)) & "(" & Str(apc) & "人)"
            End If

            mynewp(29, 0) = "后" & Trim(Str(pfb * 100)) & "%平均"

            sum0 = 0
            apc = 0

            If sskr * pfb - Int(sskr * pfb) > 0.5 Then
                apc = Int(sskr * pfb) + 1
            Else
                apc = Int(sskr * pfb)
            End If
            For j = 1 To kimcoun
                ' The bottom group is the apc rows just before index sskr. For example, sskr 47
                ' and apc 14 read rows 33 to 46, so rows with negative marks are expected after
                ' all sitters.
                For i = sskr - apc To sskr - 1
                    If Val(datatable2.Rows(i).Item(strxm(j)).ToString) >= 0 Then
                        sum0 = sum0 + Val(datatable2.Rows(i).Item(strxm(j)).ToString)
                    End If
                Next
            Next

            If apc <> 0 Then
                mynewp(29, m) = Str(Math.Round(sum0 / apc, 2)) & "(" & Str(apc) & "人)"
            End If


            mynewp(30, 0) = "四项综合分"


            ' Each term is the class figure divided by its ALL_ counterpart and multiplied by a
            ' weight. The struggling term is inverted, so a lower rate scores higher. For example,
            ' n0 80 over ALL_PJF 80 with pF1 40 gives 40. Adding 20 from each of the other three
            ' terms at par gives 100.0.
            mynewp(30, m) = Str(Math.Round(((n0 / ALL_PJF * Val(Trim(pF1.Text))) + (n1 / ALL_HGL * Val(Trim(pF2.Text))) + (n2 / ALL_ISL * Val(Trim(pF3.Text))) + (ALL_ZXR / n11 * Val(Trim(pF4.Text)))), 1))
        Next

        Dim tc0 As DataTable

        Dim dturc As DataRow

        ' Each class column is named with the NEJBOX text followed by the class label. For
        ' example, a label "(2)" is appended to that text.
        tc0 = New DataTable("MYNEW_QS")
        tc0.Columns.Add("项目", Type.GetType("System.String")).Caption = "项目"
        For m = 1 To bjcoun
            tc0.Columns.Add(mybjcon & [myclass](m), Type.GetType("System.String")).Caption = mybjcon & [myclass](m)
        Next
        ' This copies all 31 statistic rows, with column 0 as the labels. If bjcoun is 0 the class
        ' loop never ran, so the rows come out with empty labels.
        For n = 0 To 30
            dturc = tc0.NewRow()
            For m = 0 To bjcoun
                dturc(m) = mynewp(n, m)
            Next
            tc0.Rows.Add(dturc)
        Next

        Return tc0

    End Function
End Class
