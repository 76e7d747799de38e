''' <summary>
''' Represents one e-mail account of a zone: its ID, an active flag, a trimmed account name, and a
''' collection of camera images. The camera collection is created in the constructor, so
''' CameraImages is never Nothing until the object is finalized.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsZoneEmailAccount_NET.dsZoneEmailAccount")> Public Class dsZoneEmailAccount
	Private mCameras As dsEmailCameraImages
	Private mlEmailId As Integer
	Private mbAccountActive As Boolean
	Private msAccountName As String
	
	
	
	''' <summary>
	''' Replaces the collection instead of emptying it. A reference obtained earlier from
	''' CameraImages still points at the old collection with its old contents.
	''' </summary>
	Friend Sub DeleteAllCameras()
		mCameras = New dsEmailCameraImages
	End Sub
	
	
	Public Property EmailId() As Integer
        Get
            Return mlEmailId
        End Get
        Set(ByVal Value As Integer)
            mlEmailId = Value
        End Set
	End Property
	
	Public ReadOnly Property CameraImages() As dsEmailCameraImages
        Get
            Return mCameras
        End Get
    End Property
	
	Public Property Active() As Boolean
        Get
            Return mbAccountActive
        End Get
        Set(ByVal Value As Boolean)
            mbAccountActive = Value
        End Set
    End Property
	
	
	Public Property AccountName() As String
        Get
            Return msAccountName
        End Get
        Set(ByVal Value As String)
            ' Trimming here means the owning collection's keys, built from LCase of this name,
            ' match keys built from trimmed input.
            msAccountName = Trim(Value)
        End Set
    End Property
	
	
	Private Sub Class_Initialize_Renamed()
		mCameras = New dsEmailCameraImages
		
		
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		mCameras = Nothing
	End Sub
	
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
