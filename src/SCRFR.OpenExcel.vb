' Loads a grade table, normalizes its "班别" column and shows it in DataGridView1. Button1_Click
' gets a DataTable from OPEXCELGODATATAB, passes it through repldatanej and binds the result to
' the grid through the shared publdatatab field. redexcelname builds a Jet or ACE OLE DB
' connection string from myexceltype and returns the first worksheet name the provider reports.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.Data.SqlClient
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports NPOI.POIFS.FileSystem
Imports Microsoft.VisualBasic
Imports NPOI.SS.Util

Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

#Region "窗体"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim objmydatatab As DataTable
        objmydatatab = OPEXCELGODATATAB()
        ' An empty table returns before the progress bar appears, so publdatatab and the grid keep
        ' their earlier contents.
        If objmydatatab.Rows.Count = 0 Then
            Exit Sub
        End If
        ProgressBar1.Visible = True
        ProgressBar1.Value = 50
        ' repldatanej edits the rows in place and returns the same table object, so publdatatab
        ' refers to the table just loaded.
        publdatatab = repldatanej(objmydatatab)
        objmydatatab.Dispose()
        DataGridView1.DataSource = publdatatab
        ProgressBar1.Value = 100
        ProgressBar1.Visible = False
        Label9.Text = "原成绩表"
    End Sub

    ''' <summary>
    ''' Returns the name of the first worksheet the OLE DB provider lists for the file, or "" when
    ''' the file cannot be opened.
    ''' </summary>
    Private Function redexcelname(ByVal MYEXCLFILE As String) As String
        Dim exceltable As New DataTable
        ' This Jet / Excel 8.0 string is the default and stays in use when myexceltype is neither
        ' "Excel 8.0" nor "Excel 12.0".
        Dim conStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MYEXCLFILE & ";Extended Properties=Excel 8.0;"
        If myexceltype = "Excel 8.0" Then
            conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MYEXCLFILE & ";Extended Properties=Excel 8.0;"
        End If


        If myexceltype = "Excel 12.0" Then
            conStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & MYEXCLFILE & ";Extended Properties=Excel 12.0;"
        End If
        Dim conn As New OleDbConnection(conStr)
        Try
            conn.Open()
            conn.GetSchema("Tables")
            ' The fourth restriction limits the schema rows to TABLE_TYPE "TABLE", so the listing
            ' holds only worksheets and named ranges.
            exceltable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            conn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            conn.Close()
            ' An open or schema failure is shown in a message box and the caller receives "".
            Return ""
        End Try

        ' The provider's first listed table is returned, which is not necessarily the leftmost
        ' sheet.
        Return CStr(exceltable.Rows(0)("TABLE_NAME"))
    End Function

    Public Function repldatanej(ByVal objmydata As DataTable) As DataTable
        Dim i As Integer
        Dim myjjbj As String
        Dim newjjbj As String
        Dim j2 As Integer
        Dim strchar As String


        For i = 0 To objmydata.Rows.Count - 1
            myjjbj = ""
            ' A DBNull class value leaves myjjbj as "", so the loop below is skipped and the cell
            ' is rewritten as "".
            If Not IsDBNull(objmydata.Rows(i).Item("班别")) Then
                myjjbj = Trim(objmydata.Rows(i).Item("班别"))
            End If
            newjjbj = ""
            ' Mid is 1-based. Each character is mapped on its own, so "高一（３）" becomes "高一(3)", and
            ' "3 班" becomes "3班" because Trim turns a lone space into "".
            For j2 = 1 To myjjbj.Length
                strchar = Mid(myjjbj, j2, 1)
                If strchar = "（" Or strchar = "[" Or strchar = "<" Or strchar = "＜" Or strchar = "〈" Or strchar = "《" Then
                    strchar = "("
                End If
                If strchar = "）" Or strchar = "]" Or strchar = ">" Or strchar = "＞" Or strchar = "〉" Or strchar = "》" Then
                    strchar = ")"
                End If

                If strchar = "０" Then
                    strchar = "0"
                End If
                If strchar = "１" Then
                    strchar = "1"
                End If
                If strchar = "２" Then
                    strchar = "2"
                End If
                If strchar = "３" Then
                    strchar = "3"
                End If
                If strchar = "４" Then
                    strchar = "4"
                End If
                If strchar = "５" Then
                    strchar = "5"
                End If
                If strchar = "６" Then
                    strchar = "6"
                End If
                If strchar = "７" Then
                    strchar = "7"
                End If
                If strchar = "８" Then
                    strchar = "8"
                End If
                If strchar = "９" Then
                    strchar = "9"
                End If
                newjjbj = newjjbj + Trim(strchar)
            Next

            ' The rewrite changes the caller's table directly rather than a copy.
            objmydata.Rows(i).Item("班别") = newjjbj
        Next
        Return objmydata
    End Function

#End Region



End Class
