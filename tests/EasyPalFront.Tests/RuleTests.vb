Imports System.Reflection
Imports EasyPalFront

''' <summary>The rules, branches and error paths the jobs rest on, grouped by part.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Looks up a Form1 method by name, public or not, and calls it on Main with the given
    ''' arguments; it runs on the calling thread, so every use below sits inside Act to reach the
    ''' program's thread.
    ''' </summary>
    Private Shared Sub Hidden(name As String, ParamArray args As Object())
        GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(Main, args)
    End Sub

    <Fact>
    Public Sub SavedPositionNeedsBothAboveZeroAndMyUrlFillsTheDefaultUrl()
        Dim lines = Settings()
        ' Slots 10 and 11 hold the saved window position; the assertion shows slot 11 becomes Left
        ' and slot 10 becomes Top, giving Point(200, 100).
        lines(10) = "100"
        lines(11) = "200"
        Start(lines)
        Assert.Equal(New Point(200, 100), Read(Function() Main.Location))
        ' With slot 10 at -8 the saved position is expected to be ignored, and slot 13, the URL,
        ' is given a value that is replaced by the text of myurl.txt.
        lines(10) = "-8"
        lines(13) = "xxx.yyy.zzz"
        File.WriteAllText(Folder & "EasyPal_Front/myurl.txt", "localhost/fromfile")
        Start(lines)
        ' Start returns only once Form1 is visible, so the file has been read by then; deleting it
        ' keeps it from reaching later starts.
        File.Delete(Folder & "EasyPal_Front/myurl.txt")
        Assert.NotEqual(200, Read(Function() Main.Left))
        Assert.Equal("localhost/fromfile", Read(Function() Main.TextBox15.Text))
    End Sub

    <Fact>
    Public Sub FtpNameTakesTheFolderInEachForm()
        Dim lines = Settings()
        ' Slot 4 is the folder; every slash form is expected to give the same single folder with
        ' one trailing slash, and the empty one the server root.
        For Each form In {"gallery", "/gallery", "/gallery/", "gallery/", ""}
            lines(4) = form
            Start(lines)
            Assert.Equal(If(form = "", "ftp://localhost/", "ftp://localhost/gallery/"), FTP_Name)
        Next
    End Sub

    <Fact>
    Public Sub TodLineGivesCallSnrAndKindByExtension()
        Start(Settings())
        ' Each case is a file name, the expected KindofPicture and the expected Pic_Style; the
        ' call sign is characters 3 to 8 of the name, so "de_JA2ABC-anim.gif" gives "JA2ABC".
        For Each test In {({"de_JA2ABC-anim.gif", "4", "GIF"}), ({"de_JA5XYZ-p.jp2", "6", "JP2"}), ({"de_JA2ABC-page.html", "5", "HTML"})}
            File.WriteAllText(Autosave & test(0), "saved by EasyPal")
            ' The tod line carries "PUT Dummy", the received name, "+++", spaces and the SNR, from
            ' which HisSNR becomes "-3dB".
            File.WriteAllText(Transient & "tod", "PUT Dummy" & test(0) & "+++    -3dB ok." & vbCrLf)
            Act(Sub()
                    Main.CheckBox13.Checked = True
                    Main.Watch_Start3()
                    Hidden("watcher3_Changed", Nothing, New FileSystemEventArgs(WatcherChangeTypes.Created, Transient, "tod"))
                    ' Timer2 is switched off before Act returns, so none of its ticks runs between
                    ' one case and the next.
                    Main.Timer2.Enabled = False
                End Sub)
            Assert.Equal(CInt(test(1)), KindofPicture)
            Assert.Equal(test(2), Pic_Style)
            Assert.Equal(test(0).Substring(3, 6), HisCall)
            Assert.Equal("-3dB", HisSNR)
        Next
        ' Only the HTML case's copy in Autosave is expected gone; the GIF's stays.
        Assert.False(File.Exists(Autosave & "de_JA2ABC-page.html"), "an HTML file's own copy is deleted")
        Assert.True(File.Exists(Autosave & "de_JA2ABC-anim.gif"))
    End Sub

    <Fact>
    Public Sub TodoLineGivesTheSenderAndSnr()
        Start(Settings())
        File.WriteAllText(Transient & "todo", "PUT Dummy-JA6QRS.cmd+++ -12dB  " & vbCrLf)
        Act(Sub() Hidden("Normal_Report"))
        Assert.Equal("JA6QRS", HisCallc)
        Assert.Equal("-12dB", HisSNRc)
        Assert.Equal("-JA6QRS.cmd", HisPicture)
        Assert.Equal(0, Owari_CK)
    End Sub

    <Fact>
    Public Sub NormalModeRunsWithTheUploaderOffAndTurnsOffWhileItsWatcherIsStopped()
        Start(Settings())
        File.WriteAllText(Transient & "todo", "PUT Dummy-JA6QRS.cmd+++ -12dB  " & vbCrLf)
        File.WriteAllText(Autosave & "JA6QRS.cmd", "***FMT***=x")
        ' The handler runs while CheckBox8 is on and the box is cleared in the same Act, so
        ' nothing else runs on the program's thread in between.
        Act(Sub()
                Main.CheckBox8.Checked = True
                Hidden("watcher_Changed", Nothing, New FileSystemEventArgs(WatcherChangeTypes.Created, Autosave, "JA6QRS.cmd"))
                Main.CheckBox8.Checked = False
            End Sub)
        Assert.Equal("Stopped Receiving", Read(Function() Main.TextBox10.Text))
    End Sub

    <Fact>
    Public Sub PictureReceivedWhileTheLastUploadRunsIsTakenByIt()
        Start(Settings())
        Act(Sub() Main.CheckBox1.Checked = True)
        File.Copy(Picture("one.jpg", 200), Transient & "de_JA2ABC-one.jpg", True)
        ' The same picture lies under its received name and as image1, as if already taken for
        ' upload.
        File.Copy(Transient & "de_JA2ABC-one.jpg", Transient & "image1", True)
        File.WriteAllText(Transient & "tod", "PUT Dummyde_JA2ABC-one.jpg+++    1dB ok." & vbCrLf)
        ' The tick is raised while BackgroundWorker1 runs; the test expects that upload to finish
        ' with the status "Upload Finished".
        Act(Sub()
                Hidden("watcher3_Changed", Nothing, New FileSystemEventArgs(WatcherChangeTypes.Created, Transient, "tod"))
                Main.BackgroundWorker1.RunWorkerAsync()
                Hidden("Timer2_Tick", Nothing, EventArgs.Empty)
            End Sub)
        WaitForStatus("Upload Finished")
    End Sub

    <Fact>
    Public Sub SmallPictureBecomesNoDataAndTheSameSizeIsRefused()
        Start(Settings())
        Act(Sub() Main.CheckBox1.Checked = True)
        Dim small = Path.GetTempPath() & "small.jpg"
        ' A blank 16 by 16 JPEG gives a very small file.
        Using bmp As New Bitmap(16, 16)
            bmp.Save(small, Imaging.ImageFormat.Jpeg)
        End Using
        EasyPal("receive", small, "--call", "JA2ABC", "--snr", "1")
        WaitForStatus("Upload Finished")
        Dim nodata = File.ReadAllBytes(Folder & "nodata.jpg")
        ' Only the first nodata.jpg-length bytes of image1 are compared, so anything after them on
        ' the server does not matter.
        Assert.Equal(nodata, File.ReadAllBytes(Www & "user/gallery/image1").Take(nodata.Length).ToArray())
        ' Sending the very same file again is expected to be refused with "Same File Error !!!".
        EasyPal("receive", small, "--call", "JA2ABC", "--snr", "1")
        WaitForStatus("Same File Error !!!")
    End Sub

    <Fact>
    Public Sub PictureUploadOffOrOverwriteSkipTheRotation()
        Start(Settings())
        ' A known text in image1 shows whether the received picture replaced it.
        File.WriteAllText(Www & "user/gallery/image1", "old first")
        Act(Sub()
                Main.CheckBox1.Checked = True
                Main.CheckBox3.Checked = False
            End Sub)
        EasyPal("receive", Picture("one.jpg", 200), "--call", "JA2ABC", "--snr", "1")
        ' Archived copies are named with a prefix, an underscore and the received name, so the
        ' wildcard finds exactly this one.
        WaitFor(Function() Directory.GetFiles(Archive, "*_de_JA2ABC-one.jpg").Length = 1)
        WaitForStatus("Started Receiving")
        Assert.Equal("old first", File.ReadAllText(Www & "user/gallery/image1"))
        Act(Sub()
                Main.CheckBox3.Checked = True
                ' With CheckBox3 and CheckBox7 on, image1 is expected to take the new picture
                ' while image2 is never made.
                Main.CheckBox7.Checked = True
            End Sub)
        EasyPal("receive", Picture("two.jpg", 210), "--call", "JA3DEF", "--snr", "2")
        WaitFor(Function() File.ReadAllText(Www & "user/gallery/image1").Contains("***JA3DEF PAL HYBRID"))
        Assert.False(File.Exists(Www & "user/gallery/image2"))
    End Sub

    <Fact>
    Public Sub ReportListBreaksLinesAndDeletesByItsRule()
        Start(Settings())
        For i = 1 To 12
            ' Twelve reports from JA1TST, one to it and one between two other stations make
            ' fourteen files, of which the list is expected to show thirteen.
            File.WriteAllText(Www & "report/JA1TST_JA" & i & "AAA " & i & "dB", "Dummy")
        Next
        File.WriteAllText(Www & "report/JA2ABC_JA1TST 2dB", "Dummy")
        File.WriteAllText(Www & "report/JA3DEF_JA4GHI 3dB", "Dummy")
        Press(Main.Button6)
        Press(Main.Button9)
        WaitFor(Function() Read(Function() Main.ListBox1.Items.Count) = 13)
        ' Timer12 is stopped so the written files no longer change while they are read.
        Act(Sub() Main.Timer12.Enabled = False)
        ' Each entry on a line is two words, so halving a line's word count gives its entries;
        ' twelve entries break into 10 and 2.
        Assert.Equal({10, 2}, File.ReadAllText(Folder & "temp/myrpt.txt").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split(" "c).Length \ 2))
        Assert.Equal(3, File.ReadAllText(Folder & "temp/myrptdb.txt").Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
        Press(Main.Button10)
        ' Button10 is expected to delete the twelve reports JA1TST sent and keep the other two.
        Assert.Equal({"JA2ABC_JA1TST 2dB", "JA3DEF_JA4GHI 3dB"}, Directory.GetFiles(Www & "report").Select(Function(n) Path.GetFileName(n)).OrderBy(Function(n) n))
        CloseProgram()
        ' Closing the program then removes the report to JA1TST too, leaving only the one between
        ' others.
        Assert.Equal({"JA3DEF_JA4GHI 3dB"}, Directory.GetFiles(Www & "report").Select(Function(n) Path.GetFileName(n)))
    End Sub

    <Fact>
    Public Sub CloseKeepsTheLastEntriesOfTheArchive()
        Dim lines = Settings()
        ' Slot 8 is how many archive entries are kept; with 2, the two names last in sort order
        ' survive closing.
        lines(8) = "2"
        Start(lines)
        For Each name In {"20260101000000_a.jpg", "20260102000000_b.jpg", "20260103000000_c.jpg", "20260104000000_d.jpg"}
            File.WriteAllText(Archive & name, "x")
        Next
        CloseProgram()
        Assert.Equal({"20260103000000_c.jpg", "20260104000000_d.jpg"}, Directory.GetFiles(Archive).Select(Function(n) Path.GetFileName(n)).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub FolderTextPicksThePhotoFolderAndMakesIt()
        Start(Settings())
        ' Each case pairs the text of folder.txt with the expected Photo_Folder, which must also
        ' exist under the gallery.
        For Each test In {({"0", ""}), ({"3", "images_3/"}), ({"31", "imageA_3/"})}
            File.WriteAllText(Www & "checkfile/folder.txt", test(0))
            Act(Sub()
                    Main.RadioButton1.Checked = False
                    ' Turning RadioButton1 off and on again makes the program read folder.txt
                    ' anew.
                    Main.RadioButton1.Checked = True
                End Sub)
            Assert.Equal(test(1), Photo_Folder)
            Assert.True(Directory.Exists(Www & "user/gallery/" & test(1)))
        Next
    End Sub

    <Fact>
    Public Sub ReceivedPageTakesItsSizeAndLosesItsPopUps()
        Start(Settings())
        Act(Sub() Main.CheckBox12.Checked = True)
        Dim page = Transient & "de_JA2ABC-sized.html"
        ' The W and H header lines set the viewer's size, and the window is expected to come out
        ' 30 higher than H.
        File.WriteAllLines(page, {"/* W=640", "/* H=480", "<p>kept</p>", "<script>window.open('http://x.example/')</script>"})
        Act(Sub()
                EasyPalFront.My.MyProject.Forms.Form6.Text = page
                EasyPalFront.My.MyProject.Forms.Form6.Show()
            End Sub)
        Dim viewer = WaitFor(Function() Shown(Of Form6)())
        Assert.Equal(New Size(640, 510), Read(Function() viewer.Size))
        ' The header lines and the script line are expected to be blanked in tempW/tempX.html,
        ' while the kept line stays.
        Assert.Equal({"", "", "<p>kept</p>", ""}, File.ReadAllLines(Folder & "tempW/tempX.html"))
        ' A hybrid page naming a picture that is not on the server.
        Act(Sub() viewer.Close())
        ' The page body is ***FMT***= followed by Form1.EncryptString of a URL that has no file on
        ' the server, then a trailing letter.
        File.WriteAllText(page, "***FMT***=" & Form1.EncryptString("http://localhost/user/missing.jpg", "kitasouma") & "A")
        ' Removing the last downloaded picture keeps an earlier one from being shown instead.
        File.Delete(Folder & "tempW/EasyPal.jpg")
        Act(Sub()
                EasyPalFront.My.MyProject.Forms.Form6.Text = page
                EasyPalFront.My.MyProject.Forms.Form6.Show()
            End Sub)
        Assert.Equal("EasyPal No Data !!! ", Read(Function() WaitFor(Function() Shown(Of Form6)()).Text))
    End Sub

    <Fact>
    Public Sub CommandFileReadsBackForEveryLetter()
        Start(Settings())
        File.Copy(Picture("call.jpg", 300), Folder & "tempW/JA1TST.jpg", True)
        ' Folder text "0" selects no photo folder, as the folder test shows.
        File.WriteAllText(Www & "checkfile/folder.txt", "0")
        Act(Sub()
                Main.TextBox15.Text = "localhost/user/"
                Main.RadioButton1.Checked = True
            End Sub)
        Dim letters As New HashSet(Of Char)
        ' Button7 is pressed until the command file has ended in three different letters; the loop
        ' has no other way out.
        Do While letters.Count < 3
            Press(Main.Button7)
            letters.Add(File.ReadAllText(Folder & "EasyPal/JA1TST.cmd").Trim().Last())
            Press(Main.Button11)
            ' Button11 is expected to open Form2 titled "EasyPal", and Form6 then reads the same
            ' command file back into a picture.
            Dim preview = WaitFor(Function() Shown(Of Form2)())
            Assert.Equal("EasyPal", Read(Function() preview.Text))
            Act(Sub()
                    preview.Close()
                    EasyPalFront.My.MyProject.Forms.Form6.Text = Folder & "EasyPal/JA1TST.cmd"
                    EasyPalFront.My.MyProject.Forms.Form6.Show()
                End Sub)
            Dim viewer = WaitFor(Function() Shown(Of Form6)())
            Assert.Equal("EasyPal", Read(Function() viewer.Text))
            Assert.True(Read(Function() viewer.PictureBox2.Image IsNot Nothing))
            Act(Sub() viewer.Close())
        Loop
    End Sub

    <Fact>
    Public Sub CmdSendAndReportsSayWhatIsMissing()
        Dim lines = Settings()
        ' An empty slot 0 leaves the call sign blank, so the first Button7 press stops at that
        ' check.
        lines(0) = ""
        Start(lines)
        Act(Sub() Main.CheckBox1.Checked = True)
        ' Press returns the text of each message box, so each check shows in turn which missing
        ' piece is reported.
        Assert.Equal("Please Input Your call !!!", Press(Main.Button7))
        Act(Sub() Main.TextBox1.Text = "JA1TST")
        File.Delete(Folder & "tempW/JA1TST.jpg")
        Assert.Equal("No Picture  !!!", Press(Main.Button7))
        File.Copy(Picture("call.jpg", 300), Folder & "tempW/JA1TST.jpg", True)
        Assert.Equal("Not working Hybdrid Server !!!", Press(Main.Button7))
        Act(Sub() Main.TextBox15.Text = "xxx.yyy.zzz")
        Act(Sub() Main.RadioButton1.Checked = True)
        Assert.Equal("Set your URL !!!", Press(Main.Button7))
        Act(Sub() Main.TextBox15.Text = "")
        Assert.Equal("Set your URL !!!", Press(Main.Button7))
        ' Clearing TextBox4 and selecting RadioButton1 again is expected to bring up this message.
        Assert.Equal("Set your server, ID and password", Act(Sub()
                                                                Main.RadioButton1.Checked = False
                                                                Main.TextBox4.Text = ""
                                                                Main.RadioButton1.Checked = True
                                                            End Sub))
        Press(Main.Button6)
        Act(Sub() Main.CheckBox9.Checked = False)
        ' With CheckBox9 off, Button9 is expected to report the report server as gone.
        Assert.Equal("Report server died !!!", Press(Main.Button9))
        File.WriteAllText(Www & "checkfile/post.txt", "0")
        Try
            ' The Finally puts post.txt back to "1" even if Press throws, so later tests meet a
            ' working report server.
            Press(Main.Button6)
        Finally
            File.WriteAllText(Www & "checkfile/post.txt", "1")
        End Try
        ' The stop is shown in Label15 and not in a message box.
        Assert.Equal("Report System Stopped ", Read(Function() Main.Label15.Text))
    End Sub

End Class
