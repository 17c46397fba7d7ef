' Shows one item chosen by the form's Text at load time: an .html address in WebBrowser1, a local
' .jpg in PictureBox2, or a .cmd file whose marker line is decrypted into a web page or an image
' to download. Form2_Load first restores the window position and size from disp_HTMLPall.txt under
' my_Path. It then calls Size_Change, which parses the .cmd file into Disp_Width, Disp_Height and
' the shared values HTML_Status, New_HTML and Now_No, which Load reads straight after. Downloads
' are saved to tempW\EasyPal.jpg and copied into PictureBox2 by Load_Pic. Failures jump to
' NoPicture, which sets a "No Data" title, and clicking the picture closes the form.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net


Public Class Form2

    Dim New_Width As Integer
    Dim New_Height As Integer
    Dim Disp_Width As Integer
    Dim Disp_Height As Integer
    Dim Loc_Width As Integer
    Dim Loc_Height As Integer
    Dim Video As Integer
    Dim New_Reduction As String
    Dim Disp_Reduction As String
    Dim Reduce_Value As String
    ''' <summary>
    ''' Becomes 1 only when a downloaded image is shown; every other route leaves it at 0.
    ''' </summary>
    Dim KindOfPics as Integer
    ''' <summary>
    ''' The form's Text must hold the path or address before the form loads, because it is read here
    ''' and then replaced by the title.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim myWebClient As New WebClient() '入れた
        Dim i As Integer
        Dim buf As String
        Dim URL_Name As String
        Dim Slash_Pos As Integer
        Cursor = Cursors.WaitCursor

        KindOfPics = 0
        ' Reset to 0 so that a Now_No outside A to K, which matches no Case below, still ends at
        ' NoPicture.
        Check_Picture = 0
        Cursor = Cursors.WaitCursor

        ' * 2015.8.8 一番上にひょうじ -- </summary>
        TopMost = True

        i = 1
        New_Height = 0
        New_Width = 0
        '----------- ファイルが存在しているかを検査する ---------
        New_Reduction = ""
        If File.Exists(my_Path & "\disp_HTMLPall.txt") Then

            ' ****************************** disp_HTMLのサイズ指示を読む  *******************************
            Dim sr As New System.IO.StreamReader _
(my_Path & "\disp_HTMLPall.txt", System.Text.Encoding.Default)

            Do While True 'データがある間実行する

                buf = sr.ReadLine
                If buf Is Nothing Then Exit Do


                If i = 1 Then
                    ' Negative positions are clamped, so a saved left of "-8" places the form at
                    ' 0.
                    If Val(buf) < 0 Then
                        Loc_Left = 0
                    Else
                        Loc_Left = Val(buf)
                    End If
                End If
                If i = 2 Then
                    If Val(buf) < 0 Then
                        Loc_Top = 0
                    Else
                        Loc_Top = Val(buf)
                    End If
                End If
                If i = 3 Then Loc_Width = Val(buf)
                If i = 4 Then Loc_Height = Val(buf)
                i += 1
            Loop
            sr.Close()
            Location = New Point(Loc_Left, Loc_Top)
            ' A left of 0, whether saved or clamped, with a small size falls back to 597x452. For
            ' example, left 0 with width 300 and height 800 fails the 500 test, so the fallback is
            ' used.
            If Loc_Left = 0 And (Loc_Width < 500 Or Loc_Height < 400) Then
                Size = New Size(597, 452)
                Loc_Width = 597
                Loc_Height = 452
            Else
                Size = New Size(Loc_Width, Loc_Height)
            End If

        End If

        URL_Name = Text

        ' An empty Text skips everything below, leaving the wait cursor set and Timer1 off.
        If URL_Name = "" Then
        Else
            ' Contains is a case-sensitive substring test, and .html is tested first, so a Text
            ' holding both ".html" and ".jpg" opens in the browser.
            If URL_Name.Contains(".html") = True Then
                WebBrowser1.Url = New System.Uri(URL_Name)

            Else
                ' Only ".jpg" and ".JPG" match, so a mixed-case ".Jpg" falls through and shows
                ' nothing.
                If URL_Name.Contains(".jpg") = True Or URL_Name.Contains(".JPG") = True Then
                    ' ****************************************************
                    If File.Exists(URL_Name) Then
                        WebBrowser1.Visible = False
                        PictureBox2.Dock = DockStyle.Fill
                        PictureBox2.Visible = True
                        Picture_Read(URL_Name)
                    End If
                    ' ****************************************************
                ElseIf URL_Name.Contains(".cmd") = True Or URL_Name.Contains(".CMD") = True Then
                    ' Must run before the HTML_Status test, because it resets HTML_Status to 0 and
                    ' sets it to 1 only when a "***FMT***=" line exists.
                    Size_Change(URL_Name)
                    If HTML_Status = 1 Then
                        Try
                            ' Now_No, the last character of the marker line, chooses the password
                            ' that the text was encrypted with.
                            Select Case (Now_No)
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

                        If Check_Picture = 0 Then
                            GoTo NoPicture
                        ElseIf Now_HTML.Contains(".html") = True Then
                            WebBrowser1.Url = New System.Uri(Now_HTML)
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Size = New Size(Disp_Width, Disp_Height + 30)
                            End If
                        ElseIf Now_HTML.Contains(".jpg") = True Then
                            WebBrowser1.Visible = False
                            Dim Download_Error
                            Download_Error = ""
                            Try
                                '「http://hoge.png」の画像を「hoge.png」というファイル名で保存
                                myWebClient.DownloadFile(Now_HTML, my_Path & "\tempW\EasyPal.jpg")
                                myWebClient.Dispose()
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
                                ' On a failed download Form1.Watch_Start is called before the form
                                ' shows its no-data title.
                                Form1.Watch_Start()
                                GoTo NoPicture
                            End If


                        ElseIf Now_HTML.Contains("/HYBRID") = True Then

                            '2014.9.11 HYbridの時の処理
                            WebBrowser1.Visible = False
                            Dim Download_Error
                            Download_Error = ""
                            ' The "/HYBRID" check guarantees Slash_Pos is at least 0. Example:
                            ' "abc/HYBRID" downloads Easy_URL & "abc.jpg".
                            Slash_Pos = Now_HTML.IndexOf("/")
                            Try
                                '「http://hoge.png」の画像を「hoge.png」というファイル名で保存
                                myWebClient.DownloadFile(Easy_URL & Now_HTML.Substring(0, Slash_Pos) & ".jpg", my_Path & "\tempW\EasyPal.jpg")

                                myWebClient.Dispose()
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
                                GoTo NoPicture
                            End If


                        Else
                            ' This branch browses the .cmd path from the form's Text, not the
                            ' decrypted text.
                            WebBrowser1.Url = New System.Uri(URL_Name)
                            If Disp_Width > 0 And Disp_Height > 0 Then
                                Size = New Size(Disp_Width, Disp_Height + 30)
                            End If
                        End If
                    End If
                End If

                ' Reached by every route that has not jumped to NoPicture, including a .cmd file
                ' without a marker line and a Text with an unmatched extension.
                WebBrowser1.Focus()
                Form1.TextBox6.Text = Form1.TextBox5.Text
                Text = "EasyPal"
                Cursor = Cursors.Default
                If PictureBox2.Visible = True Then
                    PictureBox2.Refresh()
                End If
            End If
            Timer1.Enabled = True
            ' Keeps the success path from falling into the NoPicture lines below.
            Exit Sub

NoPicture:

            Text = "EasyPal No Data !!! "
            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Expects Base64 ciphertext made with the same password. The decryptor uses RijndaelManaged
    ''' defaults (CBC, PKCS7), and the plaintext bytes are read as UTF-8. Bad input throws, which
    ''' the caller catches.
    ''' </summary>
    Public Shared Function DecryptString(ByVal sourceString As String, ByVal password As String) As String

        Dim baseIV As Byte()
        Dim baseKey As Byte()

        'DecryptorからDecryptへの変更 2006/03/30
        Dim decStream As ICryptoTransform

        ' With the default KeySize of 256 bits and BlockSize of 128 bits, the derived key is 32
        ' bytes and the IV is 16 bytes.
        Dim rijndael As New RijndaelManaged()

        '鍵を生成
        GenerateKeyFromPassword(
            password, rijndael.KeySize, baseKey, rijndael.BlockSize, baseIV)

        rijndael.Key = baseKey
        rijndael.IV = baseIV

        Dim sourceBytes As Byte() =
                Convert.FromBase64String(sourceString)

        ' rijndael.CreateDecryptor()と同じ
        decStream = rijndael.CreateDecryptor()
        'デフォルトは、CipherMode.CBC、PaddingMode.PKCS7

        Dim decBytes As Byte() =
            decStream.TransformFinalBlock(
                sourceBytes, 0, sourceBytes.Length)

        decStream.Dispose()

        Return System.Text.Encoding.UTF8.GetString(decBytes)
    End Function

    ''' <summary>
    ''' Derives the key and IV with Rfc2898DeriveBytes (PBKDF2) from the password, a fixed salt and
    ''' 1000 iterations, so the same password always yields the same pair, as decryption needs. Both
    ''' come from one byte stream: the IV is the 16 bytes that follow the 32-byte key.
    ''' </summary>
    Private Shared Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())

        'saltを作る
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes(
                "saltは必ず8バイト以上")
        '.IterationCountは推奨の1000回以上
        Dim rgb As New Rfc2898DeriveBytes(password, salt)
        rgb.IterationCount = 1000

        ' Sizes arrive in bits, and \ is integer division, so 256 \ 8 gives 32 bytes.
        key = rgb.GetBytes(keySize \ 8)
        iv = rgb.GetBytes(blockSize \ 8)
    End Sub

    ''' <summary>
    ''' Only runs after a successful download, so the file exists when the stream opens.
    ''' </summary>
    Private Sub Load_Pic()

        Dim fs As New FileStream(my_Path & "\tempW\EasyPal.jpg", FileMode.Open, FileAccess.Read)
        On Error Resume Next
        Dim loaded As Image = Image.FromStream(fs)
        ' A copy, as the loaded image needs its stream, which is closed next.
        PictureBox2.Image = New Bitmap(loaded)
        ' Because only the copy stays in PictureBox2 and the stream is closed, EasyPal.jpg is not
        ' held open and a later download can overwrite it.
        loaded.Dispose()
        fs.Close()

    End Sub

    Private Sub Picture_Read(ByVal File_Name As String)

        ' A missing file still throws, so callers check File.Exists first. A decode error is
        ' ignored and the stream is still closed.
        Dim fs As New FileStream(File_Name, FileMode.Open, FileAccess.Read)
        On Error Resume Next
        Dim loaded As Image = Image.FromStream(fs)
        PictureBox2.Image = New Bitmap(loaded)
        loaded.Dispose()
        fs.Close()
    End Sub


    ''' <summary>
    ''' Clicking the image is the way this form closes itself.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Zeroes HTML_Status, Disp_Width and Disp_Height first, so values from a previous call never
    ''' leak into this file's result.
    ''' </summary>
    Private Sub Size_Change(ByVal File_Name As String)
        Dim Line As String
        HTML_Status = 0
        Disp_Width = 0
        Disp_Height = 0

        If File.Exists(File_Name) Then
            Dim sr As New System.IO.StreamReader _
    (File_Name, System.Text.Encoding.Default)
            Do While True 'データがある間実行する

                Line = sr.ReadLine
                If Line Is Nothing Then Exit Do

                If Line.Contains("/* W=") Or Line.Contains("/* H=") Or Line.Contains("/* R=") _
                            Or UCase(Line).Contains(".EXE") Then
                    If Line.Contains("/* W=") Then
                        Disp_Width = Val(Line.Substring(5, Len(Line) - 5))
                    End If
                    If Line.Contains("/* H=") Then
                        Disp_Height = Val(Line.Substring(5, Len(Line) - 5))
                    End If
                    If Line.Contains("/* R=") Then
                        Disp_Reduction = Line.Substring(5, Len(Line) - 5)
                    End If
                End If

                If Line.Contains("***FMT***=") Then

                    HTML_Status = 1
                    ' The marker must start the line. The text between "***FMT***=" (10
                    ' characters) and the final character is the ciphertext, and that final
                    ' character is the selector. For example, "***FMT***=QUJDRA==B" gives New_HTML
                    ' "QUJDRA==" and Now_No "B". A later marker line overwrites an earlier one.
                    New_HTML = Line.Substring(10, Len(Line) - 11)
                    Now_No = Line.Substring(Len(Line) - 1, 1)

                End If
            Loop
            sr.Close()

        End If

    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub

    ''' <summary>
    ''' Acts once: Load enables Timer1, and the first tick disables it before repainting the form.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Refresh()
    End Sub

End Class
