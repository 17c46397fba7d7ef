Imports System.IO

''' <summary>
''' The names that Form1, Form2 and Form6 share, the user32 calls that reach the running
''' EasyPal window, and the received-archive helpers that more than one form calls.
''' </summary>
Module Module1

    Public Const Title As String = "EasyPal Post Processor"
    Public Const Ver_No As String = "EasyPal Post Processor Ver.1.0"

    ' The checks, the report servers and their report lists.
    Public Const FTP_Folder As String = "http://server.example/checkfile/folder.txt"
    Public Const Report_FTP As String = "ftp://reports.example/report/"
    Public Const Report_ID As String = "report"
    Public Const Report_Pass As String = "report"
    Public Const Report_CGI As String = "http://reports.example/cgi-bin/report.cgi"
    Public Const Report_FTP2 As String = "ftp://reports2.example/report2/"
    Public Const Report_ID2 As String = "report2"
    Public Const Report_Pass2 As String = "report2"
    Public Const Report_CGI2 As String = "http://reports2.example/cgi-bin/report2.cgi"

    ' Folders and files.
    Public CurDir As String
    Public my_Path As String
    Public Path_EasyPal As String
    Public myfolder As String
    Public myfolder2 As String
    Public myfolder3 As String
    Public EasyFile1 As String
    Public EasyFile2 As String
    Public EasyFile3 As String
    Public EasyFile5 As String
    Public CFG_File As String
    Public Photo_Folder As String = ""
    Public FTP_Name As String

    ' What was received.
    Public HisPicture As String
    Public HisURL As String
    Public HisCall As String
    Public HisSNR As String
    Public HisCallc As String
    Public HisSNRc As String
    Public Pic_Style As String
    Public HTTP_File As String
    Public Normal_CMD As String
    Public MyCall As String = ""
    Public datt As String
    Public KindofPicture As Integer
    Public KindOfCmd As Integer
    Public New_Size As Long
    Public Old_Size As Long

    ' The program server from pal.txt.
    Public Easy_FTP As String
    Public Easy_ID As String
    Public Easy_Pass As String
    Public Easy_URL As String
    Public Easy_Status As Integer

    ' Command files and the display forms.
    Public New_HTML As String
    Public Now_HTML As String
    Public Now_No As String
    Public Check_Picture As Integer
    Public HTML_Status As Integer
    Public Loc_Left As Integer
    Public Loc_Top As Integer

    ' Progress flags.
    Public Report_Status As Integer
    Public report_count As Integer
    Public UpLoad_Status As Integer
    Public UpLoad_OK As Integer
    Public Server_No As Integer
    Public start_ini As Integer
    Public AutoClose As Integer
    Public Owari_CK As Integer
    Public NoCMD As Integer
    Public OK_PassRg As Integer
    Public ncount As Integer

    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Lists the received archive in Form1.ComboBox2 in name order, each as "\" and its name,
    ''' so that EasyFile3 + the entry is the file's path.
    ''' </summary>
    Public Sub Refresh_RX()
        Dim names As String() = Directory.GetFiles(EasyFile3)
        For i As Integer = 0 To names.Length - 1
            names(i) = Path.GetFileName(names(i))
        Next
        Array.Sort(names, StringComparer.Ordinal)
        Form1.ComboBox2.Items.Clear()
        For Each name As String In names
            Form1.ComboBox2.Items.Add("\" & name)
        Next
    End Sub

    ''' <summary>
    ''' Deletes EasyPal's own saved copy of the received file from its Autosave folder.
    ''' </summary>
    Public Sub Delete_EasyPal()
        If File.Exists(myfolder2 & "\" & HisPicture) Then
            Kill(myfolder2 & "\" & HisPicture)
        End If
    End Sub

End Module
