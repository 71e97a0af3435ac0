' Registers the machine and edits the organization name shown on the main form. Loading compares a
' code derived from getval with the decrypted registration file beside the program, which counts
' only when a second copy also exists on that drive's Program Files folder. OK checks the typed
' code against the same formula, writes encrypted copies where missing and unlocks
' mainobj.Button1. Closing shows mainobj again.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Friend Class Dialog
	''' <summary>
	''' The first two characters of MY_FILEPATH are the drive, so "C:\App" gives "C:\Program
	''' Files\WINDOWSsh.dll".
	''' </summary>
	Dim bootp As String =  Mid(MY_FILEPATH, 1, 2) + "\Program Files\WINDOWSsh.dll"
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		End
	End Sub
	
	Private Sub Dialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		mainobj.Show()
	End Sub
	
	Private Sub Dialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim xipian, bpu As String
		xipian = ""
		bpu = ""
		Dim Num2_Renamed, Num1_Renamed As Integer
        Num1_Renamed = 0
        Num2_Renamed = 0

        If File.Exists(MY_FILEPATH & "\成绩分析注册码.JWGL") And File.Exists(bootp) Then

            ' Abs makes the expected code at least 10324, so an unreadable file, which Val turns
            ' into 0, never matches.
            If Math.Abs(Int((getval - 1034678) / 5)) + 10324 = Val(DecryptFile1(MY_FILEPATH & "\成绩分析注册码.JWGL", "cjfxzcm8")) Then
                Label1.Text = "本机已注册"
                OKButton.Enabled = False
            Else
                MsgBox("本机注册码不正确，需重新注册 ", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "提示")
                OKButton.Enabled = True
                Label1.Text = "本机号码" & Str(getval)
            End If

        Else
            OKButton.Enabled = True
            Label1.Text = "本机号码" & Str(getval)
        End If
        ' Prefills the editable name from the main form's current label.
        Text2.Text = mainobj.Label3.Text
	End Sub
	
	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' The same formula as the load check, so a code accepted here also passes on the next
		' load.
		If Math.Abs(Int((getval - 1034678) / 5)) + 10324 = Val(Trim(Text1.Text)) Then
			If Not File.Exists(MY_FILEPATH & "\成绩分析注册码.JWGL") Then
				EncryptFile1(Trim(Text1.Text), MY_FILEPATH & "\成绩分析注册码.JWGL", "cjfxzcm8")
				' Creates the folder so the backup write below has a target.
				If Not Directory.Exists(Mid(MY_FILEPATH, 1, 2) + "\Program Files") Then Directory.CreateDirectory(Mid(MY_FILEPATH, 1, 2) + "\Program Files")
				EncryptFile1(Trim(Text1.Text), bootp, "cjfxzcm8")
                MsgBox("注册成功 ！  注意：不要对" + Mid(MY_FILEPATH, 1, 1) + "盘格式化，否则需重新取得注册码", MsgBoxStyle.OKOnly + MsgBoxStyle.Question, "提示")
                mainobj.Button1.Enabled = True
                If BOOL_doupf = True Then BOOL_doupf = False

			Else
				' The primary file exists but the backup is gone, so both copies are rewritten.
				If Not File.Exists(bootp) Then

                    EncryptFile1(Trim(Text1.Text), MY_FILEPATH & "\成绩分析注册码.JWGL", "cjfxzcm8")
                    If Not Directory.Exists(Mid(MY_FILEPATH, 1, 2) + "\Program Files") Then Directory.CreateDirectory(Mid(MY_FILEPATH, 1, 2) + "\Program Files")
                    EncryptFile1(Trim(Text1.Text), bootp, "cjfxzcm8")
                    MsgBox("已经注册 ! ", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "提示")
                    BOOL_doupf = False
                    mainobj.Button1.Enabled = True

                Else
                    MsgBox("注册码不正确", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "提示")
                    BOOL_doupf = False
                End If

            End If
            ' Reached only after a matching code; a wrong code leaves the dialog open for another
            ' attempt.
            Me.Close()
        Else
            MsgBox("注册码不正确", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "提示")
            BOOL_doupf = False

        End If
	End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Saves under Application.StartupPath, not MY_FILEPATH.
        WRITETEXTTOFILE(Application.StartupPath + "\单位名称.JWGL", Trim(Me.Text2.Text))
        MsgBox("成功更改单位 ！", MsgBoxStyle.Question + MsgBoxStyle.OKOnly, "提示")
        mainobj.Label3.Text = Trim(Me.Text2.Text)
        Me.Close()
    End Sub
End Class
