Imports System.Reflection
Imports System.Threading
Imports EasyPalFront

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its start does, My.Application with Form1 as the main form, on a thread of
''' its own in the program's folder (the current directory), and lets a test act on it there. The
''' stand-ins (stubs/) are started by .ci/run.
''' </summary>
Module Program

    Public Main As Form1
    Private ui As Thread
    Private ReadOnly starts As New Concurrent.BlockingCollection(Of Boolean)
    Private ReadOnly ended As New ManualResetEventSlim(False)
    Private ReadOnly AppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "/EasyPal/"
    Public ReadOnly Transient As String = AppData & "Transient/"
    Public ReadOnly Autosave As String = AppData & "Autosave/"
    Public ReadOnly AutosaveTX As String = AppData & "AutosaveTX/"
    Public ReadOnly Archive As String = AppData & "Post/"
    Public ReadOnly Repo As String = Path.GetFullPath(Path.GetDirectoryName(GetType(Program).Assembly.Location) & "/../../../../../")
    Public ReadOnly Folder As String = Repo & "src/bin/Debug/net48/"
    Public ReadOnly Stub As String = If(Environment.GetEnvironmentVariable("EASYPAL_STUB"), "/tmp/easypal-stub") & "/"
    Public ReadOnly Www As String = Stub & "www/"

    ''' <summary>The Init.cfg lines the tests start with: the stand-in user's own server.</summary>
    Public Function Settings() As String()
        Return {"JA1TST", "localhost", "me", "mypass", "gallery", "2", "0", "1", "20", "1", "0", "0", "20",
                "localhost/user", "0", "0", "1", "0"}
    End Function

    ''' <summary>Writes Init.cfg (when lines are given) and starts the program anew.</summary>
    Public Sub Start(Optional lines As String() = Nothing)
        CloseProgram()
        If lines IsNot Nothing Then
            For Each place In {Transient, Autosave, AutosaveTX, Archive, Www & "user/gallery/", Www & "report/"}
                Directory.CreateDirectory(place)
                For Each name In Directory.GetFiles(place)
                    File.Delete(name)
                Next
            Next
            Directory.CreateDirectory(Folder & "EasyPal_Front")
            File.WriteAllLines(Folder & "EasyPal_Front/Init.cfg", lines)
        End If
        Directory.SetCurrentDirectory(Folder)
        ' One thread runs every start, as Mono's WinForms posts to the first thread that ran it.
        If ui Is Nothing Then
            ui = New Thread(Sub()
                                For Each run In starts.GetConsumingEnumerable()
                                    EasyPalFront.My.MyProject.Application.Run(New String() {})
                                    ' Forms the program made and never showed would be finalized at exit,
                                    ' which Mono's WinForms does not survive.
                                    Dim forms = EasyPalFront.My.MyProject.Forms
                                    For Each form As Form In {forms.m_Form2, forms.m_Form3, forms.m_Form6}
                                        If form IsNot Nothing Then form.Dispose()
                                    Next
                                    ended.Set()
                                Next
                            End Sub)
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
        End If
        ended.Reset()
        starts.Add(True)
        Main = WaitFor(Function() Application.OpenForms.OfType(Of Form1)().FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible))
    End Sub

    ''' <summary>Closes the main window as the user does and waits for the program to end.</summary>
    Public Function CloseProgram() As String
        If Main Is Nothing OrElse Main.IsDisposed Then Return ""
        Dim said As String = Act(Sub() Main.Close())
        ended.Wait(60000)
        Return said
    End Function

    ''' <summary>
    ''' Runs the action on the program's thread. A message box that it shows is answered and its
    ''' text returned ("" when there is none); an exception it throws is thrown here.
    ''' </summary>
    Public Function Act(action As Action, Optional answer As DialogResult = DialogResult.OK) As String
        Dim failure As Exception = Nothing
        Dim said As String = ""
        Dim done = Main.BeginInvoke(Sub()
                                        Try
                                            action()
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                    End Sub)
        Dim deadline = DateTime.Now.AddSeconds(90)
        Do Until done.IsCompleted
            Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
            If box IsNot Nothing Then
                said &= CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                box.Invoke(Sub() box.DialogResult = answer)
                Thread.Sleep(200)
            End If
            If DateTime.Now > deadline Then Throw New TimeoutException("the program did not finish the action")
            Thread.Sleep(50)
        Loop
        If failure IsNot Nothing Then Throw New Exception("the program failed", failure)
        Return said
    End Function

    ''' <summary>Clicks the button on its tab, as the user does; returns what a message box said.</summary>
    Public Function Press(button As Button, Optional answer As DialogResult = DialogResult.OK) As String
        Return Act(Sub()
                       Dim page = button.Parent
                       While page IsNot Nothing AndAlso Not TypeOf page Is TabPage
                           page = page.Parent
                       End While
                       If page IsNot Nothing Then Main.TabControl1.SelectedTab = CType(page, TabPage)
                       button.PerformClick()
                   End Sub, answer)
    End Function

    ''' <summary>Runs the action, answering the file dialog it opens with the file.</summary>
    Public Sub Choose(dialog As FileDialog, fileName As String, action As Action)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim nameBox = CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox)
        Dim open = CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button)
        Dim done = Main.BeginInvoke(action)
        WaitFor(Function() nameBox.IsHandleCreated AndAlso nameBox.Visible)
        nameBox.Invoke(Sub()
                           nameBox.Text = fileName
                           open.PerformClick()
                       End Sub)
        WaitFor(Function() done.IsCompleted)
    End Sub

    ''' <summary>Raises a control's Click as a user's click does.</summary>
    Public Sub Click(control As Control)
        Act(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty}))
    End Sub

    ''' <summary>The open form of that kind, read on the program's thread.</summary>
    Public Function Shown(Of T As Form)() As T
        Return Read(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible))
    End Function

    ''' <summary>Reads a value on the program's thread.</summary>
    Public Function Read(Of T)(value As Func(Of T)) As T
        Return CType(Main.Invoke(value), T)
    End Function

    ''' <summary>Waits until the value, read on the test's thread, is set or True.</summary>
    Public Function WaitFor(Of T)(value As Func(Of T), Optional seconds As Integer = 60) As T
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do
            Dim got As T = value()
            If got IsNot Nothing AndAlso Not (TypeOf got Is Boolean AndAlso Not CBool(CObj(got))) Then Return got
            If DateTime.Now > deadline Then Throw New TimeoutException("waited in vain")
            Thread.Sleep(200)
        Loop
    End Function

    ''' <summary>Waits until the status line shows the text.</summary>
    Public Sub WaitForStatus(text As String, Optional seconds As Integer = 60)
        Try
            WaitFor(Function() Read(Function() Main.TextBox10.Text) = text, seconds)
        Catch ex As TimeoutException
            Throw New TimeoutException("the status line stayed """ & Read(Function() Main.TextBox10.Text) & """")
        End Try
    End Sub

    ''' <summary>Runs the SSTV program's stand-in, stubs/easypal.py, with these arguments.</summary>
    Public Sub EasyPal(ParamArray args As String())
        Dim run = Process.Start(New ProcessStartInfo("/usr/bin/python3", """" & Repo & "stubs/easypal.py"" " & String.Join(" ", args)) With {.UseShellExecute = False})
        run.WaitForExit()
        Assert.Equal(0, run.ExitCode)
    End Sub

    ''' <summary>A picture of the given size in bytes at least, made as a JPEG file.</summary>
    Public Function Picture(name As String, side As Integer) As String
        Dim file As String = Path.GetTempPath() & name
        Using bmp As New Bitmap(side, side)
            Dim random As New Random(side)
            For x = 0 To side - 1 Step 2
                For y = 0 To side - 1 Step 2
                    bmp.SetPixel(x, y, Color.FromArgb(random.Next(256), random.Next(256), random.Next(256)))
                Next
            Next
            bmp.Save(file, Imaging.ImageFormat.Jpeg)
        End Using
        Return file
    End Function

End Module
