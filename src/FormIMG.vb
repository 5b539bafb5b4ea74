''' <summary>
''' A window whose PictureBox1 shows the face image that GetJsonData's Button7 fetches.
''' </summary>
Public Class FormIMG

End Class
