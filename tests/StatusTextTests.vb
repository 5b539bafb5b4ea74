' The status texts the forms show for SCAPI and Linkage Center codes.
Public Class StatusTextTests

    <Fact>
    Public Sub ScapiCodeGivesItsTextAndOtherCodesFallBackToAmi()
        ' Each status class decodes only its own codes. An AMI code passed to SCAPI_STATUS, or 0
        ' passed to AMI_STATUS, gives "Unknow Status", spelled as the code spells it.
        Dim scapi As New SCAPI_STATUS()
        Dim ami As New AMI_STATUS()
        Assert.Equal("PIN INCORRECT", scapi.GetStatus(SCAPI_STATUS1.SCAPI_STATUS_INCORRECT_PIN))
        Assert.Equal("Unknow Status", scapi.GetStatus(AMI_STATUS.CANT_CONNECT))
        Assert.Equal("CAN'T CONNECT", ami.GetStatus(AMI_STATUS.CANT_CONNECT))
        Assert.Equal("Unknow Status", ami.GetStatus(0))
    End Sub

    <Fact>
    Public Sub ErrorTextPicksTheDecoderFromTheReturnCode()
        ' The second argument chooses the decoder. SCard codes print as eight hex digits, so -1
        ' becomes 0xFFFFFFFF. BioCardAPI codes print as plain decimal, and SCAPI_SUCCESS gives an
        ' untagged "error : 7".
        Assert.Equal("f : SCAPI error : NO CARD PRESENT", SCAPI_STATUS1.error_text("f", SCAPI_STATUS1.SCAPI_FAILED, 2002))
        Assert.Equal("f : SCard error : 0xFFFFFFFF", SCAPI_STATUS1.error_text("f", SCAPI_STATUS1.SCAPI_SCARD_FAILED, -1))
        Assert.Equal("f : SAS error : USER AUTHENTICATE FAILED", SCAPI_STATUS1.error_text("f", SCAPI_STATUS1.SAS_FAILED, &H1010))
        Assert.Equal("f : BioCardAPI error : 8001", SCAPI_STATUS1.error_text("f", SCAPI_STATUS1.SCAPI_BIOCARDAPI_FAILED, 8001))
        Assert.Equal("f : error : 7", SCAPI_STATUS1.error_text("f", SCAPI_STATUS1.SCAPI_SUCCESS, 7))
    End Sub

    <Fact>
    Public Sub UnlistedCodesGiveUnknownError()
        ' A code with no SAS text entry falls back to UNKNOWN ERROR.
        Assert.Equal("UNKNOWN ERROR", SCAPI_STATUS1.GetSASErrText(SCAPI_STATUS1.SW_SERVICE_NOT_AVAILABLE))
    End Sub

End Class
