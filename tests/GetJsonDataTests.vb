Imports System.IO

' GetJsonData's jobs, created from code as nothing in the program opens it, and
' JsonPost, against the card-reader, Linkage Center and server-script stand-ins.
Public Class GetJsonDataTests

    ''' <summary>
    ''' The PID on Reader 2's card; the tests expect it in TextBoxPIDex and as the name of the
    ''' record that the server script keeps.
    ''' </summary>
    Private Const Citizen As String = "1100000000001"

    ''' <summary>
    ''' The server script stores each posted record as received/&lt;pid&gt;.json, which lets tests
    ''' read back exactly what was posted.
    ''' </summary>
    Private Shared Function Received(pid As String) As String
        Return File.ReadAllText(Path.Combine(StubsDir, "serverscript", "received", pid & ".json"))
    End Function

    ''' <summary>A server script on this machine that answers one post with the text given; returns its address.</summary>
    Private Shared Function Answering(text As String) As String
        ' Listens on port 8799, a different port from the shipped server-script address on 8765.
        ' BeginGetContext returns at once, so the caller can post right away.
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8799/")
        listener.Start()
        ' Runs on a pool thread when the single post arrives; it answers and then closes the
        ' listener, so a second post to this address finds nothing listening.
        listener.BeginGetContext(Sub(result)
                                     Dim context = listener.EndGetContext(result)
                                     Dim answer = System.Text.Encoding.ASCII.GetBytes(text)
                                     ' The True argument makes Close send the body before
                                     ' returning; the text is encoded as ASCII.
                                     context.Response.Close(answer, True)
                                     listener.Close()
                                 End Sub, Nothing)
        ' The /serverscript path falls under the listener's root prefix, so a post to it is
        ' served.
        Return "http://127.0.0.1:8799/serverscript"
    End Function

    ''' <summary>
    ''' Reading the card must open no dialog at all; Assert.Empty fails on any box that WithDialogs
    ''' caught.
    ''' </summary>
    Private Shared Sub ReadCitizensCard(f As GetJsonData)
        Assert.Empty(WithDialogs(Sub() CallHandler(f, "Button6_Click", f.Button6, EventArgs.Empty)))
    End Sub

    <Fact>
    Public Sub LoadReadsTheServerScriptAddressAndListsTheReaders()
        ' The address comes from serverscriptfullpath.txt in the run folder, and both combo boxes
        ' list the same two readers.
        Using f = StartGetJsonData()
            Assert.Equal("http://127.0.0.1:8765/serverscript", f.txtServerScript.Text)
            Assert.Equal({"Reader 1", "Reader 2"}, f.ComboBox1.Items.Cast(Of String)())
            Assert.Equal({"Reader 1", "Reader 2"}, f.ComboBox2.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub OfficerLogsInWithCardAndPin()
        Using f = LoggedInGetJsonData()
            Assert.True(f.lblLOGINmsg.Visible)
            ' After login, the T-key is 32 digits or uppercase letters.
            Assert.Matches("^[0-9A-Z]{32}$", f.TextBoxTKey.Text)
            Assert.Contains("Authorize LOGIN Success", f.TextBoxOutput.Text)
        End Using
    End Sub

    ''' <summary>
    ''' One click reads the card, gets the 5090 grant, fetches the person and the relatives, and
    ''' posts the record with spouse, parents and address.
    ''' </summary>
    <Fact>
    Public Sub CitizensCardIsGrantedFetchedAndPostedWithSpouseAndParents()
        Using f = LoggedInGetJsonData()
            ReadCitizensCard(f)
            Assert.Equal(Citizen, f.TextBoxPIDex.Text)
            Assert.Equal("นายสมชาย ใจดี", f.txt2PersFullName.Text)
            Assert.True(f.lbl_ok_status.Visible)
            Assert.Equal("ผ่าน", f.lbl_ok_status.Text)
            ' Timer1 starts on success; calling its tick by hand below shows that it hides the
            ' status label.
            Assert.True(f.Timer1.Enabled)
            Dim kept = Received(Citizen)
            ' These fragments check the kept JSON's nesting: wifeinfo, fatherinfo with
            ' fathermarrinfo, and addrinfo with a numeric houseID.
            Assert.Contains("""wifeinfo"": {""titleCode"": 4", kept)
            Assert.Contains("""firstName"": ""สมหญิง""", kept)
            Assert.Contains("""fatherinfo"": {""titleCode"": 3", kept)
            Assert.Contains("""fathermarrinfo"": {""marriageID""", kept)
            Assert.Contains("""firstName"": ""สมศรี""", kept)
            Assert.Contains("""addrinfo"": {""houseID"": 10010000001", kept)

            CallHandler(f, "Timer1_Tick")
            Assert.False(f.lbl_ok_status.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' With CheckBox1 ticked, the grant goes through the citizen's PIN, and the log names that
    ''' route.
    ''' </summary>
    <Fact>
    Public Sub CitizensPinGrantsAccess()
        Using f = LoggedInGetJsonData()
            f.CheckBox1.Checked = True
            ReadCitizensCard(f)
            Assert.Contains("5090 Authorize Success By People PINCODE", f.TextBoxOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypedPidIsFetchedWithParentsFilledFromThePersonsRecord()
        Using f = LoggedInGetJsonData()
            ' The first box is the PID input box, answered by Typed; Skip(1) asserts that no other
            ' box followed it.
            Assert.Empty(WithDialogs(Sub() CallHandler(f, "TextBoxPIDex_Click", f.TextBoxPIDex, EventArgs.Empty), Typed("1100000000004")).Skip(1))
            Assert.Equal("1100000000004", f.TextBoxPIDex.Text)
            Assert.Equal("ผ่าน", f.lbl_ok_status.Text)
            Dim kept = Received("1100000000004")
            ' For a typed PID, each parent's block has empty title fields, and its firstName is
            ' filled from the person's own father or mother name.
            Assert.Contains("""fatherinfo"": {""titleCode"": """", ""titleDesc"": """", ""titleName"": """", ""titleSex"": """", ""firstName"": ""มานะ""", kept)
            Assert.Contains("""genderDesc"": ""ชาย""", kept)
            Assert.Contains("""motherinfo"": {""titleCode"": """", ""titleDesc"": """", ""titleName"": """", ""titleSex"": """", ""firstName"": ""มานี""", kept)

            ' Reading a card afterwards replaces the typed PID with the card's PID.
            ReadCitizensCard(f)
            Assert.Equal(Citizen, f.TextBoxPIDex.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OneQueryIsShownAndPosted()
        Using f = LoggedInGetJsonData()
            f.TextBoxPIDex.Text = Citizen
            ' Here boxes(0) is not checked; the second and third boxes show the URL-encoded
            ' request and the server's answer.
            Dim boxes = WithDialogs(Sub() CallHandler(f, "Button8_Click", f.Button8, EventArgs.Empty))
            Assert.Contains("ReturnStatus: 00000", f.TextBoxOutput.Text)
            Assert.Contains("""firstName"":""สมชาย""", f.TextBoxOutput.Text)
            ' The data part is escaped with Uri.EscapeDataString, so the expected prefix is
            ' escaped the same way before the comparison.
            Assert.Contains("1..datajson=PersonalID=" & Citizen & "&data=" & Uri.EscapeDataString("{""titleCode"":3"), boxes(1))
            Assert.Contains("2..datajson=msg=บันทึกข้อมูลเรียบร้อย&err=0", boxes(2))
        End Using
    End Sub

    ''' <summary>
    ''' The POP query writes PID, name and address lines into TextBoxOutput.
    ''' </summary>
    <Fact>
    Public Sub PopQueryShowsNameAndAddress()
        Using f = LoggedInGetJsonData()
            f.TextBoxPIDex.Text = Citizen
            CallHandler(f, "Button4_Click", f.Button4, EventArgs.Empty)
            Assert.Contains("PID " & Citizen, f.TextBoxOutput.Text)
            Assert.Contains("ชื่อ-สกุล สมชาย ใจดี", f.TextBoxOutput.Text)
            Assert.Contains("ที่อยู่ 99/1 ซอยสุขใจ ถนนพหลโยธิน ตำบลบางเขน อำเภอเมือง จังหวัดนนทบุรี", f.TextBoxOutput.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Button7 fetches the face image and opens it in FormIMG.
    ''' </summary>
    <Fact>
    Public Sub FaceImageOpensInFormImg()
        Using f = LoggedInGetJsonData()
            f.TextBoxPIDex.Text = Citizen
            CallHandler(f, "Button7_Click", f.Button7, EventArgs.Empty)
            Assert.Contains("ReturnCode: 00000", f.TextBoxOutput.Text)
            ' Single requires exactly one FormIMG to be open, and Using disposes it so later tests
            ' do not find a leftover window.
            Using shown = Application.OpenForms.OfType(Of FormIMG)().Single()
                Assert.Equal(New Drawing.Size(8, 8), shown.PictureBox1.Image.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SampleRecordIsPostedAndTheAddressCanBeChanged()
        ' The setting file is read first so that its shipped text can be written back.
        Dim setting = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "serverscriptfullpath.txt")
        Dim shipped = File.ReadAllText(setting)
        Using f = StartGetJsonData()
            Dim boxes = WithDialogs(Sub() CallHandler(f, "Button9_Click", f.Button9, EventArgs.Empty))
            ' Button9 posts the sample record without a login, and the second box shows the
            ' server's success answer.
            Assert.Contains("2..datajson=msg=บันทึกข้อมูลเรียบร้อย&err=0", boxes(1))
            Try
                WithDialogs(Sub() CallHandler(f, "Button11_Click", f.Button11, EventArgs.Empty), Typed("http://127.0.0.1:8765/other"))
                Assert.Equal("http://127.0.0.1:8765/other", f.txtServerScript.Text)
                Assert.Equal("http://127.0.0.1:8765/other", File.ReadAllText(setting).Trim())
            Finally
                ' Restoring in Finally keeps the 8765 address for later tests, such as the one
                ' that checks the address shown on load.
                File.WriteAllText(setting, shipped)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LogIsWrittenAndOpenedWithNotepad()
        Using f = LoggedInGetJsonData()
            Dim output = f.TextBoxOutput.Text
            CallHandler(f, "OutLog_btn_Click", f.OutLog_btn, EventArgs.Empty)
            ' Writing the log copies TextBoxOutput to c:\AMIlog\AMIlogfile.txt, clears the box and
            ' shows lblLogOpen.
            Assert.Equal(output, File.ReadAllText("c:\AMIlog\AMIlogfile.txt"))
            Assert.Equal("", f.TextBoxOutput.Text)
            Assert.True(f.lblLogOpen.Visible)

            ' Process IDs of notepads already running are noted, so only a process started by the
            ' click counts as shown.
            Dim earlier = Notepads().Select(Function(p) p.Id).ToList()
            CallHandler(f, "lblLogOpen_Click", f.lblLogOpen, EventArgs.Empty)
            Dim shown As Process = Nothing
            ' Polls for up to 10 seconds by default while pumping messages, so the process start
            ' is given time to appear.
            Pump(Function()
                     shown = Notepads().FirstOrDefault(Function(p) Not earlier.Contains(p.Id))
                     Return shown IsNot Nothing
                 End Function)
            Assert.NotNull(shown)
            Assert.Contains("AMIlogfile.txt", CommandLine(shown.Id))
            ' The stand-in ends at once when it can't start or can't read the file; showing it, it stays.
            Assert.False(shown.WaitForExit(5000))
            shown.Kill()
        End Using
    End Sub

    ''' <summary>
    ''' Matches on the command line rather than the process name, so a notepad.exe started through a
    ''' runtime host is found too.
    ''' </summary>
    Private Shared Function Notepads() As IEnumerable(Of Process)
        Return Process.GetProcesses().Where(Function(p) CommandLine(p.Id).Contains("notepad.exe"))
    End Function

    Private Shared Function CommandLine(pid As Integer) As String
        Try
            ' /proc/<pid>/cmdline separates arguments with NUL characters, which become spaces
            ' here. A process that has exited raises an IOException, and then the result is "".
            Return File.ReadAllText("/proc/" & pid & "/cmdline").Replace(vbNullChar, " ")
        Catch ex As IOException
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub JsonHelpersReadTheLinkageCentersText()
        Using f As New GetJsonData()
            ' A Linkage Center payload ends in a NUL character; jsonSearchItem still returns the
            ' numeric value as text, and it returns "" for empty input.
            Dim marriage = "{""malePID"":1100000000001,""femalePID"":1100000000004}" & vbNullChar
            Assert.Equal("1100000000004", f.jsonSearchItem(marriage, "femalePID"))
            Assert.Equal("", f.jsonSearchItem("", "femalePID"))

            ' json2array shows one box listing the parsed pairs, and a value with a space comes
            ' back whole.
            Assert.Contains("femalePID=2", WithDialogs(Sub() f.json2array("{""a"":""1"",""femalePID"":""2""}")).Single())
            Dim pairs = f.json2array("{""a"":""1"",""b"":""x y""}")
            Assert.Equal("x y", pairs("b"))

            Dim person = "{""firstName"":""สมหญิง"",""motherName"":""มานี"",""motherNationalityCode"":99,""motherNationalityDesc"":""ไทย"",""genderCode"":2,""age"":49}" & vbNullChar
            ' With 2, firstName takes motherName's value, the mother fields and age become empty
            ' strings, and genderCode stays as the quoted text "2".
            Assert.Equal("""firstName"":""มานี"",""motherName"":"""",""motherNationalityCode"":"""",""motherNationalityDesc"":"""",""genderCode"":""2"",""age"":""""",
                         f.jsonfillparent(2, person))

            Dim table As DataTable = Nothing
            ' The call is wrapped so that any box it opens is closed; JSON integers arrive as
            ' Long, hence 49L.
            WithDialogs(Sub() table = f.GetDataTableFromJsonString("{""rows"":[{""pid"":1,""age"":52},{""pid"":2,""age"":49}]}"))
            Assert.Equal(2, table.Rows.Count)
            Assert.Equal(49L, table.Rows(1)("age"))
        End Using
    End Sub

    <Fact>
    Public Sub JsonPostIsTrueWhenTheServerAnswersAndFalseWhenNothingDoes()
        Dim record As New Dictionary(Of String, Object) From {{"PersonalID", Citizen}, {"data", New Dictionary(Of String, Object) From {{"firstName", "สมชาย"}}}}
        Assert.True(New JsonPost("http://127.0.0.1:8765/serverscript").postData(record))
        Assert.Contains("สมชาย", Received(Citizen))
        ' Nothing listens on port 1, so the connection fails and postData returns False instead of
        ' throwing.
        Assert.False(New JsonPost("http://127.0.0.1:1/serverscript").postData(record))
    End Sub

    <Fact>
    Public Sub CardBeforeLoginRefusedGrantAndSilentServerAreReported()
        Using f = StartGetJsonData()
            Dim boxes = WithDialogs(Sub() CallHandler(f, "Button6_Click", f.Button6, EventArgs.Empty))
            ' Without a login, the card button shows only the login-first message.
            Assert.Contains("โปรด Login เข้าระบบก่อน..", boxes.Single())
        End Using
        Using f = LoggedInGetJsonData()
            Dim tkey = f.TextBoxTKey.Text
            ' A T-key of 32 Zs makes the 5090 grant fail with status 00003; a single box reports
            ' it and the pass label stays hidden.
            f.TextBoxTKey.Text = New String("Z"c, 32)
            Dim boxes = WithDialogs(Sub() CallHandler(f, "Button6_Click", f.Button6, EventArgs.Empty))
            Assert.Contains("คำขอ รหัส5090 ผิดพลาด รหัส=00003", boxes.Single())
            Assert.False(f.lbl_ok_status.Visible)

            f.TextBoxTKey.Text = tkey
            ' With nothing listening, the post fails: one box appears, the exception text goes to
            ' the log and the label stays hidden.
            f.txtServerScript.Text = "http://127.0.0.1:1/serverscript"
            boxes = WithDialogs(Sub() CallHandler(f, "Button6_Click", f.Button6, EventArgs.Empty))
            Assert.Single(boxes)
            Assert.False(f.lbl_ok_status.Visible)
            Assert.Contains("Try Exception message", f.TextBoxOutput.Text)

            ' A server answer of err=2 shows its msg in the box and marks the result as failed in
            ' red.
            f.txtServerScript.Text = Answering("msg=refused&err=2")
            boxes = WithDialogs(Sub() CallHandler(f, "Button6_Click", f.Button6, EventArgs.Empty))
            Assert.Contains("refused", boxes.Single())
            Assert.Equal("ไม่ผ่าน", f.lbl_ok_status.Text)
            Assert.Equal(Drawing.Color.Red, f.lbl_ok_status.BackColor)
        End Using
    End Sub

End Class
