Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows
Imports System.Windows.Forms
Imports System.Management

''' <summary>
''' Gathers helpers used across the program. They turn a volume serial read through WMI into a
''' number, test a tree node for children, read and write whole text files, and DES-encrypt text to
''' bytes or to a file and back. They also supply a shared random number source and GZip-compress
''' byte arrays. Encrypt and Decrypt, like EncryptFile1 and DecryptFile1, round-trip only when given
''' the same key string, which also serves as the IV. Two printing classes, reached through the
''' module-wide MYP and MYP2 instances, draw a DataGridView onto pages: the caller sets the grid and
''' title, may open the setup, printer and font dialogs, then calls Print or PrintPreview, and the
''' PrintDocument calls back once per page while Shared counters carry the next row and page number
''' between calls.
''' </summary>
Module Module1
    Public MY_FILEPATH As String
    Public BOOL_doupf As Boolean = False
    ''' <summary>
    ''' One generator for the whole module, seeded once from the clock tick count reduced below
    ''' Integer.MaxValue so it fits the Integer seed; getrandomnumbr keeps drawing from it, so quick
    ''' successive calls do not restart the same sequence.
    ''' </summary>
    Private objrandom As New Random(DateTime.Now.Ticks Mod Integer.MaxValue)
    Public getval As Integer
    Public node_check_BOOL As Boolean = False
#Region "gethdserialvalue"
    ''' <summary>
    ''' Looks up the logical disk through WMI, with the argument placed inside the quoted key of the
    ''' object path (for example "C:"), and turns its VolumeSerialNumber text into an Integer. A
    ''' disk that cannot be found makes search.Get throw, and nothing here catches it.
    ''' </summary>
    Public Function getdriveserial(ByVal driceletter As String) As Integer
        Dim searchquery As String = "Win32_logicaldisk='" + driceletter + "'"
        Dim search As ManagementObject = New ManagementObject(searchquery)
        search.Get()
        Dim serial As String = ""
        Dim tt As String
        Dim a, i As Integer
        ' The serial is handled as text, so Trim and the later string functions see its characters
        ' rather than a numeric value.
        tt = Trim(search.Properties("VolumeSerialNumber").Value)
        i = Len(tt)
        a = 1
        ' The loop runs from the first character to the next-to-last, so the last character is
        ' never used. Each character is replaced by its character code as decimal text: for "AB12"
        ' it takes A, B and 1 and builds "65" & "66" & "49" = "656649".
        While a <= i - 1
            serial = serial & Trim(Str(Asc(Mid(tt, a, 1))))
            a = a + 1
        End While
        ' Keeping at most nine digits caps the value at 999999999, which always fits in an
        ' Integer; "656649" takes the short branch and returns 656649. An empty or one-character
        ' serial leaves serial empty, and Val returns 0.
        If Len(serial) >= 9 Then
            Return Val(Mid(serial, 1, 9))
        Else
            Return Val(serial)
        End If
    End Function
#End Region
#Region "判断节点是否有子节点"
    ''' <summary>
    ''' GetNodeCount(False) counts only direct children, not the whole subtree; any exception, such
    ''' as the one from a Nothing node, returns False instead of reaching the caller.
    ''' </summary>
    Public Function MYCHNODE(ByVal MYNODES As TreeNode) As Boolean
        Try
            If MYNODES.GetNodeCount(False) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#Region "读取文档"
    ''' <summary>
    ''' Reads the whole file through File.OpenText, which decodes UTF-8; a missing file or access
    ''' failure throws to the caller. The result is assigned through the function name before the
    ''' reader is closed.
    ''' </summary>
    Public Function READTEXT(ByVal FILENAME As String) As String
        Dim MYREADTEST As StreamReader
        MYREADTEST = File.OpenText(FILENAME)
        READTEXT = MYREADTEST.ReadToEnd
        MYREADTEST.Close()
        MYREADTEST = Nothing
    End Function
#End Region
#Region "写入文件"
    ''' <summary>
    ''' File.CreateText creates the file or truncates an existing one and writes UTF-8, so
    ''' afterwards the file holds exactly TEXT with no newline added; failures throw to the caller.
    ''' </summary>
    Public Sub WRITETEXTTOFILE(ByVal FILENAME As String, ByVal TEXT As String)
        Dim MYWRITETEST As StreamWriter
        MYWRITETEST = File.CreateText(FILENAME)
        MYWRITETEST.Write(TEXT)
        MYWRITETEST.Close()
        MYWRITETEST = Nothing
    End Sub
#End Region
#Region "加密"
    ''' <summary>
    ''' Encrypts a string with DES and writes the raw ciphertext to a file, using the ASCII bytes of
    ''' sKey as both key and IV. DES takes only an 8-byte key and IV, so sKey must be 8 ASCII
    ''' characters; any other length makes the Key assignment throw, which, like a write failure,
    ''' ends in a message box and End, closing the whole program. DecryptFile1 with the same key
    ''' reverses it.
    ''' </summary>
    Public Sub EncryptFile1(ByVal sInputText As String, _
     ByVal sOutputFilename As String, ByVal sKey As String)
        Try
            Dim DES As New System.Security.Cryptography. _
             DESCryptoServiceProvider()

            'Set the secret key for the DES algorithm
            DES.Key = System.Text.Encoding.ASCII.GetBytes(sKey)

            'Set the initialization vector for the DES algorithm
            DES.IV = System.Text.Encoding.ASCII.GetBytes(sKey)
            Dim memStream As New MemoryStream()
            Dim encStream As New CryptoStream(memStream, _
              DES.CreateEncryptor(), _
              CryptoStreamMode.Write)

            ' WriteLine appends a newline, so the text read back by DecryptFile1 ends with that
            ' newline after the original string.
            Dim swEncrypt As New StreamWriter(encStream)

            'Write the text to the memory stream.
            swEncrypt.WriteLine(sInputText)
            ' The writer is closed first: that flushes its buffer into the crypto stream and
            ' closes it, which writes the final padded block. Reading memStream before this would
            ' miss that last block.
            swEncrypt.Close()
            encStream.Close()

            ' ToArray still returns the bytes after the crypto stream has closed memStream. With
            ' the default CBC mode and PKCS7 padding, the output is the plaintext byte count
            ' rounded up to the next multiple of 8, with a whole extra block when it is already a
            ' multiple.
            Dim bytBuffer As Byte() = memStream.ToArray()
            memStream.Close()
            File.WriteAllBytes(sOutputFilename, bytBuffer)
        Catch exError As Exception
            MsgBox(exError.Message)
            End
        End Try
        System.GC.Collect()
    End Sub
#End Region
#Region "解密"
    ''' <summary>
    ''' Reverses EncryptFile1: reads the whole file and decrypts it with the same key-as-IV scheme,
    ''' returning text that still ends with the newline the encryptor added. A missing file, a wrong
    ''' key or altered bytes fail here (a wrong key usually shows up as a padding error), and every
    ''' failure shows a message box and ends the program instead of returning.
    ''' </summary>
    Public Function DecryptFile1(ByVal sInputFilename _
         As String, ByVal sKey As String) As String
        Try
            Dim bytBuffer As Byte() = File.ReadAllBytes(sInputFilename)
            Dim DES As New System.Security.Cryptography. _
 DESCryptoServiceProvider()
            Dim encStream As CryptoStream

            'Set the secret key for the DES algorithm
            DES.Key = System.Text.Encoding.ASCII.GetBytes(sKey)

            'Set the initialization vector for the DES algorithm
            DES.IV = System.Text.Encoding.ASCII.GetBytes(sKey)
            Dim memStream As New MemoryStream(bytBuffer)
            encStream = New CryptoStream(memStream, _
                                DES.CreateDecryptor(), _
                                CryptoStreamMode.Read)

            'Read the data out of the crypto stream.
            Dim srDecrypt As New StreamReader( _
                  CType(encStream, Stream))

            'Copy the decrypted text to a string
            DecryptFile1 = srDecrypt.ReadToEnd()

            'Close the streams.
            srDecrypt.Close()
            encStream.Close()
            memStream.Close()
            memStream.Close()
            Exit Function
        Catch exError As Exception
            MsgBox("文件已损坏,系统无法进行，请重新安装系统")
            End
        End Try
        System.GC.Collect()
    End Function
#End Region
#Region "加密 1"
    ''' <summary>
    ''' Same DES scheme as EncryptFile1, but it returns the ciphertext instead of writing a file and
    ''' lets exceptions, such as a key that is not 8 ASCII bytes, reach the caller. Example: "abc"
    ''' plus the CR LF from WriteLine is 5 UTF-8 bytes, which pads to one 8-byte block; text whose
    ''' bytes plus newline come to exactly 8 gives 16.
    ''' </summary>
    Public Function Encrypt(ByVal PlainText As String, _
 ByVal keystr As String) As Byte()
        Dim DES As New DESCryptoServiceProvider()

        'Set the secret key for the DES algorithm
        DES.Key = System.Text.Encoding.ASCII.GetBytes(keystr)

        'Set the initialization vector for the DES algorithm
        DES.IV = System.Text.Encoding.ASCII.GetBytes(keystr)
        Dim memStream As New MemoryStream()
        Dim encStream As New CryptoStream(memStream, _
              DES.CreateEncryptor(), _
              CryptoStreamMode.Write)

        Dim swEncrypt As New StreamWriter(encStream)

        'Write the text to the memory stream.
        swEncrypt.WriteLine(PlainText)

        ' Closing the writer also closes encStream and writes the final padded block, so it has to
        ' happen before ToArray.
        swEncrypt.Close()
        encStream.Close()

        'Fetch the encrypted text into a byte array.
        Dim bytBuffer As Byte()
        bytBuffer = memStream.ToArray()
        memStream.Close()
        Return bytBuffer
    End Function
#End Region
#Region "解密 1"
    ''' <summary>
    ''' Inverse of Encrypt: given its output and the same key string, returns the original text
    ''' followed by the newline Encrypt added. A bad key length, a wrong key or damaged bytes throw
    ''' to the caller.
    ''' </summary>
    Public Function Decrypt(ByVal CypherText As Byte(), _
            ByVal keystr As String) As String
        Dim DES As New DESCryptoServiceProvider()
        Dim encStream As CryptoStream

        'Set the secret key for the DES algorithm
        DES.Key = System.Text.Encoding.ASCII.GetBytes(keystr)

        'Set the initialization vector for the DES algorithm
        DES.IV = System.Text.Encoding.ASCII.GetBytes(keystr)
        Dim memStream As New MemoryStream(CypherText)
        encStream = New CryptoStream(memStream, _
                                          DES.CreateDecryptor(), _
                                          CryptoStreamMode.Read)

        'Read the data out of the crypto stream.
        Dim srDecrypt As New StreamReader( _
              CType(encStream, Stream))

        'Copy the decrypted text to a string
        Decrypt = srDecrypt.ReadToEnd()

        'Close the streams.
        srDecrypt.Close()
        encStream.Close()
        memStream.Close()
        memStream.Close()
    End Function
#End Region
#Region "Random Number"
    ''' <summary>
    ''' Random.Next excludes its upper bound, so high + 1 makes the range inclusive: the defaults
    ''' give 1 to 100, and low = high returns low. high = Integer.MaxValue overflows the addition,
    ''' and low greater than high + 1 makes Next throw.
    ''' </summary>
    Public Function getrandomnumbr(Optional ByVal low As Integer = 1, Optional ByVal high As Integer = 100) As Integer
        Return objrandom.Next(low, high + 1)
    End Function
#End Region
#Region "GZip"
    ''' <summary>
    ''' GZip-compresses a byte array in memory and returns a new array holding the complete GZip
    ''' stream, which byteDecompress reverses. Empty input still returns header and footer bytes;
    ''' Nothing throws when its Length is read.
    ''' </summary>
    Public Function byteCompress(ByVal bytes As Byte()) As Byte()

        Dim objInput As System.IO.MemoryStream = Nothing
        Dim objOutput As System.IO.MemoryStream = Nothing
        Dim objCompress As System.IO.Compression.GZipStream = Nothing
        Dim _Buffer As Byte()

        Try

            objInput = New System.IO.MemoryStream()
            objOutput = New System.IO.MemoryStream()

            ' The third argument leaves objOutput open when the compressor closes, so its bytes
            ' can still be read below.
            objCompress = New System.IO.Compression.GZipStream(objOutput, System.IO.Compression.CompressionMode.Compress, True)

            objCompress.Write(bytes, 0, bytes.Length)
            ' Closing the compressor flushes the remaining compressed data and writes the GZip
            ' footer; objOutput is complete only after this.
            objCompress.Close()
            objCompress = Nothing

            ' The buffer is sized to the stream length exactly. After rewinding, MemoryStream.Read
            ' returns every remaining requested byte in one call, and any shorter count is turned
            ' into an exception.
            ReDim _Buffer(CInt(objOutput.Length) - 1)

            objOutput.Position = 0

            Dim _Readed As Integer = objOutput.Read(_Buffer, 0, CInt(objOutput.Length))

            If _Readed <> _Buffer.Length Then

                Throw New Exception()

            End If

            objOutput.Close()
            objOutput = Nothing

            Return _Buffer

        Catch ex As Exception

            Throw ex

        Finally

            ' Streams still referenced here are closed on every exit path, whether an exception
            ' cut the block short or, as with objInput, they were never set to Nothing.
            If objCompress IsNot Nothing Then

                objCompress.Close()

            End If

            If objInput IsNot Nothing Then

                objInput.Close()

            End If

            If objOutput IsNot Nothing Then

                objOutput.Close()

            End If

        End Try

    End Function
    ''' <summary>
    ''' Decompresses GZip data such as byteCompress produces and returns the original bytes. Data
    ''' that is not valid GZip throws during the read in Copy, and the exception reaches the caller
    ''' after the streams are closed.
    ''' </summary>
    Public Function byteDecompress(ByVal ret_ByteToPara As Byte()) As Byte()

        Dim objInput As System.IO.MemoryStream = Nothing
        Dim objOutput As System.IO.MemoryStream = Nothing
        Dim objDecompress As System.IO.Compression.GZipStream = Nothing

        Try
            ' The input is copied into a stream sized to it and rewound, so the decompressor reads
            ' from the first byte.
            objInput = New System.IO.MemoryStream(ret_ByteToPara.Length)
            objOutput = New System.IO.MemoryStream()
            objInput.Write(ret_ByteToPara, 0, ret_ByteToPara.Length)
            objInput.Seek(0, SeekOrigin.Begin)

            objDecompress = New System.IO.Compression.GZipStream(objInput, System.IO.Compression.CompressionMode.Decompress)
            ' The decompressed size is not known in advance and may far exceed the input, so it is
            ' pulled through Copy in 4 KB chunks until the end.
            Copy(objDecompress, objOutput)

            objOutput.Position = 0
            ' Exact-size result: with objOutput rewound, one Read copies all of it.
            Dim _Return_Value As Byte() = New Byte(CInt(objOutput.Length) - 1) {}
            objOutput.Read(_Return_Value, 0, _Return_Value.Length)
            Return _Return_Value

        Catch ex As Exception

            Throw ex

        Finally

            If objDecompress IsNot Nothing Then
                objDecompress.Close()

            End If

            If objInput IsNot Nothing Then
                objInput.Close()

            End If

            If objOutput IsNot Nothing Then
                objOutput.Close()

            End If

        End Try

    End Function
    ''' <summary>
    ''' Copies a stream to its end in 4096-byte chunks; a Read of 0 marks the end, and each write
    ''' uses only the count actually read, so a short last chunk writes no stale bytes.
    ''' </summary>
    Private Sub Copy(ByRef objSourceStream As IO.Stream, ByRef objDestStream As IO.Stream)
        Dim totalRead As Integer = 0
        Dim totalWrite As Integer = 0
        While True
            Dim bytes(4095) As Byte

            Dim read As Integer = objSourceStream.Read(bytes, 0, 4096)


            If read = 0 Then
                Exit While
            End If

            objDestStream.Write(bytes, 0, read)
            totalRead += read
            totalWrite += read

        End While

    End Sub

#End Region
    ''' <summary>
    ''' Module-wide instances, one per layout, so forms can share the same grid, title and dialog
    ''' settings.
    ''' </summary>
    Public MYP As New previewgrid
    Public MYP2 As New previewgrid2
    ''' <summary>
    ''' Prints a DataGridView as one ruled table: the title centred over the table, a header row,
    ''' then as many data rows as fit on each page, with "-n-" at the foot of each page.
    ''' MyDataGridView must be set before printing, because pd_PrintMain uses DGV without checking
    ''' it.
    ''' </summary>
    Public Class previewgrid
        Private WithEvents PrintDocument1 As New Printing.PrintDocument 'Printing控件的Printocument
        Private WithEvents PageSetupDialog1 As New PageSetupDialog 'Windows窗体控件
        Private WithEvents FontDialog1 As New FontDialog 'Windows窗体控件
        Private WithEvents PrintPreviewDialog1 As New PrintPreviewDialog 'Windows窗体控件
        Private WithEvents printnameobj As New PrintDialog 'Windows窗体控件

        Private DGV As DataGridView 'DataGridView实例
        Private strTitle As String 'title of document
        Private tsiDisplayStyle As ToolStripItemDisplayStyle = ToolStripItemDisplayStyle.Image 'image of toolstrip icon
        Private tirTextImageRelation As TextImageRelation = TextImageRelation.ImageAboveText 'text aligment in strip icon
        Private wInc As Single = 5 'width offset of page
        Private hInc As Single = 5 'height offset of page
        Private MainStartHeigth As Single 'scope of document tableititle in page 
        Private StartHeigth As Single 'start contents scope in page
        Private StartPos As Single 'start contetns pos in page
        Private PrintFont As New Font("arial", 9) 'orginal font of document 
        Private ColumnsWidth() As Single 'column width in page
        Private orgColumnsWidth() As Single 'real column width in file
        Private RowHeigth As Single 'row height in page
        ''' <summary>
        ''' Percentage used by GetFitHeightOfRow and set through Rowzoom; values above 100 make rows
        ''' taller.
        ''' </summary>
        Private RowHeigthzoom As Integer = 100 'row height zoom in page
        ''' <summary>
        ''' Both counters are Shared: every previewgrid instance reads and advances the same page
        ''' number and next-row index. pd_BeginPrint and the end of the last page reset them.
        ''' </summary>
        Private Shared pNo As Integer = 1 'Page no
        Private Shared hi As Integer = 0 'Recode flag

        Public Sub New()
            AddHandler PrintDocument1.PrintPage, AddressOf pd_PrintMain 'connect printdocumnet object to printing memthod
        End Sub

        ' A print or preview always starts at the first row and page, even when the last one
        ' was cancelled before its last page.
        Private Sub pd_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument1.BeginPrint
            hi = 0
            pNo = 1
        End Sub

#Region "Get Method for Rowzoom and DataGridView"
        Public Property MyDataGridView() As DataGridView
            Get
                Return DGV
            End Get
            Set(ByVal value As DataGridView)
                DGV = value
            End Set
        End Property

        Public Property Rowzoom() As Integer
            Get
                Return RowHeigthzoom
            End Get
            Set(ByVal value As Integer)
                RowHeigthzoom = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return strTitle
            End Get
            Set(ByVal value As String)
                strTitle = value
            End Set
        End Property
#End Region

#Region "Proccessing element in document"

        ''' <summary>
        ''' Measures, in PrintFont, the widest text of each visible column, either its header or any
        ''' non-empty cell, into orgColumnsWidth. Hidden columns keep 0 in both arrays. It runs at
        ''' the start of every page, so each page is laid out from the grid's current contents; the
        ''' on-screen widths copied into ColumnsWidth are replaced later by GetFitWidthOfColumn.
        ''' </summary>
        Private Sub GetLargestWidthOfColumn( _
        ByVal g As System.Drawing.Graphics)
            ReDim ColumnsWidth(DGV.Columns.Count - 1)
            ReDim orgColumnsWidth(DGV.Columns.Count - 1)

            For i = 0 To DGV.Columns.Count - 1
                If DGV.Columns(i).Visible = False Then
                    Continue For
                Else
                    ColumnsWidth(i) = DGV.Columns(i).Width
                End If
            Next

            For i = 0 To DGV.Columns.Count - 1
                If DGV.Columns(i).Visible = False Then
                    Continue For
                Else
                    Dim cl As DataGridViewColumn = DGV.Columns(i)
                    Dim SizeC As SizeF = g.MeasureString(cl.HeaderText, PrintFont)
                    orgColumnsWidth(i) = SizeC.Width


                    ' Each visible column overwrites it, so the header text height of the last
                    ' visible column is what GetFitHeightOfRow later scales.
                    RowHeigth = SizeC.Height

                    cl.Dispose()

                    For j As Integer = 0 To DGV.Rows.Count - 1
                        Dim mr As DataGridViewRow = DGV.Rows(j)

                        ' Nothing and DBNull cells are skipped, so they never widen a column.
                        If mr.Cells(i).Value IsNot Nothing AndAlso _
                        Not IsDBNull(mr.Cells(i).Value) Then
                            SizeC = g.MeasureString( _
                            mr.Cells(i).Value.ToString, PrintFont)

                            If (orgColumnsWidth(i) < SizeC.Width) Then
                                orgColumnsWidth(i) = SizeC.Width
                            End If
                        End If
                        mr.Dispose()
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Finds the largest whole percentage, from 100 down to 1, at which the measured widths
        ''' plus wInc per column fit in pWidth, and leaves ColumnsWidth at that scale; hidden
        ''' columns still add wInc. Example: widths 300 and 200 with pWidth 400 give 234 + 156 + 10
        ''' = 400 at 78, which fits, while 79 gives 405, so 78 is returned. If even 1 does not fit,
        ''' the loop ends returning 0 with widths left at 1 percent.
        ''' </summary>
        Private Function GetFitWidthOfColumn( _
        ByVal pWidth As Single) As Integer
            Dim ColumnCount As Integer = orgColumnsWidth.Length
            Dim scal As Integer = 100
            Do
                Dim AllWidth As Single = 0

                For i As Integer = 0 To ColumnCount - 1
                    ColumnsWidth(i) = orgColumnsWidth(i) * scal / 100
                    AllWidth += orgColumnsWidth(i) * scal / 100 + wInc
                Next

                If (AllWidth <= pWidth) Then Exit Do
                scal -= 1
            Loop While (scal >= 1)

            Return scal
        End Function

        ''' <summary>
        ''' Makes rows taller as columns narrow, so text that wraps inside its cell rectangle has
        ''' room; only columns shrink, PrintFont does not. The multiplier is Fix(RowHeigthzoom /
        ''' pScale + 1): at zoom 100, scale 100 gives 2, scale 78 gives Fix(2.28) = 2 and scale 50
        ''' gives 3. A text height of 14 with multiplier 2 becomes 14 * 2 + 5 = 33. It scales the
        ''' height just measured, so it must follow GetLargestWidthOfColumn.
        ''' </summary>
        Private Sub GetFitHeightOfRow(ByVal pScale As Integer)
            Me.RowHeigth = Me.RowHeigth * _
                (Fix(RowHeigthzoom / pScale + 1)) + hInc
        End Sub

#End Region

#Region "Print events"


        ''' <summary>
        ''' Handles PrintPage. It lays out from scratch, draws the header row, then rows from the
        ''' Shared index hi until they run out or the y position reaches MarginBounds.Height. It
        ''' then draws the title, closing lines and page number and tells the PrintDocument whether
        ''' another page follows. hi carries the next row between calls, so each page resumes where
        ''' the previous one stopped.
        ''' </summary>
        Private Sub pd_PrintMain(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim TitleL As String
            TitleL = Me.Title
            ' Integer title size: PrintFont.Size plus 5, converted with rounding, so the default
            ' 9-point font gives 14.
            Dim TitlePrintFont As Integer = PrintFont.Size + 5
            Dim s As SizeF
            Dim g As Graphics = e.Graphics
            Me.GetLargestWidthOfColumn(g)
            Me.GetFitHeightOfRow(Me.GetFitWidthOfColumn( _
            e.MarginBounds.Width))
            s = e.Graphics.MeasureString(TitleL, New Font("宋体", TitlePrintFont, FontStyle.Bold))
            ' Title band: with a top margin of 100 and title height 20, MainStartHeigth is 120 and
            ' the header row starts at (120 - 20) / 2 + 20 = 70.
            MainStartHeigth = s.Height + e.MarginBounds.Top
            StartHeigth = (MainStartHeigth - s.Height) / 2 + s.Height
            StartPos = e.MarginBounds.Left
            For i = 0 To DGV.Columns.Count - 1
                If DGV.Columns(i).Visible = False Then
                    Continue For
                End If
                Dim cl As DataGridViewColumn = DGV.Columns(i)
                ' Header text is inset by wInc and hInc. Only the top and left edges of each cell
                ' are drawn here; the table's right and bottom edges come from the lines after the
                ' row loop.
                g.DrawString(cl.HeaderText, PrintFont, Brushes.Black, _
                   New RectangleF(StartPos + wInc, StartHeigth + hInc, ColumnsWidth(i) - wInc, RowHeigth - hInc))
                g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos + ColumnsWidth(i), StartHeigth)
                g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)

                StartPos += ColumnsWidth(i)
            Next

            StartHeigth += RowHeigth

            While (hi < DGV.Rows.Count And StartHeigth < e.MarginBounds.Height)
                StartPos = e.MarginBounds.Left

                For k = 0 To DGV.Columns.Count - 1
                    If DGV.Columns(k).Visible = False Then
                        Continue For
                    End If
                    Dim wki As Single = ColumnsWidth(k)
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos + wki, StartHeigth)
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)
                    StartPos += wki
                    Try
                        ' DBNull cells are left blank; a cell whose drawing throws shows its
                        ' message, and printing goes on with the next cell.
                        If Not IsDBNull(DGV.Rows(hi).Cells(k).Value) Then
                            g.DrawString(DGV.Rows(hi).Cells(k).Value, PrintFont, Brushes.Black, _
                                 New RectangleF(StartPos - wki + 2, StartHeigth + 3, wki + 2, RowHeigth))
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                StartHeigth += RowHeigth
                hi += 1
            End While

            ' StartPos is now the table's right edge. When the table is narrower than the
            ' full-size title, the font shrinks one point at a time until the title fits, then it
            ' is centred over the table at y = (MainStartHeigth - s.Height) / 2, e.g. 50 in the
            ' example above; if no size fits, no title is drawn.
            If StartPos < e.MarginBounds.Left + s.Width Then
                For j As Integer = TitlePrintFont To 1 Step -1
                    s = e.Graphics.MeasureString(Title, New Font("宋体", j, FontStyle.Bold))
                    If (s.Width < StartPos - e.MarginBounds.Left) Then
                        g.DrawString(TitleL, New Font("宋体", j, FontStyle.Bold), Brushes.Black, (StartPos - e.MarginBounds.Left - s.Width) / 2 + e.MarginBounds.Left, (MainStartHeigth - s.Height) / 2)
                        Exit For
                    End If
                Next
            Else
                g.DrawString(TitleL, New Font("宋体", TitlePrintFont, FontStyle.Bold), Brushes.Black, (StartPos - e.MarginBounds.Left - s.Width) / 2 + e.MarginBounds.Left, (MainStartHeigth - s.Height) / 2)
            End If
            ' Closes the table with a bottom line under the last row and a right edge running from
            ' the header top to that line.
            g.DrawLine(Pens.Black, e.MarginBounds.Left, StartHeigth, StartPos, StartHeigth)
            g.DrawLine(Pens.Black, StartPos, (MainStartHeigth - s.Height) / 2 + s.Height, StartPos, StartHeigth)
            ' The row loop stops only when rows run out or y reaches the limit, so this branch is
            ' taken exactly when rows remain. The number goes just below the table; Str puts a
            ' leading space before positive numbers, which Trim removes, giving "-3-" for page 3.
            If StartHeigth + RowHeigth > e.MarginBounds.Height And hi < DGV.Rows.Count Then
                StartPos = e.MarginBounds.Left + 5
                StartHeigth = StartHeigth + 2
                g.DrawString("-" & Trim(Str(pNo)) & "-", PrintFont, Brushes.Black, StartPos, StartHeigth)
                e.HasMorePages = True
                pNo += 1
                StartPos = e.MarginBounds.Left
                StartHeigth = e.MarginBounds.Top
            Else
                StartPos = e.MarginBounds.Left + 5
                StartHeigth = StartHeigth + 2
                g.DrawString("-" & Trim(Str(pNo)) & "-", PrintFont, Brushes.Black, StartPos, StartHeigth)
                e.HasMorePages = False
            End If
            ' After the last row the Shared counters are reset, so the next print or preview
            ' starts from row 0 and page 1.
            If hi >= DGV.Rows.Count Then
                hi = 0
                pNo = 1
            End If
        End Sub
#End Region

#Region "Print functions control"
        ''' <summary>
        ''' The dialog result is not checked; the dialog's PageSettings are copied back either way
        ''' and used by later prints and previews.
        ''' </summary>
        Sub PageSetup()
            PageSetupDialog1.Document = PrintDocument1
            PageSetupDialog1.ShowDialog()
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
        End Sub

        ''' <summary>
        ''' Preview runs the same BeginPrint and PrintPage handlers as Print, so it shows the same
        ''' pagination.
        ''' </summary>
        Sub PrintPreview()
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.ShowDialog()
        End Sub

        ''' <summary>
        ''' The printer chosen in the dialog is copied into PrintDocument1; Print then uses it
        ''' without showing another dialog.
        ''' </summary>
        Sub PrintName()
            printnameobj.ShowDialog()
            PrintDocument1.PrinterSettings = printnameobj.PrinterSettings
        End Sub

        ''' <summary>
        ''' The chosen font drives column measuring and cell text, and the title size is this font's
        ''' size plus 5.
        ''' </summary>
        Sub PrintPreviewFont()
            FontDialog1.ShowDialog()
            PrintFont = FontDialog1.Font
        End Sub


        ''' <summary>
        ''' Prints straight to the printer in PrinterSettings; BeginPrint resets the counters first.
        ''' </summary>
        Sub Print()
            PrintDocument1.Print()
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Prints a DataGridView as one block per record instead of one table: each block repeats the
    ''' title, the header row and a single data row, followed by a dashed separator. Sizing,
    ''' dialogs, Shared counters and page-number logic follow previewgrid; the page layout in
    ''' pd_PrintMain differs.
    ''' </summary>
    Public Class previewgrid2
        Private WithEvents PrintDocument1 As New Printing.PrintDocument 'Printing控件的Printocument
        Private WithEvents PageSetupDialog1 As New PageSetupDialog 'Windows窗体控件
        Private WithEvents FontDialog1 As New FontDialog 'Windows窗体控件
        Private WithEvents PrintPreviewDialog1 As New PrintPreviewDialog 'Windows窗体控件
        Private WithEvents printnameobj As New PrintDialog 'Windows窗体控件

        Private DGV As DataGridView 'DataGridView实例
        Private strTitle As String 'title of document
        Private tsiDisplayStyle As ToolStripItemDisplayStyle = ToolStripItemDisplayStyle.Image 'image of toolstrip icon
        Private tirTextImageRelation As TextImageRelation = TextImageRelation.ImageAboveText 'text aligment in strip icon
        Private wInc As Single = 5 'width offset of page
        Private hInc As Single = 5 'height offset of page
        Private MainStartHeigth As Single 'scope of document tableititle in page 
        Private StartHeigth As Single 'start contents scope in page
        Private StartPos As Single 'start contetns pos in page
        Private PrintFont As New Font("arial", 9) 'orginal font of document 
        Private ColumnsWidth() As Single 'column width in page
        Private orgColumnsWidth() As Single 'real column width in file
        Private RowHeigth As Single 'row height in page
        Private RowHeigthzoom As Integer = 100 'row height zoom in page
        ''' <summary>
        ''' Shared across previewgrid2 instances and kept apart from previewgrid's own counters.
        ''' </summary>
        Private Shared pNo As Integer = 1 'Page no
        Private Shared hi As Integer = 0 'Recode flag

        Public Sub New()
            AddHandler PrintDocument1.PrintPage, AddressOf pd_PrintMain 'connect printdocumnet object to printing memthod
        End Sub

        ' A print or preview always starts at the first row and page, even when the last one
        ' was cancelled before its last page.
        Private Sub pd_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument1.BeginPrint
            hi = 0
            pNo = 1
        End Sub

#Region "Get Method for Rowzoom and DataGridView"
        Public Property MyDataGridView() As DataGridView
            Get
                Return DGV
            End Get
            Set(ByVal value As DataGridView)
                DGV = value
            End Set
        End Property

        Public Property Rowzoom() As Integer
            Get
                Return RowHeigthzoom
            End Get
            Set(ByVal value As Integer)
                RowHeigthzoom = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return strTitle
            End Get
            Set(ByVal value As String)
                strTitle = value
            End Set
        End Property
#End Region

#Region "Proccessing element in document"

        ''' <summary>
        ''' Same measuring as in previewgrid: widest header or cell text per visible column in
        ''' PrintFont, hidden columns left at 0, and RowHeigth taken from a header's text height.
        ''' </summary>
        Private Sub GetLargestWidthOfColumn( _
        ByVal g As System.Drawing.Graphics)
            ReDim ColumnsWidth(DGV.Columns.Count - 1)
            ReDim orgColumnsWidth(DGV.Columns.Count - 1)

            For i = 0 To DGV.Columns.Count - 1
                If DGV.Columns(i).Visible = False Then
                    Continue For
                Else
                    ColumnsWidth(i) = DGV.Columns(i).Width
                End If
            Next

            For i = 0 To DGV.Columns.Count - 1
                If DGV.Columns(i).Visible = False Then
                    Continue For
                Else
                    Dim cl As DataGridViewColumn = DGV.Columns(i)
                    Dim SizeC As SizeF = g.MeasureString(cl.HeaderText, PrintFont)
                    orgColumnsWidth(i) = SizeC.Width


                    RowHeigth = SizeC.Height

                    cl.Dispose()

                    For j As Integer = 0 To DGV.Rows.Count - 1
                        Dim mr As DataGridViewRow = DGV.Rows(j)

                        If mr.Cells(i).Value IsNot Nothing AndAlso _
                        Not IsDBNull(mr.Cells(i).Value) Then
                            SizeC = g.MeasureString( _
                            mr.Cells(i).Value.ToString, PrintFont)

                            If (orgColumnsWidth(i) < SizeC.Width) Then
                                orgColumnsWidth(i) = SizeC.Width
                            End If
                        End If
                        mr.Dispose()
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same fitting as in previewgrid: the largest percentage from 100 down at which the widths
        ''' plus wInc each fit pWidth, or 0 if none does.
        ''' </summary>
        Private Function GetFitWidthOfColumn( _
        ByVal pWidth As Single) As Integer
            Dim ColumnCount As Integer = orgColumnsWidth.Length
            Dim scal As Integer = 100
            Do
                Dim AllWidth As Single = 0

                For i As Integer = 0 To ColumnCount - 1
                    ColumnsWidth(i) = orgColumnsWidth(i) * scal / 100
                    AllWidth += orgColumnsWidth(i) * scal / 100 + wInc
                Next

                If (AllWidth <= pWidth) Then Exit Do
                scal -= 1
            Loop While (scal >= 1)

            Return scal
        End Function

        ''' <summary>
        ''' Row height becomes RowHeigth * Fix(RowHeigthzoom / pScale + 1) + hInc, e.g. 14 * 2 + 5 =
        ''' 33 at zoom 100 and scale 100.
        ''' </summary>
        Private Sub GetFitHeightOfRow(ByVal pScale As Integer)
            Me.RowHeigth = Me.RowHeigth * _
                (Fix(RowHeigthzoom / pScale + 1)) + hInc
        End Sub

#End Region

#Region "Print events"

        ''' <summary>
        ''' Handles PrintPage. After the same measuring and fitting, it draws blocks from the Shared
        ''' row index hi until rows run out or the next block would start at or past
        ''' MarginBounds.Height. The size s is measured in the bold title font only to place the
        ''' title; the title itself is drawn in PrintFont.
        ''' </summary>
        Private Sub pd_PrintMain(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim TitleL As String
            TitleL = Me.Title
            Dim TitlePrintFont As Integer = PrintFont.Size + 5
            Dim s As SizeF
            Dim g As Graphics = e.Graphics
            Me.GetLargestWidthOfColumn(g)
            Me.GetFitHeightOfRow(Me.GetFitWidthOfColumn( _
            e.MarginBounds.Width))
            s = e.Graphics.MeasureString(TitleL, New Font("宋体", TitlePrintFont, FontStyle.Bold))
            ' No separate title band: the first block starts at the top margin and carries its own
            ' title.
            MainStartHeigth = e.MarginBounds.Top

            StartHeigth = MainStartHeigth
            While (hi < DGV.Rows.Count And StartHeigth < e.MarginBounds.Height)
                StartPos = e.MarginBounds.Left

                ' The title's x is the left margin plus a quarter of the page width left over
                ' after the measured title width; an 850-wide page with s.Width 100 gives left +
                ' 187.5.
                g.DrawString(TitleL, PrintFont, Brushes.Black, _
                StartPos + (e.PageBounds.Width - s.Width) / 4, StartHeigth)
                StartHeigth = StartHeigth + s.Height

                For i = 0 To DGV.Columns.Count - 1
                    If DGV.Columns(i).Visible = False Then
                        Continue For
                    End If
                    Dim cl As DataGridViewColumn = DGV.Columns(i)
                    g.DrawString(cl.HeaderText, PrintFont, Brushes.Black, _
                       New RectangleF(StartPos + wInc, StartHeigth + hInc, ColumnsWidth(i) - wInc, RowHeigth - hInc))
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos + ColumnsWidth(i), StartHeigth)
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)

                    StartPos += ColumnsWidth(i)
                Next

                ' Unlike previewgrid, each header row and data row gets its own right edge line.
                g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)

                StartHeigth += RowHeigth

                StartPos = e.MarginBounds.Left

                For k = 0 To DGV.Columns.Count - 1
                    If DGV.Columns(k).Visible = False Then
                        Continue For
                    End If
                    Dim wki As Single = ColumnsWidth(k)
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos + wki, StartHeigth)
                    g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)
                    StartPos += wki
                    Try
                        If Not IsDBNull(DGV.Rows(hi).Cells(k).Value) Then
                            g.DrawString(DGV.Rows(hi).Cells(k).Value, PrintFont, Brushes.Black, _
                                 New RectangleF(StartPos - wki + 2, StartHeigth + 3, wki + 2, RowHeigth))
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                g.DrawLine(Pens.Black, StartPos, StartHeigth, StartPos, StartHeigth + RowHeigth)

                StartHeigth += RowHeigth
                g.DrawLine(Pens.Black, e.MarginBounds.Left, StartHeigth, StartPos, StartHeigth)

                StartPos = e.MarginBounds.Left
                ' Block spacing is 0.7 row height, the separator text, then another 0.7 row. With
                ' title height 20, row height 33 and separator height 14, a block takes 20 + 33 +
                ' 33 + 23.1 + 14 + 23.1 = 146.2 units.
                StartHeigth = StartHeigth + RowHeigth * 0.7
                Dim chars As String = "----  -----  ----  ----  ---  --- ---  ----  -----  ----  ----  ---- ----"
                Dim s1 As SizeF = e.Graphics.MeasureString(chars, PrintFont)
                g.DrawString(chars, PrintFont, Brushes.Black, StartPos, StartHeigth)
                StartHeigth = StartHeigth + s1.Height
                StartHeigth = StartHeigth + RowHeigth * 0.7
                hi = hi + 1
            End While


            ' Same page-end rule as previewgrid: the branch depends only on whether rows remain,
            ' and the number goes just below the last block.
            If StartHeigth + RowHeigth > e.MarginBounds.Height And hi < DGV.Rows.Count Then
                StartPos = e.MarginBounds.Left + 5
                StartHeigth = StartHeigth + 2
                g.DrawString("-" & Trim(Str(pNo)) & "-", PrintFont, Brushes.Black, StartPos, StartHeigth)
                e.HasMorePages = True
                pNo += 1
                StartPos = e.MarginBounds.Left
                StartHeigth = e.MarginBounds.Top
            Else
                StartPos = e.MarginBounds.Left + 5
                StartHeigth = StartHeigth + 2
                g.DrawString("-" & Trim(Str(pNo)) & "-", PrintFont, Brushes.Black, StartPos, StartHeigth)
                e.HasMorePages = False
            End If
            ' Reset after the last record, so the next run starts at row 0 and page 1.
            If hi >= DGV.Rows.Count Then
                hi = 0
                pNo = 1
            End If
        End Sub
#End Region

#Region "Print functions control"
        Sub PageSetup()
            PageSetupDialog1.Document = PrintDocument1
            PageSetupDialog1.ShowDialog()
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
        End Sub

        ''' <summary>
        ''' Uses the same handlers as Print, so the preview matches the printed blocks.
        ''' </summary>
        Sub PrintPreview()
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.ShowDialog()
        End Sub

        Sub PrintName()
            printnameobj.ShowDialog()
            PrintDocument1.PrinterSettings = printnameobj.PrinterSettings
        End Sub

        ''' <summary>
        ''' In this layout the font applies to the title, the headers, the cells and the separator.
        ''' </summary>
        Sub PrintPreviewFont()
            FontDialog1.ShowDialog()
            PrintFont = FontDialog1.Font
        End Sub


        Sub Print()
            PrintDocument1.Print()
        End Sub
#End Region

    End Class

End Module
