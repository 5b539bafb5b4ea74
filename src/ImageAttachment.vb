''' <summary>
''' Holds an image string and its accompanying type string as a plain pair of read-write properties,
''' with no validation or conversion.
''' </summary>
Public Class ImageAttachment
    Private _image As String
    Private _mineType As String


    Public Property image As String
        Get
            image = _image
        End Get
        Set(value As String)
            _image = value
        End Set
    End Property

    Public Property mineType As String
        Get
            mineType = _mineType
        End Get
        Set(value As String)
            _mineType = value
        End Set
    End Property

End Class
