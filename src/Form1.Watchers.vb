' Watches two folders for newly created files and drives the form from them. watcher3 watches
' myfolder for the file named by EasyFile1. When it appears, the file is copied to EasyFile2 and
' scanned for a "PUT … Dummyde_" line. The name, call and SNR cut from that line choose a picture
' kind, which starts Timer2 or, for command files, Timer11. watcher2 watches myfolder3 for .cmd
' files and starts Timer12, which reads reports for five ticks. Each watcher is one-shot: its
' handler stops and disposes it, and a timer or the handler starts it again later; both set
' SynchronizingObject to the form, so handlers run on the UI thread and touch controls directly.
Imports System.Threading
Imports System.IO
Imports System.Collections.Specialized

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Nothing while stopped; Watch_Start2 creates a watcher only from that state and Watch_Stop2
    ''' returns it to it, so the field also tells whether watching is on.
    ''' </summary>
    Private watcher2 As FileSystemWatcher
    Private watcher3 As FileSystemWatcher

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Timer10 As System.Windows.Forms.Timer
    Friend WithEvents Timer11 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer12 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Puts one file, the EasyPal folder plus TextBox1's name plus ".cmd", on the clipboard as a
    ''' file drop list so it can be pasted as a file. A missing file shows a message and leaves the
    ''' clipboard as it was; the wait cursor covers both paths.
    ''' </summary>
    Private Sub Clip_Board_Copy()
        Dim Imgfiles As New StringCollection()
        ' set cursor state to wait
        Me.Cursor = Cursors.WaitCursor
        If File.Exists(Path_EasyPal & "\" & TextBox1.Text & ".cmd") Then
            ' set file list for clipboard
            Imgfiles.Add(Path_EasyPal & "\" & TextBox1.Text & ".cmd")
            Clipboard.SetFileDropList(Imgfiles)

        Else
            MsgBox("No Picture in folder", MsgBoxStyle.OkOnly, Title)
        End If

        ' reset cursor state
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' One-shot: the tick disables the timer at once. The first tick after start only records
    ''' TextBox5 in TextBox6. A later tick does nothing new while TextBox5 still equals TextBox6.
    ''' Otherwise it acts on KindofPicture, which watcher3_Changed set.
    ''' </summary>
    Private Sub Timer11_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer11.Tick
        Dim dt As Date = Date.Now()
        ' datt becomes 14 digits, year down to second, followed by an underscore.
        datt = Format(dt, "yyyyMMddHHmmss") & "_"
        Timer11.Enabled = False
        PictureBox6.Visible = False
        ' start_ini 0 marks the first run; it is set to 1 here and never reset in this code.
        If start_ini = 0 Then
            start_ini = 1
            TextBox6.Text = TextBox5.Text
            Timer1.Enabled = True
            PictureBox5.Visible = True
        Else
            ' An unchanged name means no new file; Timer1 restarts the watchers, and GoTo skips
            ' both the Select and the direct restart below.
            If TextBox6.Text = TextBox5.Text Then
                Timer1.Enabled = True
                PictureBox5.Visible = True
                GoTo end1
            End If
            Select Case KindofPicture

                ' Kind 7 is the command-file case, the only kind for which watcher3_Changed
                ' enables this timer.
                Case 7
                    If TextBox6.Text <> TextBox5.Text Then
                        KindOfCmd = 1
                        ' An open Form6 is closed before its title and timer interval are set and
                        ' it is shown again with the new call and SNR.
                        If Form6.Visible Then Form6.Close()

                        TextBox7.Text = HisSNR
                        TextBox9.Text = HisCall
                        TextBox8.Text = Pic_Style
                        HisCallc = HisCall
                        HisSNRc = HisSNR
                        Form6.Text = myfolder & "\" & HisPicture
                        UpLoad_Status = 1
                        ' TextBox17 holds seconds; 5 or less keeps Form6.Timer2's interval, while
                        ' 12 gives 12000 ms.
                        If Val(TextBox17.Text) > 5 Then Form6.Timer2.Interval = 1000 * Val(TextBox17.Text)
                        Form6.Show()
                        UpLoad_OK = 0
                        Timer4.Enabled = True
                    End If

                Case Else
                    If TextBox6.Text <> TextBox5.Text Then
                        KindOfCmd = 0
                        ' CheckBox4 picks the language of the message: English when checked,
                        ' Japanese otherwise.
                        If CheckBox4.Checked Then
                            TextBox10.Text = "Please use EasyPal on Normal Mode not Hybrid !!!"
                        Else
                            TextBox10.Text = "EasyPalを通常モードで使用してください。"
                        End If

                    End If
            End Select
            PictureBox5.Visible = True
            ' On this path the watchers are restarted directly rather than through Timer1.
            Watch_Start()
            Watch_Start3()
end1:
        End If

    End Sub

    ''' <summary>
    ''' Each double click flips CheckBox11 between shown and hidden.
    ''' </summary>
    Private Sub Label2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.DoubleClick
        If CheckBox11.Visible Then
            CheckBox11.Visible = False
        Else
            CheckBox11.Visible = True
        End If

    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click

    End Sub

    ''' <summary>
    ''' Starts by hand the same report polling that a new .cmd file starts in watcher2_Changed: tab
    ''' 3 and report_count 0, so the first Timer12 tick also checks the server.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        If CheckBox9.Checked Then
            TabControl1.SelectedIndex = 3
            report_count = 0
            Timer12.Enabled = True
        Else
            MsgBox("Report server died !!!", MsgBoxStyle.OkOnly, Title)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing if watcher2 already exists, so repeated calls never stack watchers or handlers.
    ''' </summary>
    Public Sub Watch_Start2()
        If watcher2 IsNot Nothing Then
        Else
            PictureBox4.Visible = True
            If Form3.Visible Then Form3.Visible = False
            ' Create a new FileSystemWatcher and set it's properties.
            watcher2 = New FileSystemWatcher()
            watcher2.Path = myfolder3
            watcher2.Filter = "*.cmd"

            ' Watch for changes in LastAccess and LastWrite times, and
            ' the renaming of files or directories.
            watcher2.NotifyFilter = (((IO.NotifyFilters.FileName Or
                                      IO.NotifyFilters.DirectoryName) Or
                                      IO.NotifyFilters.LastWrite) Or
                                      IO.NotifyFilters.LastAccess)
            ' The empty filter replaces "*.cmd", so Created fires for every file name and
            ' watcher2_Changed tests for ".cmd" itself.
            watcher2.Filter = ""
            ' Add event handlers.
            watcher2.SynchronizingObject = Me
            ' Only creation is subscribed; writes and renames raise nothing here.
            AddHandler watcher2.Created, AddressOf watcher2_Changed

            ' Begin watching.
            watcher2.EnableRaisingEvents = True

        End If

    End Sub
    ''' <summary>
    ''' Expects watcher2 to exist; its only caller here is watcher2's own handler. Setting the field
    ''' to Nothing lets Watch_Start2 build a fresh watcher.
    ''' </summary>
    Private Sub Watch_Stop2()
        watcher2.EnableRaisingEvents = False
        watcher2.Dispose()
        watcher2 = Nothing
    End Sub

    ''' <summary>
    ''' Handles one created file and stops the watcher first. Whether it comes back depends on the
    ''' checkboxes: with CheckBox9 unchecked it stays stopped. A .cmd file hands re-arming to
    ''' Timer12. Any other file re-arms at once if CheckBox15 is checked.
    ''' </summary>
    Private Sub watcher2_Changed(ByVal source As Object,
     ByVal e As System.IO.FileSystemEventArgs)
        Select Case e.ChangeType
            Case IO.WatcherChangeTypes.Created
                Watch_Stop2()
                If CheckBox9.Checked Then
                    ' Only the exact forms ".CMD" and ".cmd" match, anywhere in the path; ".Cmd"
                    ' falls to the other branch.
                    If e.FullPath.Contains(".CMD") Or e.FullPath.Contains(".cmd") Then
                        report_count = 0
                        TabControl1.SelectedIndex = 3
                        Timer12.Enabled = True

                    Else
                        If CheckBox15.Checked Then
                            Watch_Start2()
                        End If
                    End If
                End If
            Case Else
                TextBox10.Text = "*****"

        End Select

    End Sub


    ''' <summary>
    ''' Runs five ticks per start: tick 1 checks the report server and reads, ticks 2 to 5 only
    ''' read. After tick 5, report_count is 5, which passes the "&gt; 4" test and ends the run.
    ''' </summary>
    Private Sub Timer12_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer12.Tick
        If CheckBox9.Checked Then
            report_count = report_count + 1
            PictureBox7.Visible = True
            If report_count = 1 Then
                Check_Report_Server()
                Report_Read()
            Else
                Report_Read()
            End If
            ' An item count is never negative, so this enables Timer10 on every tick.
            If ListBox1.Items.Count >= 0 Then
                Timer10.Enabled = True
            End If
            If report_count > 4 Then
                Timer12.Enabled = False
                PictureBox7.Visible = False
                ' CheckBox15 decides whether watcher2 is re-armed once the five reads finish.
                If CheckBox15.Checked Then
                    Watch_Start2()
                End If
            End If
        Else
            ' Unchecking CheckBox9 mid-run stops polling without re-arming watcher2.
            Timer12.Enabled = False
        End If



    End Sub

    Private Sub CheckBox15_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox15.CheckedChanged

    End Sub


    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        ' Interval in milliseconds, 30000 being 30 s; CheckedChanged also runs when this button is
        ' unchecked.
        Timer10.Interval = 30000

    End Sub

    Private Sub RadioButton9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        Timer10.Interval = 40000

    End Sub

    Private Sub RadioButton10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged
        Timer10.Interval = 50000

    End Sub

    ' *** Easypal End Watch
    Public Sub Watch_Start3()
        ' Same guard as Watch_Start2: an existing watcher3 is left running and nothing else
        ' changes.
        If watcher3 IsNot Nothing Then
        Else
            PictureBox5.Visible = True
            If Form3.Visible Then Form3.Visible = False
            ' Create a new FileSystemWatcher and set it's properties.
            watcher3 = New FileSystemWatcher()
            watcher3.Path = myfolder
            watcher3.Filter = "tod"
            ' Watch for changes in LastAccess and LastWrite times, and
            ' the renaming of files or directories.
            watcher3.NotifyFilter = (((IO.NotifyFilters.FileName Or
                                       IO.NotifyFilters.DirectoryName) Or
                                       IO.NotifyFilters.LastWrite) Or
                                       IO.NotifyFilters.LastAccess)

            ' As with watcher2, the empty filter lets every created file through; the handler
            ' compares names against EasyFile1.
            watcher3.Filter = ""
            ' Add event handlers.
            watcher3.SynchronizingObject = Me
            AddHandler watcher3.Created, AddressOf watcher3_Changed


            ' Begin watching.
            watcher3.EnableRaisingEvents = True

        End If

    End Sub
    ''' <summary>
    ''' A watcher that is already stopped is left as it is.
    ''' </summary>
    Private Sub Watch_Stop3()
        If watcher3 IsNot Nothing Then
            watcher3.EnableRaisingEvents = False
            watcher3.Dispose()
            watcher3 = Nothing
        End If
        ' The indicator is hidden even when no watcher was running.
        PictureBox5.Visible = False
    End Sub

    ''' <summary>
    ''' Reacts only when the created file is EasyFile1. It stops watcher3, copies the file to
    ''' EasyFile2, finds the first line naming a Dummyde_ upload, and sets HisPicture, HisURL,
    ''' HisSNR, HisCall, KindofPicture and Pic_Style from it.
    ''' </summary>
    Private Sub watcher3_Changed(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        ' Reset first, so a created file other than EasyFile1 still leaves KindofPicture at 0 for
        ' Timer11 to see.
        KindofPicture = 0
        Select Case e.ChangeType
            Case IO.WatcherChangeTypes.Created
                ' Plain string comparison, so EasyFile1 must match myfolder, the backslash and the
                ' name in the same case.
                If EasyFile1 = myfolder & "\" & Path.GetFileName(e.FullPath) Then
                    Watch_Stop3()
                    KindofPicture = -1

                    PictureBox5.Visible = False

                    ' Because events arrive on the UI thread, these sleeps freeze the form for
                    ' about four seconds in all.
                    Thread.Sleep(3000)

                    FileSystem.FileCopy(EasyFile1, EasyFile2)

                    Thread.Sleep(1000)

                    ' TextBox5 is replaced by HisPicture when a line matches; Timer11 compares it
                    ' with TextBox6 to spot a new file.
                    TextBox5.Text = EasyFile2

                    If File.Exists(EasyFile2) Then
                        Dim objReader3 As New StreamReader(EasyFile2, System.Text.Encoding.Default)

                        Dim LL, UU As String
                        ' Stops at the first line holding "PUT ", "DUMMYDE_" and a listed
                        ' extension, leaving it in LL and UU. If none matches, KindofPicture stays
                        ' -1.
                        Do While True
                            LL = objReader3.ReadLine()
                            If LL Is Nothing Then
                                Exit Do
                            Else
                                UU = UCase(LL)
                                If UU.Contains("PUT ") And UU.Contains("DUMMYDE_") And (UU.Contains(".JPG") Or UU.Contains(".MP4") Or UU.Contains(".JP2") Or UU.Contains(".GIF") Or UU.Contains(".WMV") Or UU.Contains(".HTML") Or UU.Contains(".CMD")) Then
                                    KindofPicture = 0
                                    Exit Do
                                End If
                            End If
                        Loop
                        objReader3.Close()
                        If KindofPicture = 0 Then
                            ' Always true for the matched line, whose test above already required
                            ' these parts.
                            If UU.Contains("PUT ") And (UU.Contains(".JPG") Or UU.Contains(".MP4") Or UU.Contains(".JP2") Or UU.Contains(".GIF") Or UU.Contains(".WMV") Or UU.Contains(".HTML") Or UU.Contains(".CMD")) Then
                                Dim dummyPos, plusPos, length2, minusPos As Integer
                                ' The name starts 8 characters after "Dummyde_" and ends before
                                ' "+++". For "PUT Dummyde_AB1-pic.jpg+++", dummyPos = 4, plusPos =
                                ' 23, so 11 characters give "AB1-pic.jpg" and HisPicture becomes
                                ' "de_AB1-pic.jpg".
                                dummyPos = UU.IndexOf("DUMMYDE_")
                                ' dummyPos comes from the uppercased copy but indexes LL, since
                                ' UCase keeps the length. With no "+++" after the name, or no "-"
                                ' after the prefix, the length is negative and Substring throws.
                                plusPos = LL.IndexOf("+++")
                                length2 = LL.Length
                                minusPos = LL.IndexOf("-")
                                HisPicture = "de_" & LL.Substring(dummyPos + 8, plusPos - dummyPos - 8)
                                HisURL = LL.Substring(dummyPos + 8, plusPos - dummyPos - 8)
                                ' Six characters starting ten from the end, trimmed: for a
                                ' 40-character line, characters 30 to 35; the last four are never
                                ' used.
                                HisSNR = Trim(LL.Substring(length2 - 10, 6))
                                ' The call is the text between the prefix and the first "-": in
                                ' the example, minusPos = 15, so 3 characters give "AB1".
                                HisCall = LL.Substring(dummyPos + 8, minusPos - dummyPos - 8)
                                TextBox5.Text = HisPicture
                                ' if jp2 to jpg
                                HTTP_File = myfolder & "\" & HisPicture
                                TextBox10.Text = HTTP_File
                                If HisPicture.Contains(".jp2") Or HisPicture.Contains(".JP2") Then
                                    ' Swap the last 3 characters, so "de_AB1-pic.jp2" becomes
                                    ' "de_AB1-pic.jpg", only if the converted picture already
                                    ' exists. Otherwise the kind below is JP2.
                                    If File.Exists(myfolder & "\" & HisPicture.Substring(0, HisPicture.Length - 3) & "jpg") Then
                                        HisPicture = HisPicture.Substring(0, HisPicture.Length - 3) & "jpg"
                                        HTTP_File = myfolder & "\" & HisPicture
                                        KindofPicture = 1
                                        Pic_Style = "JP2"
                                    End If

                                End If

                                ' The first match wins, in the order jpg, mp4, wmv, gif, html,
                                ' jp2, cmd. Only all-lower or all-upper forms count. A name ending
                                ' ".Jpg" matches no branch, so KindofPicture stays 0, no timer
                                ' starts and watcher3 stays stopped.
                                If HisPicture.Contains(".jpg") Or HisPicture.Contains(".JPG") Then
                                    KindofPicture = 1
                                    Pic_Style = "JPG"
                                Else
                                    If HisPicture.Contains(".mp4") Or HisPicture.Contains(".MP4") Then
                                        KindofPicture = 2
                                        Pic_Style = "MP4"
                                    Else
                                        If HisPicture.Contains(".wmv") Or HisPicture.Contains(".WMV") Then
                                            KindofPicture = 3
                                            Pic_Style = "WMV"
                                        Else
                                            If HisPicture.Contains(".gif") Or HisPicture.Contains(".GIF") Then
                                                KindofPicture = 4
                                                Pic_Style = "GIF"
                                            Else
                                                If HisPicture.Contains(".html") Or HisPicture.Contains(".HTML") Then
                                                    KindofPicture = 5
                                                    Pic_Style = "HTML"

                                                    ' CheckBox13 runs Delete_EasyPal for HTML uploads
                                                    ' only.
                                                    If CheckBox13.Checked Then
                                                        Delete_EasyPal()
                                                    End If

                                                Else
                                                    If HisPicture.Contains(".jp2") Or HisPicture.Contains(".JP2") Then
                                                        KindofPicture = 6
                                                        Pic_Style = "JP2"
                                                    Else
                                                        If HisPicture.Contains(".cmd") Or HisPicture.Contains(".CMD") Then
                                                            KindofPicture = 7
                                                            Pic_Style = "CMD"
                                                        End If
                                                    End If

                                                End If

                                            End If

                                        End If

                                    End If

                                End If
                                ' Kinds 1 to 6 go to Timer2 and kind 7 to Timer11; kind 0 starts
                                ' neither, leaving watcher3 off.
                                Select Case KindofPicture

                                    Case 1, 2, 3, 4, 5, 6
                                        Timer2.Enabled = True
                                        PictureBox6.Visible = True

                                    Case 7
                                        Timer11.Enabled = True
                                        PictureBox6.Visible = True

                                End Select
                            End If

                        Else

                            ' No upload line was found, so watching resumes for the next file. If
                            ' EasyFile2 is missing after the copy, neither branch runs and
                            ' watcher3 stays stopped.
                            Watch_Start3()

                        End If
                    End If
                End If

            Case Else
                TextBox10.Text = "*****"

        End Select

    End Sub

    ''' <summary>
    ''' One-shot like Timer11; Watch_Start3 does nothing if watcher3 is already running.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Timer11 starts this where it leaves both watchers stopped: one tick restarts them.
        Timer1.Enabled = False
        Watch_Start3()
        Watch_Start()
    End Sub

End Class
