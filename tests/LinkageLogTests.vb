Imports System.Data
Imports MySql.Data.MySqlClient

' MOJAMI's ConnectDB, its answers to web lookups and its exit, against the MariaDB that .ci/run
' starts (Database/mariadb.sh).
Public Class LinkageLogTests

    Private Const Officer As String = "3100000000011"
    Private Const Person As String = "1100000000001"

    Private Shared Function Sql(text As String, ParamArray values() As Object) As DataTable
        Using c As New MySqlConnection(My.MySettings.Default.LinkageConnection)
            c.Open()
            Using cmd As New MySqlCommand(text, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim t As New DataTable()
                t.Load(cmd.ExecuteReader())
                Return t
            End Using
        End Using
    End Function

    ''' <summary>Leaves a lookup as the web page does.</summary>
    Private Shared Sub WebLookup(cardId As String, service As String, Optional action As String = "search")
        ' The office, version, state, user and org values are fixed, and the target is always
        ' Person. The search_ok test checks that user_id u7 and org_id o9 reappear on the answer
        ' row.
        Sql("INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,user_id,org_id) " &
            "VALUES(@p0,@p1,'00023',@p2,'01',@p3,'true','u7','o9')", cardId, Person, service, action)
    End Sub

    ''' <summary>
    ''' The highest id counts as newest. Rows(0) throws if the card has no rows, so call this only
    ''' after a row for that card exists.
    ''' </summary>
    Private Shared Function NewestRow(cardId As String) As DataRow
        Return Sql("SELECT * FROM linkage_log WHERE card_id=@p0 ORDER BY id DESC LIMIT 1", cardId).Rows(0)
    End Function

    ''' <summary>
    ''' Reads the stub answer at registry/&lt;service&gt;/&lt;Person&gt;.json under StubsDir. Trim
    ''' drops surrounding whitespace, such as a final newline, so it compares equal to the logged
    ''' note.
    ''' </summary>
    Private Shared Function Registry(service As String) As String
        Return IO.File.ReadAllText(IO.Path.Combine(StubsDir, "registry", service, Person & ".json")).Trim()
    End Function

    ''' <summary>
    ''' Drives the polling handler directly instead of waiting for the timer, and fails if any
    ''' message box appears during the tick.
    ''' </summary>
    Private Shared Sub Tick(f As MOJAMI)
        Assert.Empty(WithDialogs(Sub() CallHandler(f, "Timer1_Tick")))
    End Sub

    <Fact>
    Public Sub LoginClosesTheOfficersEarlierSearchesAndStartsPolling()
        ' The search is logged before login, so login has to find it and rewrite its action to
        ' close.
        WebLookup(Officer, "001")
        Dim earlier = CInt(NewestRow(Officer)("id"))
        Using f = LoggedInMojami()
            Assert.Equal("close", Sql("SELECT action FROM linkage_log WHERE id=@p0", earlier).Rows(0)(0))
            Assert.True(f.Timer1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TickAnswersEachSupportedServiceWithASearchOkRow()
        Using f = LoggedInMojami()
            ' The service codes the form answers. 005 in the next test is outside this list.
            For Each service In {"001", "002", "007", "008", "009", "013", "017"}
                WebLookup(Officer, service)
                Tick(f)
                Assert.Equal("Connected (Service ID: " & service & ")", f.Label12.Text)
                Dim row = NewestRow(Officer)
                Assert.Equal("search_ok", row("action"))
                Assert.Equal(service, row("service_code"))
                Assert.Equal(Person, row("target_id"))
                Assert.Equal("u7", row("user_id"))
                Assert.Equal("o9", row("org_id"))
                Dim expected = Registry(service)
                ' For 001 the expected note is the 001 JSON joined with the 027 JSON: {"a":1} and
                ' {"b":2} give {"a":1,"b":2}, with one closing brace and one opening brace dropped
                ' and a comma in between.
                If service = "001" Then expected = expected.TrimEnd("}"c) & "," & Registry("027").TrimStart("{"c)
                ' For 009 and 013 every dot is removed from the whole expected JSON, not just from
                ' one field.
                If service = "009" OrElse service = "013" Then expected = expected.Replace(".", "")
                Assert.Equal(expected, row("note"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnsupportedServiceOrFailedRequestIsShownAndNotAnswered()
        Using f = LoggedInMojami()
            WebLookup(Officer, "005")
            Tick(f)
            ' An unsupported service changes only the label. The newest row is still the search,
            ' so no answer row was written.
            Assert.Equal("Connected (Service Not Support)", f.Label12.Text)
            Assert.Equal("search", NewestRow(Officer)("action"))

            WebLookup(Officer, "002")
            ' Points the registry at a temp folder this test never creates, for this tick only.
            WithSetting("AMI_REGISTRY", IO.Path.Combine(IO.Path.GetTempPath(), "renroza-no-registry"), Sub() Tick(f))
            ' The failure shows return code -1 and the CANT_CONNECT status in the label. The
            ' search row is left as it is.
            Assert.Equal("Connected (Service ID: 002) [rc=-1] [st=" & AMI_STATUS.CANT_CONNECT & "]", f.Label12.Text)
            Assert.Equal("search", NewestRow(Officer)("action"))
            ' With the normal registry back, the next tick answers the same unanswered search, so
            ' a failed request is retried rather than dropped.
            Tick(f)
            Assert.Equal("search_ok", NewestRow(Officer)("action"))
        End Using
    End Sub

    <Fact>
    Public Sub RowsThatAreNotThisOfficersNewestSearchAreLeftAlone()
        Using f = LoggedInMojami()
            WebLookup(Officer, "001")
            ' The officer's newest row is now a close, so the earlier search beneath it must not
            ' be answered.
            WebLookup(Officer, "001", "close")
            Dim newest = NewestRow(Officer)("id")
            Tick(f)
            Assert.Equal(newest, NewestRow(Officer)("id"))

            ' A search from a different card must be ignored: neither card gets a new row and the
            ' label stays plain "Connected".
            WebLookup("3999999999999", "001")
            Dim other = NewestRow("3999999999999")("id")
            Tick(f)
            Assert.Equal(newest, NewestRow(Officer)("id"))
            Assert.Equal(other, NewestRow("3999999999999")("id"))
            Assert.Equal("Connected", f.Label12.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingAsksFirstAndYesClosesTheConnection()
        Using f = LoggedInMojami()
            ' Answering No must leave exactly one dialog asked, the form visible and the
            ' connection field still open. The field is read by reflection under its own spelling,
            ' connction.
            Dim asked = WithDialogs(AddressOf f.Close, Function(box) DialogResult.No)
            Assert.Contains("คุณต้องการปิดโปรแกรมใช่หรือไม่?", asked.Single())
            Assert.True(f.Visible)
            Assert.Equal(ConnectionState.Open, CType(FieldOf(f, "connction"), MySqlConnection).State)

            ' Answering Yes hides the form, resets the label and closes the same connection
            ' object.
            WithDialogs(AddressOf f.Close, Function(box) DialogResult.Yes)
            Assert.False(f.Visible)
            Assert.Equal("Not Connected", f.Label12.Text)
            Assert.Equal(ConnectionState.Closed, CType(FieldOf(f, "connction"), MySqlConnection).State)
        End Using
    End Sub

End Class
