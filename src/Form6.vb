Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Public Class Form6
    ''' <summary>
    ''' New_Width and New_Height are reset to zero in Form6_Load and assigned nowhere else in this
    ''' class. FormClosing saves Loc_Width and Loc_Height instead of the live size only while they
    ''' are positive.
    ''' </summary>
    Dim New_Width As Integer
    Dim New_Height As Integer
    Dim Disp_Width As Integer
    Dim Disp_Height As Integer
    Dim Loc_Width As Integer
    Dim Loc_Height As Integer
    ''' <summary>
    ''' Chooses the file FormClosing writes the window bounds to: zero selects disp_HTMLPall.txt,
    ''' any other value selects video_HTML.txt.
    ''' </summary>
    Dim Video As Integer
    Dim New_Reduction As String
    Dim Disp_Reduction As String
    Dim Reduce_Value As String
    ''' <summary>
    ''' Set to 1 when the content shown is a picture downloaded to tempW\EasyPal.jpg, and 0
    ''' otherwise. Timer1_Tick and Copy_Myself use it to choose between copying that file and
    ''' capturing the form from the screen.
    ''' </summary>
    Dim KindOfPics As Integer
    Private Sub Form6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

    End Sub
    ''' <summary>
    ''' Persists the window bounds as four lines (X, Y, width, height), in the same order Form6_Load
    ''' reads them back. Negative coordinates are stored as 0. On Error Resume Next lets the
    ''' remaining cleanup run even if writing fails.
    ''' </summary>
    Private Sub Form6_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If Video = 0 Then
            Dim ws1 As StreamWriter = New StreamWriter(my_Path & "\disp_HTMLPall.txt")
            If Me.Location.X > 0 Then
                ws1.WriteLine(Me.Location.X)
            Else
                ws1.WriteLine(0)
            End If
            If Me.Location.Y > 0 Then
                ws1.WriteLine(Me.Location.Y)
            Else
                ws1.WriteLine(0)
            End If
            If New_Width > 0 Then
                ws1.WriteLine(Loc_Width)
            Else
                ws1.WriteLine(Me.Width)
            End If
            If New_Height > 0 Then
                ws1.WriteLine(Loc_Height)
            Else
                ws1.WriteLine(Me.Height)
            End If
            ws1.Close()
        Else
            ' Uses the same four-line layout as disp_HTMLPall.txt, kept in a separate file for the
            ' non-zero Video case.
            Dim ws1 As StreamWriter = New StreamWriter(my_Path & "\video_HTML.txt")
            If Me.Location.X > 0 Then
                ws1.WriteLine(Me.Location.X)
            Else
                ws1.WriteLine(0)
            End If
            If Me.Location.Y > 0 Then
                ws1.WriteLine(Me.Location.Y)
            Else
                ws1.WriteLine(0)
            End If
            If New_Width > 0 Then
                ws1.WriteLine(Loc_Width)
            Else
                ws1.WriteLine(Me.Width)
            End If
            If New_Height > 0 Then
                ws1.WriteLine(Loc_Height)
            Else
                ws1.WriteLine(Me.Height)
            End If
            ws1.Close()
        End If
        ' Stops both one-shot timers so that a pending capture tick or auto-close tick does not
        ' fire on a form that is already closing.
        Timer1.Enabled = False
        Timer2.Enabled = False
        Form1.PictureBox3.Visible = False
        ' Kill raises an error when no file matches, hence the Exists check before deleting
        ' temp\html.jpg.
        If System.IO.File.Exists(my_Path & "\temp\html.jpg") Then
            Kill(my_Path & "\temp\html.jpg")
        End If
        Me.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Restores the saved window bounds, then uses the title text on entry to choose a viewer.
    ''' Encrypted or plain HTML goes to WebBrowser1, downloaded pictures to PictureBox2, local
    ''' pictures to PictureBox1, and GIF or video files to a generated video.html. Every failure to
    ''' get content ends at the WWW label.
    ''' </summary>
    Private Sub Form6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Reader As System.IO.StreamReader
        Dim Line As String
        Dim Client As New WebClient
        Dim Slash_Pos As Integer

        ' Check_Picture becomes 1 once some content has been chosen for display; the upload timer
        ' near the end starts only when it is 1.
        KindOfPics = 0
        Check_Picture = 0
        Me.Cursor = Cursors.WaitCursor
        ' TopMost keeps the form above other windows. Copy_Myself depends on this, because it
        ' captures whatever pixels are on screen at the form's bounds.
        Me.TopMost = True
        ' Counts lines of the settings file: 1 is left, 2 is top, 3 is width, 4 is height. Any
        ' further lines are read and ignored.
        Dim miho As Integer = 1
        Dim ss As String


        New_Height = 0
        New_Width = 0
        New_Reduction = ""

        If IO.File.Exists(my_Path & "\disp_HTMLPall.txt") Then
            Reader = New System.IO.StreamReader(my_Path & "\disp_HTMLPall.txt", System.Text.Encoding.Default)
            Do
                Line = Reader.ReadLine()
                If Line Is Nothing Then Exit Do
                If miho = 1 Then
                    If Val(Line) < 0 Then
                        Loc_Left = 0
                    Else
                        Loc_Left = Val(Line)
                    End If
                End If
                If miho = 2 Then
                    If Val(Line) < 0 Then
                        Loc_Top = 0
                    Else
                        Loc_Top = Val(Line)
                    End If
                End If
                If miho = 3 Then
                    Loc_Width = Val(Line)
                End If
                If miho = 4 Then
                    Loc_Height = Val(Line)
                End If
                miho = miho + 1
            Loop
            Reader.Close()
            Me.Location = New Point(Loc_Left, Loc_Top)

            ' Fallback for a small window at the left edge. Example: saved lines -8, 20, 400, 300
            ' give Loc_Left 0 and a width of 400 < 500, so the form becomes 597 × 452. The same
            ' size saved at left 100 is kept as 400 × 300.
            If Loc_Left = 0 And (Loc_Width < 500 Or Loc_Height < 400) Then
                Me.Size = New System.Drawing.Size(597, 452)
                Loc_Width = 597
                Loc_Height = 452
            Else
                Me.Size = New System.Drawing.Size(Loc_Width, Loc_Height)
            End If

        End If

        ' Me.Text is replaced with "EasyPal" further down, so it must be read here. Make_HTML and
        ' Make_HTML_Gif also read it before that reset.
        ss = Me.Text
        Select Case ss

            ' An empty title shows nothing and leaves through Exit Sub. The cursor and title reset
            ' below run only for Case Else.
            Case ""
            Case "Test"
                WebBrowser1.Url = New Uri("http://www.popup.example/easypal/popup.html")

            Case Else
                If ss.Contains(".html") Or ss.Contains(".HTML") Then
                    ' Size_Change copies the file to tempW\tempX.html without its marker lines. It
                    ' sets HTML_Status to 1 when the file carries a ***FMT***= payload; status 0
                    ' means the copy is shown as it is.
                    Size_Change(ss)
                    If HTML_Status = 0 Then
                        WebBrowser1.Url = New Uri(my_Path & "\tempW\tempX.html")
                        Check_Picture = 1
                        If Disp_Width > 0 And Disp_Height > 0 Then
                            Me.Size = New System.Drawing.Size(Disp_Width, Disp_Height + 30)
                        End If
                    ElseIf HTML_Status = 1 Then
                        Try
                            Select Case Now_No
                                Case "A"
                                    Now_HTML = DecryptString(New_HTML, "kitasouma")
                                    Check_Picture = 1
                                Case "B"
                                    Now_HTML = DecryptString(New_HTML, "tonemachi")
                                    Check_Picture = 1
                                Case "C"
                                    Now_HTML = DecryptString(New_HTML, "ibarakiken")
                                    Check_Picture = 1
                                Case "D"
                                    Now_HTML = DecryptString(New_HTML, "eastjapan")
                                    Check_Picture = 1
                                Case "E"
                                    Now_HTML = DecryptString(New_HTML, "fukawa")
                                    Check_Picture = 1
                                Case "F"
                                    Now_HTML = DecryptString(New_HTML, "fusaeki")
                                    Check_Picture = 1
                                Case "G"
                                    Now_HTML = DecryptString(New_HTML, "inzaisi")
                                    Check_Picture = 1
                                Case "H"
                                    Now_HTML = DecryptString(New_HTML, "chibaken")
                                    Check_Picture = 1

                                Case "I"
                                    Now_HTML = DecryptString(New_HTML, "koutouku")
                                    Check_Picture = 1
                                Case "J"
                                    Now_HTML = DecryptString(New_HTML, "sinonomebasi")
                                    Check_Picture = 1
                                Case "K"
                                    Now_HTML = DecryptString(New_HTML, "kachidokibasi")
                                    Check_Picture = 1
                            End Select
                        Catch ex As Exception
                            Err.Clear()
                            Check_Picture = 0
                        End Try

                        If Check_Picture = 0 Then GoTo WWW
                        ' The decrypted text is a URL. ".html" is tested before ".jpg", so a URL
                        ' containing both is treated as a page.
                        If Now_HTML.Contains(".html") Then
                            ' With CheckBox12 on, the page is downloaded and filtered through
                            ' Size_Change2 into tempNN.html instead of being opened directly.
                            If Form1.CheckBox12.Checked = True Then
                                Size_Change2(Now_HTML)
                                WebBrowser1.Url = New Uri(my_Path & "\tempW\tempNN.html")
                            Else
                                WebBrowser1.Url = New Uri(Now_HTML)
                            End If
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Me.Size = New System.Drawing.Size(Disp_Width, Disp_Height + 30)
                            End If
                        ElseIf Now_HTML.Contains(".jpg") Then
                            ' The picture URL is downloaded to tempW\EasyPal.jpg and shown in
                            ' PictureBox2 in place of the browser. Setting KindOfPics = 1 makes
                            ' the later capture copy this file rather than grab the screen.
                            WebBrowser1.Visible = False
                            Dim Download_Error As Object
                            Download_Error = ""
                            Try
                                Client.Dispose()
                                Client.DownloadFile(Now_HTML, my_Path & "\tempW\EasyPal.jpg")
                                Client.Dispose()
                            Catch ex As Exception
                                Download_Error = ex.Message
                                Err.Clear()
                                Form1.TextBox10.Text = "No Picture in your server"
                            End Try
                            If Download_Error <> "" Then GoTo WWW

                            Load_Pic()

                            PictureBox2.Dock = DockStyle.Fill
                            PictureBox2.Visible = True
                            KindOfPics = 1


                        Else
                            ' Any other decrypted text falls back to browsing the original title
                            ' path.
                            WebBrowser1.Url = New Uri(ss)
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Me.Size = New System.Drawing.Size(Disp_Width, Disp_Height + 30)
                            End If
                        End If
                    End If

                ElseIf ss.Contains(".gif") Or ss.Contains(".GIF") Then
                    ' Make_HTML_Gif writes myfolder\video.html with the title path as the image
                    ' source, so it must run before Me.Text is replaced.
                    Make_HTML_Gif()
                    Check_Picture = 1
                    WebBrowser1.Url = New Uri(myfolder & "\video.html")

                ElseIf ss.Contains(".wmv") Or ss.Contains(".mp4") Or ss.Contains(".WMV") Or ss.Contains(".MP4") Then
                    ' Writes the player page that embeds the title path. The GIF and video cases
                    ' share video.html, and each call overwrites it.
                    Make_HTML()
                    Check_Picture = 1
                    WebBrowser1.Url = New Uri(myfolder & "\video.html")


                ElseIf ss.Contains(".jpg") Or ss.Contains(".JPG") Then
                    ' The title only selects this branch; the file actually read is myfolder plus
                    ' HisPicture. Nothing is shown if that file is missing.
                    If System.IO.File.Exists(myfolder & HisPicture) Then
                        WebBrowser1.Visible = False
                        PictureBox1.Visible = True
                        Check_Picture = 1
                        Picture_Read(myfolder & HisPicture)
                    End If

                ElseIf ss.Contains("image100") Or ss.Contains("IMAGE100") Then
                    ' Works like the .jpg branch, but uses the fixed file name image100 in
                    ' myfolder.
                    If System.IO.File.Exists(myfolder & "\image100") Then
                        WebBrowser1.Visible = False
                        PictureBox1.Visible = True
                        Check_Picture = 1
                        Picture_Read(myfolder & "\image100")
                    End If

                ElseIf ss.Contains(".cmd") Or ss.Contains(".CMD") Then
                    ' Mirrors the .html branch with three differences. An HTML_Status of 0 shows
                    ' nothing. A failed picture download calls Form1.Watch_Start before giving up.
                    ' A "/HYBRID" payload is also accepted.
                    Size_Change(ss)
                    If HTML_Status = 1 Then
                        Try
                            Select Case Now_No
                                Case "A"
                                    Now_HTML = DecryptString(New_HTML, "kitasouma")
                                    Check_Picture = 1
                                Case "B"
                                    Now_HTML = DecryptString(New_HTML, "tonemachi")
                                    Check_Picture = 1
                                Case "C"
                                    Now_HTML = DecryptString(New_HTML, "ibarakiken")
                                    Check_Picture = 1
                                Case "D"
                                    Now_HTML = DecryptString(New_HTML, "eastjapan")
                                    Check_Picture = 1
                                Case "E"
                                    Now_HTML = DecryptString(New_HTML, "fukawa")
                                    Check_Picture = 1
                                Case "F"
                                    Now_HTML = DecryptString(New_HTML, "fusaeki")
                                    Check_Picture = 1
                                Case "G"
                                    Now_HTML = DecryptString(New_HTML, "inzaisi")
                                    Check_Picture = 1
                                Case "H"
                                    Now_HTML = DecryptString(New_HTML, "chibaken")
                                    Check_Picture = 1

                                Case "I"
                                    Now_HTML = DecryptString(New_HTML, "koutouku")
                                    Check_Picture = 1
                                Case "J"
                                    Now_HTML = DecryptString(New_HTML, "sinonomebasi")
                                    Check_Picture = 1
                                Case "K"
                                    Now_HTML = DecryptString(New_HTML, "kachidokibasi")
                                    Check_Picture = 1
                            End Select
                        Catch ex As Exception
                            Err.Clear()
                            Check_Picture = 0
                        End Try

                        If Check_Picture = 0 Then GoTo WWW
                        If Now_HTML.Contains(".html") Then
                            If Form1.CheckBox12.Checked = True Then
                                Size_Change2(Now_HTML)
                                WebBrowser1.Url = New Uri(my_Path & "\tempW\tempNN.html")
                            Else
                                WebBrowser1.Url = New Uri(Now_HTML)
                            End If
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Me.Size = New System.Drawing.Size(Disp_Width, Disp_Height + 30)
                            End If
                        ElseIf Now_HTML.Contains(".jpg") Then
                            WebBrowser1.Visible = False
                            Dim Download_Error As Object
                            Download_Error = ""
                            Try
                                Client.DownloadFile(Now_HTML, my_Path & "\tempW\EasyPal.jpg")
                                Client.Dispose()
                            Catch ex As Exception
                                Download_Error = ex.Message
                                Err.Clear()
                                Form1.TextBox10.Text = "No Picture in your server"
                            End Try

                            If Download_Error = "" Then
                                Load_Pic()
                                PictureBox2.Dock = DockStyle.Fill
                                PictureBox2.Visible = True
                                KindOfPics = 1
                            Else
                                Form1.Watch_Start()
                                GoTo WWW
                            End If

                        ElseIf Now_HTML.Contains("/HYBRID") Then
                            WebBrowser1.Visible = False
                            Dim Download_Error As Object
                            Download_Error = ""
                            ' Example: Now_HTML "ABC123/HYBRID" gives Slash_Pos 6, so Easy_URL &
                            ' "ABC123.jpg" is downloaded. Only the text before the first slash is
                            ' used.
                            Slash_Pos = Now_HTML.IndexOf("/")
                            Try
                                Client.Dispose()
                                Client.DownloadFile(Easy_URL & Now_HTML.Substring(0, Slash_Pos) & ".jpg", my_Path & "\tempW\EasyPal.jpg")
                                Client.Dispose()
                            Catch ex As Exception
                                Download_Error = ex.Message
                                Err.Clear()
                                Form1.TextBox10.Text = "No Picture in your server"
                            End Try

                            If Download_Error = "" Then
                                Load_Pic()
                                PictureBox2.Dock = DockStyle.Fill
                                PictureBox2.Visible = True
                                KindOfPics = 1
                            Else
                                Form1.Watch_Start()
                                GoTo WWW
                            End If

                        Else
                            WebBrowser1.Url = New Uri(ss)
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Me.Size = New System.Drawing.Size(Disp_Width, Disp_Height + 30)
                            End If
                        End If


                        Form1.ComboBox2.Text = HisPicture
                        Refresh_RX()
                    End If

                End If
                ' Shared tail for every Case Else path that did not jump to WWW, including titles
                ' that match no extension.
                WebBrowser1.Focus()

                Form1.TextBox6.Text = Form1.TextBox5.Text

                ' Timer1 starts the capture chain only when uploading is on and something was
                ' displayed. Timer1 leads to Timer3, which runs Copy_Myself and sets UpLoad_OK.
                If UpLoad_Status = 1 And Check_Picture = 1 Then
                    Timer1.Enabled = True
                End If
                Me.Text = "EasyPal"
                Me.Cursor = Cursors.Default
                ' With AutoClose on, Timer2 closes the form after its interval. Here that happens
                ' only while UpLoad_Status is 1.
                If AutoClose = 1 And UpLoad_Status = 1 Then
                    Timer2.Enabled = True
                End If
                If PictureBox2.Visible = True Then
                    PictureBox2.Refresh()
                End If
        End Select
        Exit Sub

' Reached on any failure to obtain content. Timer2 then closes the form without checking
' AutoClose, and the title shows that there was no data.
WWW:

        Timer2.Enabled = True
        Me.Text = "EasyPal No Data !!! "
        Me.Cursor = Cursors.Default


    End Sub
    ''' <summary>
    ''' Loads tempW\EasyPal.jpg into PictureBox2. Opening the file comes before On Error Resume
    ''' Next, so a missing file raises the error to Form6_Load, while errors after that line are
    ''' skipped.
    ''' </summary>
    Private Sub Load_Pic()
        Dim Fs As System.IO.FileStream
        Fs = New System.IO.FileStream(my_Path & "\tempW\EasyPal.jpg", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        On Error Resume Next
        Dim loaded As Image = Image.FromStream(Fs)
        ' A copy, as the loaded image needs its stream, which is closed next.
        PictureBox2.Image = New Bitmap(loaded)
        loaded.Dispose()
        Fs.Close()

    End Sub
    ''' <summary>
    ''' Copies File_Name line by line into tempW\tempX.html, extracting display settings and any
    ''' encrypted payload along the way. HTML_Status and the display size are reset first, so a
    ''' missing file leaves status 0, size 0 × 0 and no copy written.
    ''' </summary>
    Private Sub Size_Change(File_Name As String)
        HTML_Status = 0
        Disp_Width = 0
        Disp_Height = 0
        If IO.File.Exists(File_Name) Then
            If IO.File.Exists(my_Path & "\tempW\tempX.html") Then
                Kill(my_Path & "\tempW\tempX.html")
            End If
            ' Encoding.Default is used for both the reader and the writer, so the copy keeps the
            ' source file's code page.
            Dim Writer As New System.IO.StreamWriter(my_Path & "\tempW\tempX.html", False, System.Text.Encoding.Default)
            Dim Reader As System.IO.StreamReader
            Dim Line As String
            Reader = New System.IO.StreamReader(File_Name, System.Text.Encoding.Default)
            Do
                Line = Reader.ReadLine()
                If Line Is Nothing Then Exit Do

                ' Marker lines, and any line mentioning ".EXE" in any letter case, are replaced by
                ' blank lines rather than removed, so the copy keeps the same line count.
                If Line.Contains("/* W=") Or Line.Contains("/* H=") _
                    Or Line.Contains("/* R=") Or UCase(Line).Contains(".EXE") Then
                    If Line.Contains("/* W=") Then
                        Disp_Width = Val(Line.Substring(5, Len(Line) - 5))
                    End If
                    If Line.Contains("/* H=") Then
                        Disp_Height = Val(Line.Substring(5, Len(Line) - 5))
                    End If
                    If Line.Contains("/* R=") Then
                        Disp_Reduction = Line.Substring(5, Len(Line) - 5)
                    End If

                    Line = ""
                End If

                ' The ten-character prefix must begin the line, and the last character is the key
                ' letter. Example: "***FMT***=abcdE" (15 characters) gives New_HTML "abcd" and
                ' Now_No "E". The line itself is still written to the copy.
                If Line.Contains("***FMT***=") Then
                    HTML_Status = 1
                    New_HTML = Line.Substring(10, Len(Line) - 11)
                    Now_No = Line.Substring(Len(Line) - 1, 1)
                End If

                If Form1.CheckBox12.Checked Then
                    If UCase(Line).Contains("WINDOW.OPEN") And UCase(Line).Contains("HTTP://") Then
                        Line = ""
                    End If
                    If UCase(Line).Contains("<META") And UCase(Line).Contains("REFRESH") And UCase(Line).Contains("URL=") Then
                        Line = ""
                    End If

                End If
                Writer.WriteLine(Line)
            Loop
            Reader.Close()
            Writer.Close()
        End If
    End Sub

    ''' <summary>
    ''' Downloads URL_Name to tempW\tempN.html and filters it into tempNN.html, with the same marker
    ''' handling as Size_Change. If the download fails, the status and display size keep their
    ''' earlier values and tempNN.html is not rewritten.
    ''' </summary>
    Private Sub Size_Change2(URL_Name As String)
        Dim Download_Error As Object
        Dim Reader As System.IO.StreamReader
        Dim Line As String

        Dim Client As New WebClient
        Download_Error = ""
        Try
            Client.Dispose()
            Client.DownloadFile(URL_Name, my_Path & "\tempW\tempN.html")
            Client.Dispose()
        Catch ex As Exception
            Download_Error = ex.Message
            Err.Clear()
            Form1.TextBox10.Text = "No HTML in your server"
        End Try

        If Download_Error = "" Then
            HTML_Status = 0
            Disp_Width = 0
            Disp_Height = 0
            If IO.File.Exists(my_Path & "\tempW\tempN.html") Then
                If IO.File.Exists(my_Path & "\tempW\tempNN.html") Then
                    Kill(my_Path & "\tempW\tempNN.html")
                End If
                Dim Writer As New System.IO.StreamWriter(my_Path & "\tempW\tempNN.html", False, System.Text.Encoding.Default)
                Reader = New System.IO.StreamReader(my_Path & "\tempW\tempN.html", System.Text.Encoding.Default)
                Do
                    Line = Reader.ReadLine()
                    If Line Is Nothing Then Exit Do

                    If Line.Contains("/* W=") Or Line.Contains("/* H=") _
                        Or Line.Contains("/* R=") Or UCase(Line).Contains(".EXE") Then
                        If Line.Contains("/* W=") Then
                            Disp_Width = Val(Line.Substring(5, Len(Line) - 5))
                        End If
                        If Line.Contains("/* H=") Then
                            Disp_Height = Val(Line.Substring(5, Len(Line) - 5))
                        End If
                        If Line.Contains("/* R=") Then
                            Disp_Reduction = Line.Substring(5, Len(Line) - 5)
                        End If

                        Line = ""
                    End If

                    ' A payload found here overwrites New_HTML and Now_No, but Form6_Load does not
                    ' decrypt again after this call.
                    If Line.Contains("***FMT***=") Then
                        HTML_Status = 1
                        New_HTML = Line.Substring(10, Len(Line) - 11)
                        Now_No = Line.Substring(Len(Line) - 1, 1)
                    End If

                    If Form1.CheckBox12.Checked Then
                        If UCase(Line).Contains("WINDOW.OPEN") And UCase(Line).Contains("HTTP://") Then
                            Line = ""
                        End If
                        ' Unlike Size_Change, a meta refresh is blanked here only when the same
                        ' line also names a media file (.MP4, .MP3, .WMV, .MOV or .MTS).
                        If UCase(Line).Contains("<META") And UCase(Line).Contains("REFRESH") And UCase(Line).Contains("URL=") And _
                            (UCase(Line).Contains(".MP4") Or UCase(Line).Contains(".MP3") Or UCase(Line).Contains(".WMV") _
                             Or UCase(Line).Contains(".MOV") Or UCase(Line).Contains(".MTS")) Then
                            Line = ""
                        End If

                    End If
                    Writer.WriteLine(Line)
                Loop
                Reader.Close()
                Writer.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows File_Name in PictureBox1 using the same copy-then-close approach as Load_Pic. It has
    ''' no On Error, so open and decode failures reach the caller.
    ''' </summary>
    Private Sub Picture_Read(File_Name As String)
        Dim Fs As System.IO.FileStream
        Fs = New System.IO.FileStream(File_Name, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim loaded As Image = Image.FromStream(Fs)
        PictureBox1.Image = New Bitmap(loaded)
        loaded.Dispose()
        Fs.Close()
    End Sub

    ''' <summary>
    ''' Sends myFile by FTP to FTPDIR, which must be the full target URI including the file name,
    ''' because UploadFile writes to exactly that path. Form1.CheckBox11 decides between passive and
    ''' active mode.
    ''' </summary>
    Sub UpLoad(ID As String, PSS As String, FTPDIR As String, myFile As String)
        Dim uri As New Uri(FTPDIR)
        Dim req As FtpWebRequest = DirectCast(FtpWebRequest.Create(uri), FtpWebRequest)
        req.Credentials = New NetworkCredential(ID, PSS)
        req.Method = WebRequestMethods.Ftp.UploadFile
        req.KeepAlive = False
        req.UseBinary = True
        If Form1.CheckBox11.Checked Then
            req.UsePassive = True
        Else
            req.UsePassive = False
        End If
        Using reqStream As Stream = req.GetRequestStream()
            Using fs As FileStream = _
              New FileStream(myFile, FileMode.Open, FileAccess.Read)
                ' Streams the file in 1024-byte chunks until Read returns 0, so a file of any size
                ' is sent without loading it whole. The Using blocks close the request stream and
                ' the file even if a write throws.
                Dim buffer As Byte() = New Byte(1023) {}
                Dim readSize As Integer
                Do While True
                    readSize = fs.Read(buffer, 0, buffer.Length)
                    If readSize = 0 Then Exit Do
                    reqStream.Write(buffer, 0, readSize)
                Loop
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Produces myfolder\msgpal.jpg, overwriting any earlier one. When KindOfPics is 1 it is a
    ''' straight copy of the downloaded picture; otherwise it is a JPEG screenshot of the area the
    ''' form covers.
    ''' </summary>
    Sub Copy_Myself()
        If KindOfPics = 1 Then
            FileCopy(my_Path & "\tempW\EasyPal.jpg", myfolder & "\msgpal.jpg")
        Else
            ' CopyFromScreen reads screen pixels, not the form's own drawing, so the form must be
            ' visible and uncovered. TopMost from Form6_Load and the border removal in Timer1_Tick
            ' prepare for this.
            Dim image_rectangle As Rectangle = New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
            Dim bit As Bitmap = New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bit)
            Try
                g.CopyFromScreen(Me.Left, Me.Top, 0, 0, image_rectangle.Size, CopyPixelOperation.SourceCopy)
            Finally
                If Not g Is Nothing Then g.Dispose()
            End Try
            Dim image_file_name As String = myfolder & "\msgpal.jpg"
            ' The bitmap stays in PictureBox1 after saving, so it is not disposed here.
            PictureBox1.Image = bit
            Using fs As New FileStream(image_file_name, FileMode.Create)
                PictureBox1.Image.Save(fs, Imaging.ImageFormat.Jpeg)
            End Using
            ' Restores the border that Timer1_Tick removed before the capture.
            Me.FormBorderStyle = FormBorderStyle.Sizable
        End If

    End Sub

    ''' <summary>
    ''' One-shot step before the capture. For browser content it removes the border and repaints the
    ''' form; Timer3 then gives the repaint time to finish before Copy_Myself runs.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If KindOfPics = 0 Then
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Refresh()
        End If
        Timer3.Enabled = True

    End Sub
    ''' <summary>
    ''' Writes myfolder\video.html with an embedded player object whose URL parameter is Me.Text. It
    ''' must therefore be called while the title still holds the media path.
    ''' </summary>
    Private Sub Make_HTML()
        Dim Writer As New System.IO.StreamWriter(myfolder & "\video.html", False, System.Text.Encoding.Default)
        Writer.WriteLine("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">")
        Writer.WriteLine("<HTML lang=""ja"">")
        Writer.WriteLine("<HEAD>")
        Writer.WriteLine("<META http-equiv=""Content-Type"" content=""text/html; charset=Shift_JIS"">")
        Writer.WriteLine("<META name=""GENERATOR"" content=""IBM WebSphere Studio Homepage Builder Version 8.0.0.0 for Windows"">")
        Writer.WriteLine("<META http-equiv=""Content-Style-Type"" content=""text/css"">")
        Writer.WriteLine("<TITLE>Video</TITLE>")
        Writer.WriteLine("</META>")
        Writer.WriteLine("<BODY bgcolor=""#00006a"" text=""#ffffff"">")
        Writer.WriteLine("<P align=""center""><FONT size=""+3"">VIDEO PLAYER</FONT></P>")
        Writer.WriteLine("<P align=""center""><OBJECT classid=""clsid:6BF52A52-394A-11D3-B153-00C04F79FAA6"" id=""WindowsMediaPlayer1"" border=""4"" width=""640"" height=""480"">")
        Writer.WriteLine("<PARAM name=""URL"" value=""" & Text & """>")
        Writer.WriteLine("<PARAM name=""rate"" value=""1"">")
        Writer.WriteLine("<PARAM name=""balance"" value=""0"">")
        Writer.WriteLine("<PARAM name=""currentPosition"" value=""0"">")
        Writer.WriteLine("<PARAM name=""defaultFrame"" value="""">")
        Writer.WriteLine("<PARAM name=""playCount"" value=""1"">")
        Writer.WriteLine("<PARAM name=""autoStart"" value=""-1"">")
        Writer.WriteLine("<PARAM name=""currentMarker"" value=""0"">")
        Writer.WriteLine("<PARAM name=""invokeURLs"" value=""-1"">")
        Writer.WriteLine("<PARAM name=""baseURL"" value="""">")
        Writer.WriteLine("<PARAM name=""volume"" value=""50"">")
        Writer.WriteLine("<PARAM name=""mute"" value=""0"">")
        Writer.WriteLine("<PARAM name=""uiMode"" value=""full"">")
        Writer.WriteLine("<PARAM name=""stretchToFit"" value=""0"">")
        Writer.WriteLine("<PARAM name=""windowlessVideo"" value=""0"">")
        Writer.WriteLine("<PARAM name=""enabled"" value=""-1"">")
        Writer.WriteLine("<PARAM name=""enableContextMenu"" value=""-1"">")
        Writer.WriteLine("<PARAM name=""fullScreen"" value=""0"">")
        Writer.WriteLine("<PARAM name=""SAMIStyle"" value="""">")
        Writer.WriteLine("<PARAM name=""SAMILang"" value="""">")
        Writer.WriteLine("<PARAM name=""SAMIFilename"" value="""">")
        Writer.WriteLine("<PARAM name=""captioningID"" value="""">")
        Writer.WriteLine("<PARAM name=""enableErrorDialogs"" value=""0"">")
        Writer.WriteLine("</OBJECT></P>")
        Writer.WriteLine("</BODY>")
        Writer.WriteLine("</HTML>")
        Writer.Close()
    End Sub

    ''' <summary>
    ''' Writes the same video.html, here as a centred table that shows Me.Text as an image, so the
    ''' browser plays an animated GIF.
    ''' </summary>
    Private Sub Make_HTML_Gif()
        Dim Writer As New System.IO.StreamWriter(myfolder & "\video.html", False, System.Text.Encoding.Default)
        Writer.WriteLine("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">")
        Writer.WriteLine("<HTML lang=""ja"">")
        Writer.WriteLine("<HEAD>")
        Writer.WriteLine("<META http-equiv=""Content-Type"" content=""text/html; charset=Shift_JIS"">")
        Writer.WriteLine("<META name=""GENERATOR"" content=""IBM WebSphere Studio Homepage Builder Version 8.0.0.0 for Windows"">")
        Writer.WriteLine("<META http-equiv=""Content-Style-Type"" content=""text/css"">")
        Writer.WriteLine("<TITLE>GIF</TITLE>")
        Writer.WriteLine("</META>")
        Writer.WriteLine("<BODY bgcolor=""#00006a"" text=""#ffffff"">")
        Writer.WriteLine("<Div align=""center"">")
        Writer.WriteLine("<FONT SIZE=""+3""><B>GIF PLAYER </B></FONT><BR>")
        Writer.WriteLine("<BR>")

        Writer.WriteLine("<Table Border=""10"">")
        Writer.WriteLine("<TBODY>")
        Writer.WriteLine("<TR>")
        Writer.WriteLine("<TD><IMG src=""" & Text & """ border=""2"" ></TD>")
        Writer.WriteLine("</TR>")
        Writer.WriteLine("</TBODY>")
        Writer.WriteLine("</Table>")
        Writer.WriteLine("</DIV>")
        Writer.WriteLine("</BODY>")
        Writer.WriteLine("</HTML>")
        Writer.Close()
    End Sub

    ''' <summary>
    ''' One-shot auto-close, used both for AutoClose and for the WWW failure path.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Form1.PictureBox3.Visible = False
        Me.Close()

        Exit Sub

    End Sub

    Public Shared Function DecryptString( _
            ByVal sourceString As String, _
            ByVal password As String) As String

        Dim rijndael As New RijndaelManaged()
        Dim iv As Byte(), key As Byte()
        ' Both the key and the IV come from the password. The encrypting side must derive them
        ' with the same salt, the same iteration count and in the same order.
        GenerateKeyFromPassword( _
            password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        Dim encrypted As Byte() = System.Convert.FromBase64String(sourceString)
        Dim decInstance As ICryptoTransform = rijndael.CreateDecryptor()
        Dim decrypted As Byte() = decInstance.TransformFinalBlock( _
            encrypted, 0, encrypted.Length)
        decInstance.Dispose()

        Return (System.Text.Encoding.UTF8.GetString(decrypted))
    End Function

    ''' <summary>
    ''' Derives the key and IV with PBKDF2 (Rfc2898DeriveBytes) from the password and a fixed salt,
    ''' reading both from one byte stream in order. Example with the defaults: keySize 256 gives the
    ''' key as the first 32 bytes, and blockSize 128 gives the IV as the next 16.
    ''' </summary>
    Private Shared Sub GenerateKeyFromPassword( _
            ByVal password As String, _
                ByVal keySize As Integer, ByRef key As Byte(), _
                ByVal blockSize As Integer, ByRef iv As Byte())

        ' The salt is the UTF-8 bytes of this fixed text, so changing the text or its encoding
        ' changes every derived key.
        Dim salt As Byte() = ( _
            System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上"))
        Dim deriveBytes As _
            New Rfc2898DeriveBytes(password, salt)
        ' The count of 1000 must equal the value used when the data was encrypted, or the derived
        ' key will differ.
        deriveBytes.IterationCount = 1000

        key = deriveBytes.GetBytes(keySize \ 8)
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

    ''' <summary>
    ''' Runs one interval after Timer1_Tick, so the repainted form is what gets captured. UpLoad_OK
    ''' is set only after msgpal.jpg has been written.
    ''' </summary>
    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        Timer3.Enabled = False
        Copy_Myself()
        UpLoad_OK = 1
    End Sub

    ''' <summary>
    ''' Clicking the downloaded picture closes the form, and FormClosing then saves the window
    ''' bounds.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox2.Click
        Me.Close()
    End Sub
End Class
