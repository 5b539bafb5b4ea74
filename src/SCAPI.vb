Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' The scapi_ope.dll entry points that SCAPI_COM and SCAPI_OPE do not declare, the AMI_REQUEST
''' request and reply structures, and the readers of the Linkage Center's reply bytes. A reply is
''' the request code (4 bytes), the return status (5 bytes, "00000" for success) and the payload.
''' </summary>
Public Class SCAPI

    ''' <summary>
    ''' Declare imports marshal String arguments as ANSI text by default, so in_buf and out_buf
    ''' travel as single-byte character buffers and out_size and status come back through their
    ''' ByRef slots.
    ''' </summary>
    Declare Function EnvelopeGMSx Lib "scapi_ope.dll" _
        (ByVal mode As Integer, ByVal in_buf As String, ByVal in_size As Integer,
         ByVal out_buf As String, ByRef out_size As Integer, ByRef status As Integer) As Short

    Declare Function GetRMAC Lib "scapi_ope.dll" _
        (ByVal in_buf As String, ByVal in_size As Integer,
         ByVal out_buf As String, ByRef out_size As Integer, ByRef status As Integer) As Short

    ''' <summary>
    ''' The three AMI_REQUEST overloads bind to one entry point and are chosen by argument types.
    ''' This one sends a text request and writes the reply into memory the caller allocates, as
    ''' FormDriver.Ami does with a 65536-byte AllocHGlobal block passed with 65536 as reply_bfsize.
    ''' </summary>
    Declare Function AMI_REQUEST Lib "scapi_ope.dll" _
        (ByVal server As String, ByVal request As String, ByVal request_size As Integer,
         ByVal reply As IntPtr, ByVal reply_bfsize As Integer, ByRef reply_size As Integer,
         ByVal timeout As Integer, ByRef status As Integer) As Short

    ''' <summary>
    ''' The structure overloads pass each request and reply by reference as one flat block: GetPOP
    ''' is 4+9+4+48+1+1+61+13+16+32 = 189 bytes and ReplyPOP is 13+100+100+255 = 468 bytes.
    ''' </summary>
    Declare Function AMI_REQUEST Lib "scapi_ope.dll" _
        (ByVal server As String, ByRef request As GetPOP, ByVal request_size As Integer,
         ByRef reply As ReplyPOP, ByVal reply_bfsize As Integer, ByRef reply_size As Integer,
         ByVal timeout As Integer, ByRef status As Integer) As Short

    ''' <summary>
    ''' Get5000 is 4+32+5+2+3+13 = 59 bytes and Reply5000 is 4+5+16384 = 16393 bytes, so the reply's
    ''' data area caps the payload at 16384 bytes.
    ''' </summary>
    Declare Function AMI_REQUEST Lib "scapi_ope.dll" _
        (ByVal server As String, ByRef request As Get5000, ByVal request_size As Integer,
         ByRef reply As Reply5000, ByVal reply_bfsize As Integer, ByRef reply_size As Integer,
         ByVal timeout As Integer, ByRef status As Integer) As Short

    ''' <summary>
    ''' Gives "" for a missing reply or a start at or past its end, and clamps size to what remains,
    ''' so a short reply yields truncated text instead of an exception; for example, a 12-byte reply
    ''' read at 9 for 32 decodes only 3 bytes.
    ''' </summary>
    Private Shared Function Field(reply As Byte(), start As Integer, size As Integer) As String
        If reply Is Nothing OrElse reply.Length <= start Then Return ""
        Return Encoding.UTF8.GetString(reply, start, Math.Min(size, reply.Length - start))
    End Function

    ''' <summary>
    ''' Reads the status from bytes 4 to 8 and the 32-byte X-key from byte 9 onward; a reply shorter
    ''' than 41 bytes gives a shorter key.
    ''' </summary>
    Public Class Recive9080
        Public ReturnStatus5 As String
        Public XKey32 As String
        Public Sub New(reply As Byte())
            ReturnStatus5 = Field(reply, 4, 5)
            XKey32 = Field(reply, 9, 32)
        End Sub
    End Class

    ''' <summary>
    ''' Same layout as Recive9080, with the T-key in the 32 bytes after the status.
    ''' </summary>
    Public Class Recive9081
        Public ReturnStatus5 As String
        Public TKey32 As String
        Public Sub New(reply As Byte())
            ReturnStatus5 = Field(reply, 4, 5)
            TKey32 = Field(reply, 9, 32)
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the echoed request code as well, and passes Integer.MaxValue so Field returns
    ''' everything after the status as DataJSON, whatever its length.
    ''' </summary>
    Public Class Recive5000
        Public ReActioCode4 As String
        Public ReturnStatus5 As String
        Public DataJSON As String
        Public Sub New(reply As Byte())
            ReActioCode4 = Field(reply, 0, 4)
            ReturnStatus5 = Field(reply, 4, 5)
            DataJSON = Field(reply, 9, Integer.MaxValue)
        End Sub
    End Class

    ''' <summary>
    ''' Only the status is read; the bytes after it are ignored.
    ''' </summary>
    Public Class Recive5090
        Public ReturnStatus5 As String
        Public Sub New(reply As Byte())
            ReturnStatus5 = Field(reply, 4, 5)
        End Sub
    End Class

    ''' <summary>
    ''' With sequential layout and ByValArray, each field is inlined at its SizeConst length in
    ''' declaration order. Each array must hold exactly that many elements when marshaled, or the
    ''' marshaler throws.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure GetPOP
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Reqno As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Public ReqId As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public ReqPw As Byte()
        ''' <summary>
        ''' ReqKey is the widest request field at 48 bytes; it starts after the 4+9+4 = 17 bytes
        ''' before it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)> Public ReqKey As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public ReplyCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public ReqLevel As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=61)> Public ActiveField As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)> Public ReqPID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Public ReqCID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Public ReqXXX As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure ReplyPOP
        ''' <summary>
        ''' PID, FNAME and LNAME are fixed-width byte fields, so the text read from them may carry
        ''' trailing padding.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)> Public PID As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public FNAME As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)> Public LNAME As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Public HDesc As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure Get5000
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Code As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Public XKey As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Public OfficeCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public VersionCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Public ServiceCode As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)> Public PID As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure Reply5000
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Reqno As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Public returnCode As Byte()
        ''' <summary>
        ''' Data follows the 9 bytes of request code and return code, which matches the offset that
        ''' Recive5000 uses for DataJSON.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16384)> Public Data As Byte()
    End Structure

End Class
