' The SCAPI_COM and SCAPI_OPE wrappers against the card-reader stand-in.
Public Class CardReaderTests

    ''' <summary>
    ''' Walks a full session on one reader: list, open, select an applet, read, switch applets,
    ''' verify the PIN, then close.
    ''' </summary>
    <Fact>
    Public Sub WrappersListOpenSelectReadAndVerify()
        Dim readers() As String = Nothing
        Dim err, cardType, state, authorize, tries, auth As Integer
        Assert.Equal(SCAPI_SUCCESS, List_Reader(readers, err))
        Assert.Equal({"Reader 1", "Reader 2"}, readers)
        Assert.Equal(SCAPI_SUCCESS, Open_Reader("Reader 2", cardType, err))
        ' Open_Reader keeps the ATR in m_atr; here it must equal the first line of Reader 2's card
        ' file after dropping that line's first 4 characters.
        Assert.Equal(CardText("Reader 2").Split(vbLf(0))(0).Substring(4), m_atr)

        Assert.Equal(SCAPI_SUCCESS, Select_Applet(MOI_AID, err))
        ' Read_Data fills a caller-sized buffer, so the 13 spaces set how many characters the PID
        ' read at offset 4 can return.
        Dim pid = Space(13)
        Assert.Equal(SCAPI_SUCCESS, Read_Data(cardType, DATA_BLOCK_MOI_1, 4, 13, pid, err))
        Assert.Equal("1100000000001", pid)

        Assert.Equal(SCAPI_SUCCESS, Select_Applet(ADM_AID, err))
        Dim version = Space(5)
        Assert.Equal(SCAPI_SUCCESS, GetInfo_ADM(cardType, version, state, authorize, Space(33), err))
        Assert.Equal(AUTHORIZE_PIN, authorize)
        Assert.Equal(SCAPI_SUCCESS, GetInfo_ACM(cardType, version, auth, err))
        Assert.Equal(AUTH_STATUS_NOT_AUTHENTICATE, auth)
        ' Verify_PIN reports 3 tries left, and only after it does GetInfo_ACM turn from
        ' not-authenticated to authenticated.
        Assert.Equal(SCAPI_SUCCESS, Verify_PIN(cardType, PIN_ID_2, SHARE_DATA_NONE, tries, err))
        Assert.Equal(3, tries)
        Assert.Equal(SCAPI_SUCCESS, GetInfo_ACM(cardType, version, auth, err))
        Assert.Equal(AUTH_STATUS_AUTHENTICATED, auth)
        Assert.Equal(SCAPI_SUCCESS, GetInfo_Template(cardType, version, state, Space(10), err))
        close_reader()
        ' Once close_reader runs, any card call fails with the not-open status rather than a card
        ' error.
        Assert.Equal(SCAPI_FAILED, Select_Applet(MOI_AID, err))
        Assert.Equal(SCAPI_STATUS_READER_NOT_OPEN_YET, err)
    End Sub

    <Fact>
    Public Sub ReaderFaultsComeBackAsScapiStatusCodes()
        Dim err, cardType As Integer
        ' A readers folder holding only an empty "Empty" card file gives no-card-present for that
        ' name, and unknown-reader for "Reader 1" because it is absent from this folder.
        WithSetting("SCAPI_READERS", ReadersFolder("Empty", ""),
            Sub()
                Assert.Equal(SCAPI_FAILED, Open_Reader("Empty", cardType, err))
                Assert.Equal(SCAPI_STATUS_NO_CARD_PRESENT, err)
                Assert.Equal(SCAPI_FAILED, Open_Reader("Reader 1", cardType, err))
                Assert.Equal(SCAPI_STATUS_UNKNOWN_READER, err)
            End Sub)
        ' WithSetting has restored the variable here, so Reader 2 opens again; its card has no
        ' NHSO applet, and Read_Data still fails after that failed select.
        Assert.Equal(SCAPI_SUCCESS, Open_Reader("Reader 2", cardType, err))
        Assert.Equal(SCAPI_FAILED, Select_Applet(NHSO_AID, err))
        Assert.Equal(SCAPI_STATUS_APPLICATION_NOT_EXIST, err)
        Dim data = Space(13)
        Assert.Equal(SCAPI_FAILED, Read_Data(cardType, DATA_BLOCK_MOI_1, 4, 13, data, err))
        close_reader()
    End Sub

End Class
