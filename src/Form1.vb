' Runs a main window that restores its settings, builds an FTP base address, and, when Timer2
' fires, handles the picture in the Transient folder under the user's application data. Settings
' live in an 18-line Init.cfg that Form1_Load reads by line position and FormClosing writes back
' in the same order, so the two lists must change together. Timer2 picks a path by KindofPicture.
' For pictures, it copies the image into image10 and stamps it with a text line, then
' BackgroundWorker1 moves the server's image1 to image29 up one slot before sending the new
' image1. FTP_Setting builds the FTP_Name prefix that every FTP method uses. The server marker
' checknew.jpg is deleted after a rotated upload and sent again when Timer3 fires.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
Imports System.Math
Imports System.ComponentModel
Imports System.Text.Encoding
Imports System.Timers
Imports Microsoft.Win32
Imports System.Net
Imports System.Text
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Form_Load"
    ''' <summary>
    ''' Restores settings and window position, prepares folders and shared state, then builds
    ''' FTP_Name. FTP_Setting must come after Init.cfg is read, because it uses TextBox2 and
    ''' TextBox13.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Ver_No
        Dim sFile As String
        Dim sr As StreamReader
        Dim ncount2 As Integer
        Dim myTop As Integer = 0
        Dim myLeft As Integer = 0
        ' my_Path is the process's current directory, not necessarily the program folder.
        ' msgpal.jpg, default.jpg, nodata.jpg and checknew.jpg are all looked up under it.
        CurDir = System.IO.Directory.GetCurrentDirectory()

        my_Path = CurDir
        Path_EasyPal = my_Path + "\EasyPal"


        'ファイルが存在しない時、新しいフォルダを作成する
        If IO.Directory.Exists(my_Path + "\EasyPal_Front") = False Then
            System.IO.Directory.CreateDirectory(my_Path + "\EasyPal_Front")
        End If
        ncount2 = 1
        ' ncount2 maps each line to a control by position. A shorter file leaves the remaining
        ' controls at their designer values, and lines past the 18th are read but ignored.
        If System.IO.File.Exists(my_Path + "\EasyPal_Front\Init.cfg") = True Then
            sr = New StreamReader(my_Path + "\EasyPal_Front\Init.cfg", System.Text.Encoding.Default)
            While True
                sFile = sr.ReadLine()
                If sFile Is Nothing Then Exit While
                If ncount2 = 1 Then
                    TextBox1.Text = sFile
                End If
                If ncount2 = 2 Then
                    TextBox2.Text = sFile
                End If
                If ncount2 = 3 Then
                    TextBox3.Text = sFile
                End If
                If ncount2 = 4 Then
                    TextBox4.Text = sFile
                End If
                If ncount2 = 5 Then
                    TextBox13.Text = sFile
                End If
                If ncount2 = 6 Then
                    ComboBox1.Text = sFile
                End If
                ' The seventh line is written from CheckBox1 at close. Here a 1 enables Timer7
                ' instead of ticking the box, so the CheckBox1 handler does not run during load.
                If ncount2 = 7 Then
                    ' Val turns "1" into 1. Any other text, including an empty line, gives a
                    ' number other than 1, so the box is unchecked.
                    If Val(sFile) = 1 Then
                        Timer7.Enabled = True
                    End If
                End If
                If ncount2 = 8 Then
                    If Val(sFile) = 1 Then
                        CheckBox10.Checked = True
                    Else
                        CheckBox10.Checked = False
                    End If
                End If
                If ncount2 = 9 Then
                    TextBox16.Text = sFile
                End If
                If ncount2 = 10 Then
                    If Val(sFile) = 1 Then
                        CheckBox11.Checked = True
                    Else
                        CheckBox11.Checked = False
                    End If
                End If
                'myTop
                If ncount2 = 11 Then
                    ' Val of a non-numeric line gives 0, which leaves the form at its default
                    ' position.
                    myTop = Val(sFile)
                End If
                If ncount2 = 12 Then
                    myLeft = Val(sFile)
                End If
                'TextBox17
                If ncount2 = 13 Then
                    TextBox17.Text = sFile
                End If
                'TextBox15
                If ncount2 = 14 Then
                    TextBox15.Text = sFile
                End If
                'CheckBox12
                If ncount2 = 15 Then
                    If Val(sFile) = 1 Then
                        CheckBox12.Checked = True
                    Else
                        CheckBox12.Checked = False
                    End If
                End If
                'CheckBox13
                If ncount2 = 16 Then
                    If Val(sFile) = 1 Then
                        CheckBox13.Checked = True
                    Else
                        CheckBox13.Checked = False
                    End If
                End If
                If ncount2 = 17 Then
                    If Val(sFile) = 1 Then
                        CheckBox14.Checked = True
                    Else
                        CheckBox14.Checked = False
                    End If
                End If
                If ncount2 = 18 Then
                    If Val(sFile) = 1 Then
                        CheckBox15.Checked = True
                    Else
                        CheckBox15.Checked = False
                    End If
                End If
                ncount2 = ncount2 + 1
            End While
            sr.Close()
        End If
        ' When TextBox15 still holds the literal xxx.yyy.zzz after loading, the first line of
        ' myurl.txt replaces it. If that file is absent, the literal stays.
        If TextBox15.Text = "xxx.yyy.zzz" Then
            If System.IO.File.Exists(my_Path + "\EasyPal_Front\myurl.txt") = True Then
                sr = New StreamReader(my_Path + "\EasyPal_Front\myurl.txt", System.Text.Encoding.Default)
                TextBox15.Text = sr.ReadLine()
                sr.Close()
            End If
        End If
        ' Resets the shared state read by the timers and upload code, so each run starts clean.
        start_ini = 0
        ncount = 0
        CheckBox4.Checked = True
        UpLoad_Status = 0
        AutoClose = 1
        HTML_Status = 0
        Server_No = 0
        Report_Status = 0
        KindOfCmd = 0
        FTP_Setting()
        ' EasyFile3, the folder where Timer2 stores timestamped copies of received files, is
        ' assigned only inside this branch.
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\Post") = False Then
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\Post")
            EasyFile3 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\Post"
        End If
        myfolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\Transient"
        myfolder2 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\Autosave"
        myfolder3 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\EasyPal\AutosaveTX"
        ' When the Transient folder is missing, CheckBox1 stays as designed and EasyFile1,
        ' EasyFile2 and EasyFile5 are left unset. File.Exists returns False for Nothing, so the
        ' deletes below are skipped.
        If IO.Directory.Exists(myfolder) Then
            CheckBox1.Enabled = True
            EasyFile1 = myfolder + "\tod"
            EasyFile2 = myfolder + "\received.txt"
            EasyFile5 = myfolder + "\receivedcmd.txt"
        End If
        Reg_Read()

        ' OK_PassRg is set to 3 only by Reg_Read, when the registry value reads OK.
        If OK_PassRg = 3 Then
            Timer6.Enabled = True
        End If
        Note_Read()

        ' ComboBox1 holds seconds, so a value of 5 gives a 5000 ms delay before Timer2_Tick
        ' handles a reception.
        Timer2.Interval = 1000 * Val(ComboBox1.Text)
        ' Old_Size starts at 0, so the first picture after start-up passes the duplicate-size
        ' check in Timer2_Tick unless its file is empty.
        New_Size = 0
        Old_Size = 0
        'Txtfile Kill
        If System.IO.File.Exists(EasyFile1) Then
            Kill(EasyFile1)
        End If
        If System.IO.File.Exists(EasyFile2) Then
            Kill(EasyFile2)
        End If
        ' Negative saved coordinates are clamped to 0.
        If myTop < 0 Then
            myTop = 0
        End If
        If myLeft < 0 Then
            myLeft = 0
        End If

        ' The saved position is applied only when both values are above 0. For example, Top 120
        ' with Left 0 keeps the default placement.
        If myTop > 0 And myLeft > 0 Then
            Me.Left = myLeft
            Me.Top = myTop
        End If

    End Sub
    Private Sub FTP_Setting()
        Dim kindof As Integer = 0
        If TextBox13.Text <> "" Then
            ' TextBox13 is known to be non-empty here, so Substring cannot fail.
            If TextBox13.Text.Substring(0, 1) = "/" Then
                kindof = 1
            End If
            ' The trailing-slash test runs second and overrides kindof 1. So /dir/ takes case 2,
            ' where the leading slash is trimmed instead of doubled.
            If TextBox13.Text.Substring(TextBox13.Text.Length - 1, 1) = "/" Then
                kindof = 2
            End If
            Select Case kindof
                Case 0
                    FTP_Name = "ftp://" + TextBox2.Text + "/" + TextBox13.Text + "/"
                Case 1
                    FTP_Name = "ftp://" + TextBox2.Text + TextBox13.Text + "/"
                Case 2
                    FTP_Name = "ftp://" + TextBox2.Text + "/" + TextBox13.Text.TrimStart("/"c)
            End Select
        Else
            FTP_Name = "ftp://" + TextBox2.Text + "/"
        End If
    End Sub
    Private Sub Reg_Read() 'テスト版スタート読み込み

        Dim regkey As RegistryKey = Registry.CurrentUser
        Dim sample1 As String
        ' If the key is missing, regkey becomes Nothing and the following lines fail silently.
        ' sample1 stays Nothing, so OK_PassRg is left unchanged.
        On Error Resume Next
        regkey = regkey.OpenSubKey("Software\user")
        sample1 = CStr(regkey.GetValue("sample"))

        If sample1 = "OK" Then
            OK_PassRg = 3
        End If
        regkey.Close()
    End Sub
#End Region
#Region "Form_Close"
    ''' <summary>
    ''' Saves settings in the same 18-line order that Form1_Load reads, then runs shutdown steps and
    ''' closes the other forms.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim MyStreamWriter As StreamWriter
        MyStreamWriter = New StreamWriter(my_Path + "\EasyPal_Front\Init.cfg", False, System.Text.Encoding.Default)
        MyStreamWriter.WriteLine(TextBox1.Text)
        MyStreamWriter.WriteLine(TextBox2.Text)
        MyStreamWriter.WriteLine(TextBox3.Text)
        MyStreamWriter.WriteLine(TextBox4.Text)
        MyStreamWriter.WriteLine(TextBox13.Text)
        MyStreamWriter.WriteLine(ComboBox1.Text)
        If CheckBox1.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        If CheckBox10.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        MyStreamWriter.WriteLine(TextBox16.Text)
        If CheckBox11.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        MyStreamWriter.WriteLine(Me.Top)
        MyStreamWriter.WriteLine(Me.Left)
        MyStreamWriter.WriteLine(TextBox17.Text)
        MyStreamWriter.WriteLine(TextBox15.Text)
        If CheckBox12.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        If CheckBox13.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        If CheckBox14.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If
        If CheckBox15.Checked = True Then
            MyStreamWriter.WriteLine("1")
        Else
            MyStreamWriter.WriteLine("0")
        End If

        MyStreamWriter.Close()
        ' Runs only after Init.cfg is closed, so the settings are saved even if these calls fail.
        If CheckBox1.Checked = True Then
            Digisite_Off()
        End If
        ' Report handling runs in a fixed order: check the server, read the report, then delete
        ' everything.
        If CheckBox9.Checked = True Then
            Check_Report_Server()
            Report_Read()
            Delete_All()
        End If
        Form2.Close()
        Form3.Close()
        Form6.Close()
        Atosimatu()
    End Sub
#End Region
#Region "CheckBox1"
    ''' <summary>
    ''' Checking the box calls Watch_Start3 and sends checknew.jpg to the server. Unchecking it
    ''' calls Watch_Stop3 and Digisite_Off. PictureBox5 mirrors the state in both cases.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            Watch_Start3()
            Check_New_Create()
            PictureBox5.Visible = True
        Else
            Watch_Stop3()
            Digisite_Off()
            PictureBox5.Visible = False
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Relabels the window in English when CheckBox4 is checked, otherwise in Japanese. Both
    ''' branches set the same 30 controls, so switching back and forth leaves no label in the other
    ''' language.
    ''' </summary>
    Private Sub MojiSet()
        If CheckBox4.Checked = True Then
            Label1.Text = "Mycall"
            Label2.Text = "Server FTP"
            Label3.Text = "User ID"
            Label4.Text = "Password"
            Label11.Text = "Start time after EasyPal(sec)"
            Label19.Text = "Receiving"
            TabPage1.Text = "Setting"
            CheckBox1.Text = "EasyPal Post Uploader Start"
            CheckBox3.Text = "Picture Up Load"
            CheckBox7.Text = "GIF OverWite"
            CheckBox5.Text = "Video/HTML Up Load"
            CheckBox6.Text = "HTMLAutoClose"
            CheckBox15.Text = "Auto Check"
            CheckBox12.Text = "No JAVA/META Pop Up"
            Label5.Text = "EasyPal" + Chr(13) + Chr(10) + "Received" + Chr(13) + Chr(10) + "Data"
            Button7.Text = "CMD Send"
            Button8.Text = "Paste"
            RadioButton1.Text = "TX with" + Chr(13) + Chr(10) + "My Server"
            RadioButton2.Text = "TX with" + Chr(13) + Chr(10) + "PGM Server"
            CheckBox8.Text = "Normal Mode(Not Hybrid)"
            LinkLabel1.Text = "Link to Manual Web Site"
            Button4.Text = "Pop Up Test"
            Button5.Text = "Show Picture"
            Button9.Text = "My Report"
            Button10.Text = "Delete report"
            Button3.Text = "Refresh"
            GroupBox4.Text = "Delete Rept"
            RadioButton8.Text = "Quick"
            RadioButton9.Text = "Moderate"
            RadioButton10.Text = "Slow"
        Else
            Label1.Text = "コール"
            Label2.Text = "FTPサーバー"
            Label3.Text = "ユーザーID"
            Label4.Text = "パスワード"
            Label11.Text = "EasyPal処理後のスタート(sec)"
            Label19.Text = "確認中"
            TabPage1.Text = "設定"
            CheckBox1.Text = "EasyPal画像後処理開始"
            CheckBox3.Text = "画像アップロード"
            CheckBox7.Text = "GIF上書き"
            CheckBox5.Text = "ビデオ/HTMLアップロード"
            CheckBox6.Text = "HTML自動閉止"
            CheckBox15.Text = "自動確認"
            Label5.Text = "EasyPal" + Chr(13) + Chr(10) + "受信" + Chr(13) + Chr(10) + "Data"
            Button3.Text = "リフレッシュ"
            Button7.Text = "CMD送信"
            Button8.Text = "貼付"
            RadioButton1.Text = "マイサーバ" + Chr(13) + Chr(10) + "送信"
            RadioButton2.Text = "プログラム" + Chr(13) + Chr(10) + "サーバ送信"
            CheckBox8.Text = "EasyPalノーマル"
            LinkLabel1.Text = "取扱説明ウェブサイト"
            Button4.Text = "ポップアップ試験"
            Button5.Text = "受信画像表示"
            Button9.Text = "レポート確認"
            Button10.Text = "レポート削除"
            GroupBox4.Text = "レポート削除"
            RadioButton8.Text = "早く"
            RadioButton9.Text = "中間"
            RadioButton10.Text = "ゆっくり"
            CheckBox12.Text = "JAVA/METAポップアップなし"
        End If
    End Sub

#Region "Timer2"
    ''' <summary>
    ''' Handles one reception after the Timer2 delay. KindofPicture 1 or 6 uploads a picture, 2 to 5
    ''' shows a local picture or opens Form6, and 7 only shows a message.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim dt As DateTime = DateTime.Now
        ' datt is fourteen digits of local time plus an underscore. It prefixes the copies kept in
        ' EasyFile3, so repeated names do not collide and sort by time.
        datt = Format(dt, "yyyyMMddHHmmss") + "_"
        ' Timer2 runs once per reception; something else must enable it again.
        Timer2.Enabled = False
        PictureBox6.Visible = False
        Select Case KindofPicture
            Case 1, 6
                KindOfCmd = 0
                If System.IO.File.Exists(myfolder + "\" + HisPicture) Then
                    If System.IO.File.Exists(myfolder + "\image1") = True Then
                        Dim fi1 As New System.IO.FileInfo(myfolder + "\image1")
                        New_Size = fi1.Length
                        ' A new image1 whose byte length equals the previous one is treated as a
                        ' repeat: it is reported and neither copied nor uploaded.
                        If New_Size = Old_Size Then
                            TextBox10.Text = "Same File Error !!!"
                        Else
                            Old_Size = New_Size
                            TextBox7.Text = HisSNR
                            TextBox9.Text = HisCall
                            TextBox8.Text = Pic_Style
                            If System.IO.File.Exists(myfolder + "\" + HisPicture) Then
                                FileCopy(myfolder + "\" + HisPicture, EasyFile3 + "\" + datt + HisPicture)
                            End If
                            TabControl1.SelectedIndex = 1
                            If CheckBox9.Checked = True Then
                                Send_Report(HisCall, MyCall, HisSNR)
                            End If
                            Call Refresh_RX()

                            ' Division by 1024 is floating point, so this test is true for any
                            ' non-empty file. A 3000-byte image gives 2.93, which is not above 5,
                            ' so nodata.jpg is copied instead.
                            If fi1.Length / 1024 > 0 Then

                                If CheckBox3.Checked = True Then
                                    If fi1.Length / 1024 > 5 Then
                                        ' image10 is the file every upload path sends, so the
                                        ' picture is copied there and image1 stays as received.
                                        FileCopy(myfolder + "\" + "image1", myfolder + "\" + "image10")
                                    Else
                                        FileCopy(my_Path + "\" + "nodata.jpg", myfolder + "\" + "image10")
                                    End If
                                    If Form6.Visible = True Then Form6.Close()
                                    Form6.Text = myfolder + "\" + HisPicture
                                    ' The stamp line must be appended after the copy into image10
                                    ' and before the preview and the upload, so it travels inside
                                    ' the uploaded file.
                                    Call snr_write()
                                    Picture_Read4()
                                    ' With CheckBox7 checked, Timer5 takes over instead of the
                                    ' background upload and the watch restart.
                                    If CheckBox7.Checked = True Then
                                        Timer5.Enabled = True
                                    Else
                                        ' A worker still busy with the previous picture uploads
                                        ' image10, which now holds this one, after its rotation.
                                        If Not BackgroundWorker1.IsBusy Then BackgroundWorker1.RunWorkerAsync()
                                        Call Watch_Start3()
                                        Call Watch_Start()
                                    End If
                                    TextBox10.Text = "Upload Now Processing"
                                Else
                                    TextBox10.Text = "No Up Load"
                                    Call Watch_Start3()
                                    Call Watch_Start()
                                End If
                            Else
                                ' From here on, any error jumps to err11, which only enables
                                ' Timer8. The handler stays active for the rest of the method.
                                On Error GoTo err11
                                If System.IO.File.Exists(EasyFile1) Then
                                    Kill(EasyFile1)
                                End If
                                If System.IO.File.Exists(EasyFile2) Then
                                    Kill(EasyFile2)
                                End If
                                Call Watch_Start3()
                                Call Watch_Start()
                            End If
                        End If

                    Else
                        On Error GoTo err11
                        If System.IO.File.Exists(EasyFile1) Then
                            Kill(EasyFile1)
                        End If
                        If System.IO.File.Exists(EasyFile2) Then
                            Kill(EasyFile2)
                        End If
                        Call Watch_Start3()
                        Call Watch_Start()
                        TextBox10.Text = "*"
                    End If
                Else
                    On Error GoTo err11
                    If System.IO.File.Exists(EasyFile1) Then
                        Kill(EasyFile1)
                    End If
                    If System.IO.File.Exists(EasyFile2) Then
                        Kill(EasyFile2)
                    End If
                    Call Watch_Start3()
                    Call Watch_Start()
                End If
            ' Without CheckBox5, a local picture is shown and the worker uploads whatever image10
            ' holds. snr_write creates image10 if it is missing, but a file holding only the stamp
            ' line is under 500 bytes, so the worker skips it.
            Case 2, 3, 4, 5
                KindOfCmd = 0
                If CheckBox5.Checked = False Then
                    If IO.File.Exists(my_Path + "\msgpal.jpg") Then
                        Call Picture_Read1()
                    Else
                        If IO.File.Exists(my_Path + "\default.jpg") Then
                            Call Picture_Read2()
                        End If
                    End If
                    If System.IO.File.Exists(myfolder + "\" + HisPicture) Then
                        FileCopy(myfolder + "\" + HisPicture, EasyFile3 + "\" + datt + HisPicture)
                    End If
                    TabControl1.SelectedIndex = 1
                    If CheckBox9.Checked = True Then
                        Send_Report(HisCall, MyCall, HisSNR)
                    End If
                    Call Refresh_RX()
                    TextBox7.Text = HisSNR
                    TextBox9.Text = HisCall
                    TextBox8.Text = Pic_Style
                    Call Write_Report()
                    Call snr_write()

                    If Not BackgroundWorker1.IsBusy Then BackgroundWorker1.RunWorkerAsync()
                    TextBox10.Text = "Upload Now Processing"
                Else
                    If Form6.Visible = True Then Form6.Close()
                    If System.IO.File.Exists(myfolder + "\" + HisPicture) Then
                        FileCopy(myfolder + "\" + HisPicture, EasyFile3 + "\" + datt + HisPicture)
                    End If
                    TabControl1.SelectedIndex = 1
                    If CheckBox9.Checked = True Then
                        Send_Report(HisCall, MyCall, HisSNR)
                    End If
                    Call Refresh_RX()
                    TextBox7.Text = HisSNR
                    TextBox9.Text = HisCall
                    TextBox8.Text = Pic_Style
                    Form6.Text = HTTP_File
                    If Val(TextBox17.Text) > 5 Then
                        Form6.Timer2.Interval = 1000 * Val(TextBox17.Text)
                    End If

                    UpLoad_Status = 1
                    Form6.Show()
                    UpLoad_OK = 0
                    Timer4.Enabled = True
                End If
            ' Only shows the message, in the language chosen by CheckBox4.
            Case 7
                KindOfCmd = 0
                If CheckBox4.Checked = True Then
                    TextBox10.Text = "Please use EasyPal on Normal Mode not Hybrid !!!"
                Else
                    TextBox10.Text = "EasyPalを通常モードで使用してください。"
                End If
        End Select
        ' Every Select path reaches these lines, so Watch_Start and Watch_Start3 run again even
        ' when a branch has already called them.
        PictureBox5.Visible = True
        Call Watch_Start()
        Call Watch_Start3()
        Exit Sub
err11:
        Timer8.Enabled = True
    End Sub
#End Region
#Region "Picture_Info"
    ''' <summary>
    ''' Shows a copy of msgpal.jpg in PictureBox1.
    ''' </summary>
    Private Sub Picture_Read1()
        Dim fs1 As New FileStream(my_Path + "\msgpal.jpg", IO.FileMode.Open, IO.FileAccess.Read)
        Dim loaded As Image = Image.FromStream(fs1)
        ' A copy, as the loaded image needs its stream, which is closed next.
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs1.Close()
    End Sub
    ''' <summary>
    ''' Works like Picture_Read1, but for default.jpg.
    ''' </summary>
    Private Sub Picture_Read2()
        Dim fs1 As New FileStream(my_Path + "\default.jpg", IO.FileMode.Open, IO.FileAccess.Read)
        Dim loaded As Image = Image.FromStream(fs1)
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs1.Close()
    End Sub
    ''' <summary>
    ''' Because the image is copied and the stream closed, image10 is not held open, so the later
    ''' Kill calls on it can succeed.
    ''' </summary>
    Private Sub Picture_Read4()
        Dim fs1 As New FileStream(myfolder + "\image10", IO.FileMode.Open, IO.FileAccess.Read)
        Dim loaded As Image = Image.FromStream(fs1)
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs1.Close()
    End Sub
#End Region
#Region "Background1_DoWork"
    ''' <summary>
    ''' Rotates the picture history on the server and sends image10 as the new image1. Files of 500
    ''' bytes or less are skipped entirely, and RunWorkerCompleted still cleans up after them.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim Icount As Integer
        Dim Image1, Image2 As String
        Dim myvalue As Integer

        If System.IO.File.Exists(myfolder + "\image10") Then
            Dim fi2 As New System.IO.FileInfo(myfolder + "\image10")
            If fi2.Length > 500 Then
                ' Removes the server's image30 first, which frees the top slot for image29.
                Call disite_delete_image30()

                Icount = 0
                ' Runs from the top down, so each slot is vacated before the one below moves into
                ' it. The first pass renames image29 to image30, the last image1 to image2.
                For myvalue = 29 To 1 Step -1
                    ' Str(29) yields " 29" with a leading space, which Trim removes.
                    Image1 = FTP_Name + "image" + Trim(Str(myvalue))
                    Image2 = "image" + Trim(Str(myvalue + 1))
                    Call digisite_rename(Image1, Image2)
                    Icount = Icount + 1
                    BackgroundWorker1.ReportProgress(Icount)
                Next
                ' An upload failure here is not caught. It ends DoWork, reaches RunWorkerCompleted
                ' as e.Error, and skips Check_New_Delete.
                Call Digisite_rec_uploadA()
                ' Steps 1 to 29 come from the renames; 30 marks the upload, then 0 resets the bar.
                BackgroundWorker1.ReportProgress(30)
                BackgroundWorker1.ReportProgress(0)
                Call Check_New_Delete()
            End If
        End If

    End Sub
#End Region
#Region "Picture_UpLoad"
    ''' <summary>
    ''' Sends image10 as image1 without rotating the history, then deletes the local working files
    ''' and restarts watching.
    ''' </summary>
    Private Sub Picture_UpLoad()
        If System.IO.File.Exists(myfolder + "\image10") Then
            Call Digisite_rec_uploadA()
            Call Check_New_Delete()
            Timer3.Enabled = True
        End If

        If System.IO.File.Exists(myfolder + "\image10") Then
            Kill(myfolder + "\image10")
        End If
        If System.IO.File.Exists(myfolder + "\image1") Then
            Kill(myfolder + "\image1")
        End If
        If System.IO.File.Exists(EasyFile1) Then
            Kill(EasyFile1)
        End If
        If System.IO.File.Exists(EasyFile2) Then
            Kill(EasyFile2)
        End If

        Call Watch_Start3()
        Call Watch_Start()
    End Sub
#End Region
#Region "Background1_Completed"
    ''' <summary>
    ''' Runs on the UI thread after DoWork ends, whether it uploaded, skipped or failed. It always
    ''' deletes image10, image1, EasyFile1 and EasyFile2, and starts Timer3 to send checknew.jpg
    ''' again.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Call Watch_Start3()
        Call Watch_Start()

        Timer3.Enabled = True

        If System.IO.File.Exists(myfolder + "\image10") Then
            Kill(myfolder + "\image10")
        End If
        If System.IO.File.Exists(myfolder + "\image1") Then
            Kill(myfolder + "\image1")
        End If
        If System.IO.File.Exists(EasyFile1) Then
            Kill(EasyFile1)
        End If
        If System.IO.File.Exists(EasyFile2) Then
            Kill(EasyFile2)
        End If
        Call Watch_Start()
        If e.Error Is Nothing Then
            TextBox10.Text = "Upload Finished"
        Else
            TextBox10.Text = "Upload Error !!!"
        End If

    End Sub
#End Region

    ''' <summary>
    ''' A failed delete, for example while fewer than 30 images exist on the server, is ignored. The
    ''' Uri is built before the error handler starts, so a malformed FTP_Name still throws.
    ''' </summary>
    Public Sub disite_delete_image30()
        Dim requestFtp As FtpWebRequest
        Dim response As FtpWebResponse
        Dim Image1 As String = FTP_Name + "image30"
        Dim ImageFromTo As New Uri(Image1)
        requestFtp = CType(WebRequest.Create(ImageFromTo), FtpWebRequest)
        requestFtp.Credentials = New System.Net.NetworkCredential(TextBox3.Text, TextBox4.Text)
        On Error Resume Next
        requestFtp.Method = WebRequestMethods.Ftp.DeleteFile
        response = CType(requestFtp.GetResponse, FtpWebResponse)
        response.Close()
    End Sub
    ''' <summary>
    ''' Deletes checknew.jpg from the server and ignores any failure.
    ''' </summary>
    Public Sub Check_New_Delete()
        Dim requestFtp As FtpWebRequest
        Dim response As FtpWebResponse
        Dim fname As String = FTP_Name + "checknew.jpg"
        Dim ImageFromTo As New Uri(fname)
        On Error Resume Next
        requestFtp = CType(WebRequest.Create(ImageFromTo), FtpWebRequest)
        requestFtp.Credentials = New System.Net.NetworkCredential(TextBox3.Text, TextBox4.Text)
        requestFtp.KeepAlive = False
        requestFtp.Method = WebRequestMethods.Ftp.DeleteFile
        response = CType(requestFtp.GetResponse, FtpWebResponse)
        response.Close()

    End Sub
    ''' <summary>
    ''' Sends the local checknew.jpg when it exists. Errors are cleared and execution resumes, so
    ''' the caller never sees a failure.
    ''' </summary>
    Public Sub Check_New_Create()
        On Error GoTo err1

        If System.IO.File.Exists(my_Path + "\" + "checknew.jpg") = True Then
        Else
            Exit Sub
        End If
        Call UpLoad_FTP(TextBox3.Text, TextBox4.Text, my_Path + "\" + "checknew.jpg", FTP_Name + "checknew.jpg")
        Exit Sub
err1:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Resume Next
    End Sub
    ''' <summary>
    ''' RenameTo takes only the new file name, so the file stays in the same server folder. Errors
    ''' are ignored, so a missing slot such as image17 does not stop the rotation.
    ''' </summary>
    Public Sub digisite_rename(ByVal Image1 As String, ByVal image2 As String)
        Dim currentFileNameUri As New Uri(Image1)
        Dim renameRequest As FtpWebRequest
        renameRequest = WebRequest.Create(currentFileNameUri)
        On Error Resume Next
        renameRequest.Credentials = New System.Net.NetworkCredential(TextBox3.Text, TextBox4.Text)
        renameRequest.Method = WebRequestMethods.Ftp.Rename
        renameRequest.RenameTo = image2
        Dim renameResponse As FtpWebResponse = CType( _
            renameRequest.GetResponse, FtpWebResponse)
        renameResponse.Close()

    End Sub
    ''' <summary>
    ''' Streams the local image10 to the server as image1.
    ''' </summary>
    Public Sub Digisite_rec_uploadA() 'Digisideにあたらしい画像をアップロードする
        Dim MyFai As String = myfolder + "\image10"
        Dim ImageFromTo As New Uri(FTP_Name + "image1")
        'アップロード、リクエストの作成 
        Dim reqFTP As FtpWebRequest
        reqFTP = CType(WebRequest.Create(ImageFromTo), FtpWebRequest)
        reqFTP.Credentials = New System.Net.NetworkCredential(TextBox3.Text, TextBox4.Text)
        reqFTP.Method = WebRequestMethods.Ftp.UploadFile
        reqFTP.KeepAlive = False
        reqFTP.UseBinary = True

        ' CheckBox11 chooses passive mode; otherwise active mode is used.
        If CheckBox11.Checked = True Then
            reqFTP.UsePassive = True
        Else
            reqFTP.UsePassive = False
        End If



        '送信するデータを書き込む
        ' Both streams are closed, the file first, also when the transfer fails.
        Using reqStream As System.IO.Stream = reqFTP.GetRequestStream()

            Using fs As New System.IO.FileStream(MyFai, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' Reads 1024-byte chunks until Read returns 0. The last chunk is written only up
                ' to readSize, so no stale bytes are sent.
                Dim buffer(1024 - 1) As Byte
                Dim readSize As Integer
                Do
                    readSize = fs.Read(buffer, 0, buffer.Length)
                    If readSize = 0 Then Exit Do
                    reqStream.Write(buffer, 0, readSize)
                Loop

            End Using
        End Using
        'アップロードの実行 
        Dim ftpResponse As FtpWebResponse = _
            CType(reqFTP.GetResponse(), FtpWebResponse)
        ftpResponse.Close()
    End Sub


    ''' <summary>
    ''' Receives the values reported by DoWork: 1 to 29, then 30, then 0.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Me.ProgressBar1.Value = e.ProgressPercentage
    End Sub
    ''' <summary>
    ''' Appends one line such as ***call PAL HYBRID *SNR value*MM/dd/yy HH:mm to image10, after the
    ''' image bytes.
    ''' </summary>
    Private Sub snr_write()
        Dim dt As DateTime = DateTime.Now
        ' AppendText creates image10 if it does not exist.
        Dim stream As StreamWriter = File.AppendText(myfolder + "\image10")
        Dim mytext As String
        ' Timer2_Tick sets KindOfCmd to 0 in every branch, so calls from there always write the
        ' PAL form of the line.
        If KindOfCmd = 0 Then
            mytext = "***" + HisCall + " PAL HYBRID *SNR " + HisSNR + "*" + Format(dt, "MM/dd/yy HH:mm")
        Else
            mytext = "***" + HisCallc + " CMD HYBRID *SNR " + HisSNRc + "*" + Format(dt, "MM/dd/yy HH:mm")
        End If
        stream.WriteLine(mytext)
        stream.Close()
    End Sub
#Region "Timer3"
    ''' <summary>
    ''' Timer3 runs once: it disables itself, then sends checknew.jpg.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Timer3.Enabled = False
        Call Check_New_Create()
    End Sub
#End Region
End Class
