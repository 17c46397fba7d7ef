Imports EasyPalFront

''' <summary>One test for each job in shared/PROJECT.md, through the running program.</summary>
Public Class JobTests

    <Fact>
    Public Sub Job01_02_StartRestoresWhatCloseWrote()
        ' The eighth settings line is set to "0" here, and again in the close test below, before
        ' the program starts.
        Dim lines = Settings()
        lines(7) = "0"
        Start(lines)
        Assert.Equal("Mycall", Read(Function() Main.Label1.Text))
        Assert.Equal(4, Read(Function() Main.TabControl1.TabPages.Count))
        Act(Sub()
                Main.TextBox1.Text = "JA1XYZ"
                Main.TextBox2.Text = "localhost:21"
                Main.TextBox15.Text = "localhost/other"
            End Sub)
        CloseProgram()
        Dim written = File.ReadAllLines(Folder & "EasyPal_Front/Init.cfg")
        ' Eighteen lines match the indexes 0 to 17 that these tests change in the Settings list.
        Assert.Equal(18, written.Length)
        ' The second start is given no settings list, so the three typed values can only come back
        ' through what the close wrote.
        Start()
        Assert.Equal("JA1XYZ", Read(Function() Main.TextBox1.Text))
        Assert.Equal("localhost:21", Read(Function() Main.TextBox2.Text))
        Assert.Equal("localhost/other", Read(Function() Main.TextBox15.Text))
        CloseProgram()
    End Sub

    <Fact>
    Public Sub Job03_LanguageSwitch()
        Start(Settings())
        ' CheckBox4 selects English when checked, as it does for Form1's status messages, so
        ' unchecking it turns the label and help text Japanese.
        Act(Sub() Main.CheckBox4.Checked = False)
        Assert.Equal("コール", Read(Function() Main.Label1.Text))
        Assert.Contains("アップローダー", Read(Function() Main.TextBox14.Text))
        Act(Sub() Main.CheckBox4.Checked = True)
        Assert.Equal("Mycall", Read(Function() Main.Label1.Text))
        Assert.Contains("uploader", Read(Function() Main.TextBox14.Text))
    End Sub

    <Fact>
    Public Sub Job05_UploaderPutsAndTakesTheMarker()
        Start(Settings())
        ' Deleting the marker first means the comparison below proves that checking wrote it anew.
        File.Delete(Www & "user/gallery/checknew.jpg")
        Act(Sub() Main.CheckBox1.Checked = True)
        Assert.Equal(File.ReadAllBytes(Folder & "checknew.jpg"), File.ReadAllBytes(Www & "user/gallery/checknew.jpg"))
        ' Unchecking replaces the marker with the off picture rather than deleting it.
        Act(Sub() Main.CheckBox1.Checked = False)
        Assert.Equal(File.ReadAllBytes(Folder & "checknew_off.jpg"), File.ReadAllBytes(Www & "user/gallery/checknew.jpg"))
    End Sub

    <Fact>
    Public Sub Job06_ReceivedPictureIsArchivedCaptionedAndRotated()
        Start(Settings())
        ' EasyPal.dat holds two lines, the call and the signal level; typing a call writes it with
        ' an empty second line.
        Act(Sub() Main.TextBox9.Text = "JA9NEW")
        Assert.Equal({"JA9NEW", ""}, File.ReadAllLines(Folder & "EasyPal.dat"))
        ' Seeding image1 and image2 lets the test check that a new picture pushes each older one
        ' down by one place.
        File.WriteAllText(Www & "user/gallery/image1", "old first")
        File.WriteAllText(Www & "user/gallery/image2", "old second")
        Act(Sub() Main.CheckBox1.Checked = True)
        ' watcher3_Changed builds HisPicture as "de_" plus the name after Dummyde_, so this
        ' picture becomes de_JA2ABC-sun.jpg; the archive pattern leaves the prefix before it open.
        EasyPal("receive", Picture("sun.jpg", 200), "--call", "JA2ABC", "--snr", "12")
        WaitForStatus("Upload Finished")
        Assert.Single(Directory.GetFiles(Archive, "*_de_JA2ABC-sun.jpg"))
        Dim image1 = File.ReadAllText(Www & "user/gallery/image1")
        Assert.Contains("***JA2ABC PAL HYBRID *SNR 12dB*", image1)
        Assert.Equal("old first", File.ReadAllText(Www & "user/gallery/image2"))
        Assert.Equal("old second", File.ReadAllText(Www & "user/gallery/image3"))
        Assert.Equal({"JA2ABC", "12"}, File.ReadAllLines(Folder & "EasyPal.dat"))
        WaitFor(Function() File.Exists(Www & "user/gallery/checknew.jpg"))
        Dim lines = Settings()
        ' With the fifth settings line replaced, the same kind of receive must end with the error
        ' status instead of a finished upload.
        lines(4) = "missing"
        Start(lines)
        Act(Sub() Main.CheckBox1.Checked = True)
        EasyPal("receive", Picture("moon.jpg", 200), "--call", "JA2ABC", "--snr", "12")
        WaitForStatus("Upload Error !!!")
    End Sub

    <Fact>
    Public Sub Job11_ServerCheckReadsPalTxt()
        Start(Settings())
        ' Easy_URL is a Module1 field, so it is read directly rather than through Read.
        Press(Main.Button6)
        Assert.Equal(Color.Blue, Read(Function() Main.Button6.ForeColor))
        Assert.True(Read(Function() Main.RadioButton2.Enabled))
        Assert.Equal("http://server.example/easy/", Easy_URL)
        Assert.False(File.Exists(Folder & "tempW/now.txt") OrElse File.Exists(Folder & "tempW/temp.txt"))
        Assert.Equal("Report System Running server No.1", Read(Function() Main.Label15.Text))
    End Sub

    <Fact>
    Public Sub Job02_CloseMarksOffDeletesMyReportsAndCleansTheArchive()
        Dim lines = Settings()
        lines(7) = "0"
        Start(lines)
        Act(Sub() Main.CheckBox1.Checked = True)
        Press(Main.Button6)
        ' Both reports are written after Button6, so it is the close, not the server check, that
        ' must remove one of them.
        File.WriteAllText(Archive & "20260101000000_de_JA2ABC-a.jpg", "x")
        File.WriteAllText(Www & "report/JA2ABC_JA1TST 5dB", "Dummy")
        File.WriteAllText(Www & "report/JA5OTH_JA6OTH 5dB", "Dummy")
        CloseProgram()
        Assert.Empty(Directory.GetFiles(Archive))
        Assert.Equal(File.ReadAllBytes(Folder & "checknew_off.jpg"), File.ReadAllBytes(Www & "user/gallery/checknew.jpg"))
        Assert.Equal({"JA5OTH_JA6OTH 5dB"}, Directory.GetFiles(Www & "report").Select(Function(n) Path.GetFileName(n)))
    End Sub

    <Fact>
    Public Sub Job04_LoadServerSettingsFromAFile()
        Start(Settings())
        Dim cfg = Path.GetTempPath() & "other.cfg"
        File.WriteAllLines(cfg, {"JA7NEW", "ftp.other.example", "them", "theirs", "/pics"})
        Choose(Main.OpenFileDialog1, cfg, Sub() Main.Button1.PerformClick())
        Assert.Equal("JA7NEW", Read(Function() Main.TextBox1.Text))
        Assert.Equal("theirs", Read(Function() Main.TextBox4.Text))
        Assert.Equal("ftp://ftp.other.example/pics/", FTP_Name)
    End Sub

    <Fact>
    Public Sub Job07_ReceivedVideoUploadsTheCaptionedDefaultPicture()
        Start(Settings())
        Act(Sub()
                ' With CheckBox2 on, the caption is expected on a default picture, since the
                ' received file is not a picture.
                Main.CheckBox2.Checked = True
                Main.CheckBox1.Checked = True
            End Sub)
        Dim clip = Path.GetTempPath() & "clip.mp4"
        ' Only the .mp4 extension matters for the kind, which is 2 in Form1's order of checks.
        File.WriteAllText(clip, "not really a video")
        EasyPal("receive", clip, "--call", "JA2ABC", "--snr", "7")
        WaitForStatus("Upload Finished")
        ' Read as bytes so the same data can be searched for the caption text and decoded as a
        ' bitmap.
        Dim image1 = File.ReadAllBytes(Www & "user/gallery/image1")
        Assert.Contains("***JA2ABC PAL HYBRID *SNR 7dB*", Text.Encoding.ASCII.GetString(image1))
        Using shown = New Bitmap(New MemoryStream(image1))
            Assert.True(shown.GetPixel(160, 8).GetBrightness() > 0.8, "the caption's strip is white")
        End Using
    End Sub

    <Fact>
    Public Sub Job07_ReceivedPageIsShownScreenshotUploadedAndClosed()
        Start(Settings())
        Act(Sub()
                ' An .html receive is kind 5 in Form1, which hands over to Timer2.
                Main.CheckBox5.Checked = True
                Main.CheckBox1.Checked = True
            End Sub)
        Dim page = Path.GetTempPath() & "page.html"
        File.WriteAllText(page, "<html><body>hello</body></html>")
        EasyPal("receive", page, "--call", "JA2ABC", "--snr", "9")
        ' Form6 must appear, the upload must finish, and then Form6 must close by itself.
        WaitFor(Function() Shown(Of Form6)())
        WaitForStatus("Upload Finished")
        Assert.Contains("***JA2ABC PAL HYBRID *SNR 9dB*", File.ReadAllText(Www & "user/gallery/image1"))
        WaitFor(Function() Shown(Of Form6)() Is Nothing)
    End Sub

    ''' <summary>CMD Send with my own server: the picture that a paste leaves in tempW goes up.</summary>
    Private Function SendCommand() As String
        ' Puts the picture where a paste would have saved it, so Button7 has something to upload.
        File.Copy(Picture("call.jpg", 300), Folder & "tempW/JA1TST.jpg", True)
        File.WriteAllText(Www & "checkfile/folder.txt", "10")
        Act(Sub() Main.RadioButton1.Checked = True)
        ' With no EasyPal window running, Press gives back text starting with "EasyPal"; Job13
        ' runs a stub window and expects empty text instead.
        Assert.StartsWith("EasyPal", Press(Main.Button7))
        ' The command file the send wrote, which later tests pass to the receive stub or copy into
        ' the archive.
        Return Folder & "EasyPal/JA1TST.cmd"
    End Function

    <Fact>
    Public Sub Job08_ReceivedHybridCommandIsShownAndUploaded()
        Start(Settings())
        Act(Sub() Main.CheckBox1.Checked = True)
        Dim command = SendCommand()
        ' The first receive only sets the baseline: Timer11's first tick copies TextBox5, here
        ' de_JA3DEF-JA1TST.cmd, into TextBox6 and opens nothing.
        EasyPal("receive", command, "--call", "JA3DEF", "--snr", "3")
        WaitFor(Function() Read(Function() Main.TextBox6.Text) = "de_JA3DEF-JA1TST.cmd")
        ' The pause lets Timer1, enabled by that first tick, restart both watchers before the
        ' second receive.
        Threading.Thread.Sleep(1500)
        ' A different sender gives de_JA2ABC-JA1TST.cmd, which differs from TextBox6, so kind 7
        ' closes and reopens Form6.
        EasyPal("receive", command, "--call", "JA2ABC", "--snr", "4")
        WaitFor(Function() Shown(Of Form6)())
        WaitForStatus("Upload Finished")
        Assert.Contains("***JA2ABC CMD HYBRID *SNR 4dB*", File.ReadAllText(Www & "user/gallery/image1"))
        ' The archive copy for a command is named after the sender's call with a .jpg ending.
        Assert.Single(Directory.GetFiles(Archive, "*_JA2ABC.jpg"))
    End Sub

    <Fact>
    Public Sub Job09_NormalModeCommandIsShownAndUploaded()
        Start(Settings())
        Act(Sub() Main.CheckBox1.Checked = True)
        Dim command = SendCommand()
        Act(Sub()
                Main.CheckBox8.Checked = True
                ' Emptying TextBox10 means the status waited for below has to be written anew
                ' after normal mode is switched on.
                Main.TextBox10.Text = ""
            End Sub)
        File.WriteAllText(Autosave & "de_JA2ABC-saved.jpg", "saved by EasyPal")
        WaitForStatus("Started Receiving")
        EasyPal("normal", command, "--call", "JA2ABC", "--snr", "5")
        WaitFor(Function() Shown(Of Form6)())
        WaitForStatus("Upload Finished")
        ' The signal level 5 passed in shows up as -5dB in both the caption and the report file
        ' name.
        Assert.Contains("***JA2ABC CMD HYBRID *SNR -5dB*", File.ReadAllText(Www & "user/gallery/image1"))
        Assert.True(File.Exists(Archive & "20-JA2ABC.cmd"))
        Assert.True(File.Exists(Www & "report/JA2ABC_JA1TST -5dB"))
    End Sub

    <Fact>
    Public Sub Job10_AutoStartRunsTheUploaderNormalModeAndTheReportWatch()
        Dim lines = Settings()
        ' With the seventh and eighteenth lines set to 1, the start alone, with no Act, must check
        ' both CheckBox1 and CheckBox8.
        lines(6) = "1"
        lines(17) = "1"
        Start(lines)
        ' The one report on the server starts with the test's own call, so the report watch should
        ' list exactly it.
        File.WriteAllText(Www & "report/JA1TST_JA2ABC 12dB", "Dummy")
        WaitFor(Function() Read(Function() Main.CheckBox1.Checked AndAlso Main.CheckBox8.Checked))
        Dim sent = Path.GetTempPath() & "JA1TST.cmd"
        File.WriteAllText(sent, "***FMT***=x")
        ' The sent command is expected to lead, through the report watch, to ListBox1 holding that
        ' single report.
        EasyPal("sent", sent)
        WaitFor(Function() Read(Function() Main.ListBox1.Items.Count) = 1)
        Assert.Equal("JA1TST_JA2ABC 12dB", Read(Function() Main.ListBox1.Items(0).ToString()))
    End Sub

    <Fact(Skip:="Mono's X11 clipboard cannot carry a picture: Clipboard.GetImage gives Nothing")>
    Public Sub Job12_PasteThePictureToTransmit()
        Start(Settings())
        Act(Sub() Clipboard.SetImage(New Bitmap(64, 48)))
        Press(Main.Button8)
        ' Pasting must switch to the third tab and save the picture at its own size.
        Assert.Equal(2, Read(Function() Main.TabControl1.SelectedIndex))
        Using saved = Image.FromFile(Folder & "tempW/JA1TST.jpg")
            Assert.Equal(New Size(64, 48), saved.Size)
        End Using
    End Sub

    <Fact>
    Public Sub Job13_CmdSendUploadsWritesTheCommandAndMessagesEasyPal()
        Start(Settings())
        File.Copy(Picture("call.jpg", 300), Folder & "tempW/JA1TST.jpg", True)
        File.WriteAllText(Www & "checkfile/folder.txt", "10")
        Dim window = Process.Start(New ProcessStartInfo("/usr/bin/python3", """" & Repo & "stubs/easypal.py"" run --call JA1TST") With {.UseShellExecute = False})
        Try
            WaitFor(Function() File.Exists(Stub & "window"))
            Act(Sub() Main.RadioButton1.Checked = True)
            ' With the stub window present, Press gives back empty text, unlike SendCommand
            ' without it.
            Assert.Equal("", Press(Main.Button7))
            ' The stub logs each message sent to its windows; both must arrive in this order with
            ' exactly these handles and values.
            Assert.Equal({"SendMessage hwnd=1002 msg=4912 wparam=1 lparam=0", "SendMessage hwnd=1001 msg=273 wparam=209 lparam=0"},
                         File.ReadAllLines(Stub & "messages.log"))
        Finally
            ' Killing the stub and deleting its window file keeps later tests from finding a
            ' window.
            window.Kill()
            File.Delete(Stub & "window")
        End Try
        ' The uploaded copy must match the pasted picture byte for byte, and Label16 shows its web
        ' address.
        Assert.Equal(File.ReadAllBytes(Folder & "tempW/JA1TST.jpg"), File.ReadAllBytes(Www & "user/gallery/images_1/JA1TST.jpg"))
        Assert.StartsWith("***FMT***=", File.ReadAllText(Folder & "EasyPal/JA1TST.cmd"))
        Assert.Equal("http://localhost/user/gallery/images_1/JA1TST.jpg", Read(Function() Main.Label16.Text))
        Assert.Equal(Color.Blue, Read(Function() Main.Button7.ForeColor))
    End Sub

    <Fact>
    Public Sub Job14_PreviewShowsThePictureTheCommandNames()
        Start(Settings())
        SendCommand()
        ' Button11 must open Form2 titled EasyPal with the picture that the command names loaded.
        Press(Main.Button11)
        Dim preview = WaitFor(Function() Shown(Of Form2)())
        Assert.Equal("EasyPal", Read(Function() preview.Text))
        Assert.True(Read(Function() preview.PictureBox2.Visible AndAlso preview.PictureBox2.Image IsNot Nothing))
    End Sub

    <Fact>
    Public Sub Job15_ArchiveIsListedAndShown()
        Start(Settings())
        File.Copy(Picture("old.jpg", 120), Archive & "20260101000000_de_JA2ABC-old.jpg")
        File.Copy(SendCommand(), Archive & "20-JA2ABC.cmd")
        Press(Main.Button3)
        ' Ordinal sorting puts "\20-JA2ABC.cmd" first: both names start "\20", and the next
        ' character '-' (code 45) sorts before '2' (code 50).
        Assert.Equal({"\20-JA2ABC.cmd", "\20260101000000_de_JA2ABC-old.jpg"}, Read(Function() Main.ComboBox2.Items.Cast(Of String)().ToArray()))
        Act(Sub() Main.ComboBox2.SelectedIndex = 1)
        ' A picture entry loads into PictureBox1 at its 120-pixel width, while a .cmd entry opens
        ' Form2 instead.
        Press(Main.Button5)
        Assert.Equal(120, Read(Function() Main.PictureBox1.Image.Width))
        Act(Sub() Main.ComboBox2.SelectedIndex = 0)
        Press(Main.Button5)
        Assert.Equal("EasyPal", Read(Function() WaitFor(Function() Shown(Of Form2)()).Text))
    End Sub

    <Fact>
    Public Sub Job16_MyReportListsAndDeletesMyReports()
        Start(Settings())
        File.WriteAllText(Www & "report/JA1TST_JA2ABC 12dB", "Dummy")
        File.WriteAllText(Www & "report/JA1TST_JA3DEF 5dB", "Dummy")
        File.WriteAllText(Www & "report/JA9ZZZ_JA8YYY 3dB", "Dummy")
        Press(Main.Button6)
        Press(Main.Button9)
        ' Two of the three reports start with the test's own call, so only those are listed, and
        ' myrpt.txt joins their other halves with spaces.
        WaitFor(Function() Read(Function() Main.ListBox1.Items.Count) = 2)
        Assert.Equal("JA2ABC 12dB JA3DEF 5dB", File.ReadAllText(Folder & "temp/myrpt.txt").Trim())
        ' Stopping Timer12 keeps its repeated Report_Read calls, up to five ticks, from running
        ' alongside the delete.
        Act(Sub() Main.Timer12.Enabled = False)
        ' Button10 must delete only the test's own reports, leaving the third.
        Press(Main.Button10)
        Assert.Equal({"JA9ZZZ_JA8YYY 3dB"}, Directory.GetFiles(Www & "report").Select(Function(n) Path.GetFileName(n)))
    End Sub

    <Fact>
    Public Sub Job17_PopUpTest()
        Start(Settings())
        ' Button4 must open Form6 titled "Test" with its WebBrowser visible.
        Press(Main.Button4)
        ' Mono's WebBrowser has no engine here, so the address it was given does not show.
        Dim popup = WaitFor(Function() Shown(Of Form6)())
        Assert.Equal("Test", Read(Function() popup.Text))
        Assert.True(Read(Function() popup.WebBrowser1.Visible))
    End Sub

    <Fact(Skip:="Mono's X11 clipboard keeps no format for a picture set with SetDataObject")>
    Public Sub Job18_ShownPictureGoesToTheClipboard()
        Start(Settings())
        File.Copy(Picture("old.jpg", 120), Archive & "20260101000000_de_JA2ABC-old.jpg")
        Press(Main.Button3)
        Act(Sub() Main.ComboBox2.SelectedIndex = 0)
        Press(Main.Button5)
        Act(Sub() Clipboard.Clear())
        ' Clicking the shown picture should put it on the clipboard.
        Click(Main.PictureBox1)
        Assert.True(Read(Function() Clipboard.ContainsImage()))
    End Sub

End Class
