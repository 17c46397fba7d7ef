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

End Class
