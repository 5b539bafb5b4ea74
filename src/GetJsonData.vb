Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
<ComVisible(True)>
Public Class GetJsonData
    ''' <summary>
    ''' Receives the raw reader list from SCAPI_COM.ListReader in GetJsonData_Load, where it is
    ''' consumed piece by piece while being parsed. Nothing else reads it afterwards.
    ''' </summary>
    Dim list_Reader As String
    ''' <summary>
    ''' Shared status out-parameter for the SCAPI calls. Before many calls it is reset to -99 and
    ''' returnCode to 99, so a value written to the log comes from the call just made rather than
    ''' from an earlier step.
    ''' </summary>
    Dim status As Integer = -99
    ''' <summary>
    ''' Shared return value of the SCAPI and AMI calls; 0 is treated as success throughout the form,
    ''' any other value as failure.
    ''' </summary>
    Dim returnCode As Integer = 99
    ''' <summary>
    ''' Turn numeric codes into message text. ButtonSend5000Click, Send5000AMI and Button7_Click ask
    ''' scapi_stt first and fall back to ami_stt when its text starts with "Unknow Status".
    ''' </summary>
    Dim scapi_stt As New SCAPI_STATUS
    Dim ami_stt As New AMI_STATUS
    ''' <summary>
    ''' Counts lookups started from Button6_Click or TextBoxPIDex_Click. Once it passes 20, the
    ''' current log is moved into TextBoxOutput1, TextBoxOutput is cleared and the counter restarts
    ''' at 0.
    ''' </summary>
    Dim numlogrec As Integer = 0
    ''' <summary>
    ''' PID typed through TextBoxPIDex_Click. When non-empty, grantAccessLKbyCARD shows it in
    ''' TextBoxPIDex instead of the PID read from the card, so Button8Click looks up the typed
    ''' person. Button6_Click clears it so a card lookup uses the card again.
    ''' </summary>
    Dim inputPID As String = ""
    ''' <summary>
    ''' Parsed 9080 reply kept after login. grantAccessLKbyCARD hex-encodes its XKey32 as GetRMAC
    ''' input, so it stays Nothing, and that step ends in the Catch, until a 9080 reply has been
    ''' parsed in this session.
    ''' </summary>
    Private rc9080 As SCAPI.Recive9080
    ''' <summary>
    ''' Parsed 9081 reply from Button3Click. Its TKey32 is copied to TextBoxTKey, which is placed in
    ''' every later 5000 and 5090 request.
    ''' </summary>
    Private rc9081 As SCAPI.Recive9081
    ''' <summary>
    ''' Fills both reader combo boxes at startup. It loads the server-script URL from
    ''' serverscriptfullpath.txt and asks SCAPI_COM.ListReader for the attached card readers. If no
    ''' reader list can be obtained, it reports the codes and closes the form.
    ''' </summary>
    Private Sub GetJsonData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Height = 535
        ' The path is relative, so the file is looked up in the process working directory. If it
        ' is missing, ReadAllText throws and the rest of the load is skipped.
        txtServerScript.Text = My.Computer.FileSystem.ReadAllText("serverscriptfullpath.txt")
        ' The native call writes into a string that already has room: 1000 spaces. Trim later
        ' strips the unused padding before parsing.
        list_Reader = Space(1000)
        returnCode = SCAPI_COM.ListReader(list_Reader, status)
        Dim le As Integer
        If returnCode = 0 Then
            list_Reader = list_Reader.Trim
            ' Each entry is a two-digit length followed by that many characters of reader name.
            ' For "05ABCDE03XYZ", the first pass reads 5 and takes "ABCDE", leaving "03XYZ". The
            ' second takes "XYZ" and leaves "", which ends the loop. A leftover single character
            ' also ends it, and a non-numeric prefix makes Integer.Parse throw.
            Do While list_Reader.Length > 1
                le = Integer.Parse(list_Reader.Substring(0, 2))
                ' Both combo boxes get the same list: ComboBox1 selects the reader for the login
                ' in Button1_Click, ComboBox2 the reader for the per-person lookups.
                ComboBox1.Items.Add(list_Reader.Substring(2, le))
                ComboBox2.Items.Add(list_Reader.Substring(2, le))
                ' Drops the two length digits and the name just read, so the next pass starts at
                ' the next length prefix.
                list_Reader = list_Reader.Substring(le + 2)
            Loop
        Else
            ' Shows both the return code and the status code with their text from scapi_stt, so
            ' the user can tell a reader problem from a driver problem.
            MessageBox.Show("Return Code = [" & returnCode & " ] " & scapi_stt.GetStatus(returnCode) & Environment.NewLine &
                            "Status Code = [ " & status & " ] " & scapi_stt.GetStatus(status), Me.Text & " ตรวจสอบเครื่องอ่านบัตร")
            Me.Close()
        End If
        ' A reader is preselected only when exactly one was found; with several, the user has to
        ' choose one in each box before logging in.
        If ComboBox1.Items.Count = 1 Then
            ComboBox1.SelectedIndex = 0
            ComboBox2.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Runs the login chain from the login reader. It reads the holder's PID from the MOI_AID
    ''' applet and the card CID from the ADM_AID applet, then calls Button2Click. That sends 9080,
    ''' then Button5Click checks the PIN and builds the envelope, and Button3Click sends 9081. Each
    ''' stage calls the next only when it succeeds, and final success is shown through lblLOGINmsg.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Clears results and key boxes from any earlier login, so a failed attempt cannot leave an
        ' old PID, CID, key or name on screen that later steps would reuse.
        lblLOGINmsg.Visible = False
        OutLog_btn.Enabled = True
        lblLogOpen.Visible = False
        ' Stops a pending status-label tick, because the label is hidden here anyway and a new
        ' result will restart the timer.
        Timer1.Stop()
        lbl_ok_status.Visible = False
        TextBoxOutput.Text = ""
        TextBoxOutput1.Text = ""
        TextBoxTKey.Text = ""
        TextBoxPID.Text = ""
        TextBoxPIDex.Text = ""
        txt2PersFullName.Text = ""
        returnCode = 99
        status = -99
        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-1. Try card reader **********"
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try card reader pass.."
            ' Login uses the reader chosen in ComboBox1; the lookups later use ComboBox2.
            returnCode = SCAPI_COM.OpenReader(ComboBox1.Text, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-2. SCAPI.OpenReader **********"
            If returnCode = 0 Then ' successful case
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.OpenReader returnCode=[" & returnCode.ToString & "] [status=" & status.ToString & "]"
                returnCode = 99
                status = -99
                Dim atr As String = Space(100)
                Dim atr_size As Integer = 0
                Dim time_out As Integer = 100
                Dim card_type As Integer = -999
                ' The result is only written to the log; the flow continues whatever GetCardStatus
                ' returns.
                returnCode = SCAPI_COM.GetCardStatus(atr, atr_size, time_out, card_type, status) 'Get ATR of the card from the last Answer To Reset
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-3. SCAPI.GetCardStatus **********"
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Get Card Status returnCode=[" & returnCode.ToString & "] [status=" & status.ToString & "] [ART=" & atr.Trim & "]"
                returnCode = 99
                status = -99
                ' New Byte(64) creates 65 bytes (upper bound 64). Str2Bin fills it from MOI_AID
                ' and sets aidLen to the number of bytes used, and only those are meant for
                ' SelectApplet.
                Dim aid As Byte() = New Byte(64) {}
                Dim aidLen As Integer
                Dim u As Utilities = New Utilities
                u.Str2Bin(MOI_AID, aid, aidLen)
                ' Only this first applet selection is checked. If it fails, the Else branch below
                ' asks for an authorised ID card and the login stops.
                returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-4. SCAPI.electApplet **********"
                If returnCode = 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SelectApplet returnCode=[" & returnCode.ToString & "] "
                    returnCode = 99
                    status = -99
                    Dim data_offset As Integer = 0
                    Dim buffer_length As Integer = 4
                    Dim pData As String
                    Dim data_size As Integer = 13
                    pData = Space(15)
                    ' Reads the holder's PID from the selected applet into pData. The untrimmed
                    ' 15-character buffer goes to TextBoxPID, and Button2Click trims it when it
                    ' builds the request.
                    returnCode = SCAPI_OPE.ReadData(data_offset, buffer_length, data_size, pData, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-5. ReadData **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "ReadData returnCode=[" & returnCode.ToString & "] "
                    TextBoxPID.Text = pData
                    ' Switches to the ADM_AID applet before GetCardInfo. The result of this
                    ' selection is logged but not checked.
                    u.Str2Bin(ADM_AID, aid, aidLen)
                    returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-6. SelectApplet **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SelectApplet.. returnCode=[" & returnCode.ToString & "] "
                    Dim pCid As String = Space(16)
                    Dim pHn As String = Space(20)
                    Dim pLoffice As String = Space(20)
                    Dim pPerso As String = Space(20)
                    Dim pPreperso As String = Space(20)
                    ' GetCardInfo fills fixed-width space buffers; only pCid is used afterwards.
                    returnCode = SCAPI_COM.GetCardInfo(pCid, pLoffice, pHn, pPreperso, pPerso, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button1_Click-7. GetCardInfo **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "GetCardInfo.. returnCode=[" & returnCode.ToString & "] "
                    TextBoxCID.Text = pCid
                    ' The office code is exactly five characters; Button2Click sends it only when
                    ' its trimmed length is 5 and otherwise pads with five spaces.
                    TextBoxLKOfficeCode.Text = "00157"
                    ' Continues the chain in-line rather than waiting for a Button2 click, so one
                    ' Button1 press performs the whole login.
                    Button2Click()
                Else
                    MessageBox.Show("โปรดใส่บัตรประจำตัวประชาชนที่ได้รับอนุญาตในเครื่องอ่านบัตร->" & returnCode, "Button1_Click")
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SelectApplet returnCode=[" & returnCode.ToString & "] " & "Application required personal card in Card-Reader"
                End If
            Else
                MessageBox.Show("โปรดใส่บัตรประจำตัวประชาชนในเครื่องอ่านบัตร->" & returnCode, "Button1_Click")
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.OpenReader Application required personal card in Card-Reader"
            End If
        Catch ex As Exception
            ' sender is Button1 here, and its caption becomes the message box title.
            Dim btn As Button = CType(sender, Button)
            MessageBox.Show(ex.Message, btn.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try card reader Exception message [" & ex.Message & "]"
        End Try

    End Sub
    ''' <summary>
    ''' Lets the 9080 step be re-run by hand using whatever PID, CID and office code are currently
    ''' in the text boxes.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call Button2Click()
    End Sub
    ''' <summary>
    ''' Sends request 9080 (PID, CID and office code) to the AMI server and stores the parsed reply
    ''' in rc9080. On status "00000" it puts XKey32 into TextBoxKEY and continues with Button5Click.
    ''' Any other outcome is logged or shown, and the chain stops there.
    ''' </summary>
    Public Sub Button2Click()
        Dim reply_size, reply_alloc_size As Integer
        Dim timeout As Integer = 1000
        returnCode = 99
        status = -99
        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button2Click-1. Try **********"
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try pass.."
            Dim byteData As String
            If TextBoxLKOfficeCode.Text.Trim.Length = 5 Then
                ' The request is a plain concatenation: code, PID, CID, office code. With PID
                ' "1234567890123", CID "AB12" and office "00157", byteData is
                ' "90801234567890123AB1200157". The trimmed widths of the fields determine where
                ' the server splits them.
                byteData = $"{"9080"}{TextBoxPID.Text.Trim}{TextBoxCID.Text.Trim}{TextBoxLKOfficeCode.Text.Trim}"
            Else
                byteData = $"{"9080"}{TextBoxPID.Text.Trim}{TextBoxCID.Text.Trim}{"     "}"
            End If
            reply_size = 0
            ' A 64 KB unmanaged buffer receives the reply. AMI_REQUEST is told its capacity
            ' through reply_alloc_size and reports the bytes used through reply_size.
            reply_alloc_size = 65536
            Dim reply9080 As IntPtr = Marshal.AllocHGlobal(reply_alloc_size)
            returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply9080, reply_alloc_size, reply_size, timeout, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button2Click-2. AMI_REQUEST **********"
            ' The unmanaged buffer is freed on this failure path and, after copying, on the
            ' success path.
            If returnCode <> 0 Then
                Marshal.FreeHGlobal(reply9080)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST Not work...[returnCode=" & returnCode.ToString & "] [status=" & status.ToString & "] server may Not open"
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST.. returnCode=[" & returnCode.ToString & "] "
                ' A VB array bound of reply_size gives reply_size + 1 elements. Copy fills the
                ' first reply_size, so the parser gets the reply plus one trailing zero byte.
                Dim output(reply_size) As Byte
                Marshal.Copy(reply9080, output, 0, reply_size)
                Marshal.FreeHGlobal(reply9080)
                rc9080 = New SCAPI.Recive9080(output)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button2Click-3. SCAPI.Recive9080 **********"
                ' The server status is compared as the five-character string "00000"; anything
                ' else, including a blank field, counts as a failure.
                If rc9080.ReturnStatus5 <> "00000" Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "[rc9080.ReturnStatus5=" & rc9080.ReturnStatus5 & "]"
                    MessageBox.Show("คำขอ รหัส9080 Server ข้อมูลบัตรประจำตัวประชาชน ผิดพลาด รหัส " & rc9080.ReturnStatus5 & " โปรดตรวจสอบ..", "Button2Click")
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "[rc9080.XKey32=" & rc9080.XKey32 & "]"
                    ' TextBoxKEY carries this key to Button5Click and grantAccessLKbyPIN, which
                    ' convert it with Bin2Str, and to Button3Click and Button4_Click, which send
                    ' it as text.
                    TextBoxKEY.Text = rc9080.XKey32
                    Call Button5Click()
                End If
            End If
        Catch ex As Exception
            ' Any error whose message is the one String.Substring raises for an out-of-range index
            ' or length is reported as a card that cannot log in. Every other exception shows its
            ' own message.
            If ex.Message.IndexOf("Index and length must refer to a location within the string") = -1 Then
                MessageBox.Show(ex.Message, "Button2Click Try Exception")
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Exception message [" & ex.Message & "]"
            Else
                MessageBox.Show("บัตรนี้ไม่สามารถใช้เพื่อเข้าระบบได้ โปรดตรวจสอบยัตร", "Button2Click Try Exception")
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Exception message [บัตรนี้ไม่สามารถใช้เพื่อเข้าระบบได้ โปรดตรวจสอบยัตร]"
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Lets the PIN and envelope step be re-run by hand once TextBoxKEY holds a key.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Call Button5Click()
    End Sub
    ''' <summary>
    ''' Verifies the card PIN and turns the 9080 key into an envelope for request 9081. It selects
    ''' the ADM_AID applet and checks that GetInfoADM reports PIN support, then calls VerifyPIN.
    ''' GetMatchStatus then runs over the converted TextBoxKEY, and EnvelopeGMSx in mode 1 wraps the
    ''' resulting crypto subject. The envelope lands in TextBox5 and the chain continues with
    ''' Button3Click; each failed step stops the chain with a message.
    ''' </summary>
    Public Sub Button5Click()
        Dim aid As Byte() = New Byte(64) {}
        Dim aidLen As Integer
        Dim u As Utilities = New Utilities

        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-1. Try **********"
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Pass.."
            u.Str2Bin(ADM_AID, aid, aidLen)
            ' The applet selection result is logged but not checked; GetInfoADM below decides
            ' whether to go on.
            returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-2. SCAPI.SelectApplet **********"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.SelectApplet [returnCode=" & returnCode.ToString & "]"
            Dim mode As String
            Dim info As String
            Dim authorize As Integer
            Dim mode_buffe As Integer = 0
            mode = Space(5)
            info = Space(33)
            authorize = 0
            returnCode = 99
            status = -99
            returnCode = SCAPI_OPE.GetInfoADM(mode, mode_buffe, authorize, info, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-3. GetInfoADM **********"
            ' An authorize value of 0 means the card offers no PIN function, and the login stops
            ' here.
            If authorize = 0 Then
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.GetInfoADM - Cannot PIN Function"
                MessageBox.Show("Cannot PIN Function..", "Button5Click")
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.GetInfoADM [authorize=" & authorize.ToString & "]"
                Dim ptry_remain As Integer
                returnCode = 99
                status = -99
                ' ptry_remain is filled by VerifyPIN and shown on failure, so the user sees the
                ' number of PIN attempts left.
                returnCode = SCAPI_OPE.VerifyPIN(1, 0, ptry_remain, status)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-4. VerifyPIN **********"
                If returnCode <> 0 Then
                    ' Both branches show the same message; they differ only in whether the status
                    ' code goes into the log.
                    If status = SCAPI_STATUS_INCORRECT_PIN Then
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "VerifyPIN [returnCode=" & returnCode.ToString & "] PIN Incorrect [try_remain=" & ptry_remain.ToString & "]"
                        MessageBox.Show("PIN Incorrect Try = " & ptry_remain.ToString, "Button5Click")
                    Else
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "VerifyPIN [returnCode=" & returnCode.ToString & "] [status=" & status.ToString & "] PIN Incorrect [try_remain=" & ptry_remain.ToString & "]"
                        MessageBox.Show("PIN Incorrect Try = " & ptry_remain.ToString, "Button5Click")
                    End If
                Else
                    Dim mode_GetMatchStatus As Integer = 0
                    Dim sizeId_GetMatchStatus As Integer = 1
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-5. VerifyPIN **********"
                    ' TextBoxKEY is filled only by a successful Button2Click, so running this step
                    ' before 9080 stops here.
                    If TextBoxKEY.Text.Length = 0 Then
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Receive 9080 xKey Not work"
                        MessageBox.Show("Receive 9080 xKey Not work", "Button5Click")
                    Else
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Receive 9080 [TextBoxKEY.Text=" & TextBoxKEY.Text & "]"
                        ' Bin2Str converts the 32-character key and its result length becomes
                        ' sizeOfSubject for GetMatchStatus.
                        Dim str_GetMatchStatus As String = u.Bin2Str(TextBoxKEY.Text, 32)
                        Dim sizeOfSubject As Integer = str_GetMatchStatus.Length
                        Dim cryptoSubject As String = Space(64)
                        Dim cryptoSubjectBufferLen As Integer = 64
                        Dim matchStatus As Integer = 0
                        returnCode = 99
                        status = -99
                        ' GetMatchStatus writes up to 64 characters into cryptoSubject and sets
                        ' matchStatus. Only a zero return code together with MATCH_STATUS_MATCH
                        ' lets the envelope step run.
                        returnCode = SCAPI_OPE.GetMatchStatus(sizeId_GetMatchStatus, mode_GetMatchStatus, str_GetMatchStatus, sizeOfSubject, cryptoSubject, cryptoSubjectBufferLen, matchStatus, status)
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-6. GetMatchStatus **********"
                        If returnCode <> 0 Then
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Get Match Status Error [returnCode=" & returnCode.ToString & "] [Status=" & status.ToString & "]"
                            MessageBox.Show("Get Match Status Error " & status.ToString, "Button5Click")
                        Else
                            If matchStatus <> MATCH_STATUS_MATCH Then
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Match Status Not match " & matchStatus.ToString
                                MessageBox.Show("Match Status Not match " & matchStatus.ToString, "Button5Click")
                            Else
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Match Status match [cryto=" & cryptoSubject & "]"
                                TextBox4.Text = cryptoSubject
                                Dim cryptoSubjectX As String
                                Dim bufferlen_VerifyPIN As Integer = 255
                                cryptoSubjectX = Space(255)
                                returnCode = 99
                                status = -99
                                ' Mode 1 is used for the PIN-verified envelope here and in
                                ' grantAccessLKbyPIN; grantAccessLKbyCARD uses mode 0 for its RMAC
                                ' envelope.
                                returnCode = SCAPI.EnvelopeGMSx(1, cryptoSubject, cryptoSubjectBufferLen, cryptoSubjectX, bufferlen_VerifyPIN, status)
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button5Click-7. nvelopeGMSx **********"
                                If returnCode <> 0 Then
                                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Envelop Not work"
                                    MessageBox.Show("Envelop Not work", "Button5Click")
                                Else
                                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Envelop work [envelop=" & cryptoSubjectX & "]"
                                    TextBox5.Text = cryptoSubjectX
                                    ' TextBox5 now holds the envelope, which Button3Click reads
                                    ' back and trims to build request 9081.
                                    Call Button3Click()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Exception message [" & ex.Message & "]"
        End Try
    End Sub
    ''' <summary>
    ''' Lets request 9081 be resent by hand with the current text-box contents.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call Button3Click()
    End Sub
    ''' <summary>
    ''' Sends request 9081 (PID, CID, 9080 key and the envelope from TextBox5) and parses the reply
    ''' into rc9081. TKey32 from the reply is stored in TextBoxTKey for all later 5000 and 5090
    ''' requests. Status "00000" marks the login complete by showing lblLOGINmsg.
    ''' </summary>
    Public Sub Button3Click()
        Dim reqdata1_size, reply_alloc_size As Integer
        Dim timeout As Integer = 1000
        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button3Click-1. Try **********"
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try pass.."
            ' The envelope is length-prefixed with its trimmed character count and a colon. For
            ' envelope "ABCDEF" the tail of byteData is "…6:ABCDEF", after the code, PID, CID and
            ' key.
            Dim byteData As String = $"{"9081"}{TextBoxPID.Text.Trim}{TextBoxCID.Text.Trim}{TextBoxKEY.Text.Trim}{TextBox5.Text.Trim.Length.ToString}:{TextBox5.Text.Trim}"
            reqdata1_size = 0
            reply_alloc_size = 65536
            Dim reply9081 As IntPtr = Marshal.AllocHGlobal(reply_alloc_size)
            returnCode = 99
            status = -99
            returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply9081, reply_alloc_size, reqdata1_size, timeout, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button3Click-2. AMI_REQUEST **********"
            If returnCode <> 0 Then
                Marshal.FreeHGlobal(reply9081)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST 9081 Server not responce [returnCode=" & returnCode.ToString & "] [status=" & status.ToString & "]"
                MessageBox.Show("คำขอ รหัส9081 Server ข้อมูลบัตรประจำตัวประชาชน ไม่ตอบสนอง (สถานะ " & status.ToString & ") โปรดตรวจสอบ..", "Button3Click")
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST 9081 Server responce [status=" & status.ToString & "]"
                ' As in Button2Click, the array has one more element than the reply, and that last
                ' zero byte is passed to the parser.
                Dim output(reqdata1_size) As Byte
                Marshal.Copy(reply9081, output, 0, reqdata1_size)
                Marshal.FreeHGlobal(reply9081)
                rc9081 = New SCAPI.Recive9081(output)
                ' TKey32 is copied before the status check, so TextBoxTKey is overwritten even
                ' when the server reports a failure.
                TextBoxTKey.Text = rc9081.TKey32
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button3Click-3. Recive9081 **********"
                If rc9081.ReturnStatus5 <> "00000" Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Recive9081 [rc9081.ReturnStatus5=" & rc9081.ReturnStatus5 & "]"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "&&&&&&&&&& Authorize LOGIN Fail! &&&&&&&&&&"
                    MessageBox.Show("คำขอ รหัส9081 Server ข้อมูลบัตรประจำตัวประชาชน ผิดพลาด (รหัส " & rc9081.ReturnStatus5 & ") โปรดตรวจสอบ..", "Button3Click")
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "&&&&&&&&&& Authorize LOGIN Success &&&&&&&&&&"
                    ' lblLOGINmsg's visibility serves as the logged-in flag that Button6_Click and
                    ' TextBoxPIDex_Click check before any lookup.
                    lblLOGINmsg.Visible = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Exception message [" & ex.Message & "]"
        End Try

    End Sub
    ''' <summary>
    ''' Sends a structure-based request 0101 built from TextBoxPIDex, TextBoxPID, TextBoxCID and
    ''' TextBoxKEY. On a zero return code it prints the PID, name and address fields of the ReplyPOP
    ''' structure into the log.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Try
            Dim reqdata1001 As SCAPI.GetPOP
            reqdata1001 = Nothing
            Dim reply1001 As SCAPI.ReplyPOP
            reply1001 = Nothing
            Dim reqdata1001_size As Integer
            ' Reply size and reply capacity both come from Marshal.SizeOf of the reply structure,
            ' so AMI_REQUEST fills the structure in place rather than an unmanaged buffer.
            Dim reply1001_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(reply1001)
            Dim reply_alloc_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(reply1001)
            ' Fields are set as byte arrays in the system ANSI code page (Encoding.Default).
            reqdata1001.Reqno = System.Text.Encoding.Default.GetBytes("0101")
            reqdata1001.ReqId = System.Text.Encoding.Default.GetBytes(New String(" ", 9))
            reqdata1001.ReqPw = System.Text.Encoding.Default.GetBytes(New String(" ", 4))
            Dim txt_ReqKey As String = TextBoxPIDex.Text.Trim
            ' ReqKey is space-padded to 48 characters, so "12345" becomes those five digits plus
            ' 43 spaces. A value longer than 48 makes the String constructor get a negative count
            ' and throw, which the Catch reports.
            txt_ReqKey = txt_ReqKey & New String(" ", 48 - txt_ReqKey.Length)
            reqdata1001.ReqKey = System.Text.Encoding.Default.GetBytes(txt_ReqKey)
            reqdata1001.ReplyCode = System.Text.Encoding.Default.GetBytes("0")
            reqdata1001.ReqLevel = System.Text.Encoding.Default.GetBytes("1")
            ' ActiveField is 61 characters of "1".
            Dim fld As String = New String("1", 61)
            reqdata1001.ActiveField = System.Text.Encoding.Default.GetBytes(fld)
            reqdata1001.ReqPID = System.Text.Encoding.Default.GetBytes(TextBoxPID.Text.Trim)
            reqdata1001.ReqCID = System.Text.Encoding.Default.GetBytes(TextBoxCID.Text.Trim)
            reqdata1001.ReqXXX = System.Text.Encoding.Default.GetBytes(TextBoxKEY.Text.Trim)
            reqdata1001_size = System.Runtime.InteropServices.Marshal.SizeOf(reqdata1001)
            Dim timeout_0 As Integer = 50
            returnCode = 99
            Dim status_0 As Integer = -99
            returnCode = SCAPI.AMI_REQUEST("", reqdata1001, reqdata1001_size, reply1001, reply_alloc_size, reply1001_size, timeout_0, status_0)
            If returnCode <> 0 Then
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
                TextBoxOutput.Text = TextBoxOutput.Text & "[returnCode=" & returnCode.ToString & "] [status=" & status_0.ToString & "]"
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & Environment.NewLine
                TextBoxOutput.Text = TextBoxOutput.Text & "PID " & System.Text.Encoding.Default.GetString(reply1001.PID).Trim
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
                TextBoxOutput.Text = TextBoxOutput.Text & "ชื่อ-สกุล " & System.Text.Encoding.Default.GetString(reply1001.FNAME).Trim & " " & System.Text.Encoding.Default.GetString(reply1001.LNAME).Trim
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
                ' Each "#" in the address becomes a space, then each pair of spaces becomes one.
                ' "a#b" gives "a b", and "a##b" gives "a  b" and then "a b". Replace makes a
                ' single pass, so a run of three spaces still leaves two.
                TextBoxOutput.Text = TextBoxOutput.Text & "ที่อยู่ " & System.Text.Encoding.Default.GetString(reply1001.HDesc).Trim.Replace("#", " ").Replace("  ", " ")
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            End If
        Catch ex As Exception
            Dim btn As Button = CType(sender, Button)
            MessageBox.Show(ex.Message, btn.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    ''' <summary>
    ''' Sends request 5000 with the office, version and service codes typed into the form for the
    ''' PID in TextBoxPIDex.
    ''' </summary>
    Private Sub ButtonSend5000_Click(sender As Object, e As EventArgs) Handles ButtonSend5000.Click
        ButtonSend5000Click(TextBoxOfficeCode5.Text.Trim, TextBoxVersionCode2.Text.Trim, TextBoxServiceCode3.Text.Trim, TextBoxPIDex.Text.Trim)
    End Sub
    ''' <summary>
    ''' Sends request 5000 (TKey plus office, version, service and PID) and prints the parsed
    ''' Recive5000 fields and the status text. It then posts the returned DataJSON to the server
    ''' script and shows the posted data and the reply in message boxes. Any exception ends in a
    ''' single message box.
    ''' </summary>
    Public Sub ButtonSend5000Click(OfficeCode As String, VersionCode As String, ServiceCode As String, PID As String)
        Dim recv As Integer
        Dim reply_alloc_size As Integer
        Try
            returnCode = 99
            ' This local status hides the form's status field, so the shared field is left
            ' untouched by this request.
            Dim status As Integer = -99
            recv = 0
            reply_alloc_size = 65536
            Dim reply5000 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(reply_alloc_size) 'Allocates a block of memory from a process's global heap.
            ' The request concatenates code, TKey, office, version, service and PID; for example
            ' "5000" & key & "00023" & "01" & "001" & PID.
            Dim byteData As String = $"{"5000"}{TextBoxTKey.Text.Trim}{OfficeCode}{VersionCode}{ServiceCode}{PID}"
            Dim timeout As Integer = 30
            ' The return code is not checked before the reply is copied. recv starts at 0, so if
            ' the call leaves it unset the copy is empty and Recive5000 gets a single zero byte.
            returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply5000, reply_alloc_size, recv, timeout, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & Environment.NewLine
            Dim output(recv) As Byte
            Marshal.Copy(reply5000, output, 0, recv)
            Marshal.FreeHGlobal(reply5000)
            Dim rc5000 As New SCAPI.Recive5000(output)
            TextBoxOutput.Text = TextBoxOutput.Text & "******************************" & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Action: " + rc5000.ReActioCode4
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Office: " & OfficeCode
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Version: " & VersionCode
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Service: " & ServiceCode
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "PID: " & PID
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "ReturnCode: " & returnCode.ToString & System.Environment.NewLine & "Status: "
            Dim rstatus As String = ""
            rstatus = scapi_stt.GetStatus(status)
            ' A scapi_stt text starting with "Unknow Status" means the code is not one of its own,
            ' and ami_stt is asked instead. A text shorter than that prefix makes Substring throw,
            ' which ends in the Catch.
            If rstatus.Substring(0, "Unknow Status".Length) = "Unknow Status" Then
                rstatus = ami_stt.GetStatus(status)
            End If
            TextBoxOutput.Text = TextBoxOutput.Text & rstatus
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "ReturnStatus: " + rc5000.ReturnStatus5
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Data JSON: " & Environment.NewLine & rc5000.DataJSON & ">"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & " "
            ' The PersonalID field is taken from TextBoxPIDex, not from the PID argument. DataJSON
            ' is URI-escaped so that "&" and "=" inside the JSON do not split the form fields.
            Dim postData As String = "PersonalID=" & TextBoxPIDex.Text.Trim & "&data=" & Uri.EscapeDataString(rc5000.DataJSON)
            MessageBox.Show("1..datajson=" & postData, "ButtonSend5000Click")
            Dim responseFromServer As String = PostToServerScript(postData)
            MessageBox.Show("2..datajson=" & responseFromServer, "ButtonSend5000Click")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ButtonSend5000Click")
        End Try
    End Sub

    ''' <summary>
    ''' Same 5000 request as ButtonSend5000Click but without posting. It writes a one-line summary
    ''' to the log and returns the DataJSON text, or "" when the reply carries no data or an
    ''' exception occurs. Button8Click calls it once per lookup and tests the length of the result.
    ''' </summary>
    Public Function Send5000AMI(OfficeCode As String, VersionCode As String, ServiceCode As String, PID As String)
        Dim recv As Integer
        Dim reply_alloc_size As Integer
        Try
            returnCode = 99
            Dim status As Integer = -99
            recv = 0
            reply_alloc_size = 65536
            Dim reply5000 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(reply_alloc_size) 'Allocates a block of memory from a process's global heap.
            Dim byteData As String = $"{"5000"}{TextBoxTKey.Text.Trim}{OfficeCode}{VersionCode}{ServiceCode}{PID}"
            Dim timeout As Integer = 30
            returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply5000, reply_alloc_size, recv, timeout, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            Dim output(recv) As Byte
            Marshal.Copy(reply5000, output, 0, recv)
            Marshal.FreeHGlobal(reply5000)
            Dim rc5000 As New SCAPI.Recive5000(output)
            TextBoxOutput.Text = TextBoxOutput.Text & "******************************" & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Action: " + rc5000.ReActioCode4
            TextBoxOutput.Text = TextBoxOutput.Text & ", Office: " & OfficeCode
            TextBoxOutput.Text = TextBoxOutput.Text & ", Version: " & VersionCode
            TextBoxOutput.Text = TextBoxOutput.Text & ", Service: " & ServiceCode
            TextBoxOutput.Text = TextBoxOutput.Text & ", PID: " & PID
            TextBoxOutput.Text = TextBoxOutput.Text & ", ReturnCode: " & returnCode.ToString & ", Status: "
            Dim rstatus As String = scapi_stt.GetStatus(status)
            If rstatus.Substring(0, "Unknow Status".Length) = "Unknow Status" Then
                rstatus = ami_stt.GetStatus(status)
            End If
            TextBoxOutput.Text = TextBoxOutput.Text & rstatus
            Dim dataReturn As String = ""
            ' Data counts as present only when the trimmed JSON is longer than two characters, so
            ' an empty reply or "{}" returns "".
            If rc5000.DataJSON.Trim.Length > 2 Then dataReturn = rc5000.DataJSON
            TextBoxOutput.Text = TextBoxOutput.Text & ", ReturnStatus: " + rc5000.ReturnStatus5
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Data JSON: " + dataReturn + " :"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            Return dataReturn
        Catch ex As Exception
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Send5000AMI Exception message [" & ex.Message & "]"
            ' On any exception the message is logged and "", the same value as no data, is
            ' returned.
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Starts a lookup for the person whose card is in the ComboBox2 reader, but only after login.
    ''' It re-enables the log button, clears the previous result and the typed PID, and rotates the
    ''' log. It then runs the PIN path when CheckBox1 is checked and the card path otherwise.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If lblLOGINmsg.Visible = True Then
            OutLog_btn.Enabled = True
            lblLogOpen.Visible = False
            Timer1.Stop()
            TextBoxPIDex.Text = ""
            inputPID = ""
            lbl_ok_status.Visible = False
            ' On the 21st lookup since the last rotation, the current log is copied to
            ' TextBoxOutput1 and cleared. Only the latest copy is kept; an older block already in
            ' TextBoxOutput1 is replaced.
            numlogrec = numlogrec + 1
            If numlogrec > 20 Then
                TextBoxOutput1.Text = TextBoxOutput.Text
                TextBoxOutput.Text = ""
                numlogrec = 0
            End If
            txt2PersFullName.Text = ""
            If CheckBox1.Checked Then
                Call grantAccessLKbyPIN(sender, e)
            Else
                Call grantAccessLKbyCARD(sender, e)
            End If
        Else
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-1. Application need to login before.. **********"
            MessageBox.Show("โปรด Login เข้าระบบก่อน..", "Button6_Click")
        End If
    End Sub

    ''' <summary>
    ''' Authorises a lookup by card, using the logged-in session key. It reads the holder's PID and
    ''' CID from the card in the ComboBox2 reader and computes an RMAC over the 9080 key.
    ''' EnvelopeGMSx in mode 0 wraps the RMAC, and request 5090 carries it with marker "2". A zero
    ''' ReturnStatus5 in the reply leads to Button8Click, which fetches and posts the person's data.
    ''' </summary>
    Private Sub grantAccessLKbyCARD(sender As Object, e As EventArgs)
        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-1. Try **********"
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try pass.."
            returnCode = 99
            status = -99
            returnCode = SCAPI_COM.OpenReader(ComboBox2.Text, status)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-2. SCAPI.OpenReader **********"
            If returnCode = 0 Then ' successful case
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.OpenReader pass"
                Dim atr As String = Space(100)
                Dim atr_size As Integer = 0
                Dim time_out As Integer = 100
                Dim card_type As Integer = -999
                returnCode = 99
                status = -99
                ' As at login, the card status is logged but not used to decide anything.
                returnCode = SCAPI_COM.GetCardStatus(atr, atr_size, time_out, card_type, status) 'Get ATR of the card from the last Answer To Reset
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-3. SCAPI.GetCardStatus **********"
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.GetCardStatus 5090 [returnCode=" & returnCode.ToString & "] [status" & status.ToString & "] [ART=" & atr.Trim & "]"
                Dim aid As Byte() = New Byte(64) {}
                Dim aidLen As Integer
                Dim u As Utilities = New Utilities
                u.Str2Bin(MOI_AID, aid, aidLen)
                returnCode = 99
                status = -99
                returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-4. SCAPI.SelectApplet **********"
                ' Only the MOI_AID selection is checked; if it fails, the Else branch logs a card
                ' problem and nothing more runs.
                If returnCode = 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.SelectApplet [status" & status.ToString & "]"
                    Dim data_offset As Integer = 0
                    Dim buffer_length As Integer = 4
                    Dim pData As String
                    Dim data_size As Integer = 13
                    ' A 13-character buffer here, against 15 in Button1_Click.
                    pData = Space(13)
                    returnCode = 99
                    status = -99
                    returnCode = SCAPI_OPE.ReadData(data_offset, buffer_length, data_size, pData, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-5. SCAPI.ReadData **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.ReadData [pPID=" & pData & "]"
                    ' A PID typed through TextBoxPIDex_Click replaces the card PID in
                    ' TextBoxPIDex, which Button8Click reads. The 5090 request below still sends
                    ' the card's own pData.
                    If inputPID.Length = 0 Then
                        TextBoxPIDex.Text = pData
                    Else
                        TextBoxPIDex.Text = inputPID
                    End If
                    Dim pCid As String = Space(16)
                    Dim pHn As String = Space(20)
                    Dim pLoffice As String = Space(20)
                    Dim pPerso As String = Space(20)
                    Dim pPreperso As String = Space(20)
                    returnCode = 99
                    status = -99
                    returnCode = SCAPI_COM.GetCardInfo(pCid, pLoffice, pHn, pPreperso, pPerso, status)
                    ' pPreperso is blanked right after GetCardInfo, so the log line below shows
                    ' spaces for pre_perso.
                    pPreperso = Space(20)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-6. SCAPI.GetCardInfo **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.GetCardInfo [returnCode=" & returnCode.ToString & "] [pCID=" & pCid & "] [pre_perso=" & pPreperso & "] [perso=" & pPerso & "]"
                    u.Str2Bin(ADM_AID, aid, aidLen)
                    returnCode = 99
                    status = -99
                    returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-7. SCAPI.SelectApplet **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.SelectApplet [returnCode=" & returnCode.ToString & "]"
                    Dim mode As String
                    Dim info As String
                    Dim authorize As Integer
                    Dim mode_buffe As Integer = 0
                    mode = Space(5)
                    info = Space(33)
                    authorize = 0
                    returnCode = 99
                    status = -99
                    returnCode = SCAPI_OPE.GetInfoADM(mode, mode_buffe, authorize, info, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-8. SCAPI.GetInfoADM **********"
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.GetInfoADM [returnCode=" & returnCode.ToString & "] [authorize=" & authorize.ToString & "]"
                    ' authorize is set to 1 after GetInfoADM has been logged, so the RMAC branch
                    ' below runs whatever the card reported and the Else branch is not reached.
                    authorize = 1
                    If authorize <> 0 Then ' Got Code & ID
                        ' XKey32 is turned into ANSI bytes and written as hex digits without
                        ' separators. "AB" gives bytes 41 and 42, which BitConverter shows as
                        ' "41-42" and Replace turns into "4142".
                        Dim strData As String = System.BitConverter.ToString(Encoding.Default.GetBytes(rc9080.XKey32)).Replace("-", "")
                        Dim strDataLen As Integer = strData.Length
                        ' rmacBk is a 5000-space buffer whose length is passed to GetRMAC.
                        ' rmacBkLen then becomes the envelope input length, and rmacBk is logged
                        ' trimmed.
                        Dim rmacBk = Space(5000)
                        Dim rmacBkLen As Integer = rmacBk.Length
                        returnCode = 99
                        status = -99
                        returnCode = SCAPI.GetRMAC(strData, strDataLen, rmacBk, rmacBkLen, status)
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-9. SCAPI.GetRMAC **********"
                        If returnCode <> 0 Then
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "GetRMAC [returnCode=" & returnCode.ToString & "] [status=" & status.ToString & "]"
                            MessageBox.Show("คำขอ RMAC ไม่ตอบสนอง รหัส=" & returnCode.ToString & " สถานะ=" & status.ToString & "" _
                                & "", "grantAccessLKbyCARD")
                        Else
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "GetRMAC [rmacBkLen=" & rmacBkLen.ToString & "] [rmacBk=" & rmacBk.Trim & "] [status=" & status.ToString & "]"
                            Dim envVerify As String = Space(255)
                            Dim envVerifyLen As Integer = 255
                            returnCode = 99
                            status = -99
                            returnCode = SCAPI.EnvelopeGMSx(0, rmacBk, rmacBkLen, envVerify, envVerifyLen, status)
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-10. EnvelopeGMSx **********"
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "EnvelopeGMSx [returnCode=" & returnCode.ToString & "]"
                            If returnCode <> 0 Then
                                MessageBox.Show("Envelop Not work", "grantAccessLKbyCARD")
                                ' Exit Try leaves the Try block at once and carries on after End
                                ' Try, so no 5090 request is sent.
                                Exit Try
                            End If
                            returnCode = 99
                            status = -99
                            Dim timeout As Integer = 1000
                            Dim reply_size, reply_alloc_size As Integer
                            ' Ends with marker "2", the envelope length and a colon, then exactly
                            ' that many envelope characters. With envVerifyLen 40, the tail is
                            ' "240:" followed by the first 40 characters of envVerify. The PIN
                            ' path sends "1" in the same position.
                            Dim byteData As String = $"{"5090"}{TextBoxTKey.Text.Trim}{pData.Trim}{pCid.Trim}{"2"}{envVerifyLen}:{envVerify.Substring(0, envVerifyLen)}"
                            reply_size = 0
                            reply_alloc_size = 65536
                            Dim reply5090 As IntPtr = Marshal.AllocHGlobal(reply_alloc_size)
                            returnCode = 99
                            status = -99
                            returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply5090, reply_alloc_size, reply_size, timeout, status)
                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-11. AMI_REQUEST **********"
                            If returnCode <> 0 Then
                                Marshal.FreeHGlobal(reply5090)
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST 5090 not responce [returnCode=" & returnCode.ToString & "]"
                                MessageBox.Show("คำขอ รหัส5090 ไม่ตอบสนอง รหัส=" & returnCode.ToString & " สถานะ=" & status.ToString & " สภานะAMI=" & ami_stt.GetStatus(status), "grantAccessLKbyCARD")
                            Else
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "AMI_REQUEST 5090 responce [reply_size=" & reply_size.ToString & "]"
                                ' As elsewhere, the parser receives the reply plus one trailing
                                ' zero byte.
                                Dim output(reply_size) As Byte
                                Marshal.Copy(reply5090, output, 0, reply_size)
                                Marshal.FreeHGlobal(reply5090)
                                Dim rc5090 = New SCAPI.Recive5090(output)
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-grantAccessLKbyCARD-12. Recive5090 **********"
                                If rc5090.ReturnStatus5 <> 0 Then
                                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Recive5090 [rc5090.ReturnStatus5=" & rc5090.ReturnStatus5 & "]"
                                    MessageBox.Show("คำขอ รหัส5090 ผิดพลาด รหัส=" & rc5090.ReturnStatus5, "grantAccessLKbyCARD")
                                Else
                                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Recive5090 **** Authorize Success By People CARD (" & rc5090.ReturnStatus5 & ")"
                                    ' Authorisation succeeded, so the person's data is fetched and
                                    ' posted to the server script.
                                    Button8Click()
                                End If
                            End If
                        End If
                    Else
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "(SCAPI.GetInfoADM) authorize=[" & authorize.ToString & "] บัตรประชาชนหทายเลข " & pData & " มีปัญหา โปรดทดลองใหม่"
                    End If
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "(SCAPI.SelectApplet) returnCode=[" & returnCode.ToString & "] บัตรประชาชน มีปัญหา โปรดทดลองใหม่"
                End If
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "SCAPI.OpenReader [returnCode=" & returnCode.ToString & "]"
            End If
        Catch ex As Exception
            Dim btn As Button = CType(sender, Button)
            MessageBox.Show(ex.Message, btn.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "Try Exception message [" & ex.Message & "]"
        End Try

    End Sub

    ''' <summary>
    ''' Authorises a lookup by PIN. It reads PID and CID like the card path, then runs VerifyPIN,
    ''' GetMatchStatus over TextBoxKEY and EnvelopeGMSx in mode 1, as in Button5Click. It sends
    ''' request 5090 with marker "1". Failures are only logged, and success is logged without
    ''' calling Button8Click.
    ''' </summary>
    Private Sub grantAccessLKbyPIN(sender As Object, e As EventArgs)
        Dim aid As Byte() = New Byte(64) {}
        Dim aidLen As Integer
        Dim u As Utilities = New Utilities
        ' This path resets the shared codes to 0 instead of the 99/-99 markers used elsewhere;
        ' most intermediate results are not checked.
        returnCode = 0
        status = 0
        Try
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            returnCode = SCAPI_COM.OpenReader(ComboBox2.Text, status)
            If returnCode = 0 Then ' successful case
                returnCode = 0
                status = 0
                Dim atr As String = Space(100)
                Dim offset As Integer = 0
                Dim time_out As Integer = 100
                Dim card_type As Integer = -999
                ' offset receives GetCardStatus's size output and is set back to 0 before being
                ' reused as the ReadData offset.
                returnCode = SCAPI_COM.GetCardStatus(atr, offset, time_out, card_type, status) 'Get ATR of the card from the last Answer To Reset
                returnCode = 0
                status = 0
                u.Str2Bin(MOI_AID, aid, aidLen)
                returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                If returnCode = 0 Then
                    returnCode = 0
                    status = 0
                    offset = 0
                    Dim buffer_length As Integer = 4
                    Dim pData As String
                    Dim data_size As Integer = 13
                    pData = Space(13)
                    returnCode = SCAPI_OPE.ReadData(offset, buffer_length, data_size, pData, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "pPID=" & pData & ", offset=" & buffer_length & ", data_size=" & data_size & ", status=" & status
                    ' The card PID is written unconditionally; a PID typed through
                    ' TextBoxPIDex_Click is not used on this path.
                    TextBoxPIDex.Text = pData
                    Dim pCid As String = Space(16)
                    Dim pHn As String = Space(20)
                    Dim pLoffice As String = Space(20)
                    Dim pPerso As String = Space(20)
                    Dim pPreperso As String = Space(20)
                    returnCode = 0
                    status = 0
                    returnCode = SCAPI_COM.GetCardInfo(pCid, pLoffice, pHn, pPreperso, pPerso, status)
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "pCID=" & pCid & ", pre_perso=" & pPreperso & ", perso=" & pPerso
                    u.Str2Bin(ADM_AID, aid, aidLen)
                    returnCode = SCAPI_COM.SelectApplet(aid(0), aidLen, status)
                    Dim mode As String
                    Dim info As String
                    Dim authorize As Integer
                    Dim mode_buffe As Integer = 0
                    mode = Space(5)
                    info = Space(33)
                    authorize = 0
                    returnCode = SCAPI_OPE.GetInfoADM(mode, mode_buffe, authorize, info, status)
                    ' No PIN function on the card ends the attempt with a log line only.
                    If authorize = 0 Then
                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 Cannot PIN Function"
                    Else
                        Dim ptry_remain As Integer
                        returnCode = SCAPI_OPE.VerifyPIN(1, 0, ptry_remain, status)
                        If returnCode <> 0 Then
                            If status = SCAPI_STATUS_INCORRECT_PIN Then
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 PIN Incorrect try = " & ptry_remain.ToString
                            End If
                        Else
                            Dim mode_GetMatchStatus As Integer = 0
                            Dim sizeId_GetMatchStatus As Integer = 1
                            ' Uses the 9080 key from login, converted with Bin2Str exactly as in
                            ' Button5Click.
                            Dim str_GetMatchStatus As String = u.Bin2Str(TextBoxKEY.Text, 32)
                            Dim sizeOfSubject As Integer = str_GetMatchStatus.Length
                            Dim cryptoSubject As String = Space(64)
                            Dim cryptoSubjectBufferLen As Integer = 64
                            Dim matchStatus As Integer = 0
                            returnCode = SCAPI_OPE.GetMatchStatus(sizeId_GetMatchStatus, mode_GetMatchStatus, str_GetMatchStatus, sizeOfSubject, cryptoSubject, cryptoSubjectBufferLen, matchStatus, status)
                            If returnCode <> 0 Then
                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 Get Match Status Error " & status.ToString
                            Else
                                If matchStatus <> MATCH_STATUS_MATCH Then
                                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 Match Status not match " & matchStatus.ToString
                                Else
                                    TextBox4.Text = cryptoSubject
                                    Dim cryptoSubjectX As String
                                    Dim bufferlen_VerifyPIN As Integer = 255
                                    cryptoSubjectX = Space(255)
                                    returnCode = SCAPI.EnvelopeGMSx(1, cryptoSubject, cryptoSubjectBufferLen, cryptoSubjectX, bufferlen_VerifyPIN, status)
                                    If returnCode <> 0 Then
                                        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 Envelop not work"
                                    Else
                                        TextBox5.Text = cryptoSubjectX
                                        returnCode = 0
                                        status = 0
                                        Dim timeout As Integer = 1000
                                        Dim reqdata1_size, reply_alloc_size As Integer
                                        ' Same layout as the card path's 5090 request, but with
                                        ' marker "1" and the mode-1 envelope from the PIN check.
                                        Dim byteData As String = $"{"5090"}{TextBoxTKey.Text.Trim}{pData.Trim}{pCid.Trim}{"1"}{bufferlen_VerifyPIN}:{cryptoSubjectX.Substring(0, bufferlen_VerifyPIN)}"
                                        reqdata1_size = 0
                                        reply_alloc_size = 65536
                                        Dim reply5090 As IntPtr = Marshal.AllocHGlobal(reply_alloc_size)
                                        returnCode = 99
                                        status = -99
                                        returnCode = SCAPI.AMI_REQUEST("", byteData, byteData.Length, reply5090, reply_alloc_size, reqdata1_size, timeout, status)
                                        If returnCode <> 0 Then
                                            Marshal.FreeHGlobal(reply5090)
                                            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 rc=" & returnCode.ToString & " st=" & status.ToString
                                        Else
                                            Dim output(reqdata1_size) As Byte
                                            Marshal.Copy(reply5090, output, 0, reqdata1_size)
                                            Marshal.FreeHGlobal(reply5090)
                                            Dim rc5090 = New SCAPI.Recive5090(output)
                                            If rc5090.ReturnStatus5 <> 0 Then
                                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 rs=" & rc5090.ReturnStatus5
                                            Else
                                                ' Success is only logged here; no personal data is
                                                ' fetched on this path.
                                                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "5090 Authorize Success By People PINCODE"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "rc=" & returnCode.ToString & " st=" & status.ToString
            End If
        Catch ex As Exception
            Dim btn As Button = CType(sender, Button)
            MessageBox.Show(ex.Message, btn.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a structure-based request 5000 with fixed codes "00023", "01" and "038" for the PID in
    ''' TextBoxPIDex. It replaces the log with the reply fields and passes the reply's Data, decoded
    ''' as UTF-8, to showImage.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim reqdata1 As SCAPI.Get5000
        reqdata1 = Nothing
        Dim reply1 As SCAPI.Reply5000
        reply1 = Nothing
        Try
            Dim ret As Int16 = 99
            Dim reqdata1_size, reply_size, reply_alloc_size, timeout As Integer
            Dim reason_code As Integer = 0
            ' Reply size and capacity both equal Marshal.SizeOf of the reply structure, which
            ' AMI_REQUEST fills in place.
            reply_size = System.Runtime.InteropServices.Marshal.SizeOf(reply1)
            reply_alloc_size = System.Runtime.InteropServices.Marshal.SizeOf(reply1)
            reqdata1.Code = System.Text.Encoding.Default.GetBytes("5000")
            reqdata1.XKey = System.Text.Encoding.Default.GetBytes(TextBoxTKey.Text.Trim)
            reqdata1.OfficeCode = System.Text.Encoding.Default.GetBytes("00023")
            reqdata1.VersionCode = System.Text.Encoding.Default.GetBytes("01")
            reqdata1.ServiceCode = System.Text.Encoding.Default.GetBytes("038")
            reqdata1.PID = System.Text.Encoding.Default.GetBytes(TextBoxPIDex.Text.Trim)
            reqdata1_size = System.Runtime.InteropServices.Marshal.SizeOf(reqdata1)
            timeout = 30
            ret = SCAPI.AMI_REQUEST("", reqdata1, reqdata1_size, reply1, reply_alloc_size, reply_size, timeout, reason_code)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & Environment.NewLine
            ' This line assigns rather than appends, so everything logged before it, including the
            ' blank lines just added, is replaced.
            TextBoxOutput.Text = "Code " & System.Text.Encoding.Default.GetString(reply1.Reqno).Trim
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Office: 00023"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Version: 01"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Service: 038"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "PID: " & TextBoxPIDex.Text.Trim
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "ReturnValue: " & ret.ToString & System.Environment.NewLine & "Status: "
            Dim rstatus As String = ""
            rstatus = scapi_stt.GetStatus(reason_code)
            ' Falls back to ami_stt for codes scapi_stt does not know; the Else recomputes the
            ' same text it already has.
            If rstatus.Substring(0, "Unknow Status".Length) = "Unknow Status" Then
                rstatus = ami_stt.GetStatus(reason_code)
            Else
                rstatus = scapi_stt.GetStatus(reason_code)
            End If
            TextBoxOutput.Text = TextBoxOutput.Text & rstatus
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "ReturnCode: " & System.Text.Encoding.Default.GetString(reply1.returnCode).Trim
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "Data ----<" & System.Environment.NewLine &
                System.Text.Encoding.UTF8.GetString(reply1.Data).Trim & ">"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & ">----"
            ' Data is expected to be JSON with a base64 "image" property; anything else throws
            ' inside showImage, and the Catch below reports it.
            showImage(System.Text.Encoding.UTF8.GetString(reply1.Data).Trim)
        Catch ex As Exception
            Dim btn As Button = CType(sender, Button)
            MessageBox.Show(ex.Message, btn.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Deserialises the JSON into an ImageAttachment, decodes its base64 image field to bytes and
    ''' shows the picture in a new, non-modal FormIMG.
    ''' </summary>
    Private Sub showImage(jsonInput As String)
        Dim f As New FormIMG()
        Dim oImage As New ImageAttachment()
        oImage = JsonConvert.DeserializeObject(Of ImageAttachment)(jsonInput)
        ' Convert.FromBase64String throws FormatException for text that is not base64 and
        ' ArgumentNullException when image is missing. Both reach the caller's Catch.
        Dim newByte As Byte() = Convert.FromBase64String(oImage.image)
        ' The stream is not closed, because GDI+ images loaded with Image.FromStream need their
        ' stream open for the image's lifetime.
        Dim stream As New IO.MemoryStream(newByte)
        f.PictureBox1.Image = Drawing.Image.FromStream(stream)
        f.Show()
        f.Focus()
    End Sub
    ''' <summary>
    ''' Builds a DataTable from the first JSON array found anywhere in the document; each object in
    ''' that array becomes a row.
    ''' </summary>
    Public Function GetDataTableFromJsonString(json As String) As DataTable
        Dim jsonObj3 = JObject.Parse(json)
        MessageBox.Show("json", "GetDataTableFromJsonString")
        ' First throws InvalidOperationException when the JSON contains no array.
        Dim datas = jsonObj3.Descendants.Where(Function(x) TypeOf x Is JArray).First
        Dim dataTable = New JArray()
        For Each dataItem In datas.Children(Of JObject)()
            Dim valuesDictionary As New JObject
            For Each [property] In dataItem.Properties
                ' Only scalar properties become columns; nested objects and arrays are dropped.
                ' For {"rows":[{"a":1,"b":{"c":2}}]} the table has one column "a" and one row with
                ' 1.
                If TypeOf [property].Value Is JValue Then
                    MessageBox.Show("column name=" & [property].Name & ", value=" & Str([property].Value), "GetDataTableFromJsonString")
                    valuesDictionary.Add([property].Name, [property].Value)
                End If
            Next
            dataTable.Add(valuesDictionary)
        Next

        ' Newtonsoft's DataTable converter takes the column types from the first row's values.
        Return JsonConvert.DeserializeObject(Of DataTable)(dataTable.ToString)
    End Function
    ''' <summary>
    ''' Runs the general-information request (codes "00023", "01", "001") for the PID in
    ''' TextBoxPIDex through ButtonSend5000Click.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        MessageBox.Show("TextBoxPIDex.Text=" & TextBoxPIDex.Text.Trim, "Button8_Click")
        ButtonSend5000Click("00023", "01", "001", TextBoxPIDex.Text.Trim)
    End Sub
    ''' <summary>
    ''' Gathers the person's records with service-5000 requests. It fetches personal data (001),
    ''' marriage (005) and divorce (006) records, the spouse's and each parent's personal data when
    ''' their IDs have 13 characters, the father's marriage record and the address (027). All are
    ''' posted together to the server script. The reply's err value sets lbl_ok_status to pass or
    ''' fail, and Timer1 hides that label after 10 seconds.
    ''' </summary>
    Private Sub Button8Click()
        Dim datastr_00023_01_001 As String
        datastr_00023_01_001 = Send5000AMI("00023", "01", "001", TextBoxPIDex.Text.Trim)
        TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button8_Click-1. Send5000AMI 00023-01-001**********"
        ' Without usable personal data nothing else is requested, and the result is shown as a
        ' failure.
        If datastr_00023_01_001.Trim.Length > 2 Then
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 PERSONAL INFO [" & datastr_00023_01_001 & "]"
            Dim data_00023_01_001
            ' The dictionary keys are the JSON property names; Item throws KeyNotFoundException
            ' when a key used below is missing, and that exception reaches the caller's Catch.
            data_00023_01_001 = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(datastr_00023_01_001)
            txt2PersFullName.Text = data_00023_01_001.Item("fullnameAndRank")
            Dim genderCode = data_00023_01_001.Item("genderCode")
            Dim datastr_00023_01_005 As String
            datastr_00023_01_005 = Send5000AMI("00023", "01", "005", TextBoxPIDex.Text.Trim)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-005 Marriage Certification INFO [" & datastr_00023_01_005 & "]"
            Dim spouseID
            ' Gender code "1" takes the spouse PID from the femalePID field of the marriage
            ' record; any other value takes it from malePID.
            If genderCode = "1" Then
                spouseID = jsonSearchItem(datastr_00023_01_005, "femalePID")
            Else
                spouseID = jsonSearchItem(datastr_00023_01_005, "malePID")
            End If
            Dim datastr_00023_01_006 As String
            datastr_00023_01_006 = Send5000AMI("00023", "01", "006", TextBoxPIDex.Text.Trim)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-006 Divorce INFO [" & datastr_00023_01_006 & "]"
            Dim checkDivorce
            ' The complete 006 reply is posted as divorceinfo below.
            checkDivorce = jsonSearchItem(datastr_00023_01_006, "divorceID")
            Dim datastr_00023_01_01 As String
            datastr_00023_01_01 = ""
            ' jsonSearchItem returns "" when the key is missing, so only a 13-character value
            ' leads to a spouse lookup; anything else is logged as a wrong spouse ID.
            If spouseID.Length = 13 Then
                datastr_00023_01_01 = Send5000AMI("00023", "01", "001", spouseID)
                If datastr_00023_01_01.Length > 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 Spouse INFO [" & datastr_00023_01_01 & "]"
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 Spouse PERSON ID not founded [id=" & spouseID & "]"
                End If
            Else
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-005 wrong Spouse PERSON ID [id=" & spouseID & "]"
            End If
            ' A 13-digit JSON number turns into a 13-character string here, so numeric and quoted
            ' IDs pass the same length check.
            Dim fatherID = data_00023_01_001.Item("fatherPersonalID").ToString
            Dim datastr_00023_01_002 As String
            Dim datastr_00023_01_005_father As String
            datastr_00023_01_002 = ""
            datastr_00023_01_005_father = ""
            If fatherID.Length = 13 Then
                datastr_00023_01_002 = Send5000AMI("00023", "01", "001", fatherID)
                If datastr_00023_01_002.Length > 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 father INFO [" & datastr_00023_01_002 & "]"
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 father PERSON ID not founded [id=" & fatherID & "]"
                End If
                datastr_00023_01_005_father = Send5000AMI("00023", "01", "005", fatherID)
                If datastr_00023_01_005_father.Length > 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-005 father Marriage Certification INFO [" & datastr_00023_01_005_father & "]"
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-005 father Marriage Certification PERSON ID not founded [id=" & fatherID & "]"
                End If
            Else
                ' Without a valid father ID, a record is built from the person's own data.
                ' jsonfillparent puts the father's name and nationality into it, and the result is
                ' wrapped in braces to form a JSON object.
                datastr_00023_01_002 = "{" & jsonfillparent(1, datastr_00023_01_001) & "}"
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 wrong father personal id - set father name from personal INFO [" & datastr_00023_01_002 & "]"
            End If
            Dim motherID = data_00023_01_001.Item("motherPersonalID").ToString
            Dim datastr_00023_01_003 As String
            datastr_00023_01_003 = ""
            If motherID.Length = 13 Then
                datastr_00023_01_003 = Send5000AMI("00023", "01", "001", motherID)
                If datastr_00023_01_003.Length > 0 Then
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 mother INFO [" & datastr_00023_01_003 & "]"
                Else
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 mother PERSON ID not founded [id=" & motherID & "]"
                End If
            Else
                ' Same fallback for the mother, with parent code 2. No marriage record is
                ' requested for the mother.
                datastr_00023_01_003 = "{" & jsonfillparent(2, datastr_00023_01_001) & "}"
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-001 wrong mother personal id - set mother name from personal INFO [" & datastr_00023_01_003 & "]"
            End If
            Dim datastr_00023_01_027 As String
            datastr_00023_01_027 = Send5000AMI("00023", "01", "027", TextBoxPIDex.Text.Trim)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "-----code 00023-01-027 address INFO [" & datastr_00023_01_027 & "]"
            ' Each record goes in its own form field, URI-escaped so that JSON characters cannot
            ' break the form encoding. A record that was not fetched is sent as an empty field.
            Dim postData As String = $"{"PersonalID="}{TextBoxPIDex.Text.Trim}{"&persinfo="}{Uri.EscapeDataString(datastr_00023_01_001)}{"&marrinfo="}{Uri.EscapeDataString(datastr_00023_01_005)}{"&wifeinfo="}{Uri.EscapeDataString(datastr_00023_01_01)}{"&addrinfo="}{Uri.EscapeDataString(datastr_00023_01_027)}{"&fatherinfo="}{Uri.EscapeDataString(datastr_00023_01_002)}{"&fathermarrinfo="}{Uri.EscapeDataString(datastr_00023_01_005_father)}{"&motherinfo="}{Uri.EscapeDataString(datastr_00023_01_003)}{"&divorceinfo="}{Uri.EscapeDataString(datastr_00023_01_006)}"
            Dim responseFromServer As String = PostToServerScript(postData)
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "[responseFromServer=" & responseFromServer & "]"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & " "
            Dim errCode As Integer = 0
            ' The reply is read as "key=value" pairs joined by "&". For "err=0&msg=ok", errCode is
            ' 0 and the label shows a pass. A value containing "=" keeps only the part before its
            ' second "=".
            If responseFromServer.Length > 0 Then
                Dim tmpArr = Split(responseFromServer, "&")
                Dim msgStr = ""
                For x = 0 To tmpArr.Length() - 1
                    Dim tmpArr1 = Split(tmpArr(x), "=")
                    If tmpArr1(0) = "msg" Then
                        msgStr = tmpArr1(1)
                    ElseIf tmpArr1(0) = "err" Then
                        ' An empty err value becomes -1, which is later reported as no response
                        ' from the server; any other value is converted to Integer.
                        errCode = IIf(tmpArr1(1).trim = "", -1, tmpArr1(1))
                    End If
                Next
                If errCode = 0 Then
                    lbl_ok_status.Text = "ผ่าน"
                    lbl_ok_status.BackColor = Color.Green
                    lbl_ok_status.Visible = True
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "&&&&&&&&&& Complete &&&&&&&&&&"
                Else
                    lbl_ok_status.Text = "ไม่ผ่าน"
                    lbl_ok_status.BackColor = Color.Red
                    lbl_ok_status.Visible = True
                    If errCode = -1 Then
                        msgStr = "Error!!! Nothing responce from Server.."
                    End If
                    If msgStr.Trim.Length > 0 Then
                        lbl_ok_status.Text = "ไม่ผ่าน"
                        lbl_ok_status.BackColor = Color.Red
                        lbl_ok_status.Visible = True
                        Call MessageBox.Show(msgStr, "Button8Click-responseFromServer")
                    End If
                    TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "&&&&&&&&&& Fail [message from Server=" & msgStr & "] &&&&&&&&&&"
                End If
                ' The result label stays on screen for 10 seconds, until Timer1_Tick hides it.
                Timer1.Interval = 10000
                Timer1.Start()
                Exit Sub
            Else
                MessageBox.Show("Error!!! Nothing responce from Server..", "Button8Click")
                lbl_ok_status.Text = "ไม่ผาน"
                lbl_ok_status.BackColor = Color.Red
                lbl_ok_status.Visible = True
                TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "&&&&&&&&&& Fail [Error!!! Nothing responce from Server..] &&&&&&&&&&"
                Timer1.Interval = 10000
                Timer1.Start()
                Exit Sub
            End If
        Else
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine
            TextBoxOutput.Text = TextBoxOutput.Text & "&&&&&&&&&& Error!!! ไม่สามารถอ่านข้อมูลจากบัตรได้ โปรดทดลองใหม่ &&&&&&&&&&&"
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & " "
            MessageBox.Show("ไม่สามารถอ่านข้อมูลจากบัตรได้ โปรดทดลองใหม่", "Button8Click")
            lbl_ok_status.Text = "ไม่ผาน"
            lbl_ok_status.BackColor = Color.Red
            lbl_ok_status.Visible = True
            Timer1.Interval = 10000
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same general-information request as Button8_Click, started from the GeneralData control.
    ''' </summary>
    Private Sub GeneralData_Click(sender As Object, e As EventArgs) Handles GeneralData.Click
        MessageBox.Show("TextBoxPIDex.Text=" & TextBoxPIDex.Text.Trim, "GeneralDataClick")
        ButtonSend5000Click("00023", "01", "001", TextBoxPIDex.Text.Trim)
    End Sub

    ''' <summary>
    ''' Posts a fixed sample person record with a fixed sample PID to the server script and shows
    ''' both the posted data and the reply, so the script can be tested without a card.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim postData As String = "PersonalID=1100000000001&data={""titleCode"" : 3,""titleDesc"":""นาย"",""titleName"":""นาย"",""titleSex"":1,""firstName"":""สมชาย"",""middleName"":"" "",""lastName"":""ใจดี"",""genderCode"":1,""genderDesc"":""ชาย"",""dateOfBirth"":25090407,""nationalityCode"":99,""nationalityDesc"":""ไทย"",""ownerStatusDesc"":""เจ้าบ้าน"",""statusOfPersonCode"":0,""statusOfPersonDesc"":""บุคคลนี้มีภูมิลำเนาอยู่ในบ้านนี้"",""dateOfMoveIn"":25600116,""age"":52,""fatherPersonalID"":1100000000002,""fatherName"":""สมศักดิ์"",""fatherNationalityCode"":99,""fatherNationalityDesc"":""ไทย"",""motherPersonalID"":1100000000003,""motherName"":""สมศรี"",""motherNationalityCode"":99,""motherNationalityDesc"":""ไทย"",""fullnameAndRank"":""นายสมชาย ใจดี""}"
        MessageBox.Show("1..datajson=" & postData, "Button9_Click")
        Try
            Dim responseFromServer As String = PostToServerScript(postData)
            MessageBox.Show("2..datajson=" & responseFromServer, "Button9_Click")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Button9_Click")
        End Try
    End Sub

    ''' <summary>Posts the form data to the server script in txtServerScript and returns its reply, read as TIS-620.</summary>
    Private Function PostToServerScript(postData As String) As String
        Dim request As System.Net.WebRequest
        request = System.Net.WebRequest.Create(txtServerScript.Text)
        request.Method = "POST"
        ' ContentLength must be the UTF-8 byte count, not the character count. A Thai character
        ' such as "ก" takes three bytes, so a string mixing Thai and ASCII is longer in bytes than
        ' in characters.
        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
        request.ContentType = "application/x-www-form-urlencoded"
        request.ContentLength = byteArray.Length
        Dim dataStream As System.IO.Stream = request.GetRequestStream
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As System.Net.WebResponse = request.GetResponse
        dataStream = response.GetResponseStream
        ' The reply is decoded with Windows code page 874, while the request body was sent as
        ' UTF-8.
        Dim reader As New System.IO.StreamReader(dataStream, System.Text.Encoding.GetEncoding(874))
        Dim responseFromServer As String = reader.ReadToEnd()
        reader.Close()
        dataStream.Close()
        response.Close()
        Return responseFromServer
    End Function

    ''' <summary>
    ''' Changes the server-script URL at run time and stores it in serverscriptfullpath.txt, which
    ''' GetJsonData_Load reads on the next start.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim myInput = InputBox("Server script full path", "Change server script full path name", txtServerScript.Text)
        ' Cancelling InputBox returns "", so the length check keeps the current URL and file; an
        ' unchanged value is not rewritten either.
        If myInput <> txtServerScript.Text And myInput.Trim.Length > 0 Then
            ' The file is overwritten (append False), so it holds only the latest URL.
            Dim file = My.Computer.FileSystem.OpenTextFileWriter("serverscriptfullpath.txt", False)
            file.WriteLine(myInput)
            file.Close()
            txtServerScript.Text = myInput
        End If
    End Sub
    ''' <summary>
    ''' Splits a flat JSON object into a key/value dictionary by plain string splitting, without a
    ''' JSON parser.
    ''' </summary>
    Public Function json2array(json As Object) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        ' The first and last characters are cut off and all double quotes removed.
        ' {"a":"1","b":"2"} becomes a:1,b:2, giving a→1 and b→2.
        Dim parseStr = json.substring(1, json.length - 2).Replace("""", "").trim
        Dim arr = Split(parseStr, ",")
        For x = 0 To arr.length - 1
            Dim keyvalue = Split(arr(x), ":")
            ' A value containing ":" or "," is cut at that character, and a repeated key makes
            ' Dictionary.Add throw ArgumentException. Keys are trimmed but values are not.
            dict.Add(keyvalue(0).Trim, keyvalue(1))
            ' When a femalePID entry is added, its value is shown in a message box.
            If keyvalue(0) = "femalePID" Then
                MsgBox("femalePID=" & dict(keyvalue(0)))
            End If
        Next

        Return dict
    End Function
    ''' <summary>
    ''' Returns the value of the first top-level key equal to txt, or "" when there is none or the
    ''' input is empty.
    ''' </summary>
    Public Function jsonSearchItem(sjson As String, txt As String)
        Dim returnVal = ""
        If sjson.Trim.Length > 0 Then
            ' Drops the first character and the last two, then removes quotes. For
            ' {"a":"x","b":"y"}} the cut gives "a":"x","b":"y", and searching "b" returns y. Keys
            ' are compared exactly, case-sensitively and untrimmed.
            Dim jsonStr = sjson.substring(1, sjson.length - 3).Replace("""", "").trim
            Dim arr = Split(jsonStr, ",")
            For x = 0 To arr.length - 1
                Dim keyvalue = Split(arr(x), ":")
                If keyvalue(0) = txt Then
                    returnVal = keyvalue(1)
                    Exit For
                End If
            Next
        End If
        Return returnVal
    End Function
    Public Function jsonfillparent(parent, persinfo) As String
        Dim parseStr = Split(persinfo.substring(1, persinfo.length - 2).Replace("""", "").trim, ",")
        Dim x = 0
        Dim parentName = ""
        Dim parentNationalityCode As String = ""
        Dim parentNationalityDesc As String = ""
        ' The first pass collects the parent's name and nationality from fields such as fatherName
        ' or motherName.
        For x = 0 To parseStr.length - 1
            Dim keyvalue = Split(parseStr(x), ":")
            If parent = 1 Then
                If keyvalue(0) = "fatherName" Then
                    parentName = keyvalue(1)
                ElseIf keyvalue(0) = "fatherNationalityCode" Then
                    parentNationalityCode = keyvalue(1)
                ElseIf keyvalue(0) = "fatherNationalityDesc" Then
                    parentNationalityDesc = keyvalue(1)
                End If
            ElseIf keyvalue(0) = "motherName" Then
                parentName = keyvalue(1)
            ElseIf keyvalue(0) = "motherNationalityCode" Then
                parentNationalityCode = keyvalue(1)
            ElseIf keyvalue(0) = "motherNationalityDesc" Then
                parentNationalityDesc = keyvalue(1)
            End If
        Next
        Dim arrParent As String() = New String(parseStr.length() - 1) {}
        ' The second pass keeps every key of the person's record. It puts the parent's values into
        ' firstName and the two nationality fields, sets the gender code and description, and
        ' blanks every other value. For {"firstName":"A","fatherName":"B","age":30} with parent 1
        ' the result is "firstName":"B","fatherName":"","age":"".
        For x = 0 To parseStr.length - 1
            Dim keyvalue = Split(parseStr(x), ":")
            If keyvalue(0) = "firstName" Then
                keyvalue(1) = parentName
            ElseIf keyvalue(0) = "nationalityCode" Then
                keyvalue(1) = parentNationalityCode
            ElseIf keyvalue(0) = "nationalityDesc" Then
                keyvalue(1) = parentNationalityDesc
            ElseIf keyvalue(0) = "genderCode" Then
                If parent = 1 Then
                    keyvalue(1) = 1
                Else
                    keyvalue(1) = 2
                End If
            ElseIf keyvalue(0) = "genderDesc" Then
                If parent = 1 Then
                    keyvalue(1) = "ชาย"
                Else
                    keyvalue(1) = "หญิง"
                End If
            Else
                keyvalue(1) = ""
            End If
            ' Every value is written as a quoted string, so numbers such as genderCode come out as
            ' "1" or "2".
            arrParent(x) = """" & keyvalue(0).Trim & """:" & """" & keyvalue(1).Trim & """"
        Next
        Return Join(arrParent, ",")
    End Function
    ''' <summary>
    ''' Saves the log to c:\AMIlog\AMIlogfile.txt as UTF-8 without a byte-order mark, creating the
    ''' folder if needed. The rotated block in TextBoxOutput1 comes first, then the current log.
    ''' Both boxes are cleared afterwards.
    ''' </summary>
    Private Sub OutLog_btn_Click(sender As Object, e As EventArgs) Handles OutLog_btn.Click
        Dim Utf8Encoder = New System.Text.UTF8Encoding(False)
        Dim projectdir = "c:\AMIlog"
        If My.Computer.FileSystem.DirectoryExists(projectdir) = False Then
            My.Computer.FileSystem.CreateDirectory(projectdir)
        End If
        Dim dirPath = projectdir & "\AMIlogfile.txt"
        Dim FilePath = dirPath
        ' Append is False, so each save replaces the previous file.
        Dim dataSW = New StreamWriter(FilePath, False, Utf8Encoder)
        If TextBoxOutput1.Text.Trim.Length > 0 Then dataSW.Write(TextBoxOutput1.Text)
        dataSW.Write(TextBoxOutput.Text)
        dataSW.Close()
        TextBoxOutput1.Text = ""
        TextBoxOutput.Text = ""
        ' The button stays disabled until the next login or lookup re-enables it, and lblLogOpen
        ' offers to open the file just written.
        OutLog_btn.Enabled = False
        lblLogOpen.Visible = True

    End Sub
    Private Sub lblLogOpen_Click(sender As Object, e As EventArgs) Handles lblLogOpen.Click
        Dim myProcess As New Process
        ' Opens the same fixed path OutLog_btn_Click writes to.
        Dim startInfo As New ProcessStartInfo("notepad.exe", "c:\AMIlog\AMIlogfile.txt")
        myProcess.StartInfo = startInfo
        myProcess.Start()
    End Sub

    ''' <summary>
    ''' Acts as a one-shot: the timer stops on its first tick, so the pass/fail label is hidden
    ''' once, 10 seconds after Button8Click showed it.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        lbl_ok_status.Visible = False
    End Sub

    ''' <summary>
    ''' Asks for a PID and, when one is given and the user is logged in, runs the same lookup as
    ''' Button6_Click. inputPID is kept rather than cleared, so the card path shows and looks up the
    ''' typed PID. When not logged in, the login message appears whatever was typed. A cancelled or
    ''' empty entry while logged in does nothing.
    ''' </summary>
    Private Sub TextBoxPIDex_Click(sender As Object, e As EventArgs) Handles TextBoxPIDex.Click
        inputPID = InputBox("เลขที่บัตรประจำตัวประชาชน : ")
        If inputPID.Length > 0 And lblLOGINmsg.Visible Then
            OutLog_btn.Enabled = True
            lblLogOpen.Visible = False
            Timer1.Stop()
            TextBoxPIDex.Text = ""
            lbl_ok_status.Visible = False
            numlogrec = numlogrec + 1
            If numlogrec > 20 Then
                TextBoxOutput1.Text = TextBoxOutput.Text
                TextBoxOutput.Text = ""
                numlogrec = 0
            End If
            txt2PersFullName.Text = ""
            If CheckBox1.Checked Then
                Call grantAccessLKbyPIN(sender, e)
            Else
                Call grantAccessLKbyCARD(sender, e)
            End If
        ElseIf Not lblLOGINmsg.Visible Then
            TextBoxOutput.Text = TextBoxOutput.Text & Environment.NewLine & "********** Button6_Click-1. Application need to login before.. **********"
            MessageBox.Show("โปรด Login เข้าระบบก่อน..", "Button6_Click")
        End If
    End Sub

End Class
