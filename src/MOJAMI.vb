Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports MySql.Data.MySqlClient

''' <summary>
''' Form that logs an officer in with a smart card and then answers personal-record lookups through
''' SCAPI requests. The login chain runs Load, then Timer2, then Button1_Click (read the card),
''' Send9080 (get the X-key), Button3_Click (PIN and match) and Send9081 (get the T-key), which ends
''' in ConnectDB. After that, Timer1 polls linkage_log and hands each pending request to the
''' GetPersonalInfo function for its service code. Each step leaves its results in fields (U_PID,
''' U_CID, U_XKEY, EGMX, TKEY.Text) that the next step reads, so the steps only work in this order.
''' </summary>
Public Class MOJAMI
    '**********
    Dim list_Reader As String
    ''' <summary>
    ''' Shared status out-parameter for the SCAPI calls. Methods set it to -99 before a call so that
    ''' what they report comes from that call and not an earlier one. Button2_Click and the
    ''' GetPersonalInfo functions declare a local status that hides this field, so their calls leave
    ''' the field unchanged.
    ''' </summary>
    Dim status As Integer = -99
    ''' <summary>
    ''' Result code of the latest SCAPI call. Every check here treats 0 as success. Methods set it
    ''' to 99 before a call so a value left over from an earlier step is not taken for success.
    ''' </summary>
    Dim returnCode As Integer = 99
    ''' <summary>
    ''' Turns return and status codes into text for the reader-failure message in Load.
    ''' </summary>
    Dim scapi_stt As SCAPI_STATUS = New SCAPI_STATUS()
    Dim ami_stt As AMI_STATUS = New AMI_STATUS()
    ''' <summary>
    ''' Parsed 9080 reply: ReturnStatus5 equal to "00000" means accepted, and XKey32 then supplies
    ''' U_XKEY.
    ''' </summary>
    Dim rc9080 As SCAPI.Recive9080
    ''' <summary>
    ''' Parsed 9081 reply: TKey32 becomes the T-key that every 5000 request sends, and ReturnStatus5
    ''' decides whether the login completes.
    ''' </summary>
    Dim rc9081 As SCAPI.Recive9081
    '** My Variable
    '****** 001
    Dim officerName As String
    ''' <summary>
    ''' Thirteen characters read at offset 4 of the MOI applet. They go into the 9080 and 9081
    ''' requests and are the card_id in every linkage_log statement, so the polling only sees rows
    ''' for the officer whose card was read.
    ''' </summary>
    Dim U_PID As String
    ''' <summary>
    ''' Card serial from GetCardInfo, read into a 16-character buffer. The requests send it trimmed.
    ''' </summary>
    Dim U_CID As String
    ''' <summary>
    ''' Set only when the 9080 reply status is "00000". Button3_Click converts it with Bin2Str for
    ''' GetMatchStatus, and Send9081 sends it trimmed.
    ''' </summary>
    Dim U_XKEY As String
    ''' <summary>
    ''' Match value from GetMatchStatus, kept only for display in msgBox.
    ''' </summary>
    Dim GET_MATCH As String
    ''' <summary>
    ''' Output of EnvelopeGMSx. Send9081 sends its trimmed text preceded by that text's length.
    ''' </summary>
    Dim EGMX As String
    ''' <summary>
    ''' Copy of the 9081 key. The 5000 requests read TKEY.Text instead of this field.
    ''' </summary>
    Dim T_KEY As String
    ''' <summary>
    ''' Record built by the latest Button2_Click lookup. Button4_Click passes it to printForm; it is
    ''' Nothing until a lookup succeeds.
    ''' </summary>
    Dim pd As myPeople
    '****** 5000
    Dim pData001 As String
    Dim pData002 As String
    Dim pData007 As String
    Dim pData008 As String
    Dim pData009 As String
    Dim pData013 As String
    Dim pData017 As String
    ''' <summary>
    ''' JSON text of the service 027 reply, which GetData001 reads as the address record.
    ''' </summary>
    Dim pData027 As String

    '********dim DB
    Dim connction As MySqlConnection = New MySqlConnection(My.Settings.LinkageConnection)

    ''' <summary>
    ''' Puts the panel into the logged-out layout, blanks the person labels and lists the card
    ''' readers. On success, Timer2 starts the card read two seconds later. On failure the form
    ''' shows both codes and closes, so nothing else runs without a reader.
    ''' </summary>
    Private Sub MOJAMI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FrmnonConnect()
        lbFullName.Text = "-"
        lbGender.Text = "-"
        lbAge.Text = "-"
        lbNation.Text = "-"
        lbAddress.Text = "-"

        ' Fills the buffer with 1000 spaces first, because ListReader writes into the string it is
        ' given rather than returning a new one.
        list_Reader = Space(1000)
        returnCode = SCAPI_COM.ListReader(list_Reader, status)
        If returnCode = 0 Then
            list_Reader = list_Reader.Trim
            ' The first two characters give the length of the first reader name. For "05ABCDE...",
            ' n = 5, the item is "ABCDE" and the remainder starts at index 7. Only this first name
            ' is added, and index 0 makes it the reader that Button1_Click opens.
            Dim n As Integer = Convert.ToInt32(list_Reader.Substring(0, 2))
            ComboBox1.Items.Add(list_Reader.Substring(2, n))
            ComboBox1.SelectedIndex = 0
            list_Reader = list_Reader.Substring(n + 2)
            ' Timer2 fires once after 2000 ms; its tick clicks Button1 and then stops the timer.
            Timer2.Interval = 2000
            Timer2.Start()

        Else
            ' GetStatus turns both numbers into text so the message gives the reason the reader
            ' check failed.
            MessageBox.Show("Return Code = [" & returnCode & " ] " & scapi_stt.GetStatus(returnCode) & vbNewLine &
                        "Status Code = [ " & status & " ] " & scapi_stt.GetStatus(status), Me.Text & " ตรวจสอบเครื่องอ่านบัตร")
            Me.Close()
        End If

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Reads the officer card. It opens the reader, selects the MOI applet to read the PID and
    ''' name, then selects the ADM applet to read the card serial, and finally passes control to
    ''' Send9080. A failed OpenReader or an exception only appends to msgBox and returns, so no 9080
    ''' request is sent.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        returnCode = 99
        status = -99
        Try
            ' Opens the reader by the name shown in ComboBox1, which Load filled.
            returnCode = SCAPI_COM.OpenReader(ComboBox1.Text, status)
            If returnCode = 0 Then
                returnCode = 99
                status = -99
                Dim atr As String = Space(100)
                Dim atr_size As Integer = 0
                Dim time_out As Integer = 100
                Dim card_type As Integer = -999
                returnCode = SCAPI_COM.GetCardStatus(atr, atr_size, time_out, card_type, status)

                returnCode = 99
                status = -99
                ' Sixty-five bytes (upper bound 64). Str2Bin fills them from the applet ID string
                ' and sets nAID to the count actually used, and SelectApplet receives the first
                ' element with that count.
                Dim bytAID() As Byte = New Byte(64) {}
                Dim nAID As Integer
                Dim util As Utilities = New Utilities()
                util.Str2Bin(MOI_AID, bytAID, nAID)
                returnCode = SCAPI_COM.SelectApplet(bytAID(0), nAID, status)
                If returnCode = 0 Then
                    returnCode = 99
                    status = -99

                    ' Reads 13 characters at offset 4 into a 15-space buffer; that text becomes
                    ' U_PID. The label briefly shows the PID before the name replaces it.
                    Dim read_pos As Integer = 0
                    Dim read_offset As Integer = 4
                    Dim read_data As String
                    Dim read_length As Integer = 13
                    read_data = Space(15)
                    returnCode = SCAPI_OPE.ReadData(read_pos, read_offset, read_length, read_data, status)
                    U_PID = read_data
                    lbOfficerName.Text = U_PID

                    read_pos = 0
                    read_offset = 17
                    ' The second read takes 100 characters starting at offset 17, which is the
                    ' officer name field.
                    read_length = 100
                    read_data = Space(100)
                    returnCode = SCAPI_OPE.ReadData(read_pos, read_offset, read_length, read_data, status)
                    officerName = read_data
                    ' The order of the replacements matters: "##" becomes one space first, then
                    ' single '#' marks are dropped. So "A##B#" becomes "A B". Removing '#' first
                    ' would also delete the double marks and run the words together.
                    lbOfficerName.Text = officerName.Replace("##", " ").Replace("#", "")

                    '********READ CID
                    util.Str2Bin(ADM_AID, bytAID, nAID)
                    returnCode = SCAPI_COM.SelectApplet(bytAID(0), nAID, status)
                    Dim i_card_sn As String = Space(16)
                    Dim i_pre_perso As String = Space(20)
                    Dim i_perso As String = Space(20)
                    Dim i_chip As String = Space(20)
                    Dim i_os As String = Space(20)
                    ' Each info field gets a buffer of fixed size: 16 characters for the serial,
                    ' 20 for the others.
                    returnCode = SCAPI_COM.GetCardInfo(i_card_sn, i_chip, i_os, i_pre_perso, i_perso, status)
                    ' Keeps any padding from the buffer; Send9080 trims it before sending.
                    U_CID = i_card_sn
                End If

            Else
                msgBox.Text = msgBox.Text + Environment.NewLine + "[" & returnCode.ToString & "] " & status.ToString
                Exit Sub
            End If
        Catch ex As Exception
            msgBox.Text = msgBox.Text + Environment.NewLine + ex.Message
            Exit Sub
        End Try
        ' Replaces msgBox with a summary of the two IDs just read, then continues straight to the
        ' 9080 request.
        msgBox.Text = "Read Card Successed.. " + Environment.NewLine
        msgBox.Text = msgBox.Text + "PID : " & U_PID & " , CID : " & U_CID
        Send9080(sender)
    End Sub

    ''' <summary>
    ''' Builds the 9080 request from U_PID, U_CID and the organisation code, sends it with
    ''' AMI_REQUEST and parses the reply. An accepted reply stores the X-key and enables Button3,
    ''' which opens the PIN step. Failures are only written to msgBox, and the final line prints the
    ''' X-key as it stands.
    ''' </summary>
    Private Sub Send9080(sender As Object)

        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim timeout As Integer = 1000
        returnCode = 99
        status = -99
        ' Fixed five-character code, so the first branch below is the one taken.
        Dim OrgCode As String = "00887"
        Try
            Dim data9080 As String
            If OrgCode.Trim().Length() = 5 Then
                ' A 13-character PID and a 16-character serial give 4 + 13 + 16 + 5 = 38
                ' characters. The serial is trimmed here, so padding would shorten the request.
                data9080 = String.Format("{0}{1}{2}{3}", "9080", U_PID.Trim, U_CID.Trim, OrgCode.Trim)
            Else
                data9080 = String.Format("{0}{1}{2}{3}", "9080", U_PID.Trim, U_CID, "     ")
            End If
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine + data9080

            rcvd_len = 0
            ' 65536 bytes of unmanaged memory. AMI_REQUEST writes the reply into it and reports
            ' the byte count in rcvd_len. The buffer is freed on both branches below.
            rcvd_bfsize = (64 * 1024)
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)

            ' Sends the request with the buffer size so the reply is limited to that size, and
            ' with a timeout of 1000.
            returnCode = SCAPI.AMI_REQUEST("", data9080, data9080.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            If returnCode <> 0 Then
                Marshal.FreeHGlobal(rcvd_data)
                msgBox.Text = msgBox.Text + Environment.NewLine + "[rc=" & returnCode & "] [st=" & status.ToString & "]"
            Else
                ' A VB array bound is the upper index, so this holds rcvd_len + 1 bytes and the
                ' last one stays zero after the copy.
                Dim resp_data(rcvd_len) As Byte
                Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
                Marshal.FreeHGlobal(rcvd_data)

                rc9080 = New SCAPI.Recive9080(resp_data)

                ' Only "00000" counts as accepted. Any other status leaves U_XKEY unchanged and
                ' Button3 disabled, as FrmnonConnect left it.
                If rc9080.ReturnStatus5 <> "00000" Then
                    msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine + "[rs=" & rc9080.ReturnStatus5 & "]"
                Else
                    U_XKEY = rc9080.XKey32
                    Button3.Enabled = True
                End If
            End If
        Catch ex As Exception
            msgBox.Text = msgBox.Text + Environment.NewLine + ex.Message
        End Try

        ' Runs whether or not the request succeeded; an unset key prints as empty.
        msgBox.Text = msgBox.Text + Environment.NewLine + "X-KEY : " & U_XKEY

    End Sub

    ''' <summary>
    ''' Second login step. It verifies the PIN on the ADM applet, gets a match value bound to the
    ''' X-key, envelopes it with EnvelopeGMSx and then sends 9081. Each failed check writes to
    ''' msgBox and exits, so Send9081 runs only when every step has passed.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim verify_pin As Integer = 0
        Dim rand_num As Integer = 1
        Dim util As Utilities = New Utilities()
        Dim bytAID() As Byte = New Byte(64) {}
        Dim nAID As Integer
        Try
            ' Selects the ADM applet again, because GetInfoADM and VerifyPIN work on it and
            ' Button1_Click may have run well before this click.
            util.Str2Bin(ADM_AID, bytAID, nAID)
            returnCode = SCAPI_COM.SelectApplet(bytAID(0), nAID, status)

            Dim info As String = Space(5)
            Dim info_size As Integer = 0
            Dim pinfunc As String = Space(33)
            Dim pinfunc_size As Integer = 0
            returnCode = 99
            status = -99
            ' pinfunc_size reports how much PIN-function data the card returned; a size of 0 stops
            ' the login here.
            returnCode = SCAPI_OPE.GetInfoADM(info, info_size, pinfunc_size, pinfunc, status)
            If pinfunc_size = 0 Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "Cannot PIN Function"
                Exit Sub
            End If

            returnCode = 99
            status = -99
            Debug.WriteLine("Before Verify Pin Code.")
            Dim pin_left As Integer
            ' Called with rand_num 1 and verify_pin 0. On failure, the number of tries left is
            ' shown only when the status is SCAPI_STATUS_INCORRECT_PIN; other failures exit
            ' without a message.
            returnCode = SCAPI_OPE.VerifyPIN(rand_num, verify_pin, pin_left, status)
            If returnCode <> 0 Then
                If status = SCAPI_STATUS_INCORRECT_PIN Then
                    msgBox.Text = msgBox.Text + Environment.NewLine + "PIN Incorrect try = " & pin_left.ToString
                End If
                Exit Sub
            End If

            Dim match_index As Integer = 0
            Dim rand_number As Integer = 1
            Dim xkey_val As String = ""
            ' Converts the X-key from the 9080 reply with Bin2Str for 32 units, and takes
            ' xkey_size from the resulting string length.
            xkey_val = util.Bin2Str(U_XKEY, 32)
            Dim xkey_size As Integer = xkey_val.Length()

            Dim Gm_val As String = Space(64)
            Dim Gm_bfsize As Integer = 64
            Dim Gm_size As Integer = 0

            returnCode = 99
            status = -99
            ' Gm_val is a 64-space buffer that receives the match value, and Gm_bfsize tells the
            ' call its capacity.
            returnCode = SCAPI_OPE.GetMatchStatus(rand_number, match_index, xkey_val, xkey_size, Gm_val, Gm_bfsize, Gm_size, status)
            If returnCode <> 0 Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "Get Match Status Error " + status.ToString
                Exit Sub
            End If
            ' Here Gm_size, the size output, is treated as the match result and must equal
            ' MATCH_STATUS_MATCH before the value is used.
            If Gm_size <> MATCH_STATUS_MATCH Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "Match Status not match " + Gm_size.ToString
                Exit Sub
            End If
            GET_MATCH = Gm_val
            Dim output_val As String = Space(255)
            Dim output_bfsize As Integer = 255
            returnCode = 99
            status = -99
            ' Envelopes the match value with mode 1 into a 255-character buffer. The result
            ' becomes EGMX, which Send9081 sends.
            returnCode = SCAPI.EnvelopeGMSx(1, Gm_val, Gm_bfsize, output_val, output_bfsize, status)

            If returnCode <> 0 Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "Envelop not work"
                Exit Sub
            End If
            EGMX = output_val
        Catch ex As Exception
            ' sender is Button3 here, so its caption becomes the message title. The same sender is
            ' passed on to Send9081.
            MessageBox.Show(ex.Message, CType(sender, Button).Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        msgBox.Text = msgBox.Text + Environment.NewLine + "Get Match : " & GET_MATCH
        msgBox.Text = msgBox.Text + Environment.NewLine + "Envelop GMSx : " & EGMX
        Send9081(sender)

    End Sub

    ''' <summary>
    ''' Sends 9081 with the PID, serial, X-key and enveloped match value. On an accepted reply it
    ''' shows the T-key, opens the database through ConnectDB and switches the panel to the
    ''' logged-in layout, and that starts the Timer1 polling.
    ''' </summary>
    Private Sub Send9081(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim timeout As Integer = 1000
        Try
            ' The EGMX part is its trimmed length in decimal, a colon, then the trimmed text. With
            ' a 120-character EGMX, the request ends in "120:" followed by those characters, so
            ' the length is as many digits as the number needs.
            Dim data9081 As String = String.Format("{0}{1}{2}{3}{4}:{5}", "9081", U_PID.Trim(), U_CID.Trim(), U_XKEY.Trim(), EGMX.Trim.Length.ToString(), EGMX.Trim())
            rcvd_len = 0
            ' Same 64 KB reply buffer and free-on-both-branches pattern as Send9080.
            rcvd_bfsize = (64 * 1024)
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = 99
            status = -99
            returnCode = SCAPI.AMI_REQUEST("", data9081, data9081.Length(), rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            If returnCode <> 0 Then
                Marshal.FreeHGlobal(rcvd_data)
                msgBox.Text = msgBox.Text + Environment.NewLine + "[rc=" & status.ToString & "]"
            Else
                Dim resp_data(rcvd_len) As Byte
                Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
                Marshal.FreeHGlobal(rcvd_data)
                rc9081 = New SCAPI.Recive9081(resp_data)

                ' The key is copied into the TKEY box before the status is checked. Every later
                ' 5000 request reads TKEY.Text.
                T_KEY = rc9081.TKey32
                TKEY.Text = rc9081.TKey32

                If rc9081.ReturnStatus5 <> "00000" Then
                    msgBox.Text = msgBox.Text + Environment.NewLine + "[rs=" & rc9081.ReturnStatus5 & "]"
                Else
                    msgBox.Text = msgBox.Text + Environment.NewLine + "Authorize LOGIN Success"
                    ' Label12 shows the key only until ConnectDB replaces it with "Connected".
                    ' FrmConnect then hides Button3, so the login chain cannot be started again
                    ' from the panel.
                    Label12.Text = TKEY.Text.Trim
                    ConnectDB()
                    FrmConnect()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, CType(sender, Button).Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Manual lookup of the ID in txtSearchPID. It sends a service 001 request for the person and a
    ''' service 027 request for the address, merges them with GetData001 and shows the result.
    ''' Unlike the GetPersonalInfo functions, it writes nothing to linkage_log. Any exception,
    ''' including JSON or index errors from GetData001, appears in a message box titled with the
    ''' button caption.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "001" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        ' A local status that hides the class field; the AMI_REQUEST calls below update only this
        ' local.
        Dim status As Integer
        Try

            ' ******
            ' ******
            ' This my source code get personal info  -->> Begining
            ' ******
            ' ******

            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            ' The lookups wait with timeout 30, while the login requests use 1000.
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            ' Copies and frees the reply before returnCode is checked, so the unmanaged buffer is
            ' released on both outcomes.
            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "[rc=" & returnCode & "] [st=" & status & "]"
                Exit Sub
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData001 = rc5000.DataJSON

            service_code0 = "00023"
            service_code = "027"
            version_code = "01"
            '***Begining : argument revision more than data5000
            Dim data5000_027 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data_027 As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000_027, data5000_027.Length, rcvd_data_027, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data_027(rcvd_len) As Byte
            Marshal.Copy(rcvd_data_027, resp_data_027, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data_027)
            If returnCode <> 0 Then
                msgBox.Text = msgBox.Text + Environment.NewLine + "[rc=" & returnCode & "] [st=" & status & "]"
                Exit Sub
            End If
            Dim rc5000_027 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data_027)
            pData027 = rc5000_027.DataJSON

            ' ******
            ' ******
            ' This my source code get personal info  -->> End
            ' ******
            ' ******

            pd = GetData001(pData001, pData027)
            ' Shows only name, gender, nationality, age and address; the rest of the record stays
            ' in pd for printing.
            ShowPeopleDetail(pd)

            ' Replaces the whole msgBox log with the raw 027 JSON.
            msgBox.Text = pData027

        Catch ex As Exception
            MessageBox.Show(ex.Message, CType(sender, Button).Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the two replies onto a myPeople by position: values 0 to 25 come from the 001 record
    ''' and values 0 to 18 from the 027 record. So the records must list their properties in this
    ''' order and have at least 26 and 19 of them, or an index exception reaches the caller. It also
    ''' formats dates, builds one address line and stamps the officer and the current date.
    ''' </summary>
    Private Function GetData001(pData001 As String, pData027 As String) As myPeople
        Dim p As myPeople = New myPeople
        Dim tmp() As String = JsonValues(pData001)
        ' The ID comes from the search box rather than the record.
        p.peopleId = txtSearchPID.Text.Trim
        p.titleCode = tmp(0)
        p.titleDesc = tmp(1)
        p.titleName = tmp(2)
        p.titleSex = tmp(3)
        p.firstName = tmp(4)
        p.middleName = tmp(5)
        p.lastName = tmp(6)
        p.genderCode = tmp(7)
        p.genderDesc = tmp(8)
        p.dateOfBirth = tmp(9)
        Dim tt = p.dateOfBirth
        ' JsonValues turns a JSON null into the text "null", which is why the check compares
        ' against that string.
        If tt = "null" Then
            p.dateOfBirth = ""
        Else
            ' Expects yyyyMMdd. For "19850307", the year is "1985", the month is ConvertToTH("03")
            ' and the day is CLng("07") = 7, giving "7", then the month name, then "1985". The
            ' year is used as received.
            Dim yy As String = tt.Substring(0, 4)
            Dim mm As String = ConvertToTH(tt.Substring(4, 2))
            Dim dd As String = CLng(tt.Substring(6, 2))
            p.dateOfBirth = dd & " " & mm & " " & yy
        End If
        p.nationalityCode = tmp(10)
        p.nationalityDesc = tmp(11)
        p.ownerStatusDesc = tmp(12)
        p.statusOfPersonCode = tmp(13)
        p.statusOfPersonDesc = tmp(14)
        p.dateOfMoveIn = tmp(15)
        ' The move-in date is split into separate day, month and year parts, and only when it is
        ' not null; otherwise those parts keep their defaults.
        If p.dateOfMoveIn <> "null" Then
            p.ddOfMoveIn = CLng(p.dateOfMoveIn.Substring(6, 2))
            p.mmOfMoveIn = ConvertToTH(p.dateOfMoveIn.Substring(4, 2))
            p.yyyyOfMoveIn = p.dateOfMoveIn.Substring(0, 4)
        End If
        p.age = tmp(16)
        p.fatherPersonalID = tmp(17)
        p.fatherName = tmp(18)
        p.fatherNationalityCode = tmp(19)
        p.fatherNationalityDesc = tmp(20)
        p.motherPersonalID = tmp(21)
        p.motherName = tmp(22)
        p.motherNationalityCode = tmp(23)
        p.motherNationalityDesc = tmp(24)
        p.fullnameAndRank = tmp(25)

        'address
        Dim tmp2() As String = JsonValues(pData027)

        p.houseID = tmp2(0)
        p.houseNo = tmp2(1)
        p.houseType = tmp2(2)
        p.houseTypeDesc = tmp2(3)
        p.villageNo = tmp2(4)
        p.alleyWayCode = tmp2(5)
        p.alleyWayDesc = tmp2(6)
        p.alleyCode = tmp2(7)
        p.alleyDesc = tmp2(8)
        p.roadCode = tmp2(9)
        p.roadDesc = tmp2(10)
        p.subdistrictCode = tmp2(11)
        p.subdistrictDesc = tmp2(12)
        p.districtCode = tmp2(13)
        p.districtDesc = tmp2(14)
        p.provinceCode = tmp2(15)
        p.provinceDesc = tmp2(16)
        p.rcodeCode = tmp2(17)
        p.rcodeDesc = tmp2(18)

        ' Each non-null part adds itself and a space; a village number of "0" is left out. With
        ' house "12", village "0" and only a province description "P", the result is "12 P ", and
        ' the trailing space is kept.
        p.address = If(p.houseNo = "null", "", p.houseNo & " ")
        p.address &= If(p.villageNo = "0", "", "หมู่ที่ " & p.villageNo & " ")
        p.address &= If(p.alleyWayDesc = "null", "", p.alleyWayDesc & " ")
        p.address &= If(p.alleyDesc = "null", "", p.alleyDesc & " ")
        p.address &= If(p.roadDesc = "null", "", p.roadDesc & " ")
        p.address &= If(p.subdistrictDesc = "null", "", p.subdistrictDesc & " ")
        p.address &= If(p.districtDesc = "null", "", p.districtDesc & " ")
        p.address &= If(p.provinceDesc = "null", "", p.provinceDesc & " ")

        ' The officer is the name currently shown in lbOfficerName, as Button1_Click set it from
        ' the card.
        p.getByOfficer = lbOfficerName.Text
        ' The current four-digit year plus 543. The birth year above gets no such offset.
        Dim yyyy As String = Convert.ToInt32(DateTime.Now.ToString("yyyy")) + 543
        Dim mmNow As String = ConvertToTH(DateTime.Now.ToString("MM"))
        Dim ddNow As String = DateTime.Now.ToString("dd")

        ' The day keeps its leading zero here ("05"), unlike the CLng day used for the birth date.
        p.getGetDate = ddNow & " " & mmNow & " " & yyyy
        Return p
    End Function

    ''' <summary>The values of a Linkage Center JSON record in their order, a null as "null".</summary>
    Private Function JsonValues(pData As String) As String()
        ' TrimEnd removes trailing NUL characters and spaces before parsing. Invalid JSON throws
        ' from Parse into the caller's Catch. A nested value becomes its JSON text.
        Return Linq.JObject.Parse(pData.TrimEnd(ChrW(0), " "c)).Properties().Select(Function(f) If(f.Value.Type = Linq.JTokenType.Null, "null", f.Value.ToString())).ToArray()
    End Function

    ''' <summary>
    ''' Shows printForm with the latest lookup result; pd is Nothing before the first successful
    ''' Button2 lookup.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim f As printForm = New printForm(pd)
        f.ShowDialog(Me)
    End Sub
    Private Sub ShowPeopleDetail(pd As myPeople)
        ' Title and first name are joined with no space between them, and first and last name with
        ' one space.
        lbFullName.Text = pd.titleName & pd.firstName & " " & pd.lastName
        lbGender.Text = pd.genderDesc
        lbNation.Text = pd.nationalityDesc
        lbAge.Text = pd.age & " ปี"
        lbAddress.Text = pd.address
    End Sub
    ''' <summary>
    ''' Turns a two-digit month into its Thai name. Only the exact strings "01" to "12" match; "1"
    ''' or "13" returns an empty string.
    ''' </summary>
    Private Function ConvertToTH(p1 As String) As String
        Dim thM As String = ""
        If p1 = "01" Then : thM = "มกราคม"
        ElseIf p1 = "02" Then : thM = "กุมภาพันธ์"
        ElseIf p1 = "03" Then : thM = "มีนาคม"
        ElseIf p1 = "04" Then : thM = "เมษายน"
        ElseIf p1 = "05" Then : thM = "พฤษภาคม"
        ElseIf p1 = "06" Then : thM = "มิถุนายน"
        ElseIf p1 = "07" Then : thM = "กรกฎาคม"
        ElseIf p1 = "08" Then : thM = "สิงหาคม"
        ElseIf p1 = "09" Then : thM = "กันยายน"
        ElseIf p1 = "10" Then : thM = "ตุลาคม"
        ElseIf p1 = "11" Then : thM = "พฤศจิกายน"
        ElseIf p1 = "12" Then : thM = "ธันวาคม"
        End If
        Return thM
    End Function

    Private Sub Connect_To_MySQL_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Opens the shared connection, marks any earlier pending rows for this officer as closed and
    ''' starts the Timer1 polling. It returns True or False, but Send9081 ignores the result. If
    ''' Open or the update throws, the exception text is shown and Timer1 is never started, so no
    ''' requests are served.
    ''' </summary>
    Private Function ConnectDB()
        Try
            ' // Open MySQL connection
            connction.Open()
            Label12.Text = "Connected"

            ' // Update previous searching
            Dim update_search_status As MySqlCommand = New MySqlCommand
            With update_search_status
                .Connection = connction
                ' At login, earlier rows for this card with action 'search' become 'close'. Timer1
                ' therefore ignores requests that were left pending before this session.
                .CommandText = "update linkage_log set action='close' where action='search' AND card_id=@card_id"
                .Parameters.AddWithValue("@card_id", U_PID)
                .ExecuteNonQuery()
                .Dispose()
            End With

            ' // Timing start
            Timer1.Interval = 3500
            Timer1.Start()

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Serves a pending service 001 request found by Timer1. It sends the 001 and 027 requests for
    ''' the ID that Timer1 put in txtSearchPID, merges both JSON records with GetData001_01 and
    ''' inserts a 'search_ok' log row holding them. Errors from the requests are appended to Label12
    ''' and return False; exceptions show a message and return False. Timer1 ignores the return
    ''' value.
    ''' </summary>
    Private Function GetPersonalInfo001(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "001" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData001 = rc5000.DataJSON

            service_code0 = "00023"
            service_code = "027"
            version_code = "01"
            '***Begining : argument revision more than data5000
            Dim data5000_027 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data_027 As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000_027, data5000_027.Length, rcvd_data_027, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data_027(rcvd_len) As Byte
            Marshal.Copy(rcvd_data_027, resp_data_027, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data_027)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000_027 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data_027)
            pData027 = rc5000_027.DataJSON

            ' One JSON object made from both records, stored in the note column.
            Dim pData001_01 As String = GetData001_01(pData001, pData027)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    ' The new 'search_ok' row shares this officer's card_id and state 'true'. If
                    ' the table numbers it above the pending 'search' row, Timer1's newest-row
                    ' query stops returning that request, so it is served only once. A failed
                    ' insert leaves the 'search' row newest, and the next tick tries it again.
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", "001")
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData001_01)
                    ' user_id and org_id were copied into Label17 and Label16 by Timer1 from the
                    ' pending row.
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Removes every brace from both records, cuts the last character left in each and joins them
    ''' with a comma inside one new pair of braces. Braces inside values are removed as well.
    ''' </summary>
    Private Function GetData001_01(pData001 As String, pData027 As String) As String
        pData001 = pData001.Replace("{", "").Replace("}", "")
        pData027 = pData027.Replace("{", "").Replace("}", "")

        Return "{" & pData001.Substring(0, Len(pData001) - 1) & "," & pData027.Substring(0, Len(pData027) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 002 with a single 5000 request; its JSON, re-wrapped by GetData002_01, is
    ''' logged as 'search_ok'. The flow and error handling match GetPersonalInfo001.
    ''' </summary>
    Private Function GetPersonalInfo002(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "002" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData002 = rc5000.DataJSON

            Dim pData002_01 As String = GetData002_01(pData002)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData002_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes every brace, cuts the last remaining character and wraps the rest in one pair of
    ''' braces.
    ''' </summary>
    Private Function GetData002_01(pData002 As String) As String
        pData002 = pData002.Replace("{", "").Replace("}", "")

        Return "{" & pData002.Substring(0, Len(pData002) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 007 with a single 5000 request and logs the reply, re-wrapped by
    ''' GetData007_01, as 'search_ok'.
    ''' </summary>
    Private Function GetPersonalInfo007(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "007" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData007 = rc5000.DataJSON

            Dim pData007_01 As String = GetData007_01(pData007)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData007_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Like GetData002_01, but it also deletes every period, in values as well as keys.
    ''' </summary>
    Private Function GetData007_01(pData As String) As String
        pData = pData.Replace("{", "").Replace("}", "").Replace(".", "")

        Return "{" & pData.Substring(0, Len(pData) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 008 with a single 5000 request and logs the reply, re-wrapped by
    ''' GetData008_01, as 'search_ok'.
    ''' </summary>
    Private Function GetPersonalInfo008(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "008" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData008 = rc5000.DataJSON

            Dim pData008_01 As String = GetData008_01(pData008)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData008_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same re-wrapping as GetData002_01; periods are kept.
    ''' </summary>
    Private Function GetData008_01(pData As String) As String
        pData = pData.Replace("{", "").Replace("}", "")

        Return "{" & pData.Substring(0, Len(pData) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 009 with a single 5000 request and logs the reply, re-wrapped by
    ''' GetData009_01, as 'search_ok'.
    ''' </summary>
    Private Function GetPersonalInfo009(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "009" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData009 = rc5000.DataJSON

            Dim pData009_01 As String = GetData009_01(pData009)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData009_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as GetData007_01: braces and every period are removed before the last character is cut
    ''' and new braces are added.
    ''' </summary>
    Private Function GetData009_01(pData As String) As String
        pData = pData.Replace("{", "").Replace("}", "").Replace(".", "")

        Return "{" & pData.Substring(0, Len(pData) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 013 with a single 5000 request and logs the reply, re-wrapped by
    ''' GetData013_01, as 'search_ok'.
    ''' </summary>
    Private Function GetPersonalInfo013(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "013" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData013 = rc5000.DataJSON

            Dim pData013_01 As String = GetData013_01(pData013)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData013_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as GetData007_01, periods included.
    ''' </summary>
    Private Function GetData013_01(pData As String) As String
        pData = pData.Replace("{", "").Replace("}", "").Replace(".", "")

        Return "{" & pData.Substring(0, Len(pData) - 1) & "}"

    End Function

    ''' <summary>
    ''' Serves service 017 with a single 5000 request and logs the reply, re-wrapped by
    ''' GetData017_01, as 'search_ok'.
    ''' </summary>
    Private Function GetPersonalInfo017(sender As Object)
        Dim rcvd_len As Integer
        Dim rcvd_bfsize As Integer
        Dim service_code0 As String = "00023" ' hardcoe on 23 click button_2 send 5000 to argument
        Dim service_code As String = "017" ' this is meaning how to use
        Dim version_code As String = "01" 'hardcord 01
        Dim timeout As Integer
        Dim status As Integer
        Try
            ' // Read data from Device
            returnCode = 99
            status = -99
            rcvd_len = 0
            rcvd_bfsize = (64 * 1024)
            ' ***Begining : how to argument
            Dim data5000 As String = String.Format("{0}{1}{2}{3}{4}{5}", "5000", TKEY.Text.Trim, service_code0, version_code, service_code, txtSearchPID.Text.Trim())
            timeout = 30
            Dim rcvd_data As IntPtr = Marshal.AllocHGlobal(rcvd_bfsize)
            returnCode = SCAPI.AMI_REQUEST("", data5000, data5000.Length, rcvd_data, rcvd_bfsize, rcvd_len, timeout, status)
            msgBox.Text = msgBox.Text + Environment.NewLine + Environment.NewLine

            Dim resp_data(rcvd_len) As Byte
            Marshal.Copy(rcvd_data, resp_data, 0, rcvd_len)
            Marshal.FreeHGlobal(rcvd_data)
            If returnCode <> 0 Then
                Label12.Text = Label12.Text & " [rc=" & returnCode & "] [st=" & status & "]"
                Return False
            End If
            Dim rc5000 As SCAPI.Recive5000 = New SCAPI.Recive5000(resp_data)
            pData017 = rc5000.DataJSON

            Dim pData017_01 As String = GetData017_01(pData017)

            Try
                ' // Insert data to MySQL databases
                Dim insert_new_search As MySqlCommand = New MySqlCommand
                With insert_new_search
                    .Connection = connction
                    .CommandText = "INSERT INTO linkage_log(card_id,target_id,office_code,service_code,version_code,action,state,note,user_id,org_id) VALUES(@card_id,@target_id,@office_code,@service_code,@version_code,@action,@state,@note,@user_id,@org_id)"
                    .Parameters.AddWithValue("@card_id", U_PID)
                    .Parameters.AddWithValue("@target_id", txtSearchPID.Text.Trim)
                    .Parameters.AddWithValue("@office_code", service_code0)
                    .Parameters.AddWithValue("@service_code", service_code)
                    .Parameters.AddWithValue("@version_code", version_code)
                    .Parameters.AddWithValue("@action", "search_ok")
                    .Parameters.AddWithValue("@state", "true")
                    .Parameters.AddWithValue("@note", pData017_01)
                    .Parameters.AddWithValue("@user_id", Label17.Text.Trim)
                    .Parameters.AddWithValue("@org_id", Label16.Text.Trim)
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                Return True
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return False
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as GetData002_01; periods are kept.
    ''' </summary>
    Private Function GetData017_01(pData As String) As String
        pData = pData.Replace("{", "").Replace("}", "")

        Return "{" & pData.Substring(0, Len(pData) - 1) & "}"

    End Function
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Try
            ' Application.Exit raises FormClosing on the open form, so the confirmation there
            ' still decides whether the program exits.
            Application.Exit()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Asks before closing, and No cancels the close. Yes closes the shared connection and stops
    ''' Timer1 so no poll runs against a closed connection.
    ''' </summary>
    Private Sub MOJAMI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If MessageBox.Show("คุณต้องการปิดโปรแกรมใช่หรือไม่?", "ปิดโปรแกรม?", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            e.Cancel = True
        Else
            Try
                connction.Close()
                Label12.Text = "Not Connected"
                Timer1.Stop()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Polling step that reads this officer's newest row for today with state 'true'. If its action
    ''' is 'search', it copies the requester and target into the form and calls the GetPersonalInfo
    ''' function for the office, service and version code.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Dim dataAdapter As New MySqlDataAdapter
            Dim statement As String
            ' Filters on card_id and today's date, then takes only the highest id. Older pending
            ' rows are skipped while a newer one exists.
            statement = "SELECT * FROM linkage_log WHERE card_id=@card_id AND DATE(time)=CURDATE() AND state='true' order by id DESC limit 1"

            Dim sqlComm As New MySqlCommand()
            sqlComm.Connection = connction
            sqlComm.CommandText = statement
            sqlComm.Parameters.AddWithValue("@card_id", U_PID)

            dataAdapter.SelectCommand = sqlComm
            Dim reader As MySqlDataReader
            reader = sqlComm.ExecuteReader

            If reader.HasRows = True Then
                reader.Read()
                ' Positional reads that follow the table's column order: 6 is action, 2 the target
                ' ID, 3 to 5 the office, service and version codes, 10 and 11 the user and
                ' organisation.
                If reader(6).ToString = "search" Then
                    Label12.Text = "Browser Searching"
                    Label16.Text = reader(11).ToString
                    Label17.Text = reader(10).ToString
                    txtSearchPID.Text = reader(2).ToString
                    ' Every code must match exactly, including office "00023" and version "01".
                    ' Any other combination falls through to the not-supported branch.
                    If reader(3).ToString = "00023" And reader(4).ToString = "001" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 001)"
                        ' The reader is closed before the handler runs, because the handler's
                        ' INSERT uses the same connection, which cannot run a command while a
                        ' reader is open on it.
                        reader.Close()
                        GetPersonalInfo001(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "002" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 002)"
                        reader.Close()
                        GetPersonalInfo002(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "007" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 007)"
                        reader.Close()
                        GetPersonalInfo007(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "008" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 008)"
                        reader.Close()
                        GetPersonalInfo008(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "009" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 009)"
                        reader.Close()
                        GetPersonalInfo009(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "013" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 013)"
                        reader.Close()
                        GetPersonalInfo013(sender)
                    ElseIf reader(3).ToString = "00023" And reader(4).ToString = "017" And reader(5).ToString() = "01" Then
                        Label12.Text = "Connected (Service ID: 017)"
                        reader.Close()
                        GetPersonalInfo017(sender)
                    Else
                        ' The row is left unchanged, so while it stays the newest it is read again
                        ' on every tick and the label keeps showing this message.
                        Label12.Text = "Connected (Service Not Support)"
                        reader.Close()
                    End If
                Else
                    reader.Close()
                End If
            Else
                reader.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the card read once through Button1's handler, then stops the timer so the read is not
    ''' repeated.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Button1.PerformClick()
        Timer2.Stop()
    End Sub
    ''' <summary>
    ''' Logged-in layout: hides the login button and shows the logout prompt, the picture, the label
    ''' and Button6.
    ''' </summary>
    Private Function FrmConnect()
        Button3.Visible = False
        Label13.Text = "กรุณาคลิกที่รูปกากบาท และถอดบัตรสมาร์ทการ์ด"
        Label14.Text = "เพื่อออกจากระบบ"
        PictureBox2.Visible = True
        Label15.Visible = True
        Button6.Visible = True
        Return True
    End Function
    ''' <summary>
    ''' Logged-out layout: Button3 is visible but disabled until Send9080 gets an accepted reply,
    ''' and the logout controls are hidden.
    ''' </summary>
    Private Function FrmnonConnect()
        Button3.Enabled = False
        Button3.Visible = True
        Label13.Text = "กรุณาเสียบบัตรสมาร์ทการ์ด และคลิกที่รูปกุญแจ"
        Label14.Text = "เพื่อเข้าสู่ระบบ"
        PictureBox2.Visible = False
        Label15.Visible = False
        Button6.Visible = False
        Return True
    End Function

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click

    End Sub

    Private Sub TKEY_Click(sender As Object, e As EventArgs) Handles TKEY.Click

    End Sub

    Private Sub Label17_Click(sender As Object, e As EventArgs) Handles Label17.Click

    End Sub
End Class
