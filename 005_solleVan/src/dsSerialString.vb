''' <summary>
''' Holds a single serial string paired with an integer ID; both properties read and write their
''' backing fields directly, with no trimming, case change or validation on assignment.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsSerialString_NET.dsSerialString")> Public Class dsSerialString
	
	Private mvarSerialID As Integer
	Private mvarSerialString As String
	
	Public Property SerialString() As String
        Get
            SerialString = mvarSerialString
        End Get
        Set(value As String)
            mvarSerialString = Value
        End Set
    End Property
	
	Public Property SerialID() As Integer
        Get
            SerialID = mvarSerialID
        End Get
        Set(value As Integer)
            mvarSerialID = Value
        End Set
    End Property
End Class
