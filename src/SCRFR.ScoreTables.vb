' Builds score tables from the shared source table and derives grade-wide statistics shown on the
' form. pbjdatatab and allpbjdatatab pick out the student rows of one grade or one class, copy
' name and class, and turn each subject mark into a Single, with -999 for a blank or absent mark.
' newcoun11 reads pbjdatatab's whole-grade result for the grade typed in NEJBOX, along with
' thresholds scaled from maxscr by MFB1 and MFB4. It writes four rates into the ALL_PJF, ALL_HGL,
' ALL_ISL and ALL_ZXR fields. sc1_TextChanged fills ten boxes, each 10 below the one before.
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts only non-negative marks in tnt, so the -999 placeholders from pbjdatatab never reach
    ''' the average. Each rate divides by that same tnt.
    ''' </summary>
    Public Sub newcoun11(ByVal mykim As String, ByVal maxscr As Integer)
        On Error Resume Next
        Dim kimsrt1 As String
        Dim kimd As Integer
        Dim i, um, szh As Integer, tnt As Integer = 0
        Dim tdatatable As DataTable
        Dim dd() As Integer, kimarr(,) As Single
        Dim knamearr() As String
        Dim hh As Single
        um = 0
        tnt = 0
        kimarr = Nothing
        ' Rows whose class starts with the NEJBOX text, sorted by the mark in descending order.
        tdatatable = pbjdatatab(publdatatab, Trim(NEJBOX.Text), "全级", Trim(mykim))
        ' Sized kimcoun+1 so that slots 1..kimcoun can be used; slot 0 stays 0.
        Dim ll(kimcoun) As Integer, tarr2(kimcoun) As Integer, tarr3(kimcoun) As Integer, tarr4(kimcoun) As Integer
        ReDim dd(kimcoun)
        ' Each comma-ended list is split into slots 1..kimcoun. dd holds each comma's position and
        ' dd(0) stays 0, so the length dd(i)-dd(i-1)-1 equals dd(i)-kimd. Example: "60," gives
        ' dd(1)=3 and slot 1 = Mid(s,1,2) = "60".
        kimsrt1 = Trim(Str(maxscr * MFB1)) & ","
        kimd = 1
        For i = 1 To kimcoun
            dd(i) = InStr(kimd, kimsrt1, ",")
            ll(i) = Val(Mid(kimsrt1, kimd, dd(i) - dd(i - 1) - 1))
            kimd = dd(i) + 1
        Next
        kimsrt1 = Trim(Str(maxscr * MFB2)) & ","
        kimd = 1
        For i = 1 To kimcoun
            dd(i) = InStr(kimd, kimsrt1, ",")
            tarr2(i) = Val(Mid(kimsrt1, kimd, dd(i) - dd(i - 1) - 1))
            kimd = dd(i) + 1
        Next
        kimsrt1 = Trim(Str(maxscr * MFB3)) & ","
        kimd = 1
        For i = 1 To kimcoun
            dd(i) = InStr(kimd, kimsrt1, ",")
            tarr3(i) = Val(Mid(kimsrt1, kimd, dd(i) - dd(i - 1) - 1))
            kimd = dd(i) + 1
        Next
        kimsrt1 = Trim(Str(maxscr * MFB4)) & ","
        kimd = 1

        For i = 1 To kimcoun
            dd(i) = InStr(kimd, kimsrt1, ",")
            tarr4(i) = Val(Mid(kimsrt1, kimd, dd(i) - dd(i - 1) - 1))
            kimd = dd(i) + 1
        Next

        ReDim knamearr(kimcoun)

        ' Subject names are split the same way; each knamearr(i) is looked up as a column of
        ' tdatatable.
        kimsrt1 = Trim(mykim) & ","
        kimd = 1

        For i = 1 To kimcoun
            dd(i) = InStr(kimd, kimsrt1, ",")
            knamearr(i) = Mid(kimsrt1, kimd, dd(i) - dd(i - 1) - 1)
            kimd = dd(i) + 1
        Next
        ReDim kimarr(22, kimcoun)

        For i = 1 To kimcoun
            hh = 0
            ' Negative marks are the absent-mark placeholders and are left out of both the sum and
            ' the count.
            For um = 0 To tdatatable.Rows.Count - 1
                If Val(tdatatable.Rows(um).Item(knamearr(i)).ToString) < 0 Then
                Else
                    hh = hh + Val(tdatatable.Rows(um).Item(knamearr(i)).ToString)
                    tnt = tnt + 1
                End If
            Next
        Next
        ' Example: marks 80, 90 and -999 give hh=170 and tnt=2, so ALL_PJF=85. When tnt is 0 the
        ' field keeps its earlier value.
        If tnt <> 0 Then
            ALL_PJF = Math.Round(hh / tnt, 2)
        End If
        ' A zero result, or an earlier zero kept because nothing was counted, is stored as 1.
        If ALL_PJF = 0 Then ALL_PJF = 1

        For i = 1 To kimcoun
            szh = 0
            For um = 0 To tdatatable.Rows.Count - 1
                ' The pass line is maxscr scaled by MFB4. A -999 mark never reaches a non-negative
                ' line.
                If Val(tdatatable.Rows(um).Item(knamearr(i)).ToString) >= tarr4(i) Then
                    szh = szh + 1
                End If
            Next
        Next
        If tnt <> 0 Then
            ' Example: with a line of 60 and marks 80, 90 and 50, szh=2 and tnt=3, so
            ' ALL_HGL=66.7.
            ALL_HGL = Math.Round(szh / tnt * 100, 1)
        End If
        If ALL_HGL = 0 Then
            ALL_HGL = 1
        End If

        For i = 1 To kimcoun
            szh = 0
            For um = 0 To tdatatable.Rows.Count - 1
                ' Same counting as the pass rate, but against the higher or lower line from MFB1
                ' held in ll.
                If Val(tdatatable.Rows(um).Item(knamearr(i)).ToString) >= ll(i) Then
                    szh = szh + 1
                End If
            Next
        Next
        If tnt <> 0 Then
            ALL_ISL = Math.Round(szh / tnt * 100, 1)
        End If
        If ALL_ISL = 0 Then
            ALL_ISL = 1
        End If

        For i = 1 To kimcoun '学困率-学困分
            szh = 0
            For um = 0 To tdatatable.Rows.Count - 1
                ' The struggling line comes from MFB4, as in newcoun. The >= 0 test keeps -999 marks
                ' out of the fail count even though they are below tarr4.
                If Val(tdatatable.Rows(um).Item(knamearr(i)).ToString) < tarr4(i) And Val(tdatatable.Rows(um).Item(knamearr(i)).ToString) >= 0 Then
                    szh = szh + 1
                End If
            Next
        Next
        ' Example: with a line of 60 and marks 80, 50 and -999, only the 50 counts and tnt=2, so
        ' ALL_ZXR=50.
        If tnt <> 0 Then
            ALL_ZXR = Math.Round(szh / tnt * 100, 1)
        End If
        If ALL_ZXR = 0 Then
            ALL_ZXR = 1
        End If

    End Sub

    Protected Sub sc1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sc1.TextChanged
        ' Each box is set from the value just written to the one before. Example: sc1 "100" gives
        ' sc2 "90" through sc11 "0". A non-numeric sc1 reads as 0 through Val, so sc2 becomes
        ' "-10".
        sc2.Text = Trim(Val(sc1.Text) - 10)
        sc3.Text = Trim(Val(sc2.Text) - 10)
        sc4.Text = Trim(Val(sc3.Text) - 10)
        sc5.Text = Trim(Val(sc4.Text) - 10)
        sc6.Text = Trim(Val(sc5.Text) - 10)
        sc7.Text = Trim(Val(sc6.Text) - 10)
        sc8.Text = Trim(Val(sc7.Text) - 10)
        sc9.Text = Trim(Val(sc8.Text) - 10)
        sc10.Text = Trim(Val(sc9.Text) - 10)
        sc11.Text = Trim(Val(sc10.Text) - 10)

    End Sub
    ''' <summary>
    ''' pbjstr "全级" keeps every row whose class starts with nejstr. Any other pbjstr keeps only the
    ''' class equal to nejstr &amp; pbjstr. The result has name, class and one Single column for
    ''' kimname.
    ''' </summary>
    Public Function pbjdatatab(ByVal soudata As DataTable, ByVal nejstr As String, ByVal pbjstr As String, ByVal kimname As String) As DataTable
        On Error Resume Next
        Dim pj As DataView
        Dim tdata As New DataTable
        tdata.Columns.Add("姓名")
        tdata.Columns.Add("班别")
        tdata.Columns.Add(kimname, GetType(Single))
        Dim i As Integer
        Dim tshu As DataRow
        Dim tr As Integer
        Dim tline As DataRow
        If pbjstr = "全级" Then
            For i = 0 To soudata.Rows.Count - 1
                ' Prefix test: Mid takes the first Len(nejstr) characters. An empty nejstr gives
                ' Mid(...,1,0) = "" and so matches every row.
                If Mid(soudata.Rows(i).Item("班别").ToString, 1, Len(nejstr)) = nejstr Then
                    tline = tdata.NewRow
                    tline("班别") = soudata.Rows(i).Item("班别")
                    tline("姓名") = soudata.Rows(i).Item("姓名")
                    If IsDBNull(soudata.Rows(i).Item(kimname)) Then
                        tline(kimname) = -999
                    Else
                        ' DBNull, blank, "缺考" and "缺" all become -999. Any other text goes through
                        ' Val, which keeps only leading digits.
                        If Trim(soudata.Rows(i).Item(kimname)) = "" Or Trim(soudata.Rows(i).Item(kimname)) = "缺考" Or Trim(soudata.Rows(i).Item(kimname)) = "缺" Then
                            tline(kimname) = -999
                        Else
                            tline(kimname) = Val(soudata.Rows(i).Item(kimname))
                        End If
                    End If
                    tdata.Rows.Add(tline)
                End If
            Next

        Else
            For tr = 0 To soudata.Rows.Count - 1
                ' Exact match on the untrimmed class text; the whole-grade branch compares only a
                ' prefix.
                If soudata.Rows(tr).Item("班别").ToString = nejstr & pbjstr Then
                    tshu = tdata.NewRow
                    tshu("班别") = soudata.Rows(tr).Item("班别")
                    tshu("姓名") = soudata.Rows(tr).Item("姓名")
                    If IsDBNull(soudata.Rows(tr).Item(kimname)) Then
                        tshu(kimname) = -999
                    Else
                        If Trim(soudata.Rows(tr).Item(kimname)) = "" Or Trim(soudata.Rows(tr).Item(kimname)) = "缺考" Or Trim(soudata.Rows(tr).Item(kimname)) = "缺" Then
                            tshu(kimname) = -999
                        Else
                            tshu(kimname) = Val(soudata.Rows(tr).Item(kimname))
                        End If
                    End If
                    tdata.Rows.Add(tshu)
                End If
            Next
        End If
        pj = New DataView(tdata)

        ' Sorting by the subject column in descending order puts the highest marks first and the
        ' -999 placeholders last.
        pj.Sort = Trim(kimname) & " DESC"

        Return pj.ToTable
    End Function
    ''' <summary>
    ''' Same row selection and absent-mark rules as pbjdatatab, but with one Single column for each
    ''' subject listed in kimdata's 科目 column. The rows keep source order and are not sorted.
    ''' </summary>
    Public Function allpbjdatatab(ByVal soudata As DataTable, ByVal nejstr As String, ByVal pbjstr As String, ByVal kimdata As DataTable) As DataTable
        Dim tdata As New DataTable

        tdata.Columns.Add("姓名", GetType(String))
        tdata.Columns.Add("班别", GetType(String))
        Dim i As Integer = 0, j As Integer = 0
        For i = 0 To kimdata.Rows.Count - 1
            ' A subject name that appears twice in kimdata makes Columns.Add throw a
            ' DuplicateNameException. There is no On Error Resume Next in this function to catch
            ' it.
            tdata.Columns.Add(Trim(kimdata.Rows(i).Item("科目")), GetType(Single))
        Next
        Dim tshu As DataRow

        Dim tline As DataRow
        If pbjstr = "全级" Then
            For i = 0 To soudata.Rows.Count - 1
                ' Rows with a null class are skipped before the prefix test, which here also trims
                ' the cut text.
                If Not IsDBNull(soudata.Rows(i).Item("班别")) Then
                    If Trim(Mid(soudata.Rows(i).Item("班别"), 1, Len(nejstr))) = nejstr Then
                        tline = tdata.NewRow
                        tline("班别") = soudata.Rows(i).Item("班别")
                        tline("姓名") = soudata.Rows(i).Item("姓名")
                        For j = 0 To kimdata.Rows.Count - 1
                            Dim kimname As String = kimdata.Rows(j).Item("科目")
                            Dim tag As Boolean = False
                            ' A subject has a value copied only when the source has a column with
                            ' that trimmed name. Otherwise the cell stays DBNull rather than -999.
                            For i1 As Integer = 0 To soudata.Columns.Count - 1
                                If Trim(soudata.Columns(i1).ColumnName) = kimname Then
                                    tag = True
                                    Exit For
                                End If
                            Next
                            If tag Then
                                If IsDBNull(soudata.Rows(i).Item(kimname)) Then
                                    tline(kimname) = -999
                                Else
                                    If Trim(soudata.Rows(i).Item(kimname)) = "" Or Trim(soudata.Rows(i).Item(kimname)) = "缺考" Or Trim(soudata.Rows(i).Item(kimname)) = "缺" Then
                                        tline(kimname) = -999
                                    Else
                                        tline(kimname) = Val(soudata.Rows(i).Item(kimname))
                                    End If
                                End If
                            End If
                        Next
                        tdata.Rows.Add(tline)
                    End If
                End If
            Next

        Else
            For j = 0 To soudata.Rows.Count - 1
                If Not IsDBNull(soudata.Rows(j).Item("班别")) Then
                    ' Unlike pbjdatatab, the source class is trimmed before the exact comparison.
                    If Trim(soudata.Rows(j).Item("班别")) = nejstr & pbjstr Then
                        tshu = tdata.NewRow
                        tshu("班别") = soudata.Rows(j).Item("班别")
                        tshu("姓名") = soudata.Rows(j).Item("姓名")
                        For j1 As Integer = 0 To kimdata.Rows.Count - 1
                            Dim kimname As String = kimdata.Rows(j1).Item("科目")
                            Dim tag As Boolean = False
                            For i1 As Integer = 0 To soudata.Columns.Count - 1
                                If Trim(soudata.Columns(i1).ColumnName) = kimname Then
                                    tag = True
                                    Exit For
                                End If
                            Next
                            If tag Then
                                If IsDBNull(soudata.Rows(j).Item(kimname)) Then
                                    tshu(kimname) = -999
                                Else
                                    If Trim(soudata.Rows(j).Item(kimname)) = "" Or Trim(soudata.Rows(j).Item(kimname)) = "缺考" Or Trim(soudata.Rows(j).Item(kimname)) = "缺" Then
                                        tshu(kimname) = -999
                                    Else
                                        tshu(kimname) = Val(soudata.Rows(j).Item(kimname))
                                    End If
                                End If
                            End If
                        Next
                        tdata.Rows.Add(tshu)
                    End If
                End If
            Next

        End If

        ' Any error from a missing name column or a bad row goes to the caller, since nothing here
        ' suppresses it.
        Return tdata
    End Function
End Class
