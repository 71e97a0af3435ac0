Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread, as the program itself does, and answers the dialogs
''' they open from a timer on that thread, so that no test waits on a modal dialog.
''' </summary>
Public NotInheritable Class UI
    Public Shared ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Data As String = Path.GetFullPath(Path.Combine(Here, "../../../data"))
    Private Shared host As Control
    Private Shared ReadOnly replies As New Queue(Of String)
    Private Shared ReadOnly seen As New List(Of String)
    ''' <summary>The last window answered that was neither a message box nor a file dialog.</summary>
    Public Shared LastDialog As Form

    Private Shared Function Thread() As Control
        SyncLock replies
            If host IsNot Nothing Then Return host
            Dim ready As New ManualResetEvent(False)
            Dim t As New Threading.Thread(Sub()
                                              host = New Control()
                                              Dim made = host.Handle
                                              Dim tick As New System.Windows.Forms.Timer With {.Interval = 200}
                                              AddHandler tick.Tick, AddressOf Answer
                                              tick.Start()
                                              ready.Set()
                                              Application.Run()
                                          End Sub)
            t.IsBackground = True
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            ready.WaitOne()
            Return host
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs action on the UI thread and answers the dialogs it opens, in order: a path for a file
    ''' dialog, else the text of the button to click; a window with no such button is closed.
    ''' Returns the text of each message box and the name of each other window.
    ''' </summary>
    Public Shared Function Run(action As Action, ParamArray answers() As String) As List(Of String)
        Dim result As List(Of String) = Nothing
        Dim failure As Exception = Nothing
        Thread().Invoke(Sub()
                            replies.Clear()
                            seen.Clear()
                            For Each a In answers
                                replies.Enqueue(a)
                            Next
                            Try
                                action()
                            Catch ex As Exception
                                failure = ex
                            End Try
                            result = New List(Of String)(seen)
                        End Sub)
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Return result
    End Function

    Public Shared Function Find(Of T As Control)(parent As Control, test As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso test(CType(c, T)) Then Return CType(c, T)
            Dim inner = Find(c, test)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Sub Answer(sender As Object, e As EventArgs)
        Dim dialog As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible Then dialog = f
        Next
        If dialog Is Nothing Then Return
        Dim reply As String = If(replies.Count > 0, replies.Dequeue(), "")
        Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim button = Find(Of Button)(dialog, Function(b) b.Text = reply OrElse (reply.Contains("/") AndAlso (b.Text = "Open" OrElse b.Text = "Save")))
        If text IsNot Nothing Then
            seen.Add(CStr(text.GetValue(dialog)))
        ElseIf reply.Contains("/") Then
            Dim kind = Find(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList AndAlso c.Items.Count > 1)
            For i = 0 To If(kind Is Nothing, -1, kind.Items.Count - 1)
                If kind.Items(i).ToString.EndsWith("(*" & Path.GetExtension(reply) & ")") Then kind.SelectedIndex = i
            Next
            Find(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = reply
        Else
            seen.Add(If(dialog.Name <> "", dialog.Name, dialog.GetType().Name))
            LastDialog = dialog
        End If
        If button Is Nothing Then dialog.Close() Else button.PerformClick()
    End Sub
End Class
