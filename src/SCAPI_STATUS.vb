''' <summary>
''' Maps a SCAPI status code to SCAPI_STATUS1's text. Any code that SCAPI_STATUS1 does not know
''' gives "Unknow Status", as AMI_STATUS does, so callers can fall back to AMI_STATUS.
''' </summary>
Public Class SCAPI_STATUS

    Public Function GetStatus(ByVal status As Long) As String
        GetStatus = GetSCAPIErrText(status)
        If GetStatus = "UNKNOWN ERROR" Then GetStatus = "Unknow Status"
    End Function

End Class
