<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MOJAMI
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MOJAMI))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbFullName = New System.Windows.Forms.Label()
        Me.msgBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbOfficerName = New System.Windows.Forms.Label()
        Me.txtSearchPID = New System.Windows.Forms.TextBox()
        Me.TKEY = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbGender = New System.Windows.Forms.Label()
        Me.lbBirthday = New System.Windows.Forms.Label()
        Me.lbAge = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbAddress = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.lbNation = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(98, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "เครื่องอ่านบัตร"
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.LightSeaGreen
        Me.ComboBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ComboBox1.ForeColor = System.Drawing.Color.Black
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(173, 71)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(188, 23)
        Me.ComboBox1.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button1.Location = New System.Drawing.Point(6, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(47, 19)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "อ่านบัตร"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(80, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "ดึงข้อมูล ปปช. เลข"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button2.Location = New System.Drawing.Point(10, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(43, 18)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "ดึงข้อมูล"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MistyRose
        Me.Label3.Location = New System.Drawing.Point(5, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "ชื่อ - สกุล"
        Me.Label3.Visible = False
        '
        'lbFullName
        '
        Me.lbFullName.AutoSize = True
        Me.lbFullName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbFullName.ForeColor = System.Drawing.Color.White
        Me.lbFullName.Location = New System.Drawing.Point(9, 21)
        Me.lbFullName.Name = "lbFullName"
        Me.lbFullName.Size = New System.Drawing.Size(55, 16)
        Me.lbFullName.TabIndex = 9
        Me.lbFullName.Text = "Label4"
        Me.lbFullName.Visible = False
        '
        'msgBox
        '
        Me.msgBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.msgBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.msgBox.Location = New System.Drawing.Point(6, 18)
        Me.msgBox.Multiline = True
        Me.msgBox.Name = "msgBox"
        Me.msgBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.msgBox.Size = New System.Drawing.Size(33, 15)
        Me.msgBox.TabIndex = 20
        Me.msgBox.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(108, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 15)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "ผู้เรียกข้อมูล"
        '
        'lbOfficerName
        '
        Me.lbOfficerName.AutoSize = True
        Me.lbOfficerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbOfficerName.ForeColor = System.Drawing.Color.Black
        Me.lbOfficerName.Location = New System.Drawing.Point(175, 98)
        Me.lbOfficerName.Name = "lbOfficerName"
        Me.lbOfficerName.Size = New System.Drawing.Size(11, 15)
        Me.lbOfficerName.TabIndex = 22
        Me.lbOfficerName.Text = "-"
        '
        'txtSearchPID
        '
        Me.txtSearchPID.BackColor = System.Drawing.Color.LightSeaGreen
        Me.txtSearchPID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSearchPID.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.txtSearchPID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtSearchPID.ForeColor = System.Drawing.Color.Black
        Me.txtSearchPID.Location = New System.Drawing.Point(173, 118)
        Me.txtSearchPID.Name = "txtSearchPID"
        Me.txtSearchPID.Size = New System.Drawing.Size(187, 14)
        Me.txtSearchPID.TabIndex = 24
        '
        'TKEY
        '
        Me.TKEY.AutoSize = True
        Me.TKEY.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.TKEY.ForeColor = System.Drawing.Color.MediumTurquoise
        Me.TKEY.Location = New System.Drawing.Point(3, 339)
        Me.TKEY.Name = "TKEY"
        Me.TKEY.Size = New System.Drawing.Size(25, 9)
        Me.TKEY.TabIndex = 25
        Me.TKEY.Text = "TKEY"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button4.Location = New System.Drawing.Point(11, 16)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(33, 21)
        Me.Button4.TabIndex = 26
        Me.Button4.Text = "ส่งออก"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.MistyRose
        Me.Label4.Location = New System.Drawing.Point(9, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 16)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "เพศ"
        Me.Label4.Visible = False
        '
        'lbGender
        '
        Me.lbGender.AutoSize = True
        Me.lbGender.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbGender.ForeColor = System.Drawing.Color.White
        Me.lbGender.Location = New System.Drawing.Point(9, 21)
        Me.lbGender.Name = "lbGender"
        Me.lbGender.Size = New System.Drawing.Size(55, 16)
        Me.lbGender.TabIndex = 28
        Me.lbGender.Text = "Label6"
        Me.lbGender.Visible = False
        '
        'lbBirthday
        '
        Me.lbBirthday.AutoSize = True
        Me.lbBirthday.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbBirthday.ForeColor = System.Drawing.Color.MistyRose
        Me.lbBirthday.Location = New System.Drawing.Point(19, 18)
        Me.lbBirthday.Name = "lbBirthday"
        Me.lbBirthday.Size = New System.Drawing.Size(25, 16)
        Me.lbBirthday.TabIndex = 29
        Me.lbBirthday.Text = "อายุ"
        Me.lbBirthday.Visible = False
        '
        'lbAge
        '
        Me.lbAge.AutoSize = True
        Me.lbAge.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbAge.ForeColor = System.Drawing.Color.White
        Me.lbAge.Location = New System.Drawing.Point(6, 21)
        Me.lbAge.Name = "lbAge"
        Me.lbAge.Size = New System.Drawing.Size(55, 16)
        Me.lbAge.TabIndex = 30
        Me.lbAge.Text = "Label6"
        Me.lbAge.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.MistyRose
        Me.Label6.Location = New System.Drawing.Point(13, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 16)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "ที่อยู่"
        Me.Label6.Visible = False
        '
        'lbAddress
        '
        Me.lbAddress.AutoSize = True
        Me.lbAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbAddress.ForeColor = System.Drawing.Color.White
        Me.lbAddress.Location = New System.Drawing.Point(5, 17)
        Me.lbAddress.Name = "lbAddress"
        Me.lbAddress.Size = New System.Drawing.Size(55, 16)
        Me.lbAddress.TabIndex = 32
        Me.lbAddress.Text = "Label6"
        Me.lbAddress.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.MistyRose
        Me.Label7.Location = New System.Drawing.Point(10, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 16)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "สัญชาติ"
        Me.Label7.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label8.Location = New System.Drawing.Point(394, 351)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 7)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "TorroRo V1.1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.DarkRed
        Me.Label9.Location = New System.Drawing.Point(117, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(288, 20)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "โปรแกรมเรียกข้อมูลจากฐานข้อมูลการทะเบียน"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.DarkRed
        Me.Label10.Location = New System.Drawing.Point(119, 31)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(172, 18)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "กองพัฒนาสังคมและสวัสดิการ"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.DarkRed
        Me.Label11.Location = New System.Drawing.Point(103, 259)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(259, 15)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "บริการข้อมูลทะเบียนราษฐ์ผ่านระบบ Linkage Center"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 347)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(67, 13)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "Not Connect"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Firebrick
        Me.Label13.Location = New System.Drawing.Point(66, 279)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(335, 20)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "กรุณาคลิกที่รูปกากบาท และถอดบัตรสมาร์ทการ์ด"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Firebrick
        Me.Label14.Location = New System.Drawing.Point(173, 301)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(106, 20)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "เพื่อเข้าสู่ระบบ"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label15.Location = New System.Drawing.Point(174, 188)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(116, 20)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "เชื่อมต่อสำเร็จ.."
        Me.Label15.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.BackColor = System.Drawing.Color.ForestGreen
        Me.PictureBox2.Image = My.Resources.Resources.Key_icon
        Me.PictureBox2.Location = New System.Drawing.Point(143, 179)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 34)
        Me.PictureBox2.TabIndex = 46
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.MediumSeaGreen
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button6.Image = My.Resources.Resources.abort_146072_960_720
        Me.Button6.Location = New System.Drawing.Point(206, 322)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(35, 34)
        Me.Button6.TabIndex = 41
        Me.Button6.UseVisualStyleBackColor = False
        Me.Button6.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.MediumAquamarine
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button3.Image = My.Resources.Resources.hand_with_house_key_icon_27
        Me.Button3.Location = New System.Drawing.Point(153, 142)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(139, 113)
        Me.Button3.TabIndex = 23
        Me.Button3.Text = "Connect && Verify PIN"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'lbNation
        '
        Me.lbNation.AutoSize = True
        Me.lbNation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbNation.ForeColor = System.Drawing.Color.White
        Me.lbNation.Location = New System.Drawing.Point(7, 20)
        Me.lbNation.Name = "lbNation"
        Me.lbNation.Size = New System.Drawing.Size(55, 16)
        Me.lbNation.TabIndex = 34
        Me.lbNation.Text = "Label8"
        Me.lbNation.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Image = My.Resources.Resources.logo_login
        Me.PictureBox1.Location = New System.Drawing.Point(2, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(94, 108)
        Me.PictureBox1.TabIndex = 36
        Me.PictureBox1.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.MediumTurquoise
        Me.Label16.Location = New System.Drawing.Point(4, 324)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(30, 9)
        Me.Label16.TabIndex = 47
        Me.Label16.Text = "user_id"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.MediumTurquoise
        Me.Label17.Location = New System.Drawing.Point(4, 310)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(26, 9)
        Me.Label17.TabIndex = 48
        Me.Label17.Text = "org_id"
        '
        'MOJAMI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(446, 363)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lbNation)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lbAddress)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lbAge)
        Me.Controls.Add(Me.lbBirthday)
        Me.Controls.Add(Me.lbGender)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TKEY)
        Me.Controls.Add(Me.txtSearchPID)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.lbOfficerName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.msgBox)
        Me.Controls.Add(Me.lbFullName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MOJAMI"
        Me.Text = "TorroRo Linkage Center"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents lbFullName As Label
    Friend WithEvents msgBox As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lbOfficerName As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents txtSearchPID As TextBox
    Friend WithEvents TKEY As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents lbGender As Label
    Friend WithEvents lbBirthday As Label
    Friend WithEvents lbAge As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lbAddress As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Label15 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents lbNation As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
End Class
