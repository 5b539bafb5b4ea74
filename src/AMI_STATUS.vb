''' <summary>
''' Maps numeric status codes to readable text. The class holds hexadecimal constants in two groups,
''' common codes and manager codes, and GetStatus compares a given code against each constant to
''' return its label. Constants are implicitly shared, but GetStatus is an instance method, so a
''' caller needs an AMI_STATUS object to translate a code.
''' </summary>
Public Class AMI_STATUS

    ' Common status codes
    Public Const REQUEST_TIMEOUT As Long = &H65
    Public Const CONNECT_LOST As Long = &H66
    Public Const CANT_START_SERVER As Long = &H67
    Public Const CONNECTION_FULL As Long = &H69
    Public Const CANT_CONNECT As Long = &H6B
    Public Const NO_REQUEST_CONNECTION As Long = &H6D
    Public Const SEND_ERROR As Long = &H6F
    Public Const RECV_ERROR As Long = &H71
    Public Const MESSAGE_TOO_LARGE As Long = &H73

    ' Manager status codes
    Public Const UNKNOWN_MODE As Long = &HC9
    Public Const WRONG_MODE As Long = &HCB


    Public Function GetStatus(ByVal status As Long) As String
        GetStatus = ""
        ' Convert status code to string and return
        Select Case (status)
            Case AMI_STATUS.REQUEST_TIMEOUT
                GetStatus = "REQUEST TIMEOUT"
            Case AMI_STATUS.CONNECT_LOST
                GetStatus = "CONNECT LOST"
            Case AMI_STATUS.CANT_START_SERVER
                GetStatus = "CAN'T START SERVER"
            Case AMI_STATUS.CONNECTION_FULL
                GetStatus = "CONNECTION FULL"
            Case AMI_STATUS.CANT_CONNECT
                GetStatus = "CAN'T CONNECT"
            Case AMI_STATUS.NO_REQUEST_CONNECTION
                GetStatus = "NO REQUEST CONNECTION"
            Case AMI_STATUS.SEND_ERROR
                GetStatus = "SEND ERROR"
            Case AMI_STATUS.RECV_ERROR
                GetStatus = "RECV ERROR"
            Case AMI_STATUS.MESSAGE_TOO_LARGE
                GetStatus = "MESSAGE TOO LARGE"
            Case AMI_STATUS.UNKNOWN_MODE
                GetStatus = "UNKNOWN MODE"
            Case AMI_STATUS.WRONG_MODE
                GetStatus = "WRONG MODE"
            ' Any value that equals none of the constants lands here, for example &H68, which sits
            ' between two defined codes. A caller cannot tell such values apart from one another.
            Case Else
                GetStatus = "Unknow Status"
        End Select
    End Function

End Class
