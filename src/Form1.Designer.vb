<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer8 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer9 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer10 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer11 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer12 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Size = New System.Drawing.Size(624, 400)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.TextBox2)
        Me.TabPage1.Controls.Add(Me.TextBox13)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.TextBox3)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.TextBox4)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.TextBox15)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.ComboBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox3)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.TabPage1.Controls.Add(Me.CheckBox5)
        Me.TabPage1.Controls.Add(Me.CheckBox7)
        Me.TabPage1.Controls.Add(Me.CheckBox6)
        Me.TabPage1.Controls.Add(Me.TextBox17)
        Me.TabPage1.Controls.Add(Me.CheckBox10)
        Me.TabPage1.Controls.Add(Me.TextBox16)
        Me.TabPage1.Controls.Add(Me.CheckBox8)
        Me.TabPage1.Controls.Add(Me.CheckBox15)
        Me.TabPage1.Controls.Add(Me.CheckBox12)
        Me.TabPage1.Controls.Add(Me.CheckBox13)
        Me.TabPage1.Controls.Add(Me.CheckBox14)
        Me.TabPage1.Controls.Add(Me.CheckBox11)
        Me.TabPage1.Controls.Add(Me.TextBox14)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.CheckBox4)
        Me.TabPage1.Controls.Add(Me.LinkLabel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Size = New System.Drawing.Size(616, 374)
        Me.TabPage1.Text = "Setting"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.PictureBox1)
        Me.TabPage2.Controls.Add(Me.ProgressBar1)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.TextBox9)
        Me.TabPage2.Controls.Add(Me.TextBox7)
        Me.TabPage2.Controls.Add(Me.TextBox8)
        Me.TabPage2.Controls.Add(Me.ComboBox2)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.PictureBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Size = New System.Drawing.Size(616, 374)
        Me.TabPage2.Text = "Received"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PictureBox10)
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.RadioButton1)
        Me.TabPage3.Controls.Add(Me.RadioButton2)
        Me.TabPage3.Controls.Add(Me.Button7)
        Me.TabPage3.Controls.Add(Me.Button11)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Size = New System.Drawing.Size(616, 374)
        Me.TabPage3.Text = "Transmit"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ListBox1)
        Me.TabPage4.Controls.Add(Me.CheckBox9)
        Me.TabPage4.Controls.Add(Me.Button9)
        Me.TabPage4.Controls.Add(Me.Button12)
        Me.TabPage4.Controls.Add(Me.Button10)
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Size = New System.Drawing.Size(616, 374)
        Me.TabPage4.Text = "Report"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Text = "Mycall"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(130, 10)
        Me.TextBox1.Size = New System.Drawing.Size(120, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 38)
        Me.Label2.Text = "Server FTP"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(130, 35)
        Me.TextBox2.Size = New System.Drawing.Size(120, 19)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.TabIndex = 3
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(255, 35)
        Me.TextBox13.Size = New System.Drawing.Size(95, 19)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 63)
        Me.Label3.Text = "User ID"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 5
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(130, 60)
        Me.TextBox3.Size = New System.Drawing.Size(120, 19)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 88)
        Me.Label4.Text = "Password"
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 7
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(130, 85)
        Me.TextBox4.PasswordChar = "*"
        Me.TextBox4.Size = New System.Drawing.Size(120, 19)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 113)
        Me.Label12.Text = "My URL"
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 9
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(130, 110)
        Me.TextBox15.Size = New System.Drawing.Size(220, 19)
        Me.TextBox15.Text = "xxx.yyy.zzz"
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 140)
        Me.Label11.Text = "Start time after EasyPal(sec)"
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 11
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"2", "3", "5", "10", "15", "20", "30"})
        Me.ComboBox1.Location = New System.Drawing.Point(230, 137)
        Me.ComboBox1.Size = New System.Drawing.Size(60, 20)
        Me.ComboBox1.Text = "5"
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 12
        '
        'CheckBox1
        '
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(10, 165)
        Me.CheckBox1.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox1.Text = "EasyPal Post Uploader Start"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 13
        '
        'CheckBox3
        '
        Me.CheckBox3.Checked = True
        Me.CheckBox3.Location = New System.Drawing.Point(10, 190)
        Me.CheckBox3.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox3.Text = "Picture Up Load"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 14
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(240, 190)
        Me.CheckBox2.Size = New System.Drawing.Size(110, 20)
        Me.CheckBox2.Text = "White"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 15
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(10, 215)
        Me.CheckBox5.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox5.Text = "Video/HTML Up Load"
        Me.CheckBox5.UseVisualStyleBackColor = True
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.TabIndex = 16
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(240, 215)
        Me.CheckBox7.Size = New System.Drawing.Size(110, 20)
        Me.CheckBox7.Text = "GIF OverWite"
        Me.CheckBox7.UseVisualStyleBackColor = True
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.TabIndex = 17
        '
        'CheckBox6
        '
        Me.CheckBox6.Checked = True
        Me.CheckBox6.Location = New System.Drawing.Point(10, 240)
        Me.CheckBox6.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox6.Text = "HTMLAutoClose"
        Me.CheckBox6.UseVisualStyleBackColor = True
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.TabIndex = 18
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(240, 240)
        Me.TextBox17.Size = New System.Drawing.Size(40, 19)
        Me.TextBox17.Text = "30"
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.TabIndex = 19
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(10, 265)
        Me.CheckBox10.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox10.Text = "Keep received files"
        Me.CheckBox10.UseVisualStyleBackColor = True
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.TabIndex = 20
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(240, 265)
        Me.TextBox16.Size = New System.Drawing.Size(40, 19)
        Me.TextBox16.Text = "20"
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.TabIndex = 21
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(10, 290)
        Me.CheckBox8.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox8.Text = "Normal Mode(Not Hybrid)"
        Me.CheckBox8.UseVisualStyleBackColor = True
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.TabIndex = 22
        '
        'CheckBox15
        '
        Me.CheckBox15.Location = New System.Drawing.Point(240, 290)
        Me.CheckBox15.Size = New System.Drawing.Size(110, 20)
        Me.CheckBox15.Text = "Auto Check"
        Me.CheckBox15.UseVisualStyleBackColor = True
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.TabIndex = 23
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(10, 315)
        Me.CheckBox12.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox12.Text = "No JAVA/META Pop Up"
        Me.CheckBox12.UseVisualStyleBackColor = True
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.TabIndex = 24
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(240, 315)
        Me.CheckBox13.Size = New System.Drawing.Size(110, 20)
        Me.CheckBox13.Text = "Delete HTML"
        Me.CheckBox13.UseVisualStyleBackColor = True
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.TabIndex = 25
        '
        'CheckBox14
        '
        Me.CheckBox14.Checked = True
        Me.CheckBox14.Location = New System.Drawing.Point(10, 340)
        Me.CheckBox14.Size = New System.Drawing.Size(220, 20)
        Me.CheckBox14.Text = "Show CMD"
        Me.CheckBox14.UseVisualStyleBackColor = True
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.TabIndex = 26
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(240, 340)
        Me.CheckBox11.Size = New System.Drawing.Size(110, 20)
        Me.CheckBox11.Text = "Passive"
        Me.CheckBox11.UseVisualStyleBackColor = True
        Me.CheckBox11.Visible = False
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.TabIndex = 27
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(360, 10)
        Me.TextBox14.Multiline = True
        Me.TextBox14.ReadOnly = True
        Me.TextBox14.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox14.Size = New System.Drawing.Size(245, 140)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.TabIndex = 28
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(360, 160)
        Me.Button1.Size = New System.Drawing.Size(120, 25)
        Me.Button1.Text = "Load Setting"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 29
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(360, 190)
        Me.Button6.Size = New System.Drawing.Size(120, 25)
        Me.Button6.Text = "Server Check"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Name = "Button6"
        Me.Button6.TabIndex = 30
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(360, 220)
        Me.Button4.Size = New System.Drawing.Size(120, 25)
        Me.Button4.Text = "Pop Up Test"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 31
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(360, 252)
        Me.CheckBox4.Size = New System.Drawing.Size(120, 20)
        Me.CheckBox4.Text = "English"
        Me.CheckBox4.UseVisualStyleBackColor = True
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 32
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(360, 282)
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Link to Manual Web Site"
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabIndex = 33
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Location = New System.Drawing.Point(10, 10)
        Me.PictureBox1.Size = New System.Drawing.Size(400, 300)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 320)
        Me.ProgressBar1.Maximum = 30
        Me.ProgressBar1.Size = New System.Drawing.Size(400, 15)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(420, 10)
        Me.Label5.Text = "EasyPal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Received" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Data"
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 2
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(420, 70)
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.Size = New System.Drawing.Size(180, 19)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.TabIndex = 3
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(420, 95)
        Me.TextBox7.ReadOnly = True
        Me.TextBox7.Size = New System.Drawing.Size(180, 19)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.TabIndex = 4
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(420, 120)
        Me.TextBox8.ReadOnly = True
        Me.TextBox8.Size = New System.Drawing.Size(180, 19)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.TabIndex = 5
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(420, 160)
        Me.ComboBox2.Size = New System.Drawing.Size(185, 20)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.TabIndex = 6
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(420, 190)
        Me.Button3.Size = New System.Drawing.Size(90, 25)
        Me.Button3.Text = "Refresh"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 7
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(515, 190)
        Me.Button5.Size = New System.Drawing.Size(90, 25)
        Me.Button5.Text = "Show Picture"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Name = "Button5"
        Me.Button5.TabIndex = 8
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(420, 230)
        Me.PictureBox2.Size = New System.Drawing.Size(60, 45)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabIndex = 9
        '
        'PictureBox10
        '
        Me.PictureBox10.BackColor = System.Drawing.Color.Black
        Me.PictureBox10.Location = New System.Drawing.Point(10, 10)
        Me.PictureBox10.Size = New System.Drawing.Size(320, 240)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox10.TabStop = False
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.TabIndex = 0
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(340, 10)
        Me.Button8.Size = New System.Drawing.Size(120, 25)
        Me.Button8.Text = "Paste"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Name = "Button8"
        Me.Button8.TabIndex = 1
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(340, 45)
        Me.RadioButton1.Size = New System.Drawing.Size(120, 40)
        Me.RadioButton1.Text = "TX with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "My Server"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 2
        '
        'RadioButton2
        '
        Me.RadioButton2.Enabled = False
        Me.RadioButton2.Location = New System.Drawing.Point(340, 90)
        Me.RadioButton2.Size = New System.Drawing.Size(120, 40)
        Me.RadioButton2.Text = "TX with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PGM Server"
        Me.RadioButton2.UseVisualStyleBackColor = True
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 3
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(340, 140)
        Me.Button7.Size = New System.Drawing.Size(120, 25)
        Me.Button7.Text = "CMD Send"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Name = "Button7"
        Me.Button7.TabIndex = 4
        '
        'Button11
        '
        Me.Button11.Enabled = False
        Me.Button11.Location = New System.Drawing.Point(340, 175)
        Me.Button11.Size = New System.Drawing.Size(120, 25)
        Me.Button11.Text = "CMD Preview"
        Me.Button11.UseVisualStyleBackColor = True
        Me.Button11.Name = "Button11"
        Me.Button11.TabIndex = 5
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 260)
        Me.Label16.Text = ""
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 6
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(10, 10)
        Me.ListBox1.Size = New System.Drawing.Size(300, 280)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.TabIndex = 0
        '
        'CheckBox9
        '
        Me.CheckBox9.Enabled = False
        Me.CheckBox9.Location = New System.Drawing.Point(320, 10)
        Me.CheckBox9.Size = New System.Drawing.Size(150, 20)
        Me.CheckBox9.Text = "Report"
        Me.CheckBox9.UseVisualStyleBackColor = True
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.TabIndex = 1
        '
        'Button9
        '
        Me.Button9.Enabled = False
        Me.Button9.Location = New System.Drawing.Point(320, 40)
        Me.Button9.Size = New System.Drawing.Size(120, 25)
        Me.Button9.Text = "My Report"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Name = "Button9"
        Me.Button9.TabIndex = 2
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(450, 40)
        Me.Button12.Size = New System.Drawing.Size(120, 25)
        Me.Button12.Text = "Read Again"
        Me.Button12.UseVisualStyleBackColor = True
        Me.Button12.Name = "Button12"
        Me.Button12.TabIndex = 3
        '
        'Button10
        '
        Me.Button10.Enabled = False
        Me.Button10.Location = New System.Drawing.Point(320, 75)
        Me.Button10.Size = New System.Drawing.Size(120, 25)
        Me.Button10.Text = "Delete report"
        Me.Button10.UseVisualStyleBackColor = True
        Me.Button10.Name = "Button10"
        Me.Button10.TabIndex = 4
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton8)
        Me.GroupBox4.Controls.Add(Me.RadioButton9)
        Me.GroupBox4.Controls.Add(Me.RadioButton10)
        Me.GroupBox4.Location = New System.Drawing.Point(320, 110)
        Me.GroupBox4.Size = New System.Drawing.Size(160, 100)
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Delete Rept"
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabIndex = 5
        '
        'RadioButton8
        '
        Me.RadioButton8.Checked = True
        Me.RadioButton8.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton8.Size = New System.Drawing.Size(120, 20)
        Me.RadioButton8.Text = "Quick"
        Me.RadioButton8.UseVisualStyleBackColor = True
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabIndex = 0
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(10, 45)
        Me.RadioButton9.Size = New System.Drawing.Size(120, 20)
        Me.RadioButton9.Text = "Moderate"
        Me.RadioButton9.UseVisualStyleBackColor = True
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabIndex = 1
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(10, 70)
        Me.RadioButton10.Size = New System.Drawing.Size(120, 20)
        Me.RadioButton10.Text = "Slow"
        Me.RadioButton10.UseVisualStyleBackColor = True
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 300)
        Me.Label15.Text = ""
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 6
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(8, 414)
        Me.TextBox10.ReadOnly = True
        Me.TextBox10.Size = New System.Drawing.Size(470, 19)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(485, 417)
        Me.Label19.Text = "Receiving"
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 1
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Orange
        Me.PictureBox3.Location = New System.Drawing.Point(550, 418)
        Me.PictureBox3.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabIndex = 2
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.Green
        Me.PictureBox4.Location = New System.Drawing.Point(566, 418)
        Me.PictureBox4.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.Visible = False
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabIndex = 3
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Blue
        Me.PictureBox5.Location = New System.Drawing.Point(582, 418)
        Me.PictureBox5.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabIndex = 4
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Red
        Me.PictureBox6.Location = New System.Drawing.Point(598, 418)
        Me.PictureBox6.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox6.TabStop = False
        Me.PictureBox6.Visible = False
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabIndex = 5
        '
        'PictureBox7
        '
        Me.PictureBox7.BackColor = System.Drawing.Color.Purple
        Me.PictureBox7.Location = New System.Drawing.Point(614, 418)
        Me.PictureBox7.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox7.TabStop = False
        Me.PictureBox7.Visible = False
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabIndex = 6
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(8, 440)
        Me.TextBox5.Size = New System.Drawing.Size(100, 19)
        Me.TextBox5.Visible = False
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.TabIndex = 7
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(110, 440)
        Me.TextBox6.Size = New System.Drawing.Size(100, 19)
        Me.TextBox6.Visible = False
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.TabIndex = 8
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(212, 440)
        Me.TextBox11.Size = New System.Drawing.Size(170, 19)
        Me.TextBox11.Visible = False
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.TabIndex = 9
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "Init.cfg"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 5000
        '
        'Timer3
        '
        Me.Timer3.Interval = 2000
        '
        'Timer4
        '
        Me.Timer4.Interval = 1000
        '
        'Timer5
        '
        Me.Timer5.Interval = 1000
        '
        'Timer6
        '
        Me.Timer6.Interval = 1000
        '
        'Timer7
        '
        Me.Timer7.Interval = 2000
        '
        'Timer8
        '
        Me.Timer8.Interval = 1000
        '
        'Timer9
        '
        Me.Timer9.Interval = 2000
        '
        'Timer10
        '
        Me.Timer10.Interval = 30000
        '
        'Timer11
        '
        Me.Timer11.Interval = 1000
        '
        'Timer12
        '
        Me.Timer12.Interval = 3000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 440)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.TextBox11)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
End Class
