''' <summary>
''' Holds one serial setting as an integer ID and a text string. The string is trimmed of leading
''' and trailing spaces whenever it is assigned.
''' </summary>
Friend Class dsSerialConfig
    Private mvarSerialID As Integer
    Private mvarSerialString As String

    Property SerialString() As String
        Get
            SerialString = mvarSerialString
        End Get
        Set(ByVal Value As String)
            mvarSerialString = Trim(Value)
        End Set
    End Property
    Property SerialID() As Integer
        Get
            SerialID = mvarSerialID
        End Get
        Set(ByVal Value As Integer)
            mvarSerialID = Value
        End Set
    End Property

End Class
