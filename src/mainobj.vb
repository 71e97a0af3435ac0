' Runs a trial-use and registration check when the form loads, after showing a name read from a
' file beside the program. MY_CHECK reads or creates a seed number, getval, kept encrypted in the
' startup folder and mirrored in the system folder. Without a registration file, it takes the
' highest of up to three encrypted use counters, writes back that value plus one, and blocks
' Button1 once the count reaches 50. With a registration file, it compares the decrypted code to a
' value derived from getval. filetrr unhides two of those files before they are read and hides
' them again afterwards.
Imports System.IO

Friend Class mainobj

    Dim inbuf(5) As String

    ''' <summary>
    ''' Dir returns an empty string when the file is missing, so Label3 keeps its designer text in
    ''' that case.
    ''' </summary>
    Private Sub frmLogin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Dir(Application.StartupPath & "\单位名称.JWGL") <> "" Then
            Label3.Text = READTEXT(Application.StartupPath & "\单位名称.JWGL")
        End If
        MY_CHECK()
    End Sub
    Private Sub MY_CHECK()
        Dim filename As String
        Dim i As Short
        Dim count As Short
        Dim subcount As Short
        Dim dirlog As String
        Dim par2s As String
        Dim S_A As Short
        Dim readstr As String
        Dim rando2 As Long
        Dim rando1 As Long
        Dim writeval As Short
        Dim file1 As String
        Dim file2 As String
        Dim file3 As String
        Dim winboot As String
        Dim file1val As String
        Dim file2val As String
        Dim winbootval As String
        Dim ky As String
        Dim pathfile As String
        Dim value As Short
        Dim next_times As Integer
        dirlog = ""
        readstr = ""
        i = 0
        par2s = ""
        count = 0
        ky = ""
        subcount = 0
        file1 = ""
        file2 = ""
        file3 = ""
        winboot = ""
        file1val = ""
        file2val = ""
        winbootval = ""
        S_A = 0
        writeval = 0
        value = 0
        ' Counts below this limit allow another trial run.
        next_times = 50
        ' From here on, a failing file or decrypt call is skipped, so the variables it would have
        ' set keep the values assigned above.
        On Error Resume Next
        MY_FILEPATH = Application.StartupPath
        ' Mid takes the drive part of the startup path, for example "C:".
        pathfile = Mid(MY_FILEPATH, 1, 2) & "\Program Files\WINDOWSsh.dll"
        filename = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & "WINSERVERJXPTsh.DLL"
        ' Clears the Hidden attribute so the files can be rewritten; every path below calls
        ' filetrr(True) before it leaves, except when a matching registration code is followed by
        ' a missing pathfile.
        Call filetrr(False)
        If Not File.Exists(MY_FILEPATH & "\" & "jwglsh.998") Then
            If File.Exists(filename) Then
                getval = Val(DecryptFile1(filename, "jwglsh98"))
                Call EncryptFile1(Trim(Str(getval)), MY_FILEPATH & "\" & "jwglsh.998", "jwglsh98")
            Else
                ' If both calls returned 10, rando1 is 535 and rando2 is 534, so the seed string
                ' is "535534".
                rando1 = 30 * getrandomnumbr(1, 99) + 235
                rando2 = 40 * getrandomnumbr(1, 99) + 134
                readstr = Trim(Str(rando1)) & Trim(Str(rando2))
                If Len(readstr) >= 9 Then
                    readstr = Mid(readstr, 1, 9)
                End If
                getval = Val(readstr)
                Call EncryptFile1(readstr, MY_FILEPATH & "\" & "jwglsh.998", "jwglsh98")
                Call EncryptFile1(readstr, filename, "jwglsh98")
            End If
        Else
            getval = Val(DecryptFile1(MY_FILEPATH & "\" & "jwglsh.998", "jwglsh98"))
        End If
        If Not File.Exists(MY_FILEPATH & "\" & "成绩分析注册码.JWGL") Then
            file1 = MY_FILEPATH & "\" & "WINVFPsh.DLL"
            file2 = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & "WINSERVERsh.DLL"
            ' Picks the second logical drive; with only one drive, winboot stays empty and its
            ' File.Exists test is false.
            For Each prog In System.Environment.GetLogicalDrives
                If count = 1 Then
                    winboot = prog & "\WINBOOTsh.DLL"
                    Exit For
                End If
                count = count + 1
            Next
            If File.Exists(file1) Then
                file1val = DecryptFile1(file1, "winvfpsh")
            End If
            If File.Exists(file2) Then
                file2val = DecryptFile1(file2, "winvfpsh")
            End If
            If File.Exists(winboot) Then
                winbootval = DecryptFile1(winboot, "winvfpsh")
            End If
            ' A missing counter decrypts to "", and Val gives 0 for it. With counters 3, 5 and 4,
            ' writeval is 5 and readstr is "6".
            If Val(file1val) >= Val(file2val) Then
                writeval = Val(file1val)
            Else
                writeval = Val(file2val)
            End If
            If writeval < Val(winbootval) Then
                writeval = Val(winbootval)
            End If
            readstr = Trim(Str(writeval + 1))
            ' When the limit is reached, the new count is written to file1 and file2 only. Button1
            ' is disabled, BOOL_doupf is set, and Dialog is shown modally before the check stops.
            If writeval < next_times Then
                readstr = Trim(Str(writeval + 1))
                Call EncryptFile1(readstr, file1, "winvfpsh")
                Call EncryptFile1(readstr, file2, "winvfpsh")
                If winboot <> "" Then
                    Call EncryptFile1(readstr, winboot, "winvfpsh")
                End If
            Else
                Button1.Enabled = False
                Call EncryptFile1(readstr, file1, "winvfpsh")
                Call EncryptFile1(readstr, file2, "winvfpsh")
                BOOL_doupf = True
                Call filetrr(True)
                Dialog.ShowDialog()
                Exit Sub
            End If
            Call filetrr(True)
            ' With writeval at 5, the message reports 45 uses left.
            MsgBox("你还有" & Str(next_times - writeval) & "次试使用次数,请注册")
        Else
            Call filetrr(True)
            par2s = DecryptFile1(MY_FILEPATH & "\" & "成绩分析注册码.JWGL", "cjfxzcm8")
            ' The expected code is derived from getval. For example, a getval of 1034778 gives
            ' Int(100 / 5) = 20, so the file must decrypt to 10344.
            If Math.Abs(Int((getval - 1034678) / 5)) + 10324 <> Val(par2s) Then
                Button1.Enabled = False
                BOOL_doupf = True
                Dialog.ShowDialog()
                Exit Sub
            End If
            ' A matching code is still rejected when pathfile is missing from the startup drive.
            ' In that case the seed file is deleted, so the next start creates or copies a new
            ' one, and the program ends.
            If Not File.Exists(pathfile) Then
                If File.Exists(MY_FILEPATH & "\" & "jwglsh.998") Then
                    File.Delete(MY_FILEPATH & "\" & "jwglsh.998")
                End If
                MsgBox("对不起，你不是注册用户！", MsgBoxStyle.Critical, "提示")
                End
            End If
        End If
    End Sub
    ''' <summary>
    ''' SetAttributes replaces all of a file's attributes with just Hidden or just Normal.
    ''' </summary>
    Public Sub filetrr(ByVal sdboot As Boolean)
        Dim filename As String
        Dim file1 As String
        MY_FILEPATH = Application.StartupPath
        filename = MY_FILEPATH & "\" & "jwglsh.998"
        file1 = MY_FILEPATH & "\" & "WINVFPsh.DLL"
        If sdboot Then
            If File.Exists(filename) Then
                File.SetAttributes(filename, FileAttributes.Hidden)
            End If
            If File.Exists(file1) Then
                File.SetAttributes(file1, FileAttributes.Hidden)
            End If
        Else
            If File.Exists(filename) Then
                File.SetAttributes(filename, FileAttributes.Normal)
            End If
            If File.Exists(file1) Then
                File.SetAttributes(file1, FileAttributes.Normal)
            End If
        End If
        Exit Sub
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        SCRFR.Show()
    End Sub

    ''' <summary>
    ''' End stops the whole application immediately rather than only closing this form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        End

    End Sub

    ''' <summary>
    ''' Unlike the modal ShowDialog calls in MY_CHECK, Show returns at once, leaving Dialog as the
    ''' visible form.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Hide()
        Dialog.Show()
    End Sub
End Class
