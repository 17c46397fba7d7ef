Imports System.IO
Imports System.Data.OleDb
Imports System.Text
Imports System
Imports System.Security.Cryptography
Imports System.Net
Imports System.Threading
Imports System.Drawing
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the one active watcher over myfolder2. Nothing means no watching is in progress.
    ''' Watch_Start returns early while this is set, and Watch_Stop disposes it and sets it back to
    ''' Nothing. The two calls must stay paired, or a later start is skipped without notice.
    ''' </summary>
    Private watcher As System.IO.FileSystemWatcher

    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Stamps a banner onto the picture now in PictureBox1 and saves the result as the JPEG file
    ''' image10 in myfolder. PictureBox1.Image must already hold a bitmap, and Timer4_Tick loads one
    ''' with Picture_Read3 just before calling this. Graphics.FromImage draws into that same bitmap,
    ''' so the banner becomes part of the displayed picture.
    ''' </summary>
    Sub Write_Report()

        Dim pos As New System.Drawing.PointF
        pos.X = 5
        pos.Y = 2


        If File.Exists(myfolder & "\image10") Then
            Kill(myfolder & "\image10")
        End If


        ' The font is copied from TextBox11, so the banner follows that box's font and style.
        Dim G As Graphics = Graphics.FromImage(Me.PictureBox1.Image)
        Dim F As New System.Drawing.Font(TextBox11.Font, TextBox11.Font.Style)
        Dim messageX As String

        ' The banner is built from the call in TextBox1 and is also shown in TextBox11, which
        ' DrawString then reads.
        messageX = "EasyPal HTML/Video de " & TextBox1.Text
        TextBox11.Text = messageX

        ' CheckBox2 picks the colours: checked gives blue text on a white strip, unchecked gives
        ' white text on black. The strip is 170 by 12 pixels at (2,2) and the text starts at
        ' (5,2), so a longer text runs past the strip.
        If CheckBox2.Checked = True Then
            G.FillRectangle(Brushes.White, 2, 2, 170, 12)
            G.DrawString(TextBox11.Text, F, Brushes.Blue, pos)
        Else
            G.FillRectangle(Brushes.Black, 2, 2, 170, 12)
            G.DrawString(TextBox11.Text, F, Brushes.White, pos)
        End If
        G.Dispose()
        F.Dispose()


        ' Drawing into the image does not repaint the control, so Refresh makes the banner
        ' visible.
        Me.PictureBox1.Refresh()

        Using fs As New FileStream(myfolder & "\image10", FileMode.Create)
            PictureBox1.Image.Save(fs, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using

    End Sub

    ''' <summary>
    ''' Uploads checknew_off.jpg as checknew.jpg under FTP_Name with the TextBox3 and TextBox4
    ''' credentials. It does this only when that local file exists and otherwise returns without
    ''' changing anything. Because of On Error Resume Next, a failing upload statement is passed
    ''' over.
    ''' </summary>
    Private Sub Digisite_Off()

        On Error Resume Next

        If Not File.Exists(my_Path & "\checknew_off.jpg") Then
            Exit Sub
        End If
        TextBox10.Text = "Closing Program"

        ' UpLoad_FTP parses ToFile as a Uri, so FTP_Name has to form a valid absolute URI with the
        ' appended name.
        UpLoad_FTP(TextBox3.Text, TextBox4.Text, my_Path & "\checknew_off.jpg", FTP_Name & "\checknew.jpg")
        Exit Sub

        If Err.Number <> 0 Then
            Err.Clear()
        End If

        Resume Next
    End Sub


    ''' <summary>
    ''' The caption names the banner text colour that Write_Report will draw.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Me.CheckBox2.Checked = False Then
            Me.CheckBox2.Text = "White"

        Else
            Me.CheckBox2.Text = "Blue"

        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        OpenFileDialog1.InitialDirectory = my_Path & "\EasyPal_Front"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            CFG_File = OpenFileDialog1.FileName
            Me.TextBox10.Text = CFG_File
            Dim ii As Integer
            ii = 1
            Dim stRead As StreamReader
            Dim stDat As String
            If File.Exists(CFG_File) Then
                ' Encoding.Default reads the file in the system's ANSI code page, not UTF-8.
                stRead = New StreamReader(CFG_File, System.Text.Encoding.Default)
                Do
                    stDat = stRead.ReadLine()
                    If stDat Is Nothing Then Exit Do
                    If ii = 1 Then
                        Me.TextBox1.Text = stDat
                    End If
                    If ii = 2 Then
                        Me.TextBox2.Text = stDat
                    End If
                    If ii = 3 Then
                        Me.TextBox3.Text = stDat
                    End If
                    If ii = 4 Then
                        Me.TextBox4.Text = stDat
                    End If
                    If ii = 5 Then
                        Me.TextBox13.Text = stDat
                    End If
                    ' ii counts lines from 1, so the third line read lands in TextBox3.
                    ii = ii + 1
                Loop Until stDat Is Nothing   'ファイルから読み込んだ文字列がなくなるまで繰り返し
                stRead.Close()
            End If
            FTP_Setting()
        End If

    End Sub

    ''' <summary>
    ''' MojiSet runs before Note_Read, and Note_Read chooses the Japanese or English note file from
    ''' CheckBox4.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        Call MojiSet()
        Call Note_Read()
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Does the upload steps only on a tick where UpLoad_OK is 1, and then stops its own timer.
    ''' Watch_Start3 and Watch_Start run on every tick, and Watch_Start does nothing while a watcher
    ''' already exists.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Dim dtt As Date = Now
        ' datt gives archived files a sortable prefix: 14 digits from year down to second, then an
        ' underscore.
        datt = Format(dtt, "yyyyMMddHHmmss") & "_"

        If UpLoad_OK = 1 Then
            Timer4.Enabled = False
            If File.Exists(myfolder & "\msgpal.jpg") Then
                ' When KindOfCmd is 0 nothing is archived. Any other value copies msgpal.jpg into
                ' EasyFile3 as the timestamp prefix plus HisCallc plus ".jpg".
                If KindOfCmd = 0 Then
                Else
                    FileCopy(myfolder & "\msgpal.jpg", EasyFile3 & "\" & datt & HisCallc & ".jpg")
                End If

                ' The order matters. Picture_Read3 puts msgpal.jpg into PictureBox1, Write_Report
                ' stamps and saves that image, and snr_write follows.
                Picture_Read3()
                Call Write_Report()
                Call snr_write()

                ' With CheckBox7 checked and KindofPicture equal to 4, the upload is left to
                ' Timer5. Otherwise BackgroundWorker1 starts, unless it is still busy, in which
                ' case it does not run for this picture.
                If CheckBox7.Checked = True And KindofPicture = 4 Then
                    Me.Timer5.Enabled = True
                Else
                    If Not Me.BackgroundWorker1.IsBusy Then Me.BackgroundWorker1.RunWorkerAsync()
                End If

                Me.TextBox10.Text = "Upload Now Processing"
                ' UpLoad_OK goes back to 0, so the next picture must set it to 1 again before this
                ' branch runs.
                UpLoad_OK = 0
                ' Both command files are removed, so the next Normal_Report polls for a new
                ' EasyFile1 & "o" instead of rereading the old one.
                If File.Exists(EasyFile1 & "o") Then
                    Kill(EasyFile1 & "o")
                End If

                If File.Exists(EasyFile1) Then
                    Kill(EasyFile1)
                End If

            End If
        End If
        Call Watch_Start3()

        Call Watch_Start()

        PictureBox5.Visible = True
    End Sub


    ''' <summary>
    ''' Puts msgpal.jpg into PictureBox1. If decoding fails, it shows nodata.jpg instead and copies
    ''' that over msgpal.jpg, so later readers of msgpal.jpg find a picture that decodes.
    ''' </summary>
    Private Sub Picture_Read3()
        Dim fs3 As New IO.FileStream(myfolder & "\msgpal.jpg", FileMode.Open, FileAccess.Read)
        On Error GoTo l0
        Dim loaded As System.Drawing.Image = System.Drawing.Image.FromStream(fs3)
        ' A copy, as the loaded image needs its stream, which is closed next.
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs3.Close()
        Exit Sub
l0:
        ' This is reached only through an error raised after the On Error statement.
        fs3.Close()
        Dim fs As New IO.FileStream(my_Path & "\nodata.jpg", FileMode.Open, FileAccess.Read)
        loaded = System.Drawing.Image.FromStream(fs)
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs.Close()
        FileCopy(my_Path & "\nodata.jpg", myfolder & "\msgpal.jpg")
    End Sub

    ''' <summary>
    ''' AutoClose mirrors CheckBox6 as 1 or 0.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        If Me.CheckBox6.Checked = True Then
            AutoClose = 1
        Else
            AutoClose = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs once per start: the timer stops itself, Picture_UpLoad runs, and then watching resumes.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        Timer5.Enabled = False
        Picture_UpLoad()

        Call Watch_Start3()
        Call Watch_Start()

    End Sub

    ''' <summary>
    ''' The first tick closes the form, so enabling Timer6 schedules shutdown after its interval.
    ''' </summary>
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uploads MyFile to the FTP URI in ToFile in binary mode, 1024 bytes at a time, with passive
    ''' mode following CheckBox11. A failure reaches the caller as an exception.
    ''' </summary>
    Private Sub UpLoad_FTP(ByVal ID As String, ByVal Pass As String, ByVal MyFile As String, ByVal ToFile As String)
        Dim u As New Uri(ToFile)
        Dim ftpReq As FtpWebRequest = CType(WebRequest.Create(u), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential(ID, Pass)
        ftpReq.Method = WebRequestMethods.Ftp.UploadFile
        ftpReq.KeepAlive = False
        ftpReq.UseBinary = True
        If CheckBox11.Checked = True Then
            ftpReq.UsePassive = True
        Else
            ftpReq.UsePassive = False
        End If

        Using reqStrm As Stream = ftpReq.GetRequestStream()
            Using fs As New FileStream(MyFile, FileMode.Open, FileAccess.Read)
                Dim buffer(1023) As Byte
                While True
                    Dim readSize As Integer = fs.Read(buffer, 0, buffer.Length)
                    ' Read returns 0 only at end of file. A shorter read is still written with its
                    ' own count.
                    If readSize = 0 Then
                        Exit While
                    End If
                    reqStrm.Write(buffer, 0, readSize)
                End While
            End Using
        End Using

        ' The transfer is complete only once the request stream is closed, so GetResponse has to
        ' come after the Using blocks. GetResponse throws if the server reports an error status.
        Dim ftpRes As FtpWebResponse = CType(ftpReq.GetResponse(), FtpWebResponse)
        ftpRes.Close()
    End Sub

    ''' <summary>
    ''' Each change to TextBox9 rewrites EasyPal.dat with two lines: the call, then TextBox7 minus
    ''' its last two characters.
    ''' </summary>
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        Dim snrLength As Integer
        snrLength = Me.TextBox7.Text.Length
        Dim writer As New System.IO.StreamWriter(my_Path & "\EasyPal.dat", False, System.Text.Encoding.Default)
        writer.WriteLine(Me.TextBox9.Text)
        ' Example: "12dB" writes "12". Math.Max makes texts shorter than 2 characters write an
        ' empty line instead of throwing.
        writer.WriteLine(Me.TextBox7.Text.Substring(0, Math.Max(snrLength - 2, 0)))
        writer.Close()
    End Sub

    ''' <summary>
    ''' CheckBox4 unchecked reads the Japanese note and checked reads the English one. A missing
    ''' file leaves TextBox14 as it was.
    ''' </summary>
    Private Sub Note_Read()
        If CheckBox4.Checked = False Then
            If File.Exists(my_Path & "\EasyPal_Post_Jp.txt") Then
                Dim sr2 As New StreamReader(my_Path & "\EasyPal_Post_Jp.txt", System.Text.Encoding.Default)
                Me.TextBox14.Text = sr2.ReadToEnd()
                sr2.Close()
            End If
        Else
            If File.Exists(my_Path & "\EasyPal_Post_En.txt") Then
                Dim sr2 As New StreamReader(my_Path & "\EasyPal_Post_En.txt", System.Text.Encoding.Default)
                Me.TextBox14.Text = sr2.ReadToEnd()
                sr2.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Values below 2 leave Timer2's interval unchanged. "5" sets 5000 ms, and Val reads leading
    ''' digits, so "3 sec" gives 3000.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Val(Me.ComboBox1.Text) >= 2 Then
            Me.Timer2.Interval = (Val(Me.ComboBox1.Text) * 1000)
        End If
    End Sub

    ''' <summary>
    ''' Finds the EasyPal main window by class and exact title, trying the HYBRID TX title first and
    ''' the plain title second. TextBox1's call is part of the title, so a call that differs from
    ''' the running program's finds nothing. If no window is found, a message box reports it in the
    ''' language chosen by CheckBox1.
    ''' </summary>
    Private Sub EasyPal_HTML()

        Dim myHandle1 As Long
        Dim myHandle2 As Long
        Dim Window_Class As String

        Window_Class = "TForm1"

        Dim Window_Title As String = "EasyPal" & " - " & TextBox1.Text & " - Ver:07/OCT/2014  - HYBRID TX "

        myHandle1 = FindWindow(Window_Class, Window_Title)
        myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TTabbedNotebook", "")


        If (myHandle1 = 0) Then
            Window_Title = "EasyPal" & " - " & TextBox1.Text & " - Ver:07/OCT/2014  "
            myHandle1 = FindWindow(Window_Class, Window_Title)
            myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TTabbedNotebook", "")
        End If

        If (myHandle1 <> 0) Then

            ' SendMessage returns only after the tab control has handled its message, so the
            ' command posted next is queued after that change.
            SendMessage(myHandle2, &H1330, 1, 0)
            PostMessage(myHandle1, &H111, 150, 0)

            myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TGroupBox", "Load ANY")
            ' Sleep blocks the UI thread for 500 ms before this method returns.
            Thread.Sleep(500)
            Exit Sub
        End If
        If CheckBox1.Checked = True Then
            MsgBox("EasyPal not running!")
        Else
            MsgBox("EasyPal を起動してください!")
        End If


    End Sub

    ''' <summary>
    ''' Refresh_RX runs first, then tab 1 is shown.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call Refresh_RX()
        Me.TabControl1.SelectedIndex = 1
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Closing a visible Form6 before Show makes it open again.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Form6.Text = "Test"
        If Form6.Visible = True Then
            Form6.Close()
        End If
        Form6.Show()
    End Sub


    ''' <summary>
    ''' Runs once. Checking CheckBox1 and CheckBox8 raises their CheckedChanged handlers, and
    ''' CheckBox8's handler checks both servers and starts the watcher.
    ''' </summary>
    Private Sub Timer7_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer7.Tick
        Me.Timer7.Enabled = False
        CheckBox1.Checked = True
        CheckBox8.Checked = True

        ' Watch_Start2 runs only when CheckBox15 is checked.
        If CheckBox15.Checked = True Then
            Call Watch_Start2()
        End If

    End Sub
    ''' <summary>
    ''' Starts watching myfolder2 for created files. SynchronizingObject delivers the events on the
    ''' form's thread, so watcher_Changed can update controls directly.
    ''' </summary>
    Public Sub Watch_Start()

        If Not watcher Is Nothing Then
            Exit Sub
        End If
        Me.PictureBox4.Visible = True

        ' Form3 is hidden whenever watching starts.
        If Form3.Visible = True Then
            Form3.Visible = False

        End If


        watcher = New System.IO.FileSystemWatcher()
        watcher.Path = myfolder2
        '監視するファイルの種類を指定
        ''すべてのファイルが対象
        watcher.Filter = "*.cmd"
        watcher.NotifyFilter = (System.IO.NotifyFilters.LastWrite _
            Or System.IO.NotifyFilters.LastAccess Or System.IO.NotifyFilters.FileName _
            Or System.IO.NotifyFilters.DirectoryName)


        ' This later assignment replaces "*.cmd", so every file name is reported and
        ' watcher_Changed does the ".cmd" test itself.
        watcher.Filter = ""
        'イベントハンドラの指定
        watcher.SynchronizingObject = Me

        ' Only Created is subscribed, so the Changed and Deleted cases in watcher_Changed are not
        ' raised by this watcher.
        AddHandler watcher.Created, AddressOf watcher_Changed

        'イベントを発生させる
        watcher.EnableRaisingEvents = True
        If CheckBox4.Checked = False Then
            TextBox10.Text = "受信を開始します。"
        Else
            TextBox10.Text = "Started Receiving"
        End If

    End Sub
    ''' <summary>
    ''' Turns events off before disposing and clears the field, so that Watch_Start can create a
    ''' fresh watcher.
    ''' </summary>
    Private Sub Watch_Stop()

        If watcher IsNot Nothing Then
            watcher.EnableRaisingEvents = False
            watcher.Dispose()
            watcher = Nothing
        End If
        PictureBox4.Visible = False
        If CheckBox4.Checked = False Then
            TextBox10.Text = "受信を停止します。"
        Else
            TextBox10.Text = "Stopped Receiving"

        End If

    End Sub

    ''' <summary>
    ''' Handles one newly created file. Watching stops first, so no second event arrives while this
    ''' one runs. For a .cmd name, Normal_Report reads the command log. If it timed out or found no
    ''' command, watching restarts. Otherwise the file is archived, the RX list refreshed, a report
    ''' optionally sent, Form6 shown and Timer4 started to finish once the upload completes.
    ''' </summary>
    Private Sub watcher_Changed(ByVal source As Object, _
        ByVal e As System.IO.FileSystemEventArgs)
        'イベントハンドラーのコード

        Select Case e.ChangeType
            Case WatcherChangeTypes.Changed
                TextBox10.Text = "====="
            Case WatcherChangeTypes.Created

                Watch_Stop()

                If CheckBox4.Checked = False Then
                    TextBox10.Text = "画像を受信しました。"
                Else
                    TextBox10.Text = "New Picture Received"
                End If

                Normal_CMD = myfolder2 & "\" & Path.GetFileName(e.FullPath)
                ' Only ".CMD" or ".cmd" match, anywhere in the path, so a mixed-case ".Cmd" goes
                ' back to watching.
                If Normal_CMD.Contains(".CMD") = True Or Normal_CMD.Contains(".cmd") Then
                    If Form6.Visible = True Then
                        Form6.Visible = False
                    End If
                    Call Watch_Stop3()
                    PictureBox5.Visible = False
                    PictureBox3.Visible = True
                    ' Check_EasyPal_Server paints Button6 blue on success, so once the server has
                    ' been found, it is not checked again here.
                    If Me.Button6.ForeColor <> Color.Blue Then
                        Call Check_EasyPal_Server()
                    End If
                    Call Normal_Report()

                    ' Owari_CK is 1 when Normal_Report gave up polling for the command log.
                    If Owari_CK = 1 Then
                        Call Watch_Start()
                        Call Watch_Start3()
                        TextBox10.Text = "Ignored File !!!!"
                        Exit Sub
                    End If
                    If NoCMD = 0 Then
                        TextBox9.Text = HisCallc
                        TextBox7.Text = HisSNRc
                        TextBox8.Text = "Normal"
                        If File.Exists(Normal_CMD) Then
                            ' The command file is archived in EasyFile3 as "20" followed by
                            ' HisPicture.
                            FileCopy(Normal_CMD, EasyFile3 & "\20" & HisPicture)
                        End If

                        TabControl1.SelectedIndex = 1
                        Call Refresh_RX()

                        If CheckBox9.Checked = True Then
                            Call Send_Report(HisCallc, MyCall, HisSNRc)
                        End If

                        KindOfCmd = 1
                        Form6.Text = Normal_CMD
                        ' Values of 5 or less keep Form6's Timer2 interval. For example, 8 gives
                        ' 8000 ms.
                        If Val(TextBox17.Text) > 5 Then
                            Form6.Timer2.Interval = (1000 * Val(TextBox17.Text))
                        End If
                        UpLoad_Status = 1
                        Form6.Show()
                        ' Timer4 polls until UpLoad_OK becomes 1 again.
                        UpLoad_OK = 0
                        Me.Timer4.Enabled = True
                    Else
                        'No Report!
                        Call Watch_Start()
                        Call Watch_Start3()
                        Me.PictureBox5.Visible = True
                        Me.PictureBox3.Visible = False
                        ' Timer9 later runs the watcher restarts again and shows PictureBox5.
                        Timer9.Enabled = True
                    End If
                Else
                    Call Watch_Start()
                End If

            Case WatcherChangeTypes.Deleted
                TextBox10.Text = "*****"
        End Select

    End Sub

    ''' <summary>
    ''' Checking CheckBox8 checks both servers and starts watching, and unchecking it stops
    ''' watching.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked = True Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Call Check_EasyPal_Server()
            Call Check_Report_Server()
            Me.Cursor = System.Windows.Forms.Cursors.Default

            Call Watch_Start()
        Else
            Call Watch_Stop()
        End If

    End Sub

    ''' <summary>
    ''' Sleeps 1 second, then looks for EasyFile1 &amp; "o", checking once a second. ccount rises on
    ''' each miss, and the loop gives up when it passes 10, which means 11 checks, 10 sleeps and
    ''' about 11 s in all. On success it copies the file to EasyFile5 and scans the copy.
    ''' </summary>
    Private Sub Normal_Report()
        Dim s As String
        Dim ccount As Integer
        ccount = 0
        System.Threading.Thread.Sleep(1000)
        Owari_CK = 0

        Do While (True)

            ' One found file ends the polling, and KindofPicture is reset to 0.
            If File.Exists(EasyFile1 & "o") Then
                KindofPicture = 0
                FileCopy(EasyFile1 & "o", EasyFile5)
                If File.Exists(EasyFile5) Then
                    Dim stRead As StreamReader = New StreamReader(EasyFile5, System.Text.Encoding.Default)
                    Dim stDat As String
                    Dim snrStart As Integer
                    Dim callEnd As Integer
                    Do
                        stDat = stRead.ReadLine()

                        If stDat Is Nothing Then Exit Do

                        s = UCase(stDat)
                        ' A line counts if, in any case, it contains both PUT and .CMD. The SNR is
                        ' the six characters from " -", trimmed. The call lies between the first
                        ' "-" and ".CMD+", and the picture name lies between "Dummy" and "+++".
                        If s.Contains("PUT") And s.Contains(".CMD") Then
                            snrStart = stDat.IndexOf(" -")

                            Dim callStart As Integer = stDat.IndexOf("-")
                            callEnd = s.IndexOf(".CMD+")
                            Dim picStart As Integer = stDat.IndexOf("Dummy")
                            Dim picEnd As Integer = stDat.IndexOf("+++")

                            ' These bounds keep every Substring call inside the line. A line that
                            ' fails them leaves the previous values in place.
                            If snrStart >= 0 AndAlso snrStart + 6 <= stDat.Length _
                                AndAlso callStart >= 0 AndAlso callEnd > callStart AndAlso callEnd <= stDat.Length _
                                AndAlso picStart >= 0 AndAlso picEnd >= picStart + 5 Then

                                HisSNRc = Trim(stDat.Substring(snrStart, 6))
                                TextBox7.Text = HisSNRc
                                HisCallc = stDat.Substring(callStart + 1, callEnd - callStart - 1)
                                TextBox9.Text = HisCallc
                                Me.TextBox9.Refresh()

                                ' 5 is the length of "Dummy". Example: with "Dummy" at 20 and
                                ' "+++" at 30, the name is the 5 characters at 25 to 29.
                                HisPicture = stDat.Substring(picStart + 5, picEnd - picStart - 5)
                            End If

                        End If
                    Loop Until stDat Is Nothing   'ファイルから読み込んだ文字列がなくなるまで繰り返し
                    stRead.Close()


                    ' NoCMD becomes 0 even if no line matched, and then the His values are those
                    ' of an earlier command.
                    NoCMD = 0
                End If
                Exit Do
            Else
                ccount = ccount + 1
                If ccount > 10 Then
                    Exit Do
                End If

                ' Each miss also sets start_ini and NoCMD to 1, so a timeout leaves NoCMD at 1.
                System.Threading.Thread.Sleep(1000)
                start_ini = 1
                NoCMD = 1
            End If
        Loop
        ' ccount is above 10 only after a timeout, so Owari_CK marks that case.
        If ccount > 10 Then
            Owari_CK = 1
        End If

    End Sub


    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

    End Sub

    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged

    End Sub

    ''' <summary>
    ''' Acts on the selected ComboBox2 name. A name containing ".jpg" is loaded into PictureBox1. A
    ''' name containing ".cmd" opens Form2 with the path as its caption, and only when CheckBox14 is
    ''' checked. The test is case-sensitive, so ".JPG" does neither.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        UpLoad_Status = 0
        TabControl1.SelectedIndex = 1

        If ComboBox2.Text.Contains(".jpg") Then
            Call Load_RX()
        ElseIf ComboBox2.Text.Contains(".cmd") Then
            If CheckBox14.Checked = True Then
                If Form2.Visible = True Then
                    Form2.Close()
                End If
                Form2.Text = EasyFile3 + ComboBox2.Text
                Form2.Show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads the selected EasyFile3 file into PictureBox1.
    ''' </summary>
    Private Sub Load_RX()


        Dim fs_R3 As New IO.FileStream(EasyFile3 + ComboBox2.Text, FileMode.Open, FileAccess.Read)
        On Error Resume Next
        Dim loaded As System.Drawing.Image = System.Drawing.Image.FromStream(fs_R3)
        ' A Bitmap copy is shown, so the stream can be closed next.
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs_R3.Close()
    End Sub

    ''' <summary>
    ''' Runs once per start. It reports a missing data file, deletes EasyFile1 and EasyFile2, and
    ''' restarts watching. An error skips the remaining steps.
    ''' </summary>
    Private Sub Timer8_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer8.Tick
        On Error GoTo l0

        TextBox10.Text = "No data File !!!"

        If File.Exists(EasyFile1) Then
            Kill(EasyFile1)
        End If
        If File.Exists(EasyFile2) Then
            Kill(EasyFile2)
        End If
        Timer8.Enabled = False

        Call Watch_Start3()
        Call Watch_Start()
        PictureBox5.Visible = True
        Exit Sub

l0:
    End Sub
    ''' <summary>
    ''' Downloads an encrypted settings file, decrypts it with DecryptFile and reads its first four
    ''' lines into Easy_FTP, Easy_ID, Easy_Pass and Easy_URL. It then deletes both temporary files
    ''' and probes Easy_URL &amp; "ok.jpg". Success sets Easy_Status 2, enables RadioButton2 and
    ''' turns Button6 blue. Failure sets Easy_Status 1, disables and unchecks RadioButton2 and turns
    ''' Button6 red.
    ''' </summary>
    Private Sub Check_EasyPal_Server()
        Dim client As WebClient = New WebClient
        Try
            client.DownloadFile("http://server.example/checkfile/pal.txt", my_Path & "\tempW\temp.txt")
            client.Dispose()


            DecryptFile(my_Path & "\tempW\temp.txt", my_Path & "\tempW\now.txt", "PASSWORD_PLACEHOLDER")


        Catch ex As Exception
            ' A failed download or decryption is ignored, and the Easy_ values are read only if
            ' now.txt exists.
            Err.Clear()

        End Try

        Dim jj As Integer
        jj = 0

        ' Lines past the fourth are ignored. A shorter file leaves the remaining Easy_ values as
        ' they were.
        If File.Exists(my_Path & "\tempW\now.txt") Then
            Dim stRead As StreamReader = New StreamReader(my_Path & "\tempW\now.txt", System.Text.Encoding.Default)
            Dim stDat As String
            Do
                stDat = stRead.ReadLine()
                If stDat Is Nothing Then Exit Do
                jj = jj + 1
                If jj = 1 Then
                    Easy_FTP = stDat
                End If
                If jj = 2 Then
                    Easy_ID = stDat
                End If
                If jj = 3 Then
                    Easy_Pass = stDat
                End If
                If jj = 4 Then
                    Easy_URL = stDat
                End If
            Loop Until stDat Is Nothing   'ファイルから読み込んだ文字列がなくなるまで繰り返し
            stRead.Close()

        End If

        ' Both files are removed, so the decrypted settings do not stay in tempW.
        If File.Exists(my_Path & "\tempW\temp.txt") Then
            Kill(my_Path & "\tempW\temp.txt")
        End If

        If File.Exists(my_Path & "\tempW\now.txt") Then
            Kill(my_Path & "\tempW\now.txt")
        End If


        Easy_Status = 0

        Try
            ' Any exception here, including one from an empty Easy_URL, counts as the server being
            ' down.
            client.DownloadFile(Easy_URL & "ok.jpg", my_Path & "\tempW\EasyPal.jpg")
            client.Dispose()

            Easy_Status = 2

            Me.RadioButton2.Enabled = True
            ' When RadioButton1 is checked, it keeps the selection.
            If Me.RadioButton1.Checked = False Then
                Me.RadioButton2.Checked = True
            End If
            Me.Button6.ForeColor = Color.Blue

        Catch ex As Exception
            Easy_Status = 1
            Me.RadioButton2.Enabled = False
            Me.RadioButton2.Checked = False
            Me.Button6.ForeColor = Color.Red
            Err.Clear()

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same two server checks as CheckBox8, but does not start the watcher.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Call Check_EasyPal_Server()
        Call Check_Report_Server()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' After a Yes, a clipboard image is shown and saved as tempW\&lt;call&gt;.jpg, the file that
    ''' Transfer_Picture_Easy uploads. When the clipboard holds no image, nothing changes.
    ''' </summary>
    Private Sub PictureBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.Click
        Dim msg As Object = MsgBox("Paste Clip bord to Picture ???", MsgBoxStyle.YesNo, "EasyPal Post Proecssor")
        If msg = vbYes Then
            If System.Windows.Forms.Clipboard.ContainsImage = True Then
                Dim clpImage As Image = System.Windows.Forms.Clipboard.GetImage()
                PictureBox10.Image = clpImage
                Using fs As New FileStream(my_Path & "\tempW\" & TextBox1.Text & ".jpg", FileMode.Create)
                    PictureBox10.Image.Save(fs, System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            End If

        End If
    End Sub


    ''' <summary>
    ''' Finds the window and sends the messages in the same way as EasyPal_HTML.
    ''' </summary>
    Private Sub EasyPal_AnyLoad()

        Dim myHandle1 As Long
        Dim myHandle2 As Long
        Dim Window_Class As String

        Window_Class = "TForm1"

        Dim Window_Title As String = "EasyPal" & " - " & TextBox1.Text & " - Ver:07/OCT/2014  - HYBRID TX "

        myHandle1 = FindWindow(Window_Class, Window_Title)
        myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TTabbedNotebook", "")


        If (myHandle1 = 0) Then
            Window_Title = "EasyPal" & " - " & TextBox1.Text & " - Ver:07/OCT/2014  "
            myHandle1 = FindWindow(Window_Class, Window_Title)
            myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TTabbedNotebook", "")
        End If

        If (myHandle1 <> 0) Then

            SendMessage(myHandle2, &H1330, 1, 0)
            PostMessage(myHandle1, &H111, 150, 0)


            myHandle2 = FindWindowEx(CType(myHandle1, Integer), 0, "TGroupBox", "Load ANY")

            Thread.Sleep(500)
            Exit Sub
        End If
        If CheckBox1.Checked = True Then
            MsgBox("EasyPal not running!")
        Else
            MsgBox("EasyPal を起動してください!")
        End If

    End Sub

    Private Sub Transfer_Picture_Easy()


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


        ' This branch ends the method, so the own-server upload below runs only when Server_No is
        ' not 1.
        If Server_No = 1 Then
            If File.Exists(my_Path & "\tempW\\" & TextBox1.Text & ".jpg") Then
                Call Upload_JPG(Easy_ID, Easy_Pass, Easy_FTP & TextBox1.Text & ".jpg", my_Path & "\tempW\\" & TextBox1.Text & ".jpg")
                Button7.ForeColor = Color.Blue
            Else
                MsgBox("No Picture in folder", vbOKOnly, "EasyPal Post Processor")
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If File.Exists(my_Path & "\tempW\\" & TextBox1.Text & ".jpg") Then
            Call Upload_JPG(TextBox3.Text, TextBox4.Text, "ftp://" & TextBox2.Text & "/" & TextBox13.Text & "/" & Photo_Folder & TextBox1.Text & ".jpg", my_Path & "\tempW\\" & TextBox1.Text & ".jpg")

            Button7.ForeColor = Color.Blue
        Else
            MsgBox("No Picture in folder", vbOKOnly, "EasyPal Post Processor")
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
