Option Strict Off
Option Explicit On

Imports solleVan.modGlobals
''' <summary>
''' Holds one throttle-exempt address plus a saved copy, so edits can be detected and undone.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsThrottleExemptIP_NET.dsThrottleExemptIP")>
Public Class dsThrottleExemptIP
	
	Private msOriginalIP As String 'what the IP address was before I tried to change it.
	Private msCurrentIP As String 'current value of IP address
	
	Friend Sub SaveCopy()
		'set the original value of the item.
		msOriginalIP = msCurrentIP
	End Sub
	
	Friend Function Changed() As Boolean
		'has the current value different from the original one?
		Changed = (msOriginalIP <> msCurrentIP)
	End Function
	
	''' <summary>
	''' Before any SaveCopy, this resets the address to empty.
	''' </summary>
	Friend Sub UndoChanges()
		'if the user wants to undo changes.
		'only works once changes have been posted (saved) to database for the first time as it's
		'original value is set in SaveCopy
		msCurrentIP = msOriginalIP
	End Sub
	
	Friend Function IsNewAddress() As Boolean
		'used in Servers Item and updating this in the database.
		'if a new address then use insert query, else use an update query.
		If Changed Then
			' An empty saved copy means the address was never stored, so the change needs an
			' insert.
			IsNewAddress = (msOriginalIP = "")
		Else
			IsNewAddress = False
		End If
	End Function
	
	Friend ReadOnly Property OriginalAddress() As String
		Get
			OriginalAddress = Trim(msOriginalIP)
		End Get
	End Property
	
	''' <summary>
	''' Invalid input is ignored and the previous address kept; valid input is stored trimmed, so
	''' the saved copy is trimmed too.
	''' </summary>
	Public Property TCPIPAddress() As String
		'these strings should be valid!!!!!
		Get
			TCPIPAddress = Trim(msCurrentIP)
		End Get
		Set(ByVal Value As String)
			'validation when user enters it , use the modGlobals routine.
			If IPAddressIsValid(Value) Then
				msCurrentIP = Trim(Value)
			End If
		End Set
	End Property
	
	
	Private Sub Class_Initialize_Renamed()
		'invalid values when created.
		'set to something so OK
		msOriginalIP = "" 'invalid
		msCurrentIP = "" 'invalid
	End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
