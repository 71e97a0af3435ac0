' Part of the SCRFR form that holds a median routine and the print button handlers. zws counts
' each distinct value, sorts the distinct values in ascending order, and expands them back into a
' sorted list. It then returns the middle value, or the mean of the two middle values, as text.
' All the print handlers follow one rule: when CheckBox5 is checked the call goes to MYP2,
' otherwise to MYP. The preview handler copies the zoom, title and grid into that object before it
' calls preview.
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs at least one element, because datasin(0) is read first, so an empty array throws.
    ''' Example: {3,1,3,2} gives distinct values {3,1,2} with counts {2,1,1}, sorted {1,2,3},
    ''' expanded {1,2,3,3}. The total of 4 is even, so the result is (2+3)/2 = 2.5. Str puts a
    ''' leading space before a non-negative result.
    ''' </summary>
    Function zws(ByVal datasin() As Single) As String
        Dim a() As Single = New Single(0) {}
        Dim bn() As Single = New Single(0) {}
        Dim i, j, zs As Integer
        Dim panduan As Boolean
        a(0) = datasin(0)
        bn(0) = 1
        For i = 1 To datasin.Length - 1

            j = a.Length
            panduan = False
            If a.Length >= 1 Then
                ' panduan ends True only when no stored value matched; a match adds one to that
                ' value's count and stops the scan.
                For zs = 0 To a.Length - 1
                    If a(zs) = datasin(i) Then
                        bn(zs) = bn(zs) + 1
                        panduan = False
                        Exit For
                    Else
                        panduan = True
                    End If
                Next
            End If

            If panduan = True Then
                ' Grows both arrays by one slot. ReDim without Preserve clears them, so the old
                ' contents are first copied into ls1 and ls2. The new value then goes at index j
                ' with a count of 1.
                Dim ls1(j) As Single
                Dim ls2(j) As Integer
                For qk = 0 To a.Length - 1
                    ls1(qk) = a(qk)
                    ls2(qk) = bn(qk)
                Next
                ReDim a(j)
                ReDim bn(j)
                For qk = 0 To a.Length - 1
                    a(qk) = ls1(qk)
                    bn(qk) = ls2(qk)
                Next
                a(j) = datasin(i)
                bn(j) = 1

            End If
        Next

        Dim zn(a.Length - 1) As Single
        Dim zn2(a.Length - 1) As Single
        Dim zsz, zsz2 As Single
        Dim zxz, zxz2 As Single
        ' The smallest distinct value starts the ordered list zn, and its count is kept at the
        ' same index in zn2.
        zsz = a(0)
        zsz2 = bn(0)
        For q = 0 To a.Length - 1
            If zsz > a(q) Then
                zsz = a(q)
                zsz2 = bn(q)
            End If
        Next
        zn(0) = zsz
        zn2(0) = zsz2
        ' Each pass finds the smallest value above the previous one: first any larger value as a
        ' seed, then the minimum among the larger values. Because the values are distinct, zn ends
        ' strictly ascending.
        For q = 1 To zn.Length - 1
            zxz = a(0)
            zxz2 = bn(0)
            For k = 0 To a.Length - 1
                If a(k) > zn(q - 1) Then
                    zxz = a(k)
                    zxz2 = bn(k)
                    Exit For
                End If
            Next
            For k = 0 To a.Length - 1
                If zxz > a(k) And a(k) > zn(q - 1) Then
                    zxz = a(k)
                    zxz2 = bn(k)
                End If
            Next
            zn(q) = zxz
            zn2(q) = zxz2

        Next
        Dim zongshu As Integer
        zongshu = 0
        For q = 0 To a.Length - 1
            zongshu = zongshu + bn(q)
        Next
        ' ls3 receives every original value in ascending order, each one repeated by its count.
        Dim ls3(zongshu - 1) As Single

        Dim zjz As Integer = 0
        For q = 0 To zn.Length - 1
            For q2 = 0 To zn2(q) - 1
                ls3(q2 + zjz) = zn(q)
            Next
            zjz = zjz + zn2(q)
        Next
        Dim chouyushu As Integer
        Dim qiu As Integer
        ' qiu is half the total and chouyushu the remainder. An odd total uses ls3(qiu); for
        ' example, 5 values give index 2.
        qiu = Math.DivRem(zongshu, 2, chouyushu)
        If chouyushu = 0 Then
            Return Str((ls3(qiu - 1) + ls3(qiu)) / 2)
        Else
            Return Str(ls3(qiu))

        End If

    End Function

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        ' Unchecking CheckBox3 also turns CheckBox1 off; checking it leaves CheckBox1 as it is.
        If CheckBox3.Checked = False Then CheckBox1.Checked = False
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        If CheckBox5.Checked = True Then
            MYP2.PrintPreviewFont()
        Else
            MYP.PrintPreviewFont()

        End If
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If CheckBox5.Checked = True Then
            MYP2.PageSetup()
        Else
            MYP.PageSetup()

        End If
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        If CheckBox5.Checked = True Then
            ' Val gives 0 when the combo text does not start with a number. These properties are
            ' set before PrintPreview so the preview uses the current zoom, title and grid.
            MYP2.Rowzoom = Val(Trim(ComboBox1.Text))
            MYP2.Title = Trim(Label9.Text)
            MYP2.MyDataGridView = DataGridView1
            MYP2.PrintPreview()
        Else
            MYP.Rowzoom = Val(Trim(ComboBox1.Text))
            MYP.Title = Trim(Label9.Text)
            MYP.MyDataGridView = DataGridView1
            MYP.PrintPreview()
        End If

    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        If CheckBox5.Checked = True Then
            MYP2.PrintName()
        Else
            MYP.PrintName()

        End If
    End Sub

End Class
