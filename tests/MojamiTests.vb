' MOJAMI's jobs through its own handlers, against the card-reader and Linkage Center stand-ins.
Public Class MojamiTests

    <Fact>
    Public Sub StartReadsTheOfficersCardAndGetsAnXKey()
        Using f = StartMojami()
            ' After start the first reader is selected, the officer's name is shown, and msgBox
            ' ends with a 32-character X-KEY of digits and capital letters. Only then is Button3
            ' (login) enabled.
            Assert.Equal("Reader 1", f.ComboBox1.Text)
            Assert.Equal("นายสมหมาย รักงาน", f.lbOfficerName.Text.Trim())
            Assert.Matches("X-KEY : [0-9A-Z]{32}$", f.msgBox.Text)
            Assert.True(f.Button3.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutReadersTheStatusBoxShowsAndTheWindowCloses()
        ' Declared outside the lambdas so the form can still be checked after the dialog closes
        ' it.
        Dim f As MOJAMI = Nothing
        ' ReadersFolder with no arguments gives a reader list with no readers. The first dialog
        ' must name UNKNOWN READER, and answering Yes must leave the window closed.
        Dim boxes = WithSetting("SCAPI_READERS", ReadersFolder(),
            Function() WithDialogs(Sub()
                                       f = New MOJAMI()
                                       f.Show()
                                   End Sub, Function(box) DialogResult.Yes))
        Assert.Contains("UNKNOWN READER", boxes(0))
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Public Sub ReaderWithoutACardIsReportedAndNoXKeyAsked()
        ' A reader whose card text is empty stands for a reader with no card inserted.
        WithSetting("SCAPI_READERS", ReadersFolder("Reader 1", ""),
            Sub()
                Using f As New MOJAMI()
                    f.Show()
                    ' Waits until the form has written something to msgBox, since the card read
                    ' reports after Show returns.
                    Pump(Function() f.msgBox.Text.Length > 0)
                    ' The line must end with the NO_CARD_PRESENT code after "] ". No X-KEY is
                    ' requested, so login stays disabled.
                    Assert.EndsWith("] " & SCAPI_STATUS1.SCAPI_STATUS_NO_CARD_PRESENT, f.msgBox.Text)
                    Assert.DoesNotContain("Read Card Successed", f.msgBox.Text)
                    Assert.False(f.Button3.Enabled)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub LoginGetsATKeyAndConnects()
        Using f = LoggedInMojami()
            Assert.Contains("Authorize LOGIN Success", f.msgBox.Text)
            ' A successful login leaves a 32-character T-KEY and swaps Button3 out for Button6.
            Assert.Matches("^[0-9A-Z]{32}$", f.TKEY.Text)
            Assert.Equal("Connected", f.Label12.Text)
            Assert.False(f.Button3.Visible)
            Assert.True(f.Button6.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPinIsLoggedWithTheTriesLeft()
        ' Changes the typed PIN to a wrong one and replaces the A011 field with A099 in a copy of
        ' Reader 1's card, then serves it under a new reader name.
        Dim card = CardText("Reader 1").Replace("TYPED=1234", "TYPED=9999").Replace("A011", "A099")
        WithSetting("SCAPI_READERS", ReadersFolder("Reader 9", card),
            Sub()
                Using f = StartMojami()
                    ' A wrong PIN must raise no dialog. It is only logged, with the number of
                    ' tries left.
                    Assert.Empty(WithDialogs(AddressOf f.Button3.PerformClick))
                    Assert.Contains("PIN Incorrect try = 2", f.msgBox.Text)
                    Assert.DoesNotContain("Authorize LOGIN Success", f.msgBox.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub EnvelopeFromAnOlderXKeyIsRefused()
        Using f = StartMojami()
            ' Queues this envelope with the stub before login. The form must refuse it with
            ' rs=00002 and must not log in.
            Ami("9080" & "3100000000011" & "AD0000000000A011" & "00887")
            f.Button3.PerformClick()
            Assert.Contains("[rs=00002]", f.msgBox.Text)
            Assert.DoesNotContain("Authorize LOGIN Success", f.msgBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableRegistryGivesAnAmiStatus()
        WithSetting("AMI_REGISTRY", IO.Path.Combine(IO.Path.GetTempPath(), "renroza-no-registry"),
            Sub()
                Using f = StartMojami()
                    ' Without a reachable registry, start reports rc=-1 and CANT_CONNECT, and
                    ' login stays disabled.
                    Assert.Contains("[rc=-1] [st=" & AMI_STATUS.CANT_CONNECT & "]", f.msgBox.Text)
                    Assert.False(f.Button3.Enabled)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub FetchByPidShowsThePersonAndPrintsTheRecord()
        Using f = LoggedInMojami()
            f.txtSearchPID.Text = "1100000000001"
            ' Calls the fetch handler directly. It fills name, age and address, which keeps a
            ' trailing space, and writes the raw JSON, including rcodeDesc, to msgBox.
            CallHandler(f, "Button2_Click", f.Button2, EventArgs.Empty)
            Assert.Equal("นายสมชาย ใจดี", f.lbFullName.Text)
            Assert.Equal("52 ปี", f.lbAge.Text)
            Assert.Equal("99/1 ซอยสุขใจ ถนนพหลโยธิน ตำบลบางเขน อำเภอเมือง จังหวัดนนทบุรี ", f.lbAddress.Text)
            Assert.Contains("""rcodeDesc"":""ท้องถิ่นเทศบาลนนทบุรี""", f.msgBox.Text)

            ' Printing must show exactly one dialog, the report. Ids in it are grouped by dashes,
            ' so 1100000000001 appears as 1-1000-00000-00-1.
            Dim report = WithDialogs(Sub() CallHandler(f, "Button4_Click", f.Button4, EventArgs.Empty)).Single()
            Assert.Contains("peopleId: 1-1000-00000-00-1", report)
            Assert.Contains("Name: นายสมชาย ใจดี", report)
            Assert.Contains("birthDay: 7 เมษายน 2509", report)
            Assert.Contains("fatherPersonalID: 1-1000-00000-00-2", report)
            Assert.Contains("houseID: 1001-000000-1", report)
            Assert.Contains("getByOfficer: นายสมหมาย รักงาน", report)
        End Using
    End Sub

    <Fact>
    Public Sub CommasColonsAndNullDatesStayInTheirFields()
        ' Builds a registry whose 027 answer puts a comma and colon into the road, and whose 001
        ' answer has a null dateOfMoveIn.
        Dim registry = RegistryWith("027/1100000000001.json", "ถนนพหลโยธิน", "ถนนพหลโยธิน, กม. 5: ขาเข้า",
                                    "001/1100000000001.json", """dateOfMoveIn"":25600116", """dateOfMoveIn"":null")
        WithSetting("AMI_REGISTRY", registry,
            Sub()
                Using f = LoggedInMojami()
                    f.txtSearchPID.Text = "1100000000001"
                    Assert.Empty(WithDialogs(Sub() CallHandler(f, "Button2_Click", f.Button2, EventArgs.Empty)))
                    Assert.Equal("52 ปี", f.lbAge.Text)
                    ' The comma and colon must stay inside the road part of the address, and the
                    ' null date must neither raise a dialog nor change the age.
                    Assert.Equal("99/1 ซอยสุขใจ ถนนพหลโยธิน, กม. 5: ขาเข้า ตำบลบางเขน อำเภอเมือง จังหวัดนนทบุรี ", f.lbAddress.Text)
                End Using
            End Sub)
    End Sub

End Class
