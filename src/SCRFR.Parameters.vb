' Keeps the form's scoring settings in the DataSet KIMSC1, which is saved as an XML file in the
' startup folder. Table 0 holds subject and full-mark rows bound to DataGridView2, table 1 holds
' one row of thirteen apfso/bpfso/cpfso text-box values, and table 2 holds one row of FSD1–FSD13
' values. Load either reads the file and copies row 0 of tables 1 and 2 into the text boxes, or
' builds all three tables from defaults and the current box text and writes the file. Button5
' writes the boxes back into those same rows and saves. Button5 relies on Load having run first.
' Button6, Button7 and Button8 edit the grid, and their changes reach the file only through
' Button5.
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tries three executables in turn: a bare file name that Dir looks up in the current
    ''' directory, then two paths under the 32-bit Program Files folder. If none exists, excelexe
    ''' stays empty, so Start throws and control falls into the Catch that tries et.exe. Any other
    ''' failure to start the first process ends up there too, and a message box appears only if
    ''' et.exe also fails.
    ''' </summary>
    Public Sub openexcel(ByVal openfilename As String)
        Dim excelexe As String
        Dim wrsdir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
        Dim exceldir1 As String = "\Microsoft Office 2007\Office12\EXCEL.EXE"
        Dim exceldir2 As String = "\Microsoft Office \Office12\EXCEL.EXE"
        excelexe = ""
        Try
            Dim excelproc As System.Diagnostics.Process
            excelproc = New System.Diagnostics.Process
            ' Dir returns an empty string when nothing matches, so each test asks whether that
            ' candidate file exists.
            If FileSystem.Dir("EXCEL.EXE") <> "" Then
                excelexe = "EXCEL.EXE"
            ElseIf FileSystem.Dir(wrsdir + exceldir1) <> "" Then
                excelexe = wrsdir & exceldir1
            ElseIf FileSystem.Dir(wrsdir + exceldir2) <> "" Then
                excelexe = wrsdir + exceldir2
            End If
            excelproc.StartInfo.FileName = excelexe
            excelproc.StartInfo.Arguments = openfilename
            excelproc.Start()
        Catch ex1 As Exception
            Try
                Dim etproc As System.Diagnostics.Process
                etproc = New System.Diagnostics.Process
                etproc.StartInfo.FileName = "et.exe"
                etproc.StartInfo.Arguments = openfilename
                etproc.Start()
            Catch ex2 As Exception
                MsgBox("WINDOWS系统未正确安装EXCEL或WPS表格")
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Closing this form shows mainobj again.
    ''' </summary>
    Private Sub SCRFR_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mainobj.Show()
    End Sub

    Private Sub SCRFR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OBJPB.Items.Clear()
        OBJPB.Items.Add("全级")
        Dim I9 As Double
        For I9 = 1 To Val(Trim(PBJBOX.Text)) Step 1
            OBJPB.Items.Add("(" & Trim(Str(I9)) & ")")
        Next
        OBJPB.SelectedIndex = 0
        ' The same path is used by Button5, so the settings file always sits beside the
        ' executable.
        Dim opengfile As String = Application.StartupPath & "\参数.xml"
        If System.IO.File.Exists(opengfile) Then
            ' Tables are read by position, so the file must contain the three tables in this
            ' order, with a row 0 in tables 1 and 2. If a table or row is missing, indexing it
            ' throws and the rest of Load does not run.
            KIMSC1.ReadXml(opengfile)
            DataGridView2.DataSource = KIMSC1.Tables(0)
            pF1.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("apfso1"))
            pF2.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("apfso2"))
            pF3.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("apfso3"))
            pF4.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("apfso4"))
            MF1.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("bpfso1"))
            MF2.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("bpfso2"))
            MF3.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("bpfso3"))
            MF4.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("bpfso4"))
            DJFB1.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("cpfso1"))
            DJFB2.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("cpfso2"))
            DJFB3.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("cpfso3"))
            DJFB4.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("cpfso4"))
            DJFB5.Text = Trim(KIMSC1.Tables(1).Rows(0).Item("cpfso5"))

            sc1.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD1"))
            sc2.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD2"))
            sc3.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD3"))
            sc4.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD4"))
            sc5.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD5"))
            sc6.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD6"))
            sc7.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD7"))
            sc8.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD8"))
            sc9.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD9"))
            sc10.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD10"))
            sc11.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD11"))
            YSPFB.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD12"))
            ' Setting PBJBOX.Text raises PBJBOX_TextChanged when the text actually changes, which
            ' rebuilds OBJPB with the loaded count.
            PBJBOX.Text = Trim(KIMSC1.Tables(2).Rows(0).Item("FSD13"))
        Else
            ' With no file present, builds defaults. The two arrays are parallel, so
            ' subjuctname(i) gets the full mark subjuctfs(i). Dim (14) gives fifteen elements,
            ' indices 0 to 14.
            Dim KIM001 As New DataTable("KIMOPP")
            KIM001.Columns.Add("科目")
            KIM001.Columns.Add("满分")
            Dim subjuctname(14) As String
            Dim subjuctfs(14) As String
            subjuctname(0) = "语文"
            subjuctname(1) = "数学"
            subjuctname(2) = "英语"
            subjuctname(3) = "物理"
            subjuctname(4) = "化学"
            subjuctname(5) = "生物"
            subjuctname(6) = "历史"
            subjuctname(7) = "地理"
            subjuctname(8) = "思品"
            subjuctname(9) = "体育"
            subjuctname(10) = "音乐"
            subjuctname(11) = "美术"
            subjuctname(12) = "电脑"
            subjuctname(13) = "理综"
            subjuctname(14) = "文综"
            subjuctfs(0) = "120"
            subjuctfs(1) = "120"
            subjuctfs(2) = "120"
            subjuctfs(3) = "100"
            subjuctfs(4) = "100"
            subjuctfs(5) = "100"
            subjuctfs(6) = "100"
            subjuctfs(7) = "100"
            subjuctfs(8) = "100"
            subjuctfs(9) = "45"
            subjuctfs(10) = "100"
            subjuctfs(11) = "100"
            subjuctfs(12) = "100"
            subjuctfs(13) = "150"
            subjuctfs(14) = "150"

            Dim I23 As Integer
            ' Bounds match the arrays, so each of the fifteen subjects becomes one row of KIM001.
            For I23 = 0 To 14 Step 1
                Dim KIMBAT1 As DataRow = KIM001.Rows.Add()
                KIMBAT1.Item("科目") = Trim(subjuctname(I23))
                KIMBAT1.Item("满分") = Trim(subjuctfs(I23))
            Next
            KIMSC1.Tables.Add(KIM001)

            ' Table 1 takes whatever the text boxes hold at load time, so the designer values
            ' become the stored defaults.
            Dim pfsotab As New DataTable("newqa1")
            pfsotab.Columns.Add("apfso1")
            pfsotab.Columns.Add("apfso2")
            pfsotab.Columns.Add("apfso3")
            pfsotab.Columns.Add("apfso4")
            pfsotab.Columns.Add("bpfso1")
            pfsotab.Columns.Add("bpfso2")
            pfsotab.Columns.Add("bpfso3")
            pfsotab.Columns.Add("bpfso4")
            pfsotab.Columns.Add("cpfso1")
            pfsotab.Columns.Add("cpfso2")
            pfsotab.Columns.Add("cpfso3")
            pfsotab.Columns.Add("cpfso4")
            pfsotab.Columns.Add("cpfso5")
            Dim pfsorow As DataRow = pfsotab.Rows.Add()
            pfsorow.Item("apfso1") = Trim(pF1.Text)
            pfsorow.Item("apfso2") = Trim(pF2.Text)
            pfsorow.Item("apfso3") = Trim(pF3.Text)
            pfsorow.Item("apfso4") = Trim(pF4.Text)
            pfsorow.Item("bpfso1") = Trim(MF1.Text)
            pfsorow.Item("bpfso2") = Trim(MF2.Text)
            pfsorow.Item("bpfso3") = Trim(MF3.Text)
            pfsorow.Item("bpfso4") = Trim(MF4.Text)
            pfsorow.Item("cpfso1") = Trim(DJFB1.Text)
            pfsorow.Item("cpfso2") = Trim(DJFB2.Text)
            pfsorow.Item("cpfso3") = Trim(DJFB3.Text)
            pfsorow.Item("cpfso4") = Trim(DJFB4.Text)
            pfsorow.Item("cpfso5") = Trim(DJFB5.Text)
            KIMSC1.Tables.Add(pfsotab)

            ' FSD1–FSD11 come from sc1–sc11, FSD12 from YSPFB and FSD13 from PBJBOX. The read
            ' branch and Button5 use the same mapping, so all three places must change together.
            Dim fsdtab As New DataTable("newqa12")
            fsdtab.Columns.Add("FSD1")
            fsdtab.Columns.Add("FSD2")
            fsdtab.Columns.Add("FSD3")
            fsdtab.Columns.Add("FSD4")
            fsdtab.Columns.Add("FSD5")
            fsdtab.Columns.Add("FSD6")
            fsdtab.Columns.Add("FSD7")
            fsdtab.Columns.Add("FSD8")
            fsdtab.Columns.Add("FSD9")
            fsdtab.Columns.Add("FSD10")
            fsdtab.Columns.Add("FSD11")
            fsdtab.Columns.Add("FSD12")
            fsdtab.Columns.Add("FSD13")
            Dim fsdrow As DataRow = fsdtab.Rows.Add()
            fsdrow.Item("FSD1") = Trim(sc1.Text)
            fsdrow.Item("FSD2") = Trim(sc2.Text)
            fsdrow.Item("FSD3") = Trim(sc3.Text)
            fsdrow.Item("FSD4") = Trim(sc4.Text)
            fsdrow.Item("FSD5") = Trim(sc5.Text)
            fsdrow.Item("FSD6") = Trim(sc6.Text)
            fsdrow.Item("FSD7") = Trim(sc7.Text)
            fsdrow.Item("FSD8") = Trim(sc8.Text)
            fsdrow.Item("FSD9") = Trim(sc9.Text)
            fsdrow.Item("FSD10") = Trim(sc10.Text)
            fsdrow.Item("FSD11") = Trim(sc11.Text)
            fsdrow.Item("FSD12") = Trim(YSPFB.Text)
            fsdrow.Item("FSD13") = Trim(PBJBOX.Text)
            KIMSC1.Tables.Add(fsdtab)

            ' Writing the file here means the next Load takes the read branch.
            KIMSC1.WriteXml(opengfile)
            fsdtab.Dispose()
            pfsotab.Dispose()
            ' KIM001 is Tables(0), so the grid is bound to the same table in both branches.
            DataGridView2.DataSource = KIM001
        End If
        ' Columns 1 and 2 show the bound subject and full-mark values and stay locked until
        ' Button7 or Button8 unlocks them. Column 0 is the cell that Button6 reads as a tick.
        DataGridView2.AllowUserToAddRows = False
        DataGridView2.Columns(1).ReadOnly = True
        DataGridView2.Columns(2).ReadOnly = True
    End Sub


    ''' <summary>
    ''' Copies every box into row 0 of tables 1 and 2 before WriteXml, so the saved file holds the
    ''' current boxes plus any grid edits made to table 0.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim opengfile As String = Application.StartupPath & "\参数.xml"
        Dim pfsorow As DataRow = KIMSC1.Tables(1).Rows(0)
        pfsorow.Item("apfso1") = Trim(pF1.Text)
        pfsorow.Item("apfso2") = Trim(pF2.Text)
        pfsorow.Item("apfso3") = Trim(pF3.Text)
        pfsorow.Item("apfso4") = Trim(pF4.Text)
        pfsorow.Item("bpfso1") = Trim(MF1.Text)
        pfsorow.Item("bpfso2") = Trim(MF2.Text)
        pfsorow.Item("bpfso3") = Trim(MF3.Text)
        pfsorow.Item("bpfso4") = Trim(MF4.Text)
        pfsorow.Item("cpfso1") = Trim(DJFB1.Text)
        pfsorow.Item("cpfso2") = Trim(DJFB2.Text)
        pfsorow.Item("cpfso3") = Trim(DJFB3.Text)
        pfsorow.Item("cpfso4") = Trim(DJFB4.Text)
        pfsorow.Item("cpfso5") = Trim(DJFB5.Text)
        Dim fsdrow As DataRow = KIMSC1.Tables(2).Rows(0)
        fsdrow.Item("FSD1") = Trim(sc1.Text)
        fsdrow.Item("FSD2") = Trim(sc2.Text)
        fsdrow.Item("FSD3") = Trim(sc3.Text)
        fsdrow.Item("FSD4") = Trim(sc4.Text)
        fsdrow.Item("FSD5") = Trim(sc5.Text)
        fsdrow.Item("FSD6") = Trim(sc6.Text)
        fsdrow.Item("FSD7") = Trim(sc7.Text)
        fsdrow.Item("FSD8") = Trim(sc8.Text)
        fsdrow.Item("FSD9") = Trim(sc9.Text)
        fsdrow.Item("FSD10") = Trim(sc10.Text)
        fsdrow.Item("FSD11") = Trim(sc11.Text)
        fsdrow.Item("FSD12") = Trim(YSPFB.Text)
        fsdrow.Item("FSD13") = Trim(PBJBOX.Text)
        KIMSC1.WriteXml(opengfile)
        MsgBox("成功保存")
        ' Locks the grid columns again, undoing any unlock from Button7 or Button8.
        DataGridView2.AllowUserToAddRows = False
        DataGridView2.Columns(1).ReadOnly = True
        DataGridView2.Columns(2).ReadOnly = True
    End Sub

    ''' <summary>
    ''' First pass counts the ticked rows only to decide between the "nothing selected" message and
    ''' the delete loop.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim I23, PD61 As Integer
        Dim PDXZ As Boolean
        PDXZ = False
        I23 = 0
        PD61 = 0
        For I23 = 0 To DataGridView2.Rows.Count - 1 Step 1
            If DataGridView2.Rows(I23).Cells(0).Value = True Then
                PD61 = PD61 + 1
            End If
        Next
        If PD61 = 0 Then
            MsgBox("请选择删除的科目")
        Else
            Try
                ' Deleting a row's bound subject shifts every later row up by one, so each pass
                ' deletes only the first ticked row and then rescans from the top. The loop ends
                ' after a full pass that finds no ticked row. Rows deleted from the bound table
                ' reach the XML file only when Button5 saves.
                Do Until PDXZ = True
                    PDXZ = True
                    For I23 = 0 To DataGridView2.Rows.Count - 1 Step 1
                        If DataGridView2.Rows(I23).Cells(0).Value = True Then
                            DataGridView2.Rows(I23).DataBoundItem.Delete()
                            PDXZ = False
                            Exit For
                        Else
                            PDXZ = True
                        End If
                    Next I23
                    If PDXZ = True And I23 = DataGridView2.Rows.Count - 1 Then Exit Do
                Loop
                DataGridView2.AllowUserToAddRows = False
                MsgBox("成功删除")
            Catch
                DataGridView2.AllowUserToAddRows = False
                MsgBox("删除错误")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the subject and full-mark columns for editing existing rows. Adding rows through the
    ''' grid itself stays off.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        DataGridView2.AllowUserToAddRows = False
        DataGridView2.Columns(1).ReadOnly = False
        DataGridView2.Columns(2).ReadOnly = False
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Adds a blank row to table 0, which appears in the grid through the binding, and unlocks
        ' the columns so it can be filled. The row is written to the file only when Button5 saves.
        KIMSC1.Tables(0).Rows.Add()
        DataGridView2.Columns(1).ReadOnly = False
        DataGridView2.Columns(2).ReadOnly = False
    End Sub

    ''' <summary>
    ''' Text below 1 is replaced with 1, and so is non-numeric text, because Val reads it as 0. That
    ''' assignment raises this handler again, and the nested call builds the list from "1". The
    ''' outer call then rebuilds it the same way. A fractional value is cut short by the loop: "2.5"
    ''' runs I9 = 1, 2 and so adds "(1)" and "(2)".
    ''' </summary>
    Private Sub PBJBOX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PBJBOX.TextChanged
        If Val(PBJBOX.Text) < 1 Then PBJBOX.Text = 1
        OBJPB.Items.Clear()
        OBJPB.Items.Add("全级")
        Dim I9 As Double
        For I9 = 1 To Val(Trim(PBJBOX.Text)) Step 1
            OBJPB.Items.Add("(" & Trim(Str(I9)) & ")")
        Next
        OBJPB.SelectedIndex = 0
    End Sub
End Class
