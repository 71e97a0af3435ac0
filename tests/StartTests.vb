Imports System.IO

''' <summary>
''' The program as its user starts it: mainobj first, whose trial check counts one use for the
''' whole test run, then the windows behind it.
''' </summary>
Public NotInheritable Class Program
    Public Shared ReadOnly StartMessages As List(Of String)
    Public Shared ReadOnly UsesBefore As Integer
    Public Shared ReadOnly StartLabel As String
    Public Shared ReadOnly SavedName As String

    Shared Sub New()
        ' The analysis window writes 参数.xml afresh on its first open.
        File.Delete(Path.Combine(UI.Here, "参数.xml"))
        UsesBefore = Uses()
        Dim saved = Path.Combine(UI.Here, "单位名称.JWGL")
        If File.Exists(saved) Then SavedName = File.ReadAllText(saved)
        StartMessages = UI.Run(Sub() My.MyProject.Forms.mainobj.Show(), "OK")
        StartLabel = Program.Forms.mainobj.Label3.Text
    End Sub

    ''' <summary>The program's default form instances, which belong to the UI thread.</summary>
    Friend Shared Function Forms() As My.MyProject.MyForms
        Dim all As My.MyProject.MyForms = Nothing
        UI.Run(Sub() all = My.MyProject.Forms)
        Return all
    End Function

    ''' <summary>The uses counted so far in the trial files that MY_CHECK reads.</summary>
    Public Shared Function Uses() As Integer
        Dim n As Integer = 0
        For Each f In {Path.Combine(UI.Here, "WINVFPsh.DLL"), "\WINSERVERsh.DLL"}
            If File.Exists(f) Then n = Math.Max(n, CInt(Val(DecryptFile1(f, "winvfpsh"))))
        Next
        Return n
    End Function

    ''' <summary>Closes the open windows of a kind, as their user does: each shows the one it came from.</summary>
    Private Shared Sub CloseWindows(Of T As Form)()
        For Each w In Application.OpenForms.OfType(Of T).ToList
            w.Close()
        Next
    End Sub

    ''' <summary>The start window, with the windows behind it closed.</summary>
    Friend Shared Function StartWindow() As mainobj
        UI.Run(Sub()
                   CloseWindows(Of SCRFR1)()
                   CloseWindows(Of SCRFR2)()
                   CloseWindows(Of SCRFR)()
               End Sub)
        Return Forms.mainobj
    End Function

    ''' <summary>
    ''' The analysis window, opened with 进入系统 after the merge or comparison window is closed (and
    ''' the analysis window too when fresh is set), as its user goes back to it.
    ''' </summary>
    Public Shared Function Analysis(Optional fresh As Boolean = False) As SCRFR
        Dim opened As SCRFR = Nothing
        UI.Run(Sub()
                   CloseWindows(Of SCRFR1)()
                   CloseWindows(Of SCRFR2)()
                   If fresh Then CloseWindows(Of SCRFR)()
                   If Not My.MyProject.Forms.SCRFR.Visible Then My.MyProject.Forms.mainobj.Button1.PerformClick()
                   opened = My.MyProject.Forms.SCRFR
               End Sub)
        Assert.True(opened.Visible, "进入系统 did not open the analysis window (no trial uses left?)")
        Return opened
    End Function

    ''' <summary>Opens a workbook of tests/data with 打开Excel文件.</summary>
    Public Shared Function Open(f As SCRFR, name As String) As List(Of String)
        Return UI.Run(Sub() f.Button1.PerformClick(), Path.Combine(UI.Data, name))
    End Function

    ''' <summary>Ticks exactly the named subjects in the subject grid.</summary>
    Public Shared Sub Tick(f As SCRFR, ParamArray names() As String)
        UI.Run(Sub()
                   For Each r As DataGridViewRow In f.DataGridView2.Rows
                       If Not r.IsNewRow Then r.Cells(0).Value = Array.IndexOf(names, r.Cells(1).Value.ToString) >= 0
                   Next
               End Sub)
    End Sub

    Public Shared Function Shown(f As SCRFR) As DataTable
        Return CType(f.DataGridView1.DataSource, DataTable)
    End Function

    ''' <summary>The row of a table whose first column holds key.</summary>
    Public Shared Function Row(t As DataTable, key As String) As DataRow
        Return t.Select().First(Function(r) Trim(r(0).ToString) = key)
    End Function
End Class

Public Class StartTests
    <Fact> Sub TrialCountsOneUseAStart()
        If Program.UsesBefore < 50 Then
            Assert.Equal({"你还有" & Str(50 - Program.UsesBefore) & "次试使用次数,请注册"}, Program.StartMessages)
            Assert.Equal(Program.UsesBefore + 1, Program.Uses())
            Assert.True(Program.Forms.mainobj.Button1.Enabled)
        Else
            Assert.Equal({"Dialog"}, Program.StartMessages)
            Assert.False(Program.Forms.mainobj.Button1.Enabled)
        End If
    End Sub

    <Fact> Sub WrongOrEmptyCodeIsRefusedAndWritesNothing()
        Dim m = Program.StartWindow()
        Dim key = Path.Combine(UI.Here, "成绩分析注册码.JWGL")
        UI.Run(Sub() m.Button3.PerformClick())
        Dim d = Program.Forms.Dialog
        Assert.Equal("本机号码" & Str(getval), d.Label1.Text)
        For Each code In {"12345", ""}
            Dim said = UI.Run(Sub()
                                  d.Text1.Text = code
                                  d.OKButton.PerformClick()
                              End Sub, "OK")
            Assert.Equal({"注册码不正确"}, said)
            Assert.False(File.Exists(key))
        Next
        UI.Run(Sub() d.Close())
        Assert.True(m.Visible)
    End Sub

    <Fact> Sub UnitNameIsSavedAndShown()
        Dim m = Program.StartWindow()
        Dim saved = Path.Combine(UI.Here, "单位名称.JWGL")
        ' A name saved by an earlier run was read back at this run's start.
        If Program.SavedName IsNot Nothing Then Assert.Equal(Program.SavedName, Program.StartLabel)
        UI.Run(Sub() m.Button3.PerformClick())
        Dim d = Program.Forms.Dialog
        Assert.Equal(m.Label3.Text, d.Text2.Text)
        Dim said = UI.Run(Sub()
                              d.Text2.Text = " 实验中学 "
                              d.Button1.PerformClick()
                          End Sub, "OK")
        Assert.Equal({"成功更改单位 ！"}, said)
        Assert.Equal("实验中学", File.ReadAllText(saved))
        Assert.Equal("实验中学", m.Label3.Text)
        Assert.True(m.Visible)
    End Sub
End Class
