Imports EasyPalFront

''' <summary>One test for each job in shared/PROJECT.md, through the running program.</summary>
Public Class JobTests

    <Fact>
    Public Sub Job01_02_StartRestoresWhatCloseWrote()
        Start(Settings())
        Assert.Equal("Mycall", Read(Function() Main.Label1.Text))
        Assert.Equal(4, Read(Function() Main.TabControl1.TabPages.Count))
        Act(Sub()
                Main.TextBox1.Text = "JA1XYZ"
                Main.TextBox2.Text = "localhost:21"
                Main.TextBox15.Text = "localhost/other"
            End Sub)
        CloseProgram()
        Dim written = File.ReadAllLines(Folder & "EasyPal_Front/Init.cfg")
        Assert.Equal(18, written.Length)
        Start()
        Assert.Equal("JA1XYZ", Read(Function() Main.TextBox1.Text))
        Assert.Equal("localhost:21", Read(Function() Main.TextBox2.Text))
        Assert.Equal("localhost/other", Read(Function() Main.TextBox15.Text))
        CloseProgram()
    End Sub

    <Fact>
    Public Sub Job03_LanguageSwitch()
        Start(Settings())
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
        File.Delete(Www & "user/gallery/checknew.jpg")
        Act(Sub() Main.CheckBox1.Checked = True)
        Assert.Equal(File.ReadAllBytes(Folder & "checknew.jpg"), File.ReadAllBytes(Www & "user/gallery/checknew.jpg"))
        Act(Sub() Main.CheckBox1.Checked = False)
        Assert.Equal(File.ReadAllBytes(Folder & "checknew_off.jpg"), File.ReadAllBytes(Www & "user/gallery/checknew.jpg"))
    End Sub

    <Fact>
    Public Sub Job06_ReceivedPictureIsArchivedCaptionedAndRotated()
        Start(Settings())
        File.WriteAllText(Www & "user/gallery/image1", "old first")
        File.WriteAllText(Www & "user/gallery/image2", "old second")
        Act(Sub() Main.CheckBox1.Checked = True)
        EasyPal("receive", Picture("sun.jpg", 200), "--call", "JA2ABC", "--snr", "12")
        WaitForStatus("Upload Finished")
        Assert.Single(Directory.GetFiles(Archive, "*_de_JA2ABC-sun.jpg"))
        Dim image1 = File.ReadAllText(Www & "user/gallery/image1")
        Assert.Contains("***JA2ABC PAL HYBRID *SNR 12dB*", image1)
        Assert.Equal("old first", File.ReadAllText(Www & "user/gallery/image2"))
        Assert.Equal("old second", File.ReadAllText(Www & "user/gallery/image3"))
        Assert.Equal({"JA2ABC", "12"}, File.ReadAllLines(Folder & "EasyPal.dat"))
    End Sub

    <Fact>
    Public Sub Job11_ServerCheckReadsPalTxt()
        Start(Settings())
        Act(Sub() Main.Button6.PerformClick())
        Assert.Equal(Color.Blue, Read(Function() Main.Button6.ForeColor))
        Assert.True(Read(Function() Main.RadioButton2.Enabled))
        Assert.Equal("http://server.example/easy/", Easy_URL)
        Assert.Equal("Report System Running server No.1", Read(Function() Main.Label15.Text))
    End Sub

End Class
