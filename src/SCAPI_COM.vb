' Wraps the functions of a native smart-card library in VB functions that return the library's
' Short result code and hand back its status through an err_code parameter. List_Reader turns the
' library's packed reader list into an array of names. Open_Reader opens one reader, reads the
' card status and card info in that order, and keeps the trimmed ATR in the shared m_atr. Text
' arguments are passed as preallocated strings that the native calls fill. SCAPI_STATUS1 holds the
' result and status codes and turns a failed result code and status pair into readable text.
Imports System.Runtime.InteropServices


''' <summary>
''' Groups the reader and card calls: the native declarations plus wrappers that enable debug
''' output, stop at the first failing call and copy the native status into err_code.
''' </summary>
Module SCAPI_COM
    'side  public
    Public m_atr As String
    Public m_card_type As Integer
    Public m_share_data As Integer
    Public m_authorize As Integer

    ''' <summary>
    ''' Card type codes, presumably matched against the card_type value that GetCardStatus writes
    ''' back in Open_Reader.
    ''' </summary>
    Public Const CARD_UNKNOWN As Short = 20
    Public Const CARD_JCOP_20 As Short = 21
    Public Const CARD_GXP_PROR3 As Short = 22
    Public Const CARD_ST_DP66_A As Short = 23
    Public Const CARD_ST_DP66_B As Short = 24
    Public Const CARD_JCOP_31_26 As Integer = 26
    Public Const CARD_JCOP_31_27 As Short = 27
    Public Const CARD_KONA26CC As Short = 28
    Public Const CARD_JCOP241R3 As Short = 29
    Public Const CARD_JTOP20IDv2 As Short = 30
    Public Const CARD_JTOP20IDv2L2 As Short = 31
    Public Const CARD_SAM_SRV As Short = 99

    Public Const MOI_AID As String = "A000000054480001"
    Public Const MOI5_AID As String = "A000000054480005"
    Public Const NHSO_AID As String = "A000000054480083"
    Public Const ADM_AID As String = "A000000084060002"

    ''' <summary>
    ''' Buffer and field sizes shared with callers; the wrappers below size their own buffers with
    ''' literal lengths (1000 and 100) instead.
    ''' </summary>
    Public Const BUFSIZE As Short = 5000
    Public Const APPLET_VERSION_SIZE As Short = 5
    Public Const LASER_ID_SIZE As Short = 33
    Public Const AID_BUFSIZE As Short = 33

    ''' <summary>
    ''' Single-bit debug flags, so they can be added or Or-ed together; the wrappers pass DEBUG1 +
    ''' DEBUG2 + DEBUG8, which is 1 + 2 + 128 = 131.
    ''' </summary>
    Public Const DEBUG1 As Short = 1
    Public Const DEBUG2 As Short = 2
    Public Const DEBUG3 As Short = 4
    Public Const DEBUG4 As Short = 8
    Public Const DEBUG5 As Short = 16
    Public Const DEBUG6 As Short = 32
    Public Const DEBUG7 As Short = 64
    Public Const DEBUG8 As Short = 128

    Declare Function LicenseManager Lib "scapi_ope.dll" _
    (ByRef status As Integer) As Short

    Declare Function SetDebugOption Lib "scapi_ope.dll" (ByVal debug_level As Integer) As Short

    ''' <summary>
    ''' List_Reader is a ByVal String, but a VB Declare copies changes back, so the native side can
    ''' write the reader list into the caller's preallocated buffer.
    ''' </summary>
    Declare Function ListReader Lib "scapi_ope.dll" _
     (ByVal List_Reader As String, ByRef status As Integer) As Short

    Declare Function OpenReader Lib "scapi_ope.dll" _
    (ByVal reader_name As String, ByRef status As Integer) As Short

    Declare Function CloseReader Lib "scapi_ope.dll" _
    () As Short

    ''' <summary>
    ''' atrLen goes in as the ATR buffer size and comes back by reference; cardType and status are
    ''' outputs.
    ''' </summary>
    Declare Function GetCardStatus Lib "scapi_ope.dll" _
    (ByVal atr As String, _
    ByRef atrLen As Integer, _
    ByVal timeOut As Integer, _
    ByRef cardType As Integer, ByRef status As Integer) As Short

    ''' <summary>
    ''' aid is the first byte of the AID array, passed by reference so the native function is handed
    ''' the byte buffer; aid_size gives its length.
    ''' </summary>
    Declare Function SelectApplet Lib "scapi_ope.dll" _
    (ByRef aid As Byte, ByVal aid_size As Integer, ByRef status As Integer) As Short

    Declare Function GetCardInfo Lib "scapi_ope.dll" _
    (ByVal card_sn As String, ByVal chip As String, ByVal os As String, ByVal pre_perso As String, ByVal perso As String, ByRef status As Integer) As Short

    'set of function base on SCAPI.H
    Public Function List_Reader(ByRef reader_list() As String, ByRef err_code As Integer) As Short
        ' Returns the native result code; on success reader_list receives every name that could be
        ' parsed, and on failure err_code gets the native status while reader_list is left
        ' unchanged.
        Dim status As Integer = 0
        Dim rc As Short = SCAPI_STATUS1.SCAPI_SUCCESS
        Dim reader As System.Collections.Generic.List(Of String) = New List(Of String)
        'create temp for list reader
        Dim reader_buf As String = New String(" "c, 1000)

        SetDebugOption(DEBUG1 + DEBUG2 + DEBUG8)

        ' Reader enumeration does not depend on an open reader, so this call can run before
        ' Open_Reader.
        rc = ListReader(reader_buf, status)
        If rc <> SCAPI_STATUS1.SCAPI_SUCCESS Then
            err_code = status
            List_Reader = rc
            Exit Function
        End If
        ' Trim strips the unused trailing spaces of the buffer, so the loop ends exactly when the
        ' packed entries are used up.
        reader_buf = reader_buf.Trim()
        ' Each entry is a two-digit decimal length followed by that many name characters; for
        ' example "05ABCDE03XYZ" yields "ABCDE", then leaves "03XYZ", which yields "XYZ" and ends
        ' the loop.
        Do While reader_buf <> ""
            Try
                Dim len_reader As Integer = CInt(reader_buf.Substring(0, 2))
                reader.Add(reader_buf.Substring(2, len_reader))
                reader_buf = reader_buf.Substring(len_reader + 2)
            Catch ex As Exception
                reader_buf = String.Empty
            End Try

        Loop
        reader_list = reader.ToArray
        List_Reader = rc
    End Function

    ''' <summary>
    ''' Sets card_type through GetCardStatus and err_code from the last native call made; each early
    ''' exit returns that call's code without making the later calls.
    ''' </summary>
    Public Function Open_Reader _
            (ByVal reader_name As String, ByRef card_type As Integer,
             ByRef err_code As Integer) As Short

        Dim status As Integer = 0
        Dim rc As Short = SCAPI_STATUS1.SCAPI_SUCCESS
        Dim atr As String

        ' Same debug mask as List_Reader (131), set again so it applies even when Open_Reader is
        ' called without List_Reader.
        SetDebugOption(DEBUG1 + DEBUG2 + DEBUG8)
        rc = OpenReader(reader_name, status)
        If rc <> SCAPI_STATUS1.SCAPI_SUCCESS Then
            err_code = status
            Open_Reader = rc
            Exit Function
        End If

        ' atr_size is both the buffer length handed to GetCardStatus and, being ByRef, the length
        ' the call writes back.
        Dim atr_size As Integer = 100   'atr_size = 100
        atr = Space(atr_size)
        ' Handed to the native call unchanged; its unit is defined by the library.
        Dim time_out As Integer = 200

        ' GetCardStatus runs only after OpenReader has succeeded, so it works on the reader just
        ' opened.
        rc = GetCardStatus(atr, atr_size, time_out, card_type, status)
        If rc <> SCAPI_STATUS1.SCAPI_SUCCESS Then
            err_code = status
            Open_Reader = rc
            Exit Function
        End If         ' Proc ReadCardStatus

        m_atr = Space(atr_size * 2 + 1)
        ' Only the ATR characters are kept; the trailing buffer spaces are removed, so m_atr holds
        ' just the text the call wrote.
        m_atr = Trim(atr)
        ' Each of the five info buffers is filled by GetCardInfo but stays local, so only the
        ' call's result code and status reach the caller.
        Dim card_sn As String = New String(" "c, 1000)
        Dim chip As String = New String(" "c, 1000)
        Dim os As String = New String(" "c, 1000)
        Dim pre_perso As String = New String(" "c, 1000)
        Dim perso As String = New String(" "c, 1000)

        rc = GetCardInfo(card_sn, chip, os, pre_perso, perso, status)
        ' err_code is written on success as well, so callers should judge the outcome by the
        ' returned code, not by err_code.
        err_code = status
        Open_Reader = rc
    End Function  ' Proc Open_Reader

    ''' <summary>
    ''' aid_s is a hex string of two characters per byte, such as MOI_AID, which is 16 characters
    ''' and gives aid_size 8.
    ''' </summary>
    Public Function Select_Applet _
           (ByVal aid_s As String, ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        Dim aid() As Byte
        ' The division is floating point and CInt rounds half to even, so an odd length such as 15
        ' gives 7.5 and then 8.
        Dim aid_size As Integer = CInt(Len(aid_s) / 2)

        ' aid is filled from the hex text by StrToBin and must hold at least one element, because
        ' aid(0) is passed on the next line.
        Call StrToBin(aid_s, aid)
        Select_Applet = SelectApplet(aid(0), aid_size, status)
        err_code = status
    End Function      ' Proc Select_Applet

    ''' <summary>
    ''' The native result code is discarded, so callers get no sign of whether the reader closed.
    ''' </summary>
    Public Sub close_reader()
        Call CloseReader()
    End Sub

End Module

''' <summary>
''' Groups the applet-level calls: applet, template and access info, PIN verification, data reads,
''' match status and PIN derivation, each wrapped so that err_code receives the native status.
''' </summary>
Module SCAPI_OPE

    ''' <summary>
    ''' version and laser_number are filled through the ByVal String copy-back, so the caller must
    ''' preallocate them to the length the library writes.
    ''' </summary>
    Declare Function GetInfoADM Lib "scapi_ope.dll" _
        (ByVal version As String, _
         ByRef state As Integer, _
         ByRef authorize As Integer, _
         ByVal laser_number As String, _
         ByRef status As Integer) As Short

    Declare Function GetInfoACM Lib "scapi_ope.dll" _
         (ByVal version As String, _
          ByRef auth_status As Integer, _
          ByRef status As Integer) As Short

    Declare Function GetInfoTemplate Lib "scapi_ope.dll" _
         (ByVal version As String, _
          ByRef state As Integer, _
          ByVal share_data As String, _
          ByRef status As Integer) As Short

    Declare Function VerifyPIN Lib "scapi_ope.dll" _
         (ByVal pin_id As Integer, _
          ByVal share_data As Integer, _
          ByRef try_remain As Integer, _
          ByRef status As Integer) As Short

    Declare Function ReadData Lib "scapi_ope.dll" _
         (ByVal block_id As Integer, _
          ByVal offset As Integer, _
          ByVal data_size As Integer, _
          ByVal data_buf As String, _
          ByRef status As Integer) As Short


    ''' <summary>
    ''' in_buf and out_buf are both string buffers; out_size comes back by reference with the length
    ''' written, and match_stt carries one of the MATCH_STATUS values.
    ''' </summary>
    Declare Function GetMatchStatus Lib "scapi_ope.dll" _
         (ByVal req_type As Integer, _
          ByVal req_mode As Integer, _
          ByVal in_buf As String, _
          ByVal in_size As Integer, _
          ByVal out_buf As String, _
          ByRef out_size As Integer, _
          ByRef match_stt As Integer, _
          ByRef status As Integer) As Short

    Declare Function SwitchAuthorize Lib "scapi_ope.dll" _
         (ByRef status As Integer) As Short

    Declare Function DerivePIN Lib "scapi_ope.dll" _
         (ByVal pin As String, _
          ByVal pin_len As Integer, _
          ByVal dpin As String, _
          ByRef dpin_len As Integer) As Short

    ''' <summary>
    ''' Passes version and laser_number straight to the native call, so the caller's strings must be
    ''' preallocated; state and authorize are written back by reference.
    ''' </summary>
    Public Function GetInfo_ADM(ByVal card_type As Integer, ByRef version As String, ByRef state As Integer,
                                ByRef authorize As Integer, ByRef laser_number As String,
                                ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        GetInfo_ADM = GetInfoADM(version, state, authorize, laser_number, status)
        err_code = status
    End Function

    ''' <summary>
    ''' version must be preallocated by the caller; auth_status comes back as one of the AUTH_STATUS
    ''' values.
    ''' </summary>
    Public Function GetInfo_ACM(ByVal card_type As Integer, ByRef version As String, ByRef auth_status As Integer,
                                ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        GetInfo_ACM = GetInfoACM(version, auth_status, status)
        err_code = status

    End Function

    ''' <summary>
    ''' share_data is a string buffer here, unlike the Integer share_data that Verify_PIN takes, and
    ''' must be preallocated by the caller like version.
    ''' </summary>
    Public Function GetInfo_Template(ByVal card_type As Integer, ByRef version As String, ByRef state As Integer,
                                     ByRef share_data As String, ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        GetInfo_Template = GetInfoTemplate(version, state, share_data, status)
        err_code = status
    End Function

    Public Function Verify_PIN(ByVal card_type As Integer, ByVal pin_id As Integer, ByVal share_data As Integer, ByRef try_remain As Integer,
                               ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        ' try_remain is set from this local after the call, so it receives the remaining try count
        ' even when verification fails.
        Dim [try] As Integer = 0
        Verify_PIN = VerifyPIN(pin_id, share_data, [try], status)
        try_remain = [try]
        err_code = status
    End Function

    ''' <summary>
    ''' dataBuf receives data_size units starting at offset in the block block_id, so the caller
    ''' must size it to at least data_size first.
    ''' </summary>
    Public Function Read_Data(card_type As Integer, block_id As Integer, offset As Integer, data_size As Integer,
                              ByRef dataBuf As String, ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        Read_Data = ReadData(block_id, offset, data_size, dataBuf, status)
        err_code = status
    End Function

    ''' <summary>
    ''' Applet state values are single bits (4, 8, 128), so a state can be tested with And.
    ''' </summary>
    Public Const APPLET_STATE_ADMINISTRATOR As Short = &H4
    Public Const APPLET_STATE_OPERATIONAL As Short = &H8
    Public Const APPLET_STATE_LOCKED As Short = &H80

    ''' <summary>
    ''' Values expected back in auth_status from GetInfo_ACM.
    ''' </summary>
    Public Const AUTH_STATUS_AUTHENTICATED As Short = 1
    Public Const AUTH_STATUS_NOT_AUTHENTICATE As Short = 0

    ''' <summary>
    ''' PIN identifiers passed as pin_id to Verify_PIN.
    ''' </summary>
    Public Const PIN_ID_1 As Short = 0
    Public Const PIN_ID_2 As Short = 1
    Public Const pin_size As Short = 32


    ''' <summary>
    ''' Values expected back in authorize from GetInfo_ADM, telling whether the second PIN is
    ''' checked by fingerprint or by number, as the NOT_FP and NOT_PIN status texts show.
    ''' </summary>
    Public Const AUTHORIZE_FP As Short = 0
    Public Const AUTHORIZE_PIN As Short = 1
    Public Const VERIFY_PIN_STT_PASS As Short = 1
    Public Const VERIFY_PIN_STT_FAILED As Short = -1

    ''' <summary>
    ''' The two groups reuse 0 and 1, so a block id alone does not show which group it belongs to.
    ''' </summary>
    Public Const DATA_BLOCK_MOI_1 As Short = 0
    Public Const DATA_BLOCK_MOI_2 As Short = 1
    Public Const DATA_BLOCK_MOI_3 As Short = 2
    Public Const DATA_BLOCK_HTH_1 As Short = 0
    Public Const DATA_BLOCK_HTH_2 As Short = 1

    Public Const SHARE_DATA_NONE As Short = &H0
    ''' <summary>
    ''' Declared as Integer because &amp;H8000 is 32768, one more than a Short can hold; &amp;HFFFF
    ''' is 65535 for the same reason.
    ''' </summary>
    Public Const SHARE_DATA_MOI As Integer = &H8000
    Public Const SHARE_DATA_HTH As Short = &H4000
    Public Const SHARE_DATA_NON_MOI As Short = &H1
    Public Const SHARE_DATA_CHANGE_PIN As Integer = &HFFFF

    'GetMatchStutus
    Public Const REQ_TYPE_NORMAL As Short = &H0
    ''' <summary>
    ''' Request type and mode values for the req_type and req_mode parameters of GetMatchStatus.
    ''' </summary>
    Public Const REQ_TYPE_3DES As Short = &H1
    Public Const REQ_TYPE_RSA As Short = &H2

    Public Const REQ_MODE_ENCRYPT As Short = &H0
    Public Const REQ_MODE_DECRYPT As Short = &H1

    Public Const MATCH_STATUS_NOT_MATCH As Short = &H0
    Public Const MATCH_STATUS_MATCH As Short = &H1
    Public Const MATCH_STATUS_MATCHED As Short = &H2
    ''' <summary>
    ''' &amp;H96 is 150.
    ''' </summary>
    Public Const MATCH_STATUS_BLOCK_SIZE As Short = &H96

End Module

'SCAPI Sataus code mapping with define sttring
Module SCAPI_STATUS1
    'Return Values
    Public Const SCAPI_SUCCESS As Short = 0
    ''' <summary>
    ''' Result codes returned by every native call and wrapper; error_msg and error_text choose how
    ''' to read the status by this value.
    ''' </summary>
    Public Const SCAPI_FAILED As Short = -1
    Public Const SCAPI_SCARD_FAILED As Short = -2
    Public Const SCAPI_BIOCARDAPI_FAILED As Short = -3
    Public Const SCAPI_BRC100T_FAILED As Short = -4
    Public Const SAS_FAILED As Short = -5
    Public Const APC_FAILED As Short = -9

    'Status Values

    'SCAPI Status Code Types
    Public Const SCAPI_STATUS_INCORRECT_PIN As Short = 1001
    ''' <summary>
    ''' Status codes that GetSCAPIErrText turns into text when the result code is SCAPI_FAILED.
    ''' </summary>
    Public Const SCAPI_STATUS_PIN_CURRENTLY_BLOCKED As Short = 1002
    Public Const SCAPI_STATUS_NO_PERMIT_FROM_CARD_HOLDER As Short = 1003
    Public Const SCAPI_STATUS_NOT_FP_AUTHORIZE As Short = 1004
    Public Const SCAPI_STATUS_NOT_PIN_AUTHORIZE As Short = 1005

    Public Const SCAPI_STATUS_AUTHENTICATION_FAILED As Short = 1011
    Public Const SCAPI_STATUS_KEY_CURRENTLY_BLOCKED As Short = 1012

    Public Const SCAPI_STATUS_NO_PERMISSION As Short = 1022
    Public Const SCAPI_STATUS_SECURITY_STATUS_NOT_SATISFIED As Short = 1023
    Public Const SCAPI_STATUS_CONDITION_NOT_SATISFIED As Short = 1024

    Public Const SCAPI_STATUS_APPLICATION_NOT_EXIST As Short = 1101
    Public Const SCAPI_STATUS_APPLICATION_INVALIDATED As Short = 1102
    Public Const SCAPI_STATUS_SAME_OR_UNKNOWN_OR_INAPPROPIATE_STATUS As Short = 1103

    Public Const SCAPI_STATUS_FUNCTION_NOT_SUPPORT As Short = 1201
    Public Const SCAPI_STATUS_INPUT_INCORRECT As Short = 1202
    Public Const SCAPI_STATUS_WRONG_OPTION As Short = 1203

    Public Const SCAPI_STATUS_REFERENCE_DATA_INVALID As Short = 1211
    Public Const SCAPI_STATUS_REFERENCE_DATA_NOT_FOUND As Short = 1212

    Public Const SCAPI_STATUS_CARD_LOCKED As Short = 1501

    Public Const SCAPI_STATUS_IDCARD_INTERNAL_ERROR As Short = 1998
    Public Const SCAPI_STATUS_IDCARD_UNKNOWN_ERROR As Short = 1999


    Public Const SCAPI_STATUS_UNKNOWN_READER As Short = 2001
    Public Const SCAPI_STATUS_NO_CARD_PRESENT As Short = 2002
    Public Const SCAPI_STATUS_READER_NOT_OPEN_YET As Short = 2003
    Public Const SCAPI_STATUS_UNKNOWN_CARD_TYPE As Short = 2004

    Public Const SCAPI_STATUS_SYSTEM_CANCELLED As Short = 3001
    Public Const SCAPI_STATUS_COMMUNICATION_ERROR As Short = 3002
    Public Const SCAPI_STATUS_CID_NOT_FOUND As Short = 3011
    Public Const SCAPI_STATUS_ENCODING_ERROR As Short = 3012

    Public Const SCAPI_STATUS_ENCODING_UNKNOWN_ERROR As Short = 3099
    'BioCardAPI Status Code
    Public Const BIOCARDAPI_STATUS_INTERNAL_ERROR As Short = 8001
    Public Const BIOCARDAPI_STATUS_INVALID_DATA As Short = 8002
    Public Const BIOCARDAPI_STATUS_FP_READER_ERROR As Short = 8003
    Public Const BIOCARDAPI_STATUS_FIRMWARE_ERROR As Short = 8004
    Public Const BIOCARDAPI_STATUS_PCSC_ERROR As Short = 8005
    Public Const BIOCARDAPI_STATUS_UNKNOWN_ERROR As Short = 8099
    'Wi-Fingerprint
    Public Const SCAPI_STATUS_NO_LICENSE_MANAGER As Short = 9001
    'SAS Status Code

    Public Const SW_WRONG_ALGORITHM As Short = &H6F02
    Public Const SW_WRONG_RANDOM As Short = &H6F03
    Public Const SW_WRONG_SAM_TYPE As Short = &H6F04
    Public Const SW_SEED_LOCKED As Short = &H6F05
    Public Const SW_SEED_NOT_LOCKED As Short = &H6F06
    Public Const SW_RANDOM_NOT_AVAILABLE As Short = &H6F07
    Public Const SW_NOT_AVAILABLE As Short = &H6F08
    Public Const SW_NOT_SUPPORTED As Short = &H6F09
    Public Const SW_KEY_NOT_AVAILABLE As Short = &H6F0A
    Public Const SW_KEY_INCORRECT As Short = &H6F0B
    Public Const SW_GEN_PKI_KEY_FAILED As Short = &H6F0C
    Public Const SW_SIGN_FAILED As Short = &H6F0D
    Public Const SW_VERIFY_FAILED As Short = &H6F0E
    Public Const SW_NOT_MATCH As Short = &H6F0F
    Public Const SW_LOADFILE_NOT_AVAILABLE As Short = &H6F10
    Public Const SW_INSTALL_NOT_AVAILABLE As Short = &H6F11
    Public Const SW_APP_NOT_AVAILABLE As Short = &H6F12
    Public Const SW_ALGO_NOT_AVAILABLE As Short = &H6F13

    Public Const SW_PIN_NOT_AVAILABLE As Short = &H6F1A
    Public Const SW_CARD_NOT_SUPPORTED As Short = &H6F20
    Public Const SW_NOT_ENABLED As Short = &H6F99

    Public Const SW_SERVICE_NOT_AVAILABLE As Short = &H6AF1
    Public Const SW_SERVICE_NOT_SUPPORTED As Short = &H6AF2
    Public Const SW_SERVICE_NOT_ENABLED As Short = &H6AF3
    Public Const SW_SERVICE_NOT_AUTHENTICATED As Short = &H6AF4

    ''' <summary>
    ''' SAS status codes, also decoded by GetSASErrText.
    ''' </summary>
    Public Const SAS_STATUS_REQUEST_FAILED As Short = &H1001
    Public Const SAS_STATUS_INVALID_MESSAGE As Short = &H1002
    Public Const SAS_STATUS_ALGO_NOT_AVAILABLE As Short = &H1004
    Public Const SAS_STATUS_AUTHEN_FAILED As Short = &H1010

    ''' <summary>
    ''' Only the listed status codes have their own text; any other, such as
    ''' SCAPI_STATUS_CID_NOT_FOUND (3011) or any BIOCARDAPI code, gives "UNKNOWN ERROR".
    ''' </summary>
    Public Function GetSCAPIErrText(ByVal status As Integer) As String
        ' Every branch, the Case Else included, replaces this initial value, so no blank padding
        ' is ever returned.
        Dim ret_msg As String = Space(100)
        Select Case status
            Case SCAPI_STATUS_INCORRECT_PIN
                ret_msg = "PIN INCORRECT"
            Case SCAPI_STATUS_PIN_CURRENTLY_BLOCKED
                ret_msg = "PIN CURRENTLY BLOCKED"
            Case SCAPI_STATUS_NO_PERMIT_FROM_CARD_HOLDER
                ret_msg = "NO PERMISSION FROM CARD HOLDER"
            Case SCAPI_STATUS_NOT_FP_AUTHORIZE
                ret_msg = "CURRENTLY PIN2 AUTHORIZE IS NOT FINGER PRINT"
            Case SCAPI_STATUS_NOT_PIN_AUTHORIZE
                ret_msg = "CURRENTLY PIN2 AUTHORIZE IS NOT NUMBERIC"
            Case SCAPI_STATUS_AUTHENTICATION_FAILED
                ret_msg = "AUTHENTICATE FAILED"
            Case SCAPI_STATUS_KEY_CURRENTLY_BLOCKED
                ret_msg = "KEY CURRENTLY BLOCKED"
            Case SCAPI_STATUS_NO_PERMISSION
                ret_msg = "NO PERMISSION"
            Case SCAPI_STATUS_SECURITY_STATUS_NOT_SATISFIED
                ret_msg = "SECURITY STATUS NOT SATISFIED"
            Case SCAPI_STATUS_CONDITION_NOT_SATISFIED
                ret_msg = "CONDITION NOT SATISFIED"
            Case SCAPI_STATUS_APPLICATION_NOT_EXIST
                ret_msg = "APPLICATION NOT EXIST"
            Case SCAPI_STATUS_APPLICATION_INVALIDATED
                ret_msg = "APPLICATION INVALID"
            Case SCAPI_STATUS_SAME_OR_UNKNOWN_OR_INAPPROPIATE_STATUS
                ret_msg = "INAPPROPIATE STATUS"
            Case SCAPI_STATUS_FUNCTION_NOT_SUPPORT
                ret_msg = "FUNCTION NOT SUPPORT"
            Case SCAPI_STATUS_INPUT_INCORRECT
                ret_msg = "INPUT INCORRECT"
            Case SCAPI_STATUS_WRONG_OPTION
                ret_msg = "WRONG OPTION"
            Case SCAPI_STATUS_REFERENCE_DATA_INVALID
                ret_msg = "REFERENCE DATA INVALID"
            Case SCAPI_STATUS_REFERENCE_DATA_NOT_FOUND
                ret_msg = "REFERENCE DATA NOT FOUND"
            Case SCAPI_STATUS_CARD_LOCKED
                ret_msg = "CARD IS LOCKED"
            Case SCAPI_STATUS_IDCARD_INTERNAL_ERROR
                ret_msg = "IDCARD INTERNAL ERROR"
            Case SCAPI_STATUS_IDCARD_UNKNOWN_ERROR
                ret_msg = "IDCARD UNKNOWN ERROR"
            Case SCAPI_STATUS_UNKNOWN_READER
                ret_msg = "UNKNOWN READER"
            Case SCAPI_STATUS_NO_CARD_PRESENT
                ret_msg = "NO CARD PRESENT"
            Case SCAPI_STATUS_READER_NOT_OPEN_YET
                ret_msg = "READER NOT OPEN"
            Case SCAPI_STATUS_UNKNOWN_CARD_TYPE
                ret_msg = "UNKNOWN CARD TYPE"
            Case SCAPI_STATUS_SYSTEM_CANCELLED
                ret_msg = "SYSTEM CANCELLED"
            Case SCAPI_STATUS_COMMUNICATION_ERROR
                ret_msg = "COMMUNICATION ERROR"
            Case SCAPI_STATUS_NO_LICENSE_MANAGER
                ret_msg = "NO LICENSE MANAGER"
            Case Else
                ret_msg = "UNKNOWN ERROR"
        End Select
        GetSCAPIErrText = ret_msg
    End Function

    ''' <summary>
    ''' SW_ALGO_NOT_AVAILABLE and the SW_SERVICE codes are not listed, so they come back as "UNKNOWN
    ''' ERROR".
    ''' </summary>
    Public Function GetSASErrText(ByVal status As Integer) As String
        Dim ret_msg As String = Space(100)

        Select Case status
            Case SW_WRONG_ALGORITHM
                ret_msg = "WRONG ALGORITHM"
            Case SW_WRONG_RANDOM
                ret_msg = "WRONG RANDOM"
            Case SW_WRONG_SAM_TYPE
                ret_msg = "WRONG SAM TYPE"
            Case SW_SEED_LOCKED
                ret_msg = "SEED LOCKED"
            Case SW_SEED_NOT_LOCKED
                ret_msg = "SEED NOT LOCKED"
            Case SW_RANDOM_NOT_AVAILABLE
                ret_msg = "RANDOM NOT AVAILABLE"
            Case SW_NOT_AVAILABLE
                ret_msg = "NOT AVAILABLE"
            Case SW_NOT_SUPPORTED
                ret_msg = "NOT SUPPORTED"
            Case SW_KEY_NOT_AVAILABLE
                ret_msg = "KEY NOT AVAILABLE"
            Case SW_KEY_INCORRECT
                ret_msg = "KEY INCORRECT"
            Case SW_GEN_PKI_KEY_FAILED
                ret_msg = "GEN PKI KEY FAILED"
            Case SW_SIGN_FAILED
                ret_msg = "PKI SIGN FAILED"
            Case SW_VERIFY_FAILED
                ret_msg = "PKI VERIFY FAILED"
            Case SW_NOT_MATCH
                ret_msg = "NOT MATCH"
            Case SW_LOADFILE_NOT_AVAILABLE
                ret_msg = "LOADFILE NOT AVAILABLE"
            Case SW_INSTALL_NOT_AVAILABLE
                ret_msg = "INSTALL NOT AVAILABLE"
            Case SW_APP_NOT_AVAILABLE
                ret_msg = "APP NOT AVAILABLE"
            Case SW_PIN_NOT_AVAILABLE
                ret_msg = "PIN NOT AVAILABLE"
            Case SW_CARD_NOT_SUPPORTED
                ret_msg = "CARD NOT SUPPORTED"
            Case SW_NOT_ENABLED
                ret_msg = "NOT ENABLED"
            Case SAS_STATUS_REQUEST_FAILED
                ret_msg = "REQUEST FAILED"
            Case SAS_STATUS_INVALID_MESSAGE
                ret_msg = "INVALID MESSAGE"
            Case SAS_STATUS_ALGO_NOT_AVAILABLE
                ret_msg = "ALGORITHM NOT AVAILABLE"
            Case SAS_STATUS_AUTHEN_FAILED
                ret_msg = "USER AUTHENTICATE FAILED"
            Case Else
                ret_msg = "UNKNOWN ERROR"

        End Select
        GetSASErrText = ret_msg
    End Function

    ''' <summary>
    ''' Shows the same text error_text builds, in a modal box that blocks until it is dismissed, so
    ''' it suits interactive use only.
    ''' </summary>
    Public Sub error_msg(ByVal function_name As String, ByVal rc As Short, ByVal status As Integer)
        Select Case rc
            Case SCAPI_FAILED
                ' Only SCAPI_FAILED and SAS_FAILED have their status turned into text; the other
                ' branches print the raw number.
                MsgBox(function_name + " : SCAPI error : " + GetSCAPIErrText(status))

            Case SCAPI_SCARD_FAILED
                ' Hex gives the status without a prefix, so 255 is shown as 0xFF; a negative
                ' Integer status shows its 32-bit two's-complement form.
                MsgBox(function_name + " : SCard error : 0x" + Hex(status))

            Case SCAPI_BIOCARDAPI_FAILED
                MsgBox(function_name + " : BioCardAPI error : " + CStr(status))

            Case SAS_FAILED
                MsgBox(function_name + " : SAS error : " + GetSASErrText(status))

            Case APC_FAILED
                MsgBox(function_name + " : APC error : " + CStr(status))

            ' Covers SCAPI_BRC100T_FAILED, SCAPI_SUCCESS and any unlisted code, printing the
            ' status in decimal.
            Case Else
                MsgBox(function_name + " : error : " + CStr(status))
        End Select

    End Sub

    ''' <summary>
    ''' Formats exactly as error_msg does, so the two Select blocks must be changed together to keep
    ''' the shown message and the returned message alike.
    ''' </summary>
    Public Function error_text(ByVal function_name As String, ByVal rc As Short, ByVal status As Integer) As String
        Dim msg As String = ""
        Select Case rc
            Case SCAPI_FAILED
                msg = function_name + " : SCAPI error : " + GetSCAPIErrText(status)

            Case SCAPI_SCARD_FAILED
                msg = function_name + " : SCard error : 0x" + Hex(status)

            Case SCAPI_BIOCARDAPI_FAILED
                msg = function_name + " : BioCardAPI error : " + CStr(status)

            Case SAS_FAILED
                msg = function_name + " : SAS error : " + GetSASErrText(status)

            Case APC_FAILED
                msg = function_name + " : APC error : " + CStr(status)

            Case Else
                ' Reached for -4, 0 and any other unlisted result code, as in error_msg.
                msg = function_name + " : error : " + CStr(status)
        End Select
        error_text = msg
    End Function

End Module
