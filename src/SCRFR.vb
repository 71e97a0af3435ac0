' Declares part of a Windows Forms dialog: controls bound with WithEvents, form-level working
' values with preset defaults, a constructor and disposal. The constructor runs
' InitializeComponent, and the control fields stay Nothing until something assigns them.
Imports System.Math
Imports System.Drawing.Printing
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HPSF
Imports NPOI.POIFS.FileSystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SCRFR
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents DJFB5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox

    Dim myexceltype As String = "Excel 8.0"
    Dim maxrec As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so each of these two arrays has 13 slots, indexed 0 to 12.
    ''' </summary>
    Dim MYPPPSTRING(12) As String
    Dim MYPPPDATA(12) As Double
    Dim ALL_PJF As Double = 1, ALL_HGL As Double = 1, ALL_ISL As Double = 1, ALL_ZXR As Double = 1
    Dim kimcoun As Integer = 1
    ''' <summary>
    ''' The four MFB values fall from 0.85 to 0.3, while the four djfh values rise from 15 to 95.
    ''' </summary>
    Dim MFB1 As Single = 0.85, MFB2 As Single = 0.75, MFB3 As Single = 0.6, MFB4 As Single = 0.3
    Dim djfh1 As Single = 15, djfh2 As Single = 45, djfh3 As Single = 75, djfh4 As Single = 95
    ''' <summary>
    ''' This runs as a field initializer, so the table already exists when the constructor body
    ''' starts.
    ''' </summary>
    Dim publdatatab As DataTable = New DataTable("QSNEWNPOT")
    Public KIMSC1 As New DataSet


    Dim DKKIMNAME As String

    ''' <summary>
    ''' These arrays have no size and hold Nothing until resized, so indexing them before that
    ''' throws.
    ''' </summary>
    Dim BALL_PJF() As Double
    Dim BALL_HGL() As Double
    Dim BALL_ISL() As Double
    Dim BALL_ZXR() As Double
    Dim BALL_QSKZCOUN() As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is still disposed if freeing the components throws.
        Try
            ' When disposing is False, the managed container is left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
