' Builds a summary table of exam statistics from a score table, with a label column "项目", one
' string column per subject listed in KIMDATA, and one row per statistic. Each row is filled by
' scanning every student row for each subject and skipping entries that are DBNull, blank, "缺考" or
' "缺". The count of the remaining non-negative scores, mypflcount, is the divisor for the mean,
' the deviation and every rate. Score bands come from the sc1–sc11 text boxes, grade thresholds
' are the full score times MFB1–MFB4, and the top/bottom share comes from YSPFB. Band labels and
' counts are also written to the shared MYPPPSTRING and MYPPPDATA arrays, and a final composite
' row combines stored rates with the BALL_ arrays and the pF1–pF4 weights.
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.HPSF
Imports NPOI.POIFS.FileSystem
Imports NPOI.SS.Util
Imports NPOI.HSSF.Util
Imports NPOI.SS
Imports System.Management

Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' my_dataset holds one row per student and must have a column named after each KIMDATA "科目"
    ''' value. KIMDATA supplies the subject name ("科目") and full score ("满分") per row. Rows are
    ''' appended in a fixed order, and several later rows reuse arrays filled by earlier ones:
    ''' myflpj, mypflfc, mypflxl, mypflhgl and mypflcount.
    ''' </summary>
    Function connecttodata(ByVal my_dataset As DataTable, ByVal KIMDATA As DataTable) As DataTable

        ' This renames the caller's table, not a copy.
        my_dataset.TableName = "ALLFPDATA"

        ' Any runtime error is ignored and execution carries on with the next statement, so one
        ' bad cell or a missing column does not abort the whole summary.
        On Error Resume Next


        ' These per-subject arrays are filled further down and read by the composite row. myflpj
        ' holds the mean, mypflfc the rate at the MFB3 threshold, mypflxl the rate at the MFB1
        ' threshold, and mypflhgl the rate below the MFB4 threshold. mypflcount holds the count of
        ' valid scores.
        Dim mypflxl(KIMDATA.Rows.Count - 1) As Single
        Dim mypflfc(KIMDATA.Rows.Count - 1) As Single
        Dim mypflhgl(KIMDATA.Rows.Count - 1) As Single
        Dim myflpj(KIMDATA.Rows.Count - 1) As Single
        Dim mypflcount(KIMDATA.Rows.Count - 1) As Integer

        Dim i As Integer


        ' The four threshold arrays are Integer, so a fractional product is rounded on assignment.
        ' For example, a product of 127.5 is stored as 128. Comparisons against these arrays
        ' therefore use whole-number cut-offs.
        Dim mypflxlg(KIMDATA.Rows.Count - 1) As Integer
        For i = 0 To KIMDATA.Rows.Count - 1
            mypflxlg(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB1

        Next i
        Dim mypflfcg(KIMDATA.Rows.Count - 1) As Integer

        For i = 0 To KIMDATA.Rows.Count - 1
            mypflfcg(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB2

        Next i
        Dim mypflhglg(KIMDATA.Rows.Count - 1) As Integer

        For i = 0 To KIMDATA.Rows.Count - 1
            mypflhglg(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB3

        Next i
        Dim mypflistlg(KIMDATA.Rows.Count - 1) As Integer

        For i = 0 To KIMDATA.Rows.Count - 1
            mypflistlg(i) = Val(KIMDATA.Rows(i).Item("满分")) * MFB4

        Next i


        ' Only the first index row (1) of these matrices is used below. ALLPFDATA holds
        ' per-subject sums, BALLPFXS the top-group sums and ALLPFXS the bottom-group sums.
        Dim ALLPFDATA(23, KIMDATA.Rows.Count - 1) As Single
        Dim ALLPFXS(23, KIMDATA.Rows.Count - 1) As Single
        Dim BALLPFXS(23, KIMDATA.Rows.Count - 1) As Single

        ' MYAHC keeps the subject names in KIMDATA order, so index i addresses the same subject in
        ' every per-subject array and is also the column name in both tables.
        Dim MYQS_TEXT As New DataTable("MYQS_TEXT")
        MYQS_TEXT.Columns.Add("项目", Type.GetType("System.String")).Caption = "项目"
        Dim KMNA As String
        Dim MYAHC(KIMDATA.Rows.Count - 1) As String
        For i = 0 To KIMDATA.Rows.Count - 1
            KMNA = KIMDATA.Rows(i).Item("科目")
            MYQS_TEXT.Columns.Add(KMNA, Type.GetType("System.String")).Caption = KMNA
            MYAHC(i) = KMNA
        Next i
        Dim dr As DataRow
        dr = MYQS_TEXT.NewRow
        dr("项目") = "应考人数"
        For i = 0 To KIMDATA.Rows.Count - 1 '科目计数
            ' Every subject gets the total row count of my_dataset, including absent and blank
            ' entries.
            dr(MYAHC(i)) = Trim(Str(my_dataset.Rows.Count))
        Next
        MYQS_TEXT.Rows.Add(dr)


        Dim dr1 As DataRow
        dr1 = MYQS_TEXT.NewRow
        dr1("项目") = "实考人数"

        ' A score is valid only if it is not DBNull, not blank after Trim, not "缺考" or "缺", and
        ' compares as >= 0. Every later loop repeats this same skip test, so all statistics share
        ' one definition of a valid entry.
        For i = 0 To KIMDATA.Rows.Count - 1
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP
                End If
                ' The comparison is late-bound on the cell object, so a numeric string such as
                ' "85" is compared as a number.
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then

                    mypflcount(i) = mypflcount(i) + 1
                End If
TTOP:
            Next j
            ' Str leaves a leading space for non-negative numbers. These cells therefore read like
            ' " 38", unlike the trimmed counts in the first row.
            dr1(MYAHC(i)) = Str(mypflcount(i))
        Next i


        MYQS_TEXT.Rows.Add(dr1)

        Dim DR2 As DataRow = MYQS_TEXT.NewRow
        DR2("项目") = "总  分"
        For i = 0 To KIMDATA.Rows.Count - 1

            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP2
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP2
                End If
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then
                    ' Val reads the leading numeric part of the cell text. The running sum per
                    ' subject is kept in ALLPFDATA(1, i) because the deviation row needs it again.
                    ALLPFDATA(1, i) = ALLPFDATA(1, i) + Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString)


                End If
TTOP2:
            Next j

            DR2(MYAHC(i)) = Str(ALLPFDATA(1, i))
        Next i

        MYQS_TEXT.Rows.Add(DR2)


        Dim DR8 As DataRow = MYQS_TEXT.NewRow
        DR8("项目") = "平均分"
        ' When no valid score exists, the cell stays DBNull instead of dividing by zero. The mean
        ' is rounded to 2 decimals and also stored in myflpj for the composite row.
        For i = 0 To KIMDATA.Rows.Count - 1
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR8(MYAHC(i)) = Str(Math.Round(ALLPFDATA(1, i) / mypflcount(i), 2))
                    myflpj(i) = Math.Round(ALLPFDATA(1, i) / mypflcount(i), 2)
                End If
            End If

        Next i
        MYQS_TEXT.Rows.Add(DR8)

        Dim dr9 As DataRow = MYQS_TEXT.NewRow
        dr9("项目") = "标准差"
        For i = 0 To KIMDATA.Rows.Count - 1
            Dim BZC As Single = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP3
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP3
                End If
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then
                    ' This is a population deviation: squared distances from the sum/count mean,
                    ' divided below by the count, not count−1. For scores 70, 80 and 90 it gives
                    ' sqrt(200/3) ≈ 8.16.
                    BZC += (Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) - ALLPFDATA(1, i) / mypflcount(i)) ^ 2

                End If
TTOP3:
            Next j
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    dr9(MYAHC(i)) = Str(Math.Round(Math.Sqrt(BZC / mypflcount(i)), 2))

                End If
            End If
        Next i
        MYQS_TEXT.Rows.Add(dr9)
        Dim DR_ZWS As DataRow = MYQS_TEXT.NewRow


        DR_ZWS("项目") = "中位数"
        ' The valid scores of each subject are gathered into MYZWSDATA and passed to zws. When
        ' there are no valid scores, the cell stays DBNull.
        For i = 0 To KIMDATA.Rows.Count - 1
            Dim MYZWSDATA() As Single
            ' The array starts with one slot, so the first valid score (MMMZWS = 1) goes into
            ' index 0 without resizing.
            ReDim MYZWSDATA(0)
            Dim MMMZWS As Integer = 1
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP4
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP4
                End If
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then
                    If MMMZWS = 1 Then
                        MYZWSDATA(0) = my_dataset.Rows(j).Item(MYAHC(i)).ToString
                    Else
                        ' The array grows by one for each later score. The old values are copied
                        ' into a one-larger temp array, MYZWSDATA is ReDimmed without Preserve,
                        ' which clears it, and the values are copied back before the new score is
                        ' written to the last index. With 2 stored scores, MYLLL = 2, both arrays
                        ' get 3 slots and the new score lands at index 2.
                        Dim MYLLL As Integer = MYZWSDATA.Length
                        Dim MYZWSDATA1() As Single
                        ReDim MYZWSDATA1(MYLLL)
                        Dim ggg As Integer
                        For ggg = 0 To MYZWSDATA.Length - 1
                            MYZWSDATA1(ggg) = MYZWSDATA(ggg)
                        Next ggg
                        ReDim MYZWSDATA(MYLLL)
                        Dim ggg1 As Integer
                        For ggg1 = 0 To MYZWSDATA.Length - 1
                            MYZWSDATA(ggg1) = MYZWSDATA1(ggg1)
                        Next ggg1
                        MYZWSDATA(MYLLL) = my_dataset.Rows(j).Item(MYAHC(i)).ToString


                    End If

                    MMMZWS += 1

                End If
TTOP4:
            Next j
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR_ZWS(MYAHC(i)) = zws(MYZWSDATA)


                End If
            End If

        Next i
        MYQS_TEXT.Rows.Add(DR_ZWS)

        Dim DR3 As DataRow = MYQS_TEXT.NewRow

        DR3("项目") = "最高分"
        ' ZFDATA keeps the last valid score and BZFDATA the running maximum, both starting at 0.
        ' The check after the label also runs for skipped rows, but it only re-tests the previous
        ' score. A subject with no valid scores shows 0.
        For i = 0 To KIMDATA.Rows.Count - 1
            Dim ZFDATA As Single = 0
            Dim BZFDATA As Single = 0
            For j = 0 To my_dataset.Rows.Count - 1

                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP5
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP5
                End If
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then
                    ZFDATA = Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString)
                End If
TTOP5:
                If ZFDATA >= BZFDATA Then BZFDATA = ZFDATA
            Next j
            DR3(MYAHC(i)) = Str(Math.Round(BZFDATA, 1))

        Next i

        MYQS_TEXT.Rows.Add(DR3)

        Dim DR4 As DataRow = MYQS_TEXT.NewRow

        DR4("项目") = "最低分"
        ' ZDFCOUNT makes the first valid score seed the minimum. Before that, the 0 defaults keep
        ' BZFDATA at 0. Afterwards, smaller scores replace it. A subject with no valid scores
        ' shows 0.
        For i = 0 To KIMDATA.Rows.Count - 1
            Dim ZFDATA As Single = 0
            Dim BZFDATA As Single = 0
            Dim ZDFCOUNT As Integer = 0
            For j = 0 To my_dataset.Rows.Count - 1

                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP6
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP6
                End If
                If my_dataset.Rows(j).Item(MYAHC(i)) >= 0 Then
                    ZFDATA = Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString)
                    ZDFCOUNT += 1
                End If
TTOP6:
                ' While ZDFCOUNT is still 1, skipped rows re-assign the same first score, which
                ' leaves the minimum unchanged.
                If ZDFCOUNT = 1 Then
                    BZFDATA = ZFDATA
                Else
                    If ZFDATA <= BZFDATA Then BZFDATA = ZFDATA
                End If

            Next j
            DR4(MYAHC(i)) = Str(Math.Round(BZFDATA, 1))

        Next i

        MYQS_TEXT.Rows.Add(DR4)


        Dim COUNTNUM As Integer

        Dim DR5 As DataRow = MYQS_TEXT.NewRow

        ' The band rows assume sc1 > sc2 > … > sc11. The top band counts scores >= sc1. Each
        ' middle band counts scores from the lower box (inclusive) up to the upper box
        ' (exclusive). The last band counts 0 up to below sc11. For example, with sc1 = 90 and sc2
        ' = 80, a 90 counts in the top band and an 89.5 counts in "90--80".
        DR5("项目") = Trim(sc1.Text) & "分以上"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP7
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP7
                End If
                ' This band has no >= 0 check. Only the Val comparison against the text box
                ' decides the count.
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc1.Text)) Then
                    COUNTNUM += 1
                End If
TTOP7:
            Next j
            DR5(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR5)


        ' COUNTNUM is reset for each subject, so after the loop it holds the count of the last
        ' subject in KIMDATA only. That value, with the band label, goes to the shared arrays at
        ' indices 1–12.
        MYPPPSTRING(1) = ">=" & Trim(sc1.Text)
        MYPPPDATA(1) = COUNTNUM

        Dim DR6 As DataRow = MYQS_TEXT.NewRow

        DR6("项目") = Trim(sc1.Text) & "--" & Trim(sc2.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP14
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP14
                End If
                ' The lower bound is inclusive and the upper bound exclusive, so a score on a
                ' boundary falls only into the higher band.
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc2.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc1.Text)) Then
                    COUNTNUM += 1
                End If
TTOP14:
            Next j
            DR6(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR6)


        MYPPPSTRING(2) = Trim(sc1.Text) & "--" & Trim(sc2.Text)
        MYPPPDATA(2) = COUNTNUM

        Dim DR7 As DataRow = MYQS_TEXT.NewRow

        DR7("项目") = Trim(sc2.Text) & "--" & Trim(sc3.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP15
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP15
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc3.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc2.Text)) Then
                    COUNTNUM += 1
                End If
TTOP15:
            Next j
            DR7(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR7)


        MYPPPSTRING(3) = Trim(sc2.Text) & "--" & Trim(sc3.Text)
        MYPPPDATA(3) = COUNTNUM


        Dim DR10 As DataRow = MYQS_TEXT.NewRow

        DR10("项目") = Trim(sc3.Text) & "--" & Trim(sc4.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP16
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP16
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc4.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc3.Text)) Then
                    COUNTNUM += 1
                End If
TTOP16:
            Next j
            DR10(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR10)


        MYPPPSTRING(4) = Trim(sc3.Text) & "--" & Trim(sc4.Text)
        MYPPPDATA(4) = COUNTNUM

        Dim DR11 As DataRow = MYQS_TEXT.NewRow

        DR11("项目") = Trim(sc4.Text) & "--" & Trim(sc5.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP17
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP17
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc5.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc4.Text)) Then
                    COUNTNUM += 1
                End If
TTOP17:
            Next j
            DR11(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR11)


        MYPPPSTRING(5) = Trim(sc4.Text) & "--" & Trim(sc5.Text)
        MYPPPDATA(5) = COUNTNUM

        Dim DR12 As DataRow = MYQS_TEXT.NewRow

        DR12("项目") = Trim(sc5.Text) & "--" & Trim(sc6.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP18
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP18
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc6.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc5.Text)) Then
                    COUNTNUM += 1
                End If
TTOP18:
            Next j
            DR12(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR12)


        MYPPPSTRING(6) = Trim(sc5.Text) & "--" & Trim(sc6.Text)
        MYPPPDATA(6) = COUNTNUM

        Dim DR19 As DataRow = MYQS_TEXT.NewRow

        DR19("项目") = Trim(sc6.Text) & "--" & Trim(sc7.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP8
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP8
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc7.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc6.Text)) Then
                    COUNTNUM += 1
                End If
TTOP8:
            Next j
            DR19(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR19)


        MYPPPSTRING(7) = Trim(sc6.Text) & "--" & Trim(sc7.Text)
        MYPPPDATA(7) = COUNTNUM

        Dim DR20 As DataRow = MYQS_TEXT.NewRow

        DR20("项目") = Trim(sc7.Text) & "--" & Trim(sc8.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP9
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP9
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc8.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc7.Text)) Then
                    COUNTNUM += 1
                End If
TTOP9:
            Next j
            DR20(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR20)


        MYPPPSTRING(8) = Trim(sc7.Text) & "--" & Trim(sc8.Text)
        MYPPPDATA(8) = COUNTNUM

        Dim DR21 As DataRow = MYQS_TEXT.NewRow

        DR21("项目") = Trim(sc8.Text) & "--" & Trim(sc9.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP10
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP10
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc9.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc8.Text)) Then
                    COUNTNUM += 1
                End If
TTOP10:
            Next j
            DR21(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR21)


        MYPPPSTRING(9) = Trim(sc8.Text) & "--" & Trim(sc9.Text)
        MYPPPDATA(9) = COUNTNUM

        Dim DR22 As DataRow = MYQS_TEXT.NewRow

        DR22("项目") = Trim(sc9.Text) & "--" & Trim(sc10.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP11
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP11
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc10.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc9.Text)) Then
                    COUNTNUM += 1
                End If
TTOP11:
            Next j
            DR22(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR22)


        MYPPPSTRING(10) = Trim(sc9.Text) & "--" & Trim(sc10.Text)
        MYPPPDATA(10) = COUNTNUM

        Dim DR24 As DataRow = MYQS_TEXT.NewRow

        DR24("项目") = Trim(sc10.Text) & "--" & Trim(sc11.Text)
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP12
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP12
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= Val(Trim(sc11.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc10.Text)) Then
                    COUNTNUM += 1
                End If
TTOP12:
            Next j
            DR24(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR24)


        MYPPPSTRING(11) = Trim(sc10.Text) & "--" & Trim(sc11.Text)
        MYPPPDATA(11) = COUNTNUM

        Dim DR13 As DataRow = MYQS_TEXT.NewRow

        DR13("项目") = Trim(sc11.Text) & "分以下"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP13
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP13
                End If
                ' Unlike the other bands, this one also requires a non-negative value, matching
                ' the valid-score rule.
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < Val(Trim(sc11.Text)) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= 0 Then
                    COUNTNUM += 1
                End If
TTOP13:
            Next j
            DR13(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR13)


        MYPPPSTRING(12) = Trim(sc11.Text) & "分以下"
        MYPPPDATA(12) = COUNTNUM

        Dim DR14 As DataRow = MYQS_TEXT.NewRow

        ' This row counts scores at or above the MFB3 threshold, mypflhglg.
        DR14("项目") = "及格人数"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo TTOP17699
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo TTOP17699
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflhglg(i) Then
                    COUNTNUM += 1
                End If
TTOP17699:
            Next j
            DR14(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR14)


        Dim DR15 As DataRow = MYQS_TEXT.NewRow

        DR15("项目") = "及格率"
        ' The count is recomputed rather than reused from the previous row. The rate is
        ' count/valid-count × 100, rounded to 1 decimal, with "%" appended. For example, 27 of 40
        ' gives "67.5%". The number is also stored in mypflfc for the composite row.
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo MJHFS
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo MJHFS
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflhglg(i) Then
                    COUNTNUM += 1
                End If
MJHFS:
            Next j

            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR15(MYAHC(i)) = Str(Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)) & "%"
                    mypflfc(i) = Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)

                End If
            End If

        Next i

        MYQS_TEXT.Rows.Add(DR15)


        Dim DR16 As DataRow = MYQS_TEXT.NewRow

        ' This row and the next use the MFB2 threshold, mypflfcg. The rate from that threshold is
        ' shown but not stored for later use.
        DR16("项目") = "良好人数"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo JHFS
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo JHFS
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflfcg(i) Then
                    COUNTNUM += 1
                End If
JHFS:
            Next j

            DR16(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR16)


        Dim DR17 As DataRow = MYQS_TEXT.NewRow

        DR17("项目") = "良好率"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo JLJ
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo JLJ
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflfcg(i) Then
                    COUNTNUM += 1
                End If
JLJ:
            Next j
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR17(MYAHC(i)) = Str(Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)) & "%"
                End If
            End If
        Next i

        MYQS_TEXT.Rows.Add(DR17)

        Dim DR18 As DataRow = MYQS_TEXT.NewRow

        ' This row and the next use the MFB1 threshold, mypflxlg. The rate is stored in mypflxl.
        DR18("项目") = "优秀人数"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo YXHFS
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo YXHFS
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflxlg(i) Then
                    COUNTNUM += 1
                End If
YXHFS:
            Next j

            DR18(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR18)


        Dim DR19a As DataRow = MYQS_TEXT.NewRow

        DR19a("项目") = "优秀率"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo YXL
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo YXL
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= mypflxlg(i) Then
                    COUNTNUM += 1
                End If
YXL:
            Next j
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR19a(MYAHC(i)) = Str(Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)) & "%"
                    mypflxl(i) = Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)
                End If
            End If
        Next i

        MYQS_TEXT.Rows.Add(DR19a)


        Dim DR_XKRS As DataRow = MYQS_TEXT.NewRow

        ' This counts non-negative scores strictly below the MFB4 threshold, mypflistlg.
        DR_XKRS("项目") = "学困人数"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo XKHFS
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo XKHFS
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < mypflistlg(i) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= 0 Then
                    COUNTNUM += 1
                End If
XKHFS:
            Next j

            DR_XKRS(MYAHC(i)) = Str(COUNTNUM)

        Next i

        MYQS_TEXT.Rows.Add(DR_XKRS)


        Dim DR20a As DataRow = MYQS_TEXT.NewRow

        DR20a("项目") = "学困率"
        For i = 0 To KIMDATA.Rows.Count - 1
            COUNTNUM = 0
            For j = 0 To my_dataset.Rows.Count - 1
                If IsDBNull(my_dataset.Rows(j).Item(MYAHC(i))) Then
                    GoTo XKL
                End If
                If Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺考" Or Trim(my_dataset.Rows(j).Item(MYAHC(i))) = "缺" Then
                    GoTo XKL
                End If
                If Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) < mypflistlg(i) And Val(my_dataset.Rows(j).Item(MYAHC(i)).ToString) >= 0 Then
                    COUNTNUM += 1
                End If
XKL:
            Next j
            If my_dataset.Rows.Count <> 0 Then
                If mypflcount(i) <> 0 Then
                    DR20a(MYAHC(i)) = Str(Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)) & "%"
                    ' This rate is stored in mypflhgl. In the composite row it is a divisor, so a
                    ' lower rate raises the result.
                    mypflhgl(i) = Math.Round((COUNTNUM / mypflcount(i)) * 100, 1)
                End If
            End If
        Next i

        MYQS_TEXT.Rows.Add(DR20a)

        Dim DR_QPJ As DataRow

        ' YSPFB.Text is a percentage. For example, 25 gives VZF = 0.25. The row labels print it
        ' back via VZF × 100.
        Dim VZF As Single = Val(YSPFB.Text) / 100
        DR_QPJ = MYQS_TEXT.NewRow
        DR_QPJ("项目") = "前" & Trim(Str(VZF * 100)) & "%平均"
        Dim BALLSYCOUNT(KIMDATA.Rows.Count - 1) As Integer

        For i = 0 To KIMDATA.Rows.Count - 1 '科目计数

            ' The group size rounds the product up only when its fraction exceeds 0.5; exactly .5
            ' rounds down. For 25%: 41 valid scores give 10.25 → 10, 42 give 10.5 → 10, and 43
            ' give 10.75 → 11.
            If (mypflcount(i) * VZF) - Int(mypflcount(i) * VZF) > 0.5 Then
                BALLSYCOUNT(i) = Int(mypflcount(i) * VZF) + 1
            Else
                BALLSYCOUNT(i) = Int(mypflcount(i) * VZF)
            End If

        Next i

        For i = 0 To KIMDATA.Rows.Count - 1
            Dim DV11 As New DataView
            DV11.Table = my_dataset
            ' A DataView sorted by the subject column in descending order gives the ranked order
            ' without changing my_dataset.
            DV11.Sort = MYAHC(i) & " DESC"
            For k = 0 To (BALLSYCOUNT(i) - 1)
                ' The top group is the first BALLSYCOUNT rows of the descending view. Its sum goes
                ' to BALLPFXS(1, i).
                If DV11(k).Item(MYAHC(i)) >= 0 Then
                    BALLPFXS(1, i) = BALLPFXS(1, i) + Val(DV11(k).Item(MYAHC(i)).ToString)
                End If

            Next k
            ' The bottom group is the last BALLSYCOUNT of the first mypflcount rows in the view.
            ' For 40 valid scores and a group of 10, that is positions 30–39. This relies on the
            ' valid scores sorting ahead of absent or blank entries.
            For t = (mypflcount(i) - BALLSYCOUNT(i)) To mypflcount(i) - 1
                If DV11(t).Item(MYAHC(i)) >= 0 Then
                    ALLPFXS(1, i) = ALLPFXS(1, i) + Val(DV11(t).Item(MYAHC(i)).ToString)
                End If

            Next t
        Next i

        For i = 0 To KIMDATA.Rows.Count - 1
            If BALLSYCOUNT(i) <> 0 Then
                ' Each cell shows the group mean rounded to 2 decimals, followed by the group
                ' size. Subjects whose group size is 0 are left DBNull.
                DR_QPJ(MYAHC(i)) = Str(Math.Round(BALLPFXS(1, i) / BALLSYCOUNT(i), 2)) & "(" & Str(BALLSYCOUNT(i)) & "人)"
            End If
        Next i


        MYQS_TEXT.Rows.Add(DR_QPJ)

        Dim DR_HPJ As DataRow
        DR_HPJ = MYQS_TEXT.NewRow
        DR_HPJ("项目") = "后" & Trim(Str(VZF * 100)) & "%平均"

        For i = 0 To KIMDATA.Rows.Count - 1
            If BALLSYCOUNT(i) <> 0 Then
                DR_HPJ(MYAHC(i)) = Str(Math.Round(ALLPFXS(1, i) / BALLSYCOUNT(i), 2)) & "(" & Str(BALLSYCOUNT(i)) & "人)"
            End If
        Next i


        MYQS_TEXT.Rows.Add(DR_HPJ)


        Dim DR999 As DataRow = MYQS_TEXT.NewRow

        DR999("项目") = "四项综合分"
        For i = 0 To KIMDATA.Rows.Count - 1
            If my_dataset.Rows.Count <> 0 Then
                ' Zero values are replaced by 1 so that none of these divisors is zero. The BALL_
                ' arrays are modified in place, so the replacement persists after this call.
                If mypflhgl(i) = 0 Then mypflhgl(i) = 1
                If BALL_ZXR(i) = 0 Then BALL_ZXR(i) = 1
                If BALL_PJF(i) = 0 Then BALL_PJF(i) = 1
                If BALL_HGL(i) = 0 Then BALL_HGL(i) = 1
                If BALL_ISL(i) = 0 Then BALL_ISL(i) = 1


                ' The composite is the sum of four weighted ratios: mean/BALL_PJF × pF1, the MFB3
                ' rate/BALL_HGL × pF2, and the MFB1 rate/BALL_ISL × pF3. The fourth term is
                ' BALL_ZXR divided by the rate below the MFB4 threshold, × pF4. For example, a
                ' mean of 80 with BALL_PJF = 100 and pF1 = 40 contributes 32.
                DR999(MYAHC(i)) = Str(Math.Round(myflpj(i) / BALL_PJF(i) * Val(Trim(pF1.Text)) + mypflfc(i) / BALL_HGL(i) * Val(Trim(pF2.Text)) + mypflxl(i) / BALL_ISL(i) * Val(Trim(pF3.Text)) + BALL_ZXR(i) / mypflhgl(i) * Val(Trim(pF4.Text)), 2))
            End If
        Next i

        MYQS_TEXT.Rows.Add(DR999)

        ' The caller receives the new summary table. my_dataset is only read here, apart from its
        ' TableName.
        connecttodata = MYQS_TEXT
    End Function


End Class
