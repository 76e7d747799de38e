''' <summary>
''' Wraps one digital input point ID so it can be held as a keyed item in the digital point
''' collection class.
''' </summary>
Friend Class dsZoneDigitalConfig
	Private mvarDigitalPointID As Integer
	
	Public Property DigitalPointID() As Integer
        Get
            Return mvarDigitalPointID
        End Get
        Set(ByVal Value As Integer)
            mvarDigitalPointID = Value
        End Set
	End Property
End Class
