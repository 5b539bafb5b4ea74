<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GetJsonData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GetJsonData))
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxPID = New System.Windows.Forms.TextBox()
        Me.TextBoxCID = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TextBoxKEY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBoxPIDex = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBoxOutput = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxTKey = New System.Windows.Forms.TextBox()
        Me.ButtonSend5000 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxOfficeCode5 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxVersionCode2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxServiceCode3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxLKOfficeCode = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblLogOpen = New System.Windows.Forms.Label()
        Me.lbl_ok_status = New System.Windows.Forms.Label()
        Me.TextBoxOutput1 = New System.Windows.Forms.TextBox()
        Me.OutLog_btn = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblLOGINmsg = New System.Windows.Forms.Label()
        Me.txt2PersFullName = New System.Windows.Forms.TextBox()
        Me.txtServerScript = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.GeneralData = New System.Windows.Forms.TabPage()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(180, 12)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(6)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(794, 33)
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 25)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "เครื่องอ่านบัตร"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(988, 8)
        Me.Button1.Margin = New System.Windows.Forms.Padding(6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 44)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "เข้าระบบ"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 63)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 25)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "เลขบัตร ปชช."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 106)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 25)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "CID 16"
        Me.Label3.Visible = False
        '
        'TextBoxPID
        '
        Me.TextBoxPID.Location = New System.Drawing.Point(180, 57)
        Me.TextBoxPID.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxPID.Name = "TextBoxPID"
        Me.TextBoxPID.ReadOnly = True
        Me.TextBoxPID.Size = New System.Drawing.Size(400, 31)
        Me.TextBoxPID.TabIndex = 5
        '
        'TextBoxCID
        '
        Me.TextBoxCID.Location = New System.Drawing.Point(180, 100)
        Me.TextBoxCID.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxCID.Name = "TextBoxCID"
        Me.TextBoxCID.ReadOnly = True
        Me.TextBoxCID.Size = New System.Drawing.Size(400, 31)
        Me.TextBoxCID.TabIndex = 6
        Me.TextBoxCID.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(988, 97)
        Me.Button2.Margin = New System.Windows.Forms.Padding(6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 44)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "[3]ส่ง 9080"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'TextBoxKEY
        '
        Me.TextBoxKEY.Location = New System.Drawing.Point(180, 146)
        Me.TextBoxKEY.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxKEY.Name = "TextBoxKEY"
        Me.TextBoxKEY.ReadOnly = True
        Me.TextBoxKEY.Size = New System.Drawing.Size(794, 31)
        Me.TextBoxKEY.TabIndex = 8
        Me.TextBoxKEY.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 152)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 25)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "X-KEY"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 197)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 25)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "GET MATCH"
        Me.Label5.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(180, 191)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(794, 31)
        Me.TextBox4.TabIndex = 10
        Me.TextBox4.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 242)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(149, 25)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "EnvelopGMXs"
        Me.Label6.Visible = False
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(180, 236)
        Me.TextBox5.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(794, 31)
        Me.TextBox5.TabIndex = 12
        Me.TextBox5.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(988, 233)
        Me.Button3.Margin = New System.Windows.Forms.Padding(6)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(150, 44)
        Me.Button3.TabIndex = 14
        Me.Button3.Text = "[5]ส่ง 9081"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'TextBoxPIDex
        '
        Me.TextBoxPIDex.Location = New System.Drawing.Point(180, 403)
        Me.TextBoxPIDex.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxPIDex.Name = "TextBoxPIDex"
        Me.TextBoxPIDex.Size = New System.Drawing.Size(384, 31)
        Me.TextBoxPIDex.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 408)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 25)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "เลขบัตร ปชช."
        '
        'Button4
        '
        Me.Button4.ForeColor = System.Drawing.Color.Blue
        Me.Button4.Location = New System.Drawing.Point(988, 399)
        Me.Button4.Margin = New System.Windows.Forms.Padding(6)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(150, 44)
        Me.Button4.TabIndex = 17
        Me.Button4.Text = "[10]ส่ง 0101"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'TextBoxOutput
        '
        Me.TextBoxOutput.Location = New System.Drawing.Point(180, 649)
        Me.TextBoxOutput.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxOutput.Multiline = True
        Me.TextBoxOutput.Name = "TextBoxOutput"
        Me.TextBoxOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxOutput.Size = New System.Drawing.Size(794, 150)
        Me.TextBoxOutput.TabIndex = 25
        Me.TextBoxOutput.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 652)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 25)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "OUTPUT"
        Me.Label8.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(988, 146)
        Me.Button5.Margin = New System.Windows.Forms.Padding(6)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(150, 44)
        Me.Button5.TabIndex = 20
        Me.Button5.Text = "[4]PINCODE"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 63)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 25)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "T-KEY"
        Me.Label9.Visible = False
        '
        'TextBoxTKey
        '
        Me.TextBoxTKey.Location = New System.Drawing.Point(180, 57)
        Me.TextBoxTKey.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxTKey.Name = "TextBoxTKey"
        Me.TextBoxTKey.ReadOnly = True
        Me.TextBoxTKey.Size = New System.Drawing.Size(400, 31)
        Me.TextBoxTKey.TabIndex = 22
        '
        'ButtonSend5000
        '
        Me.ButtonSend5000.Location = New System.Drawing.Point(988, 505)
        Me.ButtonSend5000.Margin = New System.Windows.Forms.Padding(6)
        Me.ButtonSend5000.Name = "ButtonSend5000"
        Me.ButtonSend5000.Size = New System.Drawing.Size(150, 44)
        Me.ButtonSend5000.TabIndex = 25
        Me.ButtonSend5000.Text = "[14]ส่ง 5000"
        Me.ButtonSend5000.UseVisualStyleBackColor = True
        Me.ButtonSend5000.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(18, 514)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(179, 25)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "[11]Office Code 5"
        Me.Label11.Visible = False
        '
        'TextBoxOfficeCode5
        '
        Me.TextBoxOfficeCode5.Location = New System.Drawing.Point(180, 509)
        Me.TextBoxOfficeCode5.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxOfficeCode5.Name = "TextBoxOfficeCode5"
        Me.TextBoxOfficeCode5.Size = New System.Drawing.Size(112, 31)
        Me.TextBoxOfficeCode5.TabIndex = 27
        Me.TextBoxOfficeCode5.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(306, 514)
        Me.Label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(184, 25)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "[12]VersionCode2"
        Me.Label12.Visible = False
        '
        'TextBoxVersionCode2
        '
        Me.TextBoxVersionCode2.Location = New System.Drawing.Point(490, 509)
        Me.TextBoxVersionCode2.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxVersionCode2.Name = "TextBoxVersionCode2"
        Me.TextBoxVersionCode2.Size = New System.Drawing.Size(146, 31)
        Me.TextBoxVersionCode2.TabIndex = 29
        Me.TextBoxVersionCode2.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(646, 514)
        Me.Label13.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(189, 25)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "[13]ServiceCode 3"
        Me.Label13.Visible = False
        '
        'TextBoxServiceCode3
        '
        Me.TextBoxServiceCode3.Location = New System.Drawing.Point(848, 509)
        Me.TextBoxServiceCode3.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxServiceCode3.Name = "TextBoxServiceCode3"
        Me.TextBoxServiceCode3.Size = New System.Drawing.Size(126, 31)
        Me.TextBoxServiceCode3.TabIndex = 31
        Me.TextBoxServiceCode3.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Purple
        Me.Label14.Location = New System.Drawing.Point(596, 106)
        Me.Label14.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(249, 25)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "[2]Linkage Office Code 5"
        Me.Label14.Visible = False
        '
        'TextBoxLKOfficeCode
        '
        Me.TextBoxLKOfficeCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBoxLKOfficeCode.Location = New System.Drawing.Point(824, 100)
        Me.TextBoxLKOfficeCode.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxLKOfficeCode.Name = "TextBoxLKOfficeCode"
        Me.TextBoxLKOfficeCode.Size = New System.Drawing.Size(150, 31)
        Me.TextBoxLKOfficeCode.TabIndex = 33
        Me.TextBoxLKOfficeCode.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Green
        Me.Label10.Location = New System.Drawing.Point(16, 349)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(123, 25)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "สิทธิประชาชน"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.ForeColor = System.Drawing.Color.Green
        Me.CheckBox1.Location = New System.Drawing.Point(816, 347)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(6)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(150, 29)
        Me.CheckBox1.TabIndex = 35
        Me.CheckBox1.Text = "[7]PIN ปชช."
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'ComboBox2
        '
        Me.ComboBox2.ForeColor = System.Drawing.Color.Green
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(180, 344)
        Me.ComboBox2.Margin = New System.Windows.Forms.Padding(6)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(620, 33)
        Me.ComboBox2.TabIndex = 36
        '
        'Button6
        '
        Me.Button6.ForeColor = System.Drawing.Color.Green
        Me.Button6.Location = New System.Drawing.Point(988, 340)
        Me.Button6.Margin = New System.Windows.Forms.Padding(6)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(150, 44)
        Me.Button6.TabIndex = 37
        Me.Button6.Text = "อ่านบัตร"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(988, 752)
        Me.Button7.Margin = New System.Windows.Forms.Padding(6)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(150, 125)
        Me.Button7.TabIndex = 38
        Me.Button7.Text = "[15]ส่ง 5000 ภาพหน้า 00023 01 038 "
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(988, 556)
        Me.Button8.Margin = New System.Windows.Forms.Padding(6)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(150, 44)
        Me.Button8.TabIndex = 25
        Me.Button8.Text = "00023|01|001"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.GeneralData)
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1200, 946)
        Me.TabControl1.TabIndex = 39
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblLogOpen)
        Me.TabPage1.Controls.Add(Me.lbl_ok_status)
        Me.TabPage1.Controls.Add(Me.TextBoxOutput1)
        Me.TabPage1.Controls.Add(Me.OutLog_btn)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.lblLOGINmsg)
        Me.TabPage1.Controls.Add(Me.txt2PersFullName)
        Me.TabPage1.Controls.Add(Me.txtServerScript)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Button11)
        Me.TabPage1.Controls.Add(Me.Button9)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.ComboBox1)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ComboBox2)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.TextBoxLKOfficeCode)
        Me.TabPage1.Controls.Add(Me.TextBoxPID)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.TextBoxCID)
        Me.TabPage1.Controls.Add(Me.TextBoxServiceCode3)
        Me.TabPage1.Controls.Add(Me.TextBoxKEY)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.TextBoxVersionCode2)
        Me.TabPage1.Controls.Add(Me.TextBox4)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.TextBoxOfficeCode5)
        Me.TabPage1.Controls.Add(Me.TextBox5)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Button8)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.ButtonSend5000)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.TextBoxPIDex)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.TextBoxOutput)
        Me.TabPage1.Controls.Add(Me.TextBoxTKey)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Location = New System.Drawing.Point(8, 39)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(6)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(6)
        Me.TabPage1.Size = New System.Drawing.Size(1184, 899)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "เชื่อมต่อ"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblLogOpen
        '
        Me.lblLogOpen.AutoSize = True
        Me.lblLogOpen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLogOpen.ForeColor = System.Drawing.Color.Magenta
        Me.lblLogOpen.Location = New System.Drawing.Point(87, 852)
        Me.lblLogOpen.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLogOpen.Name = "lblLogOpen"
        Me.lblLogOpen.Size = New System.Drawing.Size(304, 25)
        Me.lblLogOpen.TabIndex = 50
        Me.lblLogOpen.Text = "เปิดแฟ้ม c:\AMIlog\AMIlogfile.txt"
        Me.lblLogOpen.Visible = False
        '
        'lbl_ok_status
        '
        Me.lbl_ok_status.BackColor = System.Drawing.Color.DarkGreen
        Me.lbl_ok_status.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_ok_status.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lbl_ok_status.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbl_ok_status.ForeColor = System.Drawing.SystemColors.Info
        Me.lbl_ok_status.Location = New System.Drawing.Point(340, 546)
        Me.lbl_ok_status.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lbl_ok_status.Name = "lbl_ok_status"
        Me.lbl_ok_status.Size = New System.Drawing.Size(525, 75)
        Me.lbl_ok_status.TabIndex = 49
        Me.lbl_ok_status.Text = "ผ่าน"
        Me.lbl_ok_status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_ok_status.Visible = False
        '
        'TextBoxOutput1
        '
        Me.TextBoxOutput1.Location = New System.Drawing.Point(180, 802)
        Me.TextBoxOutput1.Margin = New System.Windows.Forms.Padding(6)
        Me.TextBoxOutput1.Multiline = True
        Me.TextBoxOutput1.Name = "TextBoxOutput1"
        Me.TextBoxOutput1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxOutput1.Size = New System.Drawing.Size(794, 92)
        Me.TextBoxOutput1.TabIndex = 48
        Me.TextBoxOutput1.Visible = False
        '
        'OutLog_btn
        '
        Me.OutLog_btn.AutoSize = True
        Me.OutLog_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.OutLog_btn.ForeColor = System.Drawing.Color.DarkRed
        Me.OutLog_btn.Location = New System.Drawing.Point(27, 852)
        Me.OutLog_btn.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.OutLog_btn.Name = "OutLog_btn"
        Me.OutLog_btn.Size = New System.Drawing.Size(48, 25)
        Me.OutLog_btn.TabIndex = 47
        Me.OutLog_btn.Text = "Log"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(23, 152)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(112, 125)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 46
        Me.PictureBox1.TabStop = False
        '
        'lblLOGINmsg
        '
        Me.lblLOGINmsg.AutoSize = True
        Me.lblLOGINmsg.BackColor = System.Drawing.Color.LightCoral
        Me.lblLOGINmsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLOGINmsg.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblLOGINmsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblLOGINmsg.ForeColor = System.Drawing.SystemColors.Info
        Me.lblLOGINmsg.Location = New System.Drawing.Point(340, 183)
        Me.lblLOGINmsg.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLOGINmsg.Name = "lblLOGINmsg"
        Me.lblLOGINmsg.Size = New System.Drawing.Size(525, 75)
        Me.lblLOGINmsg.TabIndex = 45
        Me.lblLOGINmsg.Text = "อยู่ในระบบ พร้อมใช้"
        Me.lblLOGINmsg.Visible = False
        '
        'txt2PersFullName
        '
        Me.txt2PersFullName.Location = New System.Drawing.Point(576, 403)
        Me.txt2PersFullName.Margin = New System.Windows.Forms.Padding(6)
        Me.txt2PersFullName.Name = "txt2PersFullName"
        Me.txt2PersFullName.ReadOnly = True
        Me.txt2PersFullName.Size = New System.Drawing.Size(400, 31)
        Me.txt2PersFullName.TabIndex = 44
        '
        'txtServerScript
        '
        Me.txtServerScript.Location = New System.Drawing.Point(180, 455)
        Me.txtServerScript.Margin = New System.Windows.Forms.Padding(6)
        Me.txtServerScript.Name = "txtServerScript"
        Me.txtServerScript.ReadOnly = True
        Me.txtServerScript.Size = New System.Drawing.Size(794, 31)
        Me.txtServerScript.TabIndex = 41
        Me.txtServerScript.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(18, 461)
        Me.Label15.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(133, 25)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Server script"
        Me.Label15.Visible = False
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(988, 452)
        Me.Button11.Margin = New System.Windows.Forms.Padding(6)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(150, 44)
        Me.Button11.TabIndex = 43
        Me.Button11.Text = "Change"
        Me.Button11.UseVisualStyleBackColor = True
        Me.Button11.Visible = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(988, 612)
        Me.Button9.Margin = New System.Windows.Forms.Padding(6)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(150, 44)
        Me.Button9.TabIndex = 39
        Me.Button9.Text = "SENDTO DB"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'GeneralData
        '
        Me.GeneralData.Location = New System.Drawing.Point(8, 39)
        Me.GeneralData.Margin = New System.Windows.Forms.Padding(6)
        Me.GeneralData.Name = "GeneralData"
        Me.GeneralData.Padding = New System.Windows.Forms.Padding(6)
        Me.GeneralData.Size = New System.Drawing.Size(1184, 899)
        Me.GeneralData.TabIndex = 1
        Me.GeneralData.Text = "ข้อมูลทั่วไป"
        Me.GeneralData.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'GetJsonData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1203, 952)
        Me.Controls.Add(Me.TabControl1)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GetJsonData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "โปรแกรมอ่านบัตร v1.7"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBoxPID As TextBox
    Friend WithEvents TextBoxCID As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents TextBoxKEY As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Button3 As Button
    Friend WithEvents TextBoxPIDex As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents TextBoxOutput As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents TextBoxTKey As TextBox
    Friend WithEvents ButtonSend5000 As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBoxOfficeCode5 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TextBoxVersionCode2 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TextBoxServiceCode3 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents TextBoxLKOfficeCode As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents GeneralData As TabPage
    Friend WithEvents Button9 As Button
    Friend WithEvents txtServerScript As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Button11 As Button
    Friend WithEvents txt2PersFullName As TextBox
    Friend WithEvents lblLOGINmsg As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents OutLog_btn As Label
    Friend WithEvents TextBoxOutput1 As TextBox
    Friend WithEvents lbl_ok_status As Label
    Friend WithEvents lblLogOpen As Label
    Friend WithEvents Timer1 As Timer
End Class
