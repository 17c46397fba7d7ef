' Sends a prepared picture, named by the call in TextBox1, to another program running on the same
' machine, and exchanges signal reports as files on an FTP server. Button7_Click checks the
' inputs, then runs Transfer_Picture_Easy, EasyPal_HTML3 and TransferToEasyPal in that order: the
' second builds a command text, encrypts it with EncryptString and writes it to a .cmd file, and
' the third finds the target window and sends it messages. Server_No and Photo_Folder, set by the
' radio-button handlers and MyFile_Check, decide what that command text contains. Each report is
' an empty marker file whose name carries the data; Send_Report uploads one, Report_Read lists
' those on the server for MyCall, and Delete_Check, Delete_All and Report_Delete remove them.
' Report_Status, refreshed by Check_Report_Server, chooses which server's URL and credentials
' every report call uses.
Imports System.IO

Imports System.Text
Imports System.IO.Path
Imports System.Net
Imports System.Security.Cryptography
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the command text for the picture just prepared and writes it, encrypted, to
    ''' &lt;call&gt;.cmd in Path_EasyPal. With Server_No 0 the text is an http URL made from
    ''' TextBox15 (site), the optional TextBox13 (folder), Photo_Folder and the call plus .jpg;
    ''' otherwise it is the call followed by /HYBRID. The plain text is also shown in Label16, and
    ''' Button11 is enabled so the file can be viewed.
    ''' </summary>
    Private Sub EasyPal_HTML3()

        Dim Site_URL As String
        Dim Cmd_Text As String


        Dim rnd As New Random()
        Dim Key_No As Integer
        ' Random.Next(10) returns 0 to 9, so each run picks one of the passwords below; the letter
        ' added after the cipher text records which one was used.
        Key_No = rnd.Next(10)

        If Server_No = 0 Then
            Dim string_length As Integer
            string_length = TextBox15.Text.Length
            ' Reads the last character so that a slash is never doubled; this needs a non-empty
            ' TextBox15, which Button7_Click checks on the RadioButton1 path.
            If TextBox15.Text.Substring(string_length - 1, 1) = "/" Then
                If TextBox13.Text <> "" Then
                    Site_URL = "http://" & TextBox15.Text & TextBox13.Text & "/"
                Else
                    Site_URL = "http://" & TextBox15.Text
                End If
            Else
                If TextBox13.Text <> "" Then


                    Site_URL = "http://" & TextBox15.Text & "/" & TextBox13.Text & "/"
                Else
                    Site_URL = "http://" & TextBox15.Text & "/"
                End If

            End If

            ' Photo_Folder is whatever MyFile_Check last stored, such as "imageA_3/", or empty
            ' when the server answered "0"; a call "AAA" then gives ".../imageA_3/AAA.jpg".
            Cmd_Text = Site_URL & Photo_Folder & TextBox1.Text & ".jpg"
            Label16.Text = Cmd_Text
            Button11.Enabled = True
        Else

            ' The hybrid path also copies the call into the shared HisCall; call "AAA" gives the
            ' command "AAA/HYBRID".
            HisCall = TextBox1.Text
            Cmd_Text = TextBox1.Text & "/HYBRID"
            Label16.Text = Cmd_Text
            Button11.Enabled = True

        End If


        ' Encrypted is assigned only inside the Select below, so every value Key_No can take needs
        ' a matching case.
        Dim Encrypted As String

        Select Case Key_No
            Case 0
                Encrypted = EncryptString(Cmd_Text, "kitasouma") & "A"
            Case 1
                Encrypted = EncryptString(Cmd_Text, "tonemachi") & "B"
            Case 2
                Encrypted = EncryptString(Cmd_Text, "ibarakiken") & "C"
            Case 3
                Encrypted = EncryptString(Cmd_Text, "eastjapan") & "D"
            Case 4
                Encrypted = EncryptString(Cmd_Text, "fukawa") & "E"
            Case 5
                Encrypted = EncryptString(Cmd_Text, "fusaeki") & "F"
            Case 6
                Encrypted = EncryptString(Cmd_Text, "inzaisi") & "G"
            Case 7
                Encrypted = EncryptString(Cmd_Text, "chibaken") & "H"
            Case 8
                Encrypted = EncryptString(Cmd_Text, "koutouku") & "I"
            Case 9
                Encrypted = EncryptString(Cmd_Text, "sinonomebasi") & "J"
            Case 10
                Encrypted = EncryptString(Cmd_Text, "kachidokibasi") & "K"
        End Select

        'ファイル作成

        Dim wrtr As New System.IO.StreamWriter(Path_EasyPal & "\" & TextBox1.Text + ".cmd", False, _
         System.Text.Encoding.Default)
        ' The file holds a single line: the marker ***FMT***= followed by the Base64 cipher text
        ' and its key letter. False overwrites an earlier .cmd for the same call, and
        ' Encoding.Default writes in the system ANSI code page.
        wrtr.WriteLine("***FMT***=" & Encrypted)
        wrtr.Close()

    End Sub

    ''' <summary>
    ''' Encrypts the UTF-8 bytes of sourceString with Rijndael at its default sizes (256-bit key,
    ''' 128-bit block, CBC, PKCS7) and returns Base64. Key and IV both come from password through
    ''' GenerateKeyFromPassword, so the same password and text always give the same output.
    ''' DecryptFile derives them the same way.
    ''' </summary>
    Shared Function EncryptString(ByVal sourceString As String, ByVal password As String) As String

        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成
        Dim key As Byte()
        Dim iv As Byte()
        ' KeySize and BlockSize are given in bits; GenerateKeyFromPassword divides them by 8,
        ' giving a 32-byte key and a 16-byte IV.
        GenerateKeyFromPassword(password, rijndael.KeySize, key, _
            rijndael.BlockSize, iv)
        ' Key and IV have to be set before CreateEncryptor, which uses the values present at that
        ' moment.
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)

        '対称暗号化オブジェクトの作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = _
            rijndael.CreateEncryptor()
        ' TransformFinalBlock also adds the padding, so the output is the input rounded up to the
        ' next multiple of 16 and always at least one byte longer: 20 bytes become 32, and 16
        ' bytes also become 32.
        Dim encBytes As Byte() = encryptor.TransformFinalBlock( _
            strBytes, 0, strBytes.Length)
        '後始末
        encryptor.Dispose()


        '文字列に変換して返す
        Return System.Convert.ToBase64String(encBytes)
    End Function
    ''' <summary>
    ''' Derives key and IV from password with PBKDF2 (Rfc2898DeriveBytes, HMAC-SHA1), 1000
    ''' iterations and a fixed salt taken from a UTF-8 literal; the class rejects a salt shorter
    ''' than 8 bytes. key and iv are ByRef outputs that replace whatever the caller passed in.
    ''' </summary>
    Private Shared Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, _
    ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())

        'パスワードから共有キーと初期化ベクタを作成する
        'saltを決める
        'saltのサイズは8バイト以上
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")

        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim derive As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)

        '反復処理回数を指定する デフォルトで1000回
        derive.IterationCount = 1000

        '共有キーと初期化ベクタを生成する
        key = derive.GetBytes(keySize \ 8)
        ' Both GetBytes calls draw consecutive bytes from one derived stream, so the IV follows
        ' the key's bytes; swapping the two calls would change both values and make earlier output
        ' impossible to decrypt.
        iv = derive.GetBytes(blockSize \ 8)
    End Sub
    ''' <summary>
    ''' Checks in order that a call is entered, that tempW holds &lt;call&gt;.jpg and which server
    ''' is selected, then runs the three transfer steps, so the command file exists before the
    ''' target window is signalled. Every refusal shows its message in English when CheckBox4 is
    ''' checked and in Japanese otherwise.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click


        If TextBox1.Text <> "" Then

            If File.Exists(my_Path & "\tempW\" & "\" & TextBox1.Text & ".jpg") Then

                ' The hybrid choice needs no URL, because its command text carries only the call.
                If RadioButton2.Checked = True Then

                    TabControl1.SelectedIndex = 2
                    Transfer_Picture_Easy()

                    EasyPal_HTML3()

                    TransferToEasyPal()

                Else
                    If RadioButton1.Checked = True Then

                        ' "xxx.yyy.zzz" is the unchanged default URL, so nothing is sent until it
                        ' is replaced, nor while it is empty.
                        If TextBox15.Text = "xxx.yyy.zzz" Or TextBox15.Text = "" Then
                            If CheckBox4.Checked = True Then
                                MsgBox("Set your URL !!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
                            Else
                                MsgBox("貴局のURLを設定ください。", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")

                            End If

                        Else

                            TabControl1.SelectedIndex = 2
                            Transfer_Picture_Easy()

                            EasyPal_HTML3()

                            TransferToEasyPal()
                        End If
                    Else
                        ' Reached when neither radio button is checked.
                        If CheckBox4.Checked = True Then
                            MsgBox("Not working Hybdrid Server !!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")

                        Else
                            MsgBox("HYBRIDサーバーは停止中です。", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
                        End If
                    End If
                End If
            Else

                If CheckBox4.Checked = True Then
                    MsgBox("No Picture  !!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
                Else
                    MsgBox("画像がありません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
                End If

            End If
        Else

            If CheckBox4.Checked = True Then
                MsgBox("Please Input Your call !!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
            Else
                MsgBox("コールサインを入れてください", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Uploads any local file myFile to the full FTP URI FTPDIR, copying 1 KB at a time;
    ''' Transfer_Report uses it for report files as well as pictures. CheckBox11 chooses passive or
    ''' active mode. No exception is caught here, so a failed login, a missing file or a dropped
    ''' connection reaches the caller.
    ''' </summary>
    Sub Upload_JPG(ByVal ID As String, ByVal PSS As String, ByVal FTPDIR As String, ByVal myFile As String)
        '各種オブジェクトの用意
        'FileStreamオブジェクトを作成する

        Dim uri As New Uri(FTPDIR)
        Dim ftpReq As System.Net.FtpWebRequest = _
            DirectCast(System.Net.WebRequest.Create(uri), System.Net.FtpWebRequest)

        '資格情報を設定
        ftpReq.Credentials = New System.Net.NetworkCredential(ID, PSS)
        '要求するFTPのメソッドを指定
        ftpReq.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        '要求の完了後に接続を閉じる
        ftpReq.KeepAlive = False

        ' Binary mode sends the bytes unchanged, which JPEG data needs.
        ftpReq.UseBinary = True

        If CheckBox11.Checked = True Then
            ftpReq.UsePassive = True
        Else
            ftpReq.UsePassive = False
        End If

        '送信するデータのStreamを取得する
        Using reqStrm As System.IO.Stream = ftpReq.GetRequestStream()
            'アップロードするファイルを開く
            Using fs As New System.IO.FileStream(myFile, System.IO.FileMode.Open, _
                System.IO.FileAccess.Read)

                Dim csize As Integer
                Dim buffer(1023) As Byte

                Do While (True)
                    '読み込み
                    csize = fs.Read(buffer, 0, buffer.Length)

                    ' Read returns 0 only at end of file, so the loop copies the whole file
                    ' whatever its size.
                    If csize = 0 Then
                        Exit Do
                    End If

                    '転送
                    reqStrm.Write(buffer, 0, csize)
                Loop

                'Streamを閉じる
            End Using
            ' The upload is only complete once the request stream is closed, so this has to come
            ' before GetResponse. Both streams are closed also when the transfer fails.
        End Using


        'FtpWebResponseを取得する
        Dim ftpRes As System.Net.FtpWebResponse = _
            DirectCast(ftpReq.GetResponse(), System.Net.FtpWebResponse)
        'FtpWebResponseを閉じる
        ftpRes.Close()

    End Sub

    ''' <summary>
    ''' Choosing the web-site server needs a server name (TextBox2), an ID (TextBox3) and a password
    ''' (TextBox4). Without them the button unchecks itself, which raises this event again with
    ''' Checked False, and the handler then does nothing. With them MyFile_Check runs, reading the
    ''' photo folder and creating it if needed, before Server_No is set to 0.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            If TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Then
                If CheckBox4.Checked = True Then
                    MsgBox("Set your server, ID and password", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")

                Else
                    MsgBox("デジサイトサーバーの　サーバー名、ID、パスワードを設定してください。", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, "EasyPal Post Processor")
                End If
                RadioButton1.Checked = False
            Else
                MyFile_Check()
                Server_No = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on check and on uncheck alike, so any change of RadioButton2 sets Server_No to 1.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        Server_No = 1
    End Sub

    Private Sub TabPage4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage4.Click
    End Sub


    ''' <summary>
    ''' Downloads a short text from FTP_Folder and turns its first two characters into Photo_Folder.
    ''' A first character "0" means no subfolder; otherwise the second digit picks the letter and
    ''' the first digit the suffix, e.g. "31" gives "imageA_3/" and "5" alone gives "images_5/". It
    ''' then checks for that folder under TextBox2/TextBox13 on the FTP server and creates it when
    ''' it is missing.
    ''' </summary>
    Sub MyFile_Check()
        Dim Photo_Dir As String
        Dim File_FTP As String
        Dim wlc As New System.Net.WebClient()
        wlc.Encoding = System.Text.Encoding.Default
        File_FTP = wlc.DownloadString(FTP_Folder)
        wlc.Dispose()
        ' This test comes before On Error Resume Next, so an empty download makes Substring(0, 1)
        ' throw to the caller.
        If File_FTP.Substring(0, 1) = "0" Then
            Photo_Folder = ""
        Else
            ' From here on a failing statement is skipped and execution goes on. A second
            ' character outside 0 to 9 matches no case and leaves Photo_Folder as it was.
            On Error Resume Next
            If File_FTP.Length >= 2 Then
                Select Case File_FTP.Substring(1, 1)
                    Case "0"
                        Photo_Folder = "images_" & File_FTP.Substring(0, 1) & "/"
                    Case "1"
                        Photo_Folder = "imageA_" & File_FTP.Substring(0, 1) & "/"
                    Case "2"
                        Photo_Folder = "imageB_" & File_FTP.Substring(0, 1) & "/"
                    Case "3"
                        Photo_Folder = "imageC_" & File_FTP.Substring(0, 1) & "/"
                    Case "4"
                        Photo_Folder = "imageD_" & File_FTP.Substring(0, 1) & "/"
                    Case "5"
                        Photo_Folder = "imageE_" & File_FTP.Substring(0, 1) & "/"
                    Case "6"
                        Photo_Folder = "imageF_" & File_FTP.Substring(0, 1) & "/"
                    Case "7"
                        Photo_Folder = "imageG_" & File_FTP.Substring(0, 1) & "/"
                    Case "8"
                        Photo_Folder = "imageH_" & File_FTP.Substring(0, 1) & "/"
                    Case "9"
                        Photo_Folder = "imageI_" & File_FTP.Substring(0, 1) & "/"
                End Select
            Else
                ' A one-character answer always uses the images_ prefix.
                Photo_Folder = "images_" & File_FTP.Substring(0, 1) & "/"
            End If

            Dim cred As New NetworkCredential(TextBox3.Text, TextBox4.Text)
            Photo_Dir = ("ftp://" & TextBox2.Text & "/" & TextBox13.Text & "/" & Photo_Folder)
            If dirExists(cred, Photo_Dir) Then

            Else
                Make_myDir(TextBox3.Text, TextBox4.Text, Photo_Dir)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sends one MKD for Dir with the given credentials. The empty Catch swallows every failure,
    ''' including a folder that already exists, so the caller gets no result.
    ''' </summary>
    Private Sub Make_myDir(ByVal Id As String, ByVal Ps As String, ByVal Dir As String)

        Dim ftpReq As System.Net.FtpWebRequest = Nothing

        Dim ftpRes As System.Net.FtpWebResponse = Nothing

        'ディレクトリ作成をするURIを指定して、FtpWebRequestを作成
        Try
            ftpReq = DirectCast( _
                System.Net.WebRequest.Create(Dir), _
                System.Net.FtpWebRequest)

            'ユーザー名とパスワードを設定

            ftpReq.Credentials = New System.Net.NetworkCredential(Id, Ps)

            'メソッドにMKD（ディレクトリ作成）を指定

            ftpReq.Method = System.Net.WebRequestMethods.Ftp.MakeDirectory

            '要求の完了後に接続を閉じる

            ftpReq.KeepAlive = False

            'FtpWebResponseを取得

            ftpRes = DirectCast( _
                ftpReq.GetResponse(), _
                System.Net.FtpWebResponse)

            'FtpWebResponseを閉じる

            ftpRes.Close()

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Answers by requesting an NLST listing of uri: success means True, and a 550 reply
    ''' (ActionNotTakenFileUnavailable) means False. Any other failure, such as a refused login or
    ''' no connection, is rethrown with Throw, which keeps the original stack trace. Finally closes
    ''' the response whichever way the method leaves.
    ''' </summary>
    Public Shared Function dirExists(ByVal cred As NetworkCredential, ByVal uri As String) As Boolean


        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(uri)
        request.Proxy = Nothing
        request.Credentials = cred
        request.Method = WebRequestMethods.Ftp.ListDirectory
        Dim response As WebResponse = Nothing
        Try
            response = request.GetResponse()
            Return True
        Catch ex As System.Net.WebException
            If ex.Status = WebExceptionStatus.ProtocolError Then
                ' A protocol error on an FTP request carries an FtpWebResponse holding the
                ' server's status code.
                Dim FTPResp As FtpWebResponse = CType(ex.Response, FtpWebResponse)
                If FTPResp.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                    Return False
                End If
            End If
            Throw
        Finally
            If Not response Is Nothing Then
                response.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Decrypts a file with the same key and IV that EncryptString derives from password, reading
    ''' sourceFile through a decrypting CryptoStream and writing the plain bytes to destFile 1 KB at
    ''' a time; an existing destFile is overwritten. The input must be the raw cipher bytes, not the
    ''' Base64 text that EncryptString returns. A wrong password or damaged data raises
    ''' CryptographicException, by which time destFile may already hold some output.
    ''' </summary>
    Public Shared Sub DecryptFile(ByVal sourceFile As String, ByVal destFile As String, _
       ByVal password As String)
        'RijndaelManagedオブジェクトを作成する
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成する
        Dim key As Byte()
        Dim iv As Byte()
        GenerateKeyFromPassword(password, rijndael.KeySize, key, _
            rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        'FileStreamオブジェクトを作成する
        ' Every stream is closed also when a wrong password stops the decryption.
        Using encryptedFileStream As New System.IO.FileStream( _
        sourceFile, _
        System.IO.FileMode.Open, _
        System.IO.FileAccess.Read)

            '復号化オブジェクトを作成する
            Dim decryptor As System.Security.Cryptography.ICryptoTransform = _
                rijndael.CreateDecryptor()

            '暗号化されたファイルを読み込むためのCryptoStream
            Using crypStream As New System.Security.Cryptography.CryptoStream( _
                encryptedFileStream, decryptor, _
                System.Security.Cryptography.CryptoStreamMode.Read)

                '復号化されたデータを書き込むためのFileStream
                Using decryptedFileStream As New System.IO.FileStream(destFile, _
                    IO.FileMode.Create, IO.FileAccess.Write)

                    '出力用のバッファ（サイズは任意）
                    Dim buffer(1023) As Byte
                    Dim readSize As Integer

                    '暗号化されたファイルを読み込み、復号化して書き込む
                    Do While (True)
                        '読み込み
                        readSize = crypStream.Read(buffer, 0, buffer.Length)

                        If readSize = 0 Then
                            Exit Do
                        End If

                        '書き込み
                        decryptedFileStream.Write(buffer, 0, readSize)
                    Loop

                    '閉じる
                End Using
            End Using
            decryptor.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Has no Handles clause and an empty body; clicks on Button8 go to Button8_Click_1.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Takes an image from the clipboard, shows it in PictureBox10 and saves it as JPEG to
    ''' tempW\&lt;call&gt;.jpg, the file Button7_Click looks for. FileMode.Create replaces an older
    ''' picture of the same call. Nothing happens when the clipboard holds no image, and an empty
    ''' call produces a file named only ".jpg".
    ''' </summary>
    Private Sub Button8_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If Clipboard.ContainsImage() Then
            TabControl1.SelectedIndex = 2
            Dim picture_B As Image
            picture_B = Clipboard.GetImage()

            PictureBox10.Image = picture_B
            Using fs As New FileStream(my_Path & "\tempW\" & TextBox1.Text & ".jpg", FileMode.Create)
                PictureBox10.Image.Save(fs, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Downloads a status text and compares it with numbers; VB converts the string to a number, so
    ''' "1" or "2" selects that report server, sets Report_Status and enables the report controls,
    ''' while "0" marks the system as stopped in red. On "0" Report_Status and CheckBox9 keep their
    ''' earlier values. A text that is not a number makes the comparison throw.
    ''' </summary>
    Private Sub Check_Report_Server()

        Dim Report As String = ""
        Dim wlc As New System.Net.WebClient()

        wlc.Encoding = System.Text.Encoding.Default
        Report = wlc.DownloadString("http://reports.example/checkfile/post.txt")
        wlc.Dispose()

        If Report = 1 Then
            Report_Status = 1
            CheckBox9.Enabled = True
            CheckBox9.Checked = True
            CheckBox9.ForeColor = Color.Blue
            Button9.ForeColor = Color.Blue
            Button9.Enabled = True
            Button10.ForeColor = Color.Blue
            Button10.Enabled = True
            Label15.Text = "Report System Running server No.1"
            Label15.ForeColor = Color.Blue
        ElseIf Report = 2 Then
            Report_Status = 2
            CheckBox9.Enabled = True
            CheckBox9.Checked = True
            CheckBox9.ForeColor = Color.Blue
            Button9.ForeColor = Color.Blue
            Button9.Enabled = True
            Button10.ForeColor = Color.Blue
            Button10.Enabled = True
            Label15.Text = "Report System Running server No.2"
            Label15.ForeColor = Color.Blue
        ElseIf Report = 0 Then
            Button9.ForeColor = Color.Red
            Button10.ForeColor = Color.Red
            Label15.Text = "Report System Stopped "
            Label15.ForeColor = Color.Red

        End If

    End Sub

    ''' <summary>
    ''' Keeps MyCall equal to the call box on every edit; report filtering, deletion and the window
    ''' title in TransferToEasyPal all read it.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        MyCall = TextBox1.Text
    End Sub
    ''' <summary>
    ''' Writes the marker file into tempW, replacing any file of the same name, and uploads it
    ''' through Transfer_Report, which checks the report server first. For example To_Call "AAA",
    ''' From_Call "BBB" and SNR "-05" give the file "AAA_BBB -05".
    ''' </summary>
    Private Sub Send_Report(ByVal To_Call As String, ByVal From_Call As String, ByVal SNR As String)


        Dim wrtr As System.IO.StreamWriter
        Dim Filename_MS As String

        ' The report is carried entirely by the file name, "To_Call_From_Call SNR", and the body is
        ' only "Dummy". Report_Read later keeps the names whose text before the first "_" equals
        ' MyCall, so To_Call is the call that the report goes to.
        Filename_MS = To_Call & "_" & From_Call & " " & SNR
        wrtr = New System.IO.StreamWriter(my_Path & "\tempW\" & Filename_MS, False, _
    System.Text.Encoding.Default)

        wrtr.WriteLine("Dummy")

        wrtr.Close()
        Transfer_Report(Filename_MS)


    End Sub
    ''' <summary>
    ''' Refreshes Report_Status with Check_Report_Server just before uploading, then sends the file
    ''' under the same name to server 1 or 2; with status 0 nothing is uploaded.
    ''' </summary>
    Private Sub Transfer_Report(ByVal Report_File As String)

        Me.Cursor = Cursors.WaitCursor
        Check_Report_Server()
        If Report_Status = 1 Then
            Upload_JPG(Report_ID, Report_Pass, Report_FTP & Report_File, my_Path & "\tempW\" & Report_File)
        ElseIf Report_Status = 2 Then
            Upload_JPG(Report_ID2, Report_Pass2, Report_FTP2 & Report_File, my_Path & "\tempW\" & Report_File)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Downloads the report page of the active server, keeps the text between "Start&lt;BR&gt;" and
    ''' "End&lt;BR&gt;", removes every CR and LF and splits the rest at each "&lt;BR&gt;". Entries
    ''' containing MyCall fill ListBox1. Those whose text before the first "_" equals MyCall are
    ''' joined with spaces into temp\myrpt.txt, with a line break after every 10, and into
    ''' temp\myrptdb.txt, with a break after every 5.
    ''' </summary>
    Private Sub Report_Read()
        Dim D1A As Integer
        Dim D1B As Integer
        Dim D2 As Integer
        Dim Report As String
        Dim CGI_Url As String
        Dim Start_First As Integer
        Dim End_First As Integer
        Dim filename1 As String
        Dim Report_Message As String
        Dim Report_Line As String
        Dim wrtr As System.IO.StreamWriter
        Dim Text1 As String
        Dim wlc As New System.Net.WebClient()

        ' Without a running report server, which Check_Report_Server records in Report_Status,
        ' there is no page to read.
        If Report_Status = 1 Then
            CGI_Url = Report_CGI
        ElseIf Report_Status = 2 Then
            CGI_Url = Report_CGI2
        Else
            Exit Sub
        End If
        wlc.Encoding = System.Text.Encoding.Default
        Report = wlc.DownloadString(CGI_Url)
        wlc.Dispose()
        Start_First = Report.IndexOf("Start<BR>")
        D2 = Report.IndexOf("End<BR>")
        ' The 9 skips the length of "Start<BR>": with Start at 0 and End at 20 this keeps the 11
        ' characters from index 9 to 19.
        Report_Message = Report.Substring(Start_First + 9, D2 - Start_First - 9)
        D1A = Report_Message.Length

        Report_Line = ""
        For D1B = 0 To D1A - 1
            If Report_Message.Substring(D1B, 1) = Chr(10) Or Report_Message.Substring(D1B, 1) = Chr(13) Then
            Else
                Report_Line = Report_Line & Report_Message.Substring(D1B, 1)
            End If
        Next
        ListBox1.Items.Clear()

        ' Text after the last "<BR>" is never added, so each entry needs a closing tag. Contains
        ' is a plain substring test, so any entry holding MyCall anywhere passes; the prefix test
        ' below narrows the list again.
        Do While Report_Line.IndexOf("<BR>") >= 0
            Start_First = Report_Line.IndexOf("<BR>")
            Text1 = Report_Line.Substring(0, Start_First)
            If Text1.Contains(MyCall) Then
                ListBox1.Items.Add(Text1)
            End If
            Report_Line = Report_Line.Substring(Start_First + 4, Report_Line.Length - Start_First - 4)

        Loop

        D1A = ListBox1.Items.Count

        If D1A < 0 Then
            Exit Sub
        Else
            Dim Lines As String = ""
            Dim Lines2 As String = ""
            Dim filename2 As String = ""
            D2 = 0
            For D1B = 0 To D1A - 1
                ListBox1.SelectedIndex = D1B
                filename1 = ListBox1.SelectedItem.ToString
                Start_First = filename1.IndexOf("_")
                ' Each kept entry needs an "_", because IndexOf returns -1 without one and
                ' Substring(0, -1) then throws.
                If filename1.Substring(0, Start_First) = MyCall Then
                    ' Keeps everything after the first "_": "AAA_BBB -05" gives "BBB -05".
                    Report_Message = filename1.Substring(Start_First + 1, filename1.Length - Start_First - 1)
                    Lines = Lines & Report_Message & " "
                    End_First = filename1.LastIndexOf("-")
                    If End_First > 0 Then
                        Lines2 = Lines2 & Report_Message & " "
                    Else
                        Lines2 = Lines2 & Report_Message & " "
                    End If
                    D2 = D2 + 1
                    ' D2 counts matching entries only, so the 10th and 20th entries get a line
                    ' break in myrpt.txt, and every 5th one in myrptdb.txt.
                    If D2 Mod 10 = 0 Then
                        Lines = Lines & vbCrLf

                    End If
                    If D2 Mod 5 = 0 Then
                        Lines2 = Lines2 & vbCrLf

                    End If
                End If

            Next
            ' With no matching report both files keep the contents of the previous read.
            If Lines = "" Then
                Exit Sub
            End If

            ' StreamWriter(path) overwrites the file and writes UTF-8.
            wrtr = New System.IO.StreamWriter(my_Path & "\temp\myrpt.txt")
            wrtr.WriteLine(Lines)
            wrtr.Close()
            wrtr = New System.IO.StreamWriter(my_Path & "\temp\myrptdb.txt")
            wrtr.WriteLine(Lines2)
            wrtr.Close()

        End If
    End Sub


    ''' <summary>
    ''' Does not read reports itself: it switches to the report tab, resets report_count and starts
    ''' Timer12. CheckBox9 is checked only after Check_Report_Server has found a running server.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        'ダウンロードリストを作る

        If CheckBox9.Checked = True Then
            TabControl1.SelectedIndex = 3
            report_count = 0
            Timer12.Enabled = True
        Else

            MsgBox("Report server died !!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal, Title)
        End If

    End Sub
    ''' <summary>
    ''' Deletes from the server every listed report whose text before the first "_" is MyCall, that
    ''' is, reports addressed to this station, then clears the list. Each item is read through
    ''' SelectedItem after its index has been selected.
    ''' </summary>
    Private Sub Delete_Check()
        Dim int_List0 As Integer
        Dim Target_Pos As Integer
        Dim int_List As Integer
        Me.Cursor = Cursors.WaitCursor
        int_List = ListBox1.Items.Count

        For int_List0 = 0 To int_List - 1
            ListBox1.SelectedIndex = int_List0
            Target_Pos = ListBox1.SelectedItem.ToString.IndexOf("_")
            If ListBox1.SelectedItem.ToString.Substring(0, Target_Pos) = MyCall Then
                Report_Delete(ListBox1.SelectedItem.ToString)
            End If
        Next
        ListBox1.Items.Clear()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Sends an FTP DELE for Report_File in the active server's folder, using that server's
    ''' credentials. Under On Error Resume Next a failed delete, such as a file already removed,
    ''' shows no message, and Err is cleared at the end; with Report_Status 0 nothing is deleted.
    ''' </summary>
    Sub Report_Delete(ByVal Report_File As String)
        On Error Resume Next
        Dim ID As String
        Dim Pass As String
        Dim FTPDIR As String = ""


        If Report_Status = 1 Then
            FTPDIR = Report_FTP
            ID = Report_ID
            Pass = Report_Pass
        ElseIf Report_Status = 2 Then
            FTPDIR = Report_FTP2
            ID = Report_ID2
            Pass = Report_Pass2
        Else
            Exit Sub
        End If


        Dim uri As New Uri(FTPDIR & Report_File)
        Dim ftpReq As System.Net.FtpWebRequest = _
            DirectCast(System.Net.WebRequest.Create(uri), System.Net.FtpWebRequest)

        '資格情報を設定
        ftpReq.Credentials = New System.Net.NetworkCredential(ID, Pass)
        '要求するFTPのメソッドを指定
        ftpReq.Method = System.Net.WebRequestMethods.Ftp.DeleteFile
        'ファイルの削除
        Dim ftpRes As System.Net.FtpWebResponse = _
            DirectCast(ftpReq.GetResponse(), System.Net.FtpWebResponse)
        'FtpWebResponseを閉じる
        ftpRes.Close()

        ' A nonzero Err.Number converts to True.
        If Err.Number Then
            Err.Clear()
            Exit Sub
        End If

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Delete_Check()
    End Sub
    ''' <summary>
    ''' Unlike Delete_Check, this removes every listed entry containing MyCall anywhere, so reports
    ''' sent by this station are deleted too. An empty MyCall stops early because every string
    ''' contains the empty string, so every entry would match.
    ''' </summary>
    Private Sub Delete_All()
        Dim int_List0 As Integer
        Dim int_List As Integer
        Me.Cursor = Cursors.WaitCursor
        int_List = ListBox1.Items.Count
        If MyCall = "" Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        For int_List0 = 0 To int_List - 1
            ListBox1.SelectedIndex = int_List0
            If ListBox1.SelectedItem.ToString.Contains(MyCall) Then
                Report_Delete(ListBox1.SelectedItem.ToString)
            End If
        Next
        ListBox1.Items.Clear()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' CheckBox4 is the English switch used by the messages above; here it chooses which manual
    ''' page opens in the default browser.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If CheckBox4.Checked = True Then
            System.Diagnostics.Process.Start("http://manual.example/easypal_eng/easypalpost/manual.html")
        Else
            System.Diagnostics.Process.Start("http://manual.example/easypal_eng/easypalpost/manual_jp.html")
        End If


    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged

    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click

    End Sub
    ''' <summary>
    ''' Cleans the EasyFile3 folder. With CheckBox10 clear it deletes every file; otherwise, after
    ''' Refresh_RX, it deletes the files named in ComboBox2 from index 0 upward and leaves the last
    ''' TextBox16 entries. For example, 12 entries with TextBox16 "5" delete indices 0 to 6.
    ''' </summary>
    Private Sub Atosimatu()
        Dim head_count As Integer
        Dim count_sabun As Integer
        If CheckBox10.Checked = False Then

            If Directory.GetFiles(EasyFile3).Length > 0 Then
                ' Kill raises an error when the wildcard matches no file, so the folder is checked
                ' for files first.
                Kill(EasyFile3 & "\" & "*.*")
            End If

        Else
            Refresh_RX()
            head_count = ComboBox2.Items.Count
            If head_count < 0 Then
            Else
                ' TextBox16.Text is converted to a number implicitly; when it is at least the item
                ' count the loop does not run.
                For count_sabun = 0 To head_count - TextBox16.Text - 1

                    ComboBox2.SelectedIndex = count_sabun
                    Kill(EasyFile3 & "\" & ComboBox2.Text)

                Next

            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only once per start: the timer switches itself off before starting the watchers, and
    ''' any error jumps to AtoL, which returns without making PictureBox5 visible.
    ''' </summary>
    Private Sub Timer9_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer9.Tick
        On Error GoTo AtoL
        Timer9.Enabled = False
        Watch_Start3()
        Watch_Start()
        PictureBox5.Visible = True
        Exit Sub
AtoL:

    End Sub

    ''' <summary>
    ''' Runs only once per start, removing the listed reports addressed to this station.
    ''' </summary>
    Private Sub Timer10_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer10.Tick
        Timer10.Enabled = False

        Delete_Check()
    End Sub

    ''' <summary>
    ''' Opens Form2 with the path of the .cmd file written by EasyPal_HTML3 as its caption, closing
    ''' it first if it is already open.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click


        Form2.Text = Path_EasyPal & "\" & TextBox1.Text + ".cmd"
        If Form2.Visible = True Then
            Form2.Close()
        End If
        Form2.Show()
    End Sub

    ''' <summary>
    ''' The True flag keeps the image on the clipboard after this program exits.
    ''' </summary>
    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        If PictureBox2.Image IsNot Nothing Then
            Clipboard.SetDataObject(PictureBox2.Image, True)
        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If PictureBox1.Image IsNot Nothing Then
            Clipboard.SetDataObject(PictureBox1.Image, True)
        End If

    End Sub
    ''' <summary>
    ''' Looks for the target program's main window by class and exact title, which includes MyCall,
    ''' first with the hybrid title and then with the plain one, and then for its TTabbedNotebook
    ''' child. When found, Clip_Board_Copy runs and two messages are sent, first to the notebook
    ''' child and then to the main window. FindWindow returns 0 when no window matches, and a
    ''' message is shown instead.
    ''' </summary>
    Private Sub TransferToEasyPal()

        Dim myHandle1 As Integer
        Dim myHandle2 As Integer
        Dim Window_Class As String
        Window_Class = "TForm1"
        Dim Window_Title As String
        ' The title has to match character for character, trailing spaces included, so a call in
        ' the window title that differs from MyCall finds nothing.
        Window_Title = "Easy" & "Pal - " & MyCall & " - Ver:07/OCT/2014  - HYBRID TX "

        myHandle1 = FindWindow(Window_Class, Window_Title)
        myHandle2 = FindWindowEx(myHandle1, 0, "TTabbedNotebook", "")
        If myHandle1 = 0 Then

            Window_Class = "TForm1"

            Window_Title = "Easy" & "Pal - " & MyCall & " - Ver:07/OCT/2014  "

            myHandle1 = FindWindow(Window_Class, Window_Title)
            ' myHandle2 is looked up again so that it belongs to whichever window was found.
            myHandle2 = FindWindowEx(myHandle1, 0, "TTabbedNotebook", "")
        End If
        If myHandle1 <> 0 Then

            Clip_Board_Copy()


            SendMessage(myHandle2, 4912, 1, 0)
            SendMessage(myHandle1, 273, 209, 0)

        Else
            If CheckBox1.Checked = True Then

                MsgBox("EasyPal not running!")
            Else
                MsgBox("EasyPal を起動してください!")
            End If
        End If
    End Sub

End Class
