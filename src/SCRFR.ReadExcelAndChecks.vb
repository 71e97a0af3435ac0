' Loads the first worksheet of an Excel file the user picks into a DataTable of text columns, and
' checks grading parameters typed on the form. OPEXCELGODATATAB turns the header row into column
' names and copies the data rows into a raw table. It then keeps only the rows that have both a 班别
' and a 姓名 value. kimtoint ranks every row of the table returned by allpbjdatatab on one subject,
' then turns one student's rank into either the rank as text or a letter from A to E. The
' TextChanged handlers reset out-of-range boxes to defaults, and CheckBox1 and CheckBox2 choose
' which grading branch kimtoint takes.
Imports System.IO
Imports NPOI.SS.UserModel
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' There are four possible results. A cancelled dialog gives the empty table NEWMYEXCEL1. A
    ''' sheet with no data rows gives a table with no columns. A missing required header shows a
    ''' message and gives a table with columns but no rows. Otherwise the result holds the filtered
    ''' rows, with every value as text.
    ''' </summary>
    Function OPEXCELGODATATAB() As DataTable

        Dim sheet As ISheet

        ' opfiledata is the table handed back to the caller; opfiledata2 is the raw copy of the
        ' sheet, renamed after the sheet once the file is open.
        Dim opfiledata As DataTable
        Dim opfiledata2 As DataTable
        Dim strtmp1() As String
        Dim filepath As String
        Dim fileext As String
        Dim mydataR As System.Data.DataRow
        Dim xx As Integer
        Dim RR As Integer
        Dim myrow As IRow

        opfiledata = New Data.DataTable()
        opfiledata2 = New Data.DataTable("NEWMYEXCEL1")
        Dim openfiledialog1 As New OpenFileDialog

        openfiledialog1.Filter = "Excel|*.xl*"
        If openfiledialog1.ShowDialog() = DialogResult.Cancel Then
            Return opfiledata2

        End If
        filepath = openfiledialog1.FileName
        fileext = Path.GetExtension(filepath)
        fileext = fileext.ToLower()

        Dim wk As IWorkbook
        Using fs As New System.IO.FileStream(filepath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The extension decides the format: ".xlsx" and the macro-enabled ".xlsm" open as XSSF,
            ' and every other extension opens as the older HSSF format.
            If fileext.Contains("xlsx") Or fileext.Contains("xlsm") Then
                wk = New NPOI.XSSF.UserModel.XSSFWorkbook(fs)
            Else
                wk = New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
            End If
        End Using
        ' Only the first sheet is read. Row 0 supplies the column names, and data starts at row 1.
        sheet = wk.GetSheetAt(0)

        myrow = sheet.GetRow(0)

        Dim kscellnum As Integer
        kscellnum = myrow.FirstCellNum
        Dim jscellnum As Integer
        ' LastCellNum is one past the last cell, so the loops stop at jscellnum - 1. For example,
        ' header cells in columns B to E give FirstCellNum 1 and LastCellNum 5, which makes four
        ' table columns.
        jscellnum = myrow.LastCellNum

        opfiledata2 = New DataTable(sheet.SheetName)
        For cnum As Integer = kscellnum To jscellnum - 1

            ' Header cells are read as trimmed text, and a repeated header text makes Columns.Add
            ' throw. A blank header cell is named F and its one-based position, which the loops
            ' below leave out.
            Dim 列名 As String = ""
            If IsNothing(myrow.GetCell(cnum)) = False Then 列名 = Trim(myrow.GetCell(cnum).ToString)
            ' Example: if the header starts at column B (kscellnum 1), a blank header cell in
            ' column D (cnum 3) becomes column "F3".
            If 列名 = "" Then 列名 = "F" & Trim(Str(cnum - kscellnum + 1))
            opfiledata2.Columns.Add(列名, GetType(String))
        Next
        Dim mxr As Integer
        Dim czc As Integer
        Dim okr As Integer
        okr = 1
        ' LastRowNum is the zero-based index of the last row, so the loop includes that row.
        mxr = sheet.LastRowNum
        For rnum As Integer = okr To mxr
            mydataR = opfiledata2.NewRow
            For czc = kscellnum To jscellnum - 1


                Try
                    ' Only string and numeric cells are copied, and other cell types stay DBNull.
                    ' A missing row throws and a missing cell is Nothing; either stores a single space.
                    ' Sheet column czc is table column czc - kscellnum.
                    If IsNothing(sheet.GetRow(rnum).GetCell(czc)) = False Then
                        If sheet.GetRow(rnum).GetCell(czc).CellType = NPOI.SS.UserModel.CellType.String Then
                            mydataR(czc - kscellnum) = sheet.GetRow(rnum).GetCell(czc).StringCellValue
                        End If
                        If sheet.GetRow(rnum).GetCell(czc).CellType = NPOI.SS.UserModel.CellType.Numeric Then
                            mydataR(czc - kscellnum) = sheet.GetRow(rnum).GetCell(czc).NumericCellValue
                        End If
                    Else
                        mydataR(czc - kscellnum) = " "

                    End If
                Catch ex As Exception
                    mydataR(czc - kscellnum) = " "

                End Try
            Next
            ' Every sheet row from 1 to LastRowNum adds a table row, blank ones included; the
            ' 班别/姓名 filter further down drops the blank ones.
            opfiledata2.Rows.Add(mydataR)
        Next
        If opfiledata2.Rows.Count = 0 Then Return opfiledata

        '保留原始列
        For j As Integer = 0 To opfiledata2.Columns.Count - 1
            ' Table column j sits at header position j + 1, the same number the header loop used
            ' for blank names, so generated names are matched. A real header whose text is F plus
            ' its own position is dropped too.
            If IsDBNull(opfiledata2.Columns(j).ColumnName) = True Or opfiledata2.Columns(j).ColumnName = "F" & Trim(Str(j + 1)) Then

            Else
                opfiledata.Columns.Add(Trim(opfiledata2.Columns(j).ColumnName), GetType(String))
            End If


        Next
        ' ReDim gives one slot more than there are columns; only the first Count slots are filled
        ' and searched.
        ReDim strtmp1(opfiledata2.Columns.Count)
        For xx = 0 To opfiledata2.Columns.Count - 1
            strtmp1(xx) = Trim(opfiledata2.Columns(xx).ColumnName)
        Next
        Dim yyflag As Boolean
        yyflag = False
        For xx = 0 To opfiledata2.Columns.Count - 1
            If strtmp1(xx) = "班别" Then
                yyflag = True
                Exit For
            Else
                yyflag = False
            End If
        Next
        ' A missing 班别 header returns before the 姓名 check, so the user sees at most one message
        ' per load.
        If yyflag = False Then
            MsgBox("电子表格中第一行中没有 班别 列,请增加此列.请注意班别的录入如:初三(1),高二(12),不是初三[1]等")
            Return opfiledata

        End If

        yyflag = False
        For xx = 0 To opfiledata2.Columns.Count - 1
            If strtmp1(xx) = "姓名" Then
                yyflag = True
                Exit For
            Else
                yyflag = False
            End If
        Next
        If yyflag = False Then
            MsgBox("电子表格第一行中没有 姓名 列,请增加此列")
            Return opfiledata

        End If

        For RR = 0 To opfiledata2.Rows.Count - 1

            ' The DBNull test catches cells that were neither string nor numeric. The
            ' trimmed-empty test catches blank strings and the single space stored for missing
            ' cells.
            If IsDBNull(opfiledata2.Rows(RR)("班别")) = False And IsDBNull(opfiledata2.Rows(RR)("姓名")) = False Then
                If Trim(opfiledata2.Rows(RR)("班别")) <> "" And Trim(opfiledata2.Rows(RR)("姓名")) <> "" Then
                    mydataR = opfiledata.NewRow()
                    Dim kk2 As Integer

                    kk2 = 0
                    ' kk2 advances only on kept columns, and it uses the same test as the
                    ' column-keeping loop, so it walks opfiledata's columns in the same order.
                    For kk = 0 To opfiledata2.Columns.Count - 1
                        If IsDBNull(opfiledata2.Columns(kk).ColumnName) = True Or opfiledata2.Columns(kk).ColumnName = "F" & Trim(Str(kk + 1)) Then

                        Else

                            If IsDBNull(opfiledata2.Rows(RR)(kk)) = False Then
                                mydataR(kk2) = CStr(opfiledata2.Rows(RR)(kk))
                            Else
                                mydataR(kk2) = ""
                            End If
                            kk2 = kk2 + 1
                        End If
                    Next
                    opfiledata.Rows.Add(mydataR)
                End If
            End If


        Next

        Return opfiledata
    End Function

    ''' <summary>
    ''' Val of empty or non-numeric text is 0, so clearing the box also shows the message and resets
    ''' it. The bounds 1 and 100 themselves pass. Assigning Text raises this handler again, but the
    ''' reset value is in range, so it stops there.
    ''' </summary>
    Private Sub pF1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pF1.TextChanged
        If Val(pF1.Text) > 100 Or Val(pF1.Text) < 1 Then

            MsgBox("格式不对，应为大于1小于100")
            pF1.Text = 30
        End If
    End Sub
    ''' <summary>
    ''' Same check as pF1, with the same reset value of 30.
    ''' </summary>
    Private Sub pF2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pF2.TextChanged
        If Val(pF2.Text) > 100 Or Val(pF2.Text) < 1 Then

            MsgBox("格式不对，应为大于1小于100")
            pF2.Text = 30
        End If
    End Sub
    ''' <summary>
    ''' The reset values 30, 30, 20 and 20 add up to 100, the total that pF4 checks.
    ''' </summary>
    Private Sub pF3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pF3.TextChanged
        If Val(pF3.Text) > 100 Or Val(pF3.Text) < 1 Then

            MsgBox("格式不对，应为大于1小于100")
            pF3.Text = 20
        End If
    End Sub
    Private Sub pF4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pF4.TextChanged
        Dim aa As Integer
        If Val(pF4.Text) > 100 Or Val(pF4.Text) < 1 Then

            MsgBox("格式不对，应为大于1小于100")
            pF4.Text = 20
        End If
        ' Only a change to pF4 checks the total. The Double sum is stored in an Integer, so 30.4 +
        ' 30 + 20 + 19.8 = 100.2 rounds to 100 and passes.
        aa = Val(pF1.Text) + Val(pF2.Text) + Val(pF3.Text) + Val(pF4.Text)
        If aa <> 100 Then
            MsgBox("四项参数之和不等于100")

        End If
    End Sub

    ''' <summary>
    ''' MF1 to MF4 must lie between 0 and 1. kimtoint multiplies them by the subject's full marks to
    ''' get score cutoffs, and their reset values 0.85, 0.75, 0.6 and 0.3 descend in the order the
    ''' bands need.
    ''' </summary>
    Private Sub MF1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MF1.TextChanged

        If Val(MF1.Text) > 1 Or Val(MF1.Text) < 0 Then

            MsgBox("格式不对，应为大于0小于1")
            MF1.Text = 0.85
        End If

    End Sub

    Private Sub MF2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MF2.TextChanged

        If Val(MF2.Text) > 1 Or Val(MF2.Text) < 0 Then

            MsgBox("格式不对，应为大于0小于1")
            MF2.Text = 0.75
        End If


    End Sub

    Private Sub MF3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MF3.TextChanged
        If Val(MF3.Text) > 1 Or Val(MF3.Text) < 0 Then

            MsgBox("格式不对，应为大于0小于1")
            MF3.Text = 0.6
        End If
    End Sub

    Private Sub MF4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MF4.TextChanged
        If Val(MF4.Text) > 1 Or Val(MF4.Text) < 0 Then

            MsgBox("格式不对，应为大于0小于1")
            MF4.Text = 0.3
        End If
    End Sub

    ''' <summary>
    ''' Same 1 to 100 check as the pF boxes, with reset value 20.
    ''' </summary>
    Private Sub YSPFB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YSPFB.TextChanged
        If Val(YSPFB.Text) > 100 Or Val(YSPFB.Text) < 1 Then

            MsgBox("格式不对，应为大于1小于100")
            YSPFB.Text = 20
        End If
    End Sub

    ''' <summary>
    ''' Returns the rank of the first row whose 姓名 equals nameobj, ranked on column mykim, as text.
    ''' When CheckBox1 is checked it returns a letter grade instead. KIMMAX is the subject's full
    ''' marks.
    ''' </summary>
    Private Function kimtoint(ByVal mykim As String, ByVal nameobj As String, ByVal KIMMAX As Single, ByVal OBJPBJSTR As String) As String
        ' Any runtime error skips to the next statement, so a failed step leaves earlier values in
        ' place and the function still returns.
        On Error Resume Next


        Dim bns As Integer
        Dim tmpbns As Integer
        Dim ns As Integer
        Dim dv1 As Data.DataView
        Dim dt1 As DataTable
        Dim bnfg As Boolean

        Dim msong As Integer
        Dim mdjfh1 As Single
        Dim tmpzdf As Single
        Dim tmpbjgd As String

        Dim thdata As DataTable
        Dim kimrow As DataRow
        thdata = New DataTable("kim")
        thdata.Columns.Add("科目")
        thdata.Columns.Add("满分")
        kimrow = thdata.Rows.Add()
        kimrow("科目") = mykim
        ' Str puts a leading space before non-negative numbers, so a full mark of 150 is stored as
        ' " 150".
        kimrow("满分") = Str(KIMMAX)

        dt1 = allpbjdatatab(publdatatab, Trim(NEJBOX.Text), OBJPBJSTR, thdata)
        dt1.TableName = "KKIIMI"

        bnfg = False
        For ns = 0 To dt1.Columns.Count - 1
            If Trim(dt1.Columns(ns).ColumnName) = "级名" Then
                bnfg = True
                Exit For
            Else
                bnfg = False
            End If

        Next
        ' Any 级名 column that comes back is removed, so it can be added fresh as Integer and filled
        ' with this subject's ranks.
        If bnfg = True Then
            dt1.Columns.RemoveAt(ns)

        End If
        dt1.Columns.Add("级名", GetType(Integer))

        dv1 = New Data.DataView

        With dv1
            .Table = dt1

            ' The subject name is used directly as the sort column, so dt1 must contain a column
            ' with exactly that name.
            .Sort = mykim & " DESC"
            .RowFilter = ""
        End With

        dt1.Dispose()
        msong = 1
        bns = 0
        tmpzdf = 0
        ' Tied scores share a rank, and the next distinct score skips past them. Scores 95, 95, 90
        ' give bns 1 (0+1), 1 (msong 2), then 3 (1+2).
        For k = 0 To dv1.Count - 1
            If IsDBNull(dv1.Item(k)(mykim)) = False Then

                If dv1.Item(k)(mykim) >= 0 Then
                    If tmpzdf = dv1.Item(k)(mykim) Then
                        msong = msong + 1
                        bns = bns
                    Else
                        bns = bns + msong
                        msong = 1
                    End If
                End If
                ' A negative score does not advance the rank and takes the current bns. A null
                ' score leaves 级名 null. Writing 级名 does not reorder the view, because the sort key
                ' is mykim.
                dv1.Item(k)("级名") = bns
                If dv1.Item(k)(mykim) >= 0 Then
                    tmpzdf = dv1.Item(k)(mykim)
                End If
            End If
        Next

        tmpbns = 0
        tmpzdf = 0
        For k = 0 To dv1.Count - 1

            ' If no row matches, the rank and score both stay 0.
            If dv1.Item(k)("姓名") = nameobj Then
                tmpbns = dv1.Item(k)("级名")
                tmpzdf = dv1.Item(k)(mykim)
                Exit For

            End If

        Next
        ' Trim removes the leading space that Str adds, so rank 3 is returned as "3".
        tmpbjgd = Trim(Str(tmpbns))


        If Me.CheckBox1.Checked = True Then

            If Me.CheckBox2.Checked = True Then

                Dim djfgd1 As Double
                Dim djfgd2 As Double
                Dim djfgd3 As Double
                Dim djfgd4 As Double

                ' Example: with KIMMAX 150 and the default MF values, the cutoffs are 127.5,
                ' 112.5, 90 and 45, so a score of 100 gets C.
                djfgd1 = Val(MF1.Text) * KIMMAX
                djfgd1 = Math.Round(djfgd1, 1)
                djfgd2 = Val(MF2.Text) * KIMMAX
                djfgd2 = Math.Round(djfgd2, 1)
                djfgd3 = Val(MF3.Text) * KIMMAX
                djfgd3 = Math.Round(djfgd3, 1)
                djfgd4 = Val(MF4.Text) * KIMMAX
                djfgd4 = Math.Round(djfgd4, 1)
                If tmpzdf >= djfgd1 Then

                    tmpbjgd = "A"
                End If
                If tmpzdf >= djfgd2 And tmpzdf < djfgd1 Then

                    tmpbjgd = "B"

                End If
                If tmpzdf >= djfgd3 And tmpzdf < djfgd2 Then

                    tmpbjgd = "C"

                End If
                If tmpzdf >= djfgd4 And tmpzdf < djfgd3 Then

                    tmpbjgd = "D"

                End If
                If tmpzdf < djfgd4 Then

                    tmpbjgd = "E"

                End If


            Else


                Dim renshu As Integer
                renshu = dv1.Count
                Dim yximax As Integer
                Dim yxminmin As Integer
                Dim hgmax As Integer
                Dim hgminmin As Integer

                ' Storing into an Integer already rounds, so the Math.Round calls change nothing.
                ' renshu counts every row, including rows with a null score. For example, with 45
                ' rows and djfh1 of 20, the cutoff is 9, so ranks 1 to 9 get A.
                yximax = djfh1 / 100 * renshu
                yximax = Math.Round(yximax)
                yxminmin = djfh2 / 100 * renshu
                yxminmin = Math.Round(yxminmin)
                hgmax = djfh3 / 100 * renshu
                hgmax = Math.Round(hgmax)
                hgminmin = djfh4 / 100 * renshu
                hgminmin = Math.Round(hgminmin)

                ' The cutoffs work as cumulative rank limits, so djfh1 to djfh4 must not decrease
                ' for bands B to D to be reachable. A rank of 0 from an unmatched name falls in
                ' band A.
                If tmpbns <= yximax Then
                    tmpbjgd = "A"

                End If
                If tmpbns > yximax And tmpbns <= yxminmin Then
                    tmpbjgd = "B"

                End If
                If tmpbns > yxminmin And tmpbns <= hgmax Then
                    tmpbjgd = "C"

                End If
                If tmpbns > hgmax And tmpbns <= hgminmin Then
                    tmpbjgd = "D"

                End If
                If tmpbns > hgminmin Then
                    tmpbjgd = "E"

                End If

            End If
        End If

        dv1.Dispose()
        Return tmpbjgd

    End Function

    Private Sub DJFB5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DJFB5.TextChanged
        Dim aa As Integer

        ' Only a change to DJFB5 checks the five-way total. The sum is rounded into an Integer, as
        ' in pF4.
        aa = Val(DJFB1.Text) + Val(DJFB2.Text) + Val(DJFB3.Text) + Val(DJFB4.Text) + Val(DJFB5.Text)
        If aa <> 100 Then
            MsgBox("五项参数之和不等于100")

        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Checking CheckBox1 turns on letter grading in kimtoint and defaults it to the
        ' score-cutoff branch by checking CheckBox2. Unchecking only hides CheckBox2 and leaves
        ' its Checked state unchanged.
        If CheckBox1.Checked = True Then
            CheckBox2.Visible = True
            CheckBox2.Checked = True
            CheckBox3.Checked = True

        Else
            CheckBox2.Visible = False

        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' The caption follows the branch: checked selects kimtoint's score-cutoff grading from the
        ' MF boxes, and unchecked selects rank-proportion grading from the djfh values.
        If CheckBox2.Checked = True Then
            CheckBox2.Text = "等级优良合差分"
        Else
            CheckBox2.Text = "等级按比例划分"

        End If
    End Sub

End Class
