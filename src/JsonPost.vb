Imports Newtonsoft.Json
Imports System.Text

Public Class JsonPost

    ''' <summary>
    ''' Set once by the constructor; every postData call on this instance sends to it.
    ''' </summary>
    Dim urlToPost As String = ""
    Public Sub New(ByVal urlToPost As String)
        Me.urlToPost = urlToPost
    End Sub

    ''' <summary>
    ''' Any exception, including an HTTP error reply, is printed to the console and gives False.
    ''' </summary>
    Public Function postData(ByVal dictData As Dictionary(Of String, Object)) As Boolean
        Dim webClient As New System.Net.WebClient
        Try
            webClient.Headers("content-type") = "application/json"

            Dim byRequest As Byte()
            ' The dictionary becomes indented JSON, sent as UTF-8 bytes in the request body.
            Dim dataToPost As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(dictData, Formatting.Indented))
            byRequest = webClient.UploadData(urlToPost, "post", dataToPost)
            ' The reply body is decoded with the platform default encoding, not UTF-8.
            System.Console.WriteLine(Encoding.Default.GetString(byRequest))
            Return True
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
            Return False
        Finally
            ' Runs on success and failure alike, so each call builds and frees its own client.
            webClient.Dispose()
        End Try
    End Function

End Class
