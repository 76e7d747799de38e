''' <summary>
''' Describes one storage location on a computer, with its drive, sizes in MB, availability, type
''' and flags, mostly as plain properties. Only MinFreeMB, ReservedForStorage and the flags value
''' take part in the edit cycle. MakeCopy snapshots them, Changed compares against that snapshot and
''' UndoChanges restores it, so MakeCopy must run first. ComputerName resolves the owning computer
''' through the dsSystem set via System_Renamed, and PrepareDestroy drops both references.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsStorageLocation_NET.dsStorageLocation")> Public Class dsStorageLocation
	
	''' <summary>
	''' Snapshot copies of MinFreeMB, ReservedForStorage and mlFlags. MakeCopy fills them and
	''' UndoChanges and Changed read them; they stay 0 or False until MakeCopy runs.
	''' </summary>
	Private mvarMinFreeMB2 As Integer
	Private mvarReservedForStorage2 As Boolean
	Private mlflags2 As Integer
	
	Private mlFlags As Integer
	
	Private msLastUpdateTime As String
	
	Public Property CacheUsed() As Boolean
		Get
			' True exactly when the flags value is 0, so a Flags value such as 2 reads as False.
			CacheUsed = (mlFlags = 0)
		End Get
		Set(ByVal Value As Boolean)
			' Writes 0 or 1 over the whole flags value, so any other value previously set through
			' Flags is lost.
			If Value Then
				mlFlags = 0
			Else
				mlFlags = 1
			End If
		End Set
	End Property
	
	Friend Property Flags() As Integer
        Get
            Flags = mlFlags
        End Get
        Set(ByVal Value As Integer)
            mlFlags = Value
        End Set
    End Property
	
	
	Public Property LastUpdateTime() As String
		Get
			LastUpdateTime = msLastUpdateTime
		End Get
		Set(ByVal Value As String)
			msLastUpdateTime = Value
		End Set
	End Property

	Dim mobjSystem As dsSystem
	Dim mobjComputer As dsComputer
	
	Public ReadOnly Property ComputerName() As String
		Get
			' Returns an empty string when no dsSystem has been attached through System_Renamed.
			ComputerName = ""
			If Not mobjSystem Is Nothing Then
				' Looks the computer up by mvarComputerID only on first use and keeps it, so later
				' changes to ComputerId do not refresh the cached computer.
				If mobjComputer Is Nothing Then
					' Try to find the computer
					mobjComputer = mobjSystem.Computers.GetByComputerID(mvarComputerID)
				End If
				ComputerName = mobjComputer.ComputerName
			End If
		End Get
	End Property
	
	Friend Property System_Renamed() As dsSystem
		Get
			System_Renamed = mobjSystem
		End Get
		Set(ByVal Value As dsSystem)
			mobjSystem = Value
		End Set
	End Property
	
	Private mvarID As Integer
	Private mvarComputerID As Integer
	Private mvarStorageType As Short
	Private mvarDrive As String
	Private mvarMinFreeMB As Integer
	Private mvarTotalMB As Integer
	Private mvarUnusedMB As Integer
	Private mvarAvailable As Boolean
	Private mvarReservedForStorage As Boolean
    Private mvarLastRequestMB As Integer
	
	Public Property LastRequestMB() As Integer
        Get
            LastRequestMB = mvarLastRequestMB
        End Get
        Set(ByVal Value As Integer)
            mvarLastRequestMB = Value
        End Set
    End Property

	Public Property ReservedForStorage() As Boolean
        Get
            ReservedForStorage = mvarReservedForStorage
        End Get
        Set(ByVal Value As Boolean)
            mvarReservedForStorage = Value
        End Set
    End Property
	Public Property Available() As Boolean
        Get
            Available = mvarAvailable
        End Get
        Set(ByVal Value As Boolean)
            mvarAvailable = Value
        End Set
    End Property
	Public Property UnusedMB() As Integer
        Get
            UnusedMB = mvarUnusedMB
        End Get
        Set(ByVal Value As Integer)
            mvarUnusedMB = Value
        End Set
    End Property
	Public Property TotalMB() As Integer
        Get
            TotalMB = mvarTotalMB
        End Get
        Set(ByVal Value As Integer)
            mvarTotalMB = Value
        End Set
    End Property
	Public Property MinFreeMB() As Integer
        Get
            MinFreeMB = mvarMinFreeMB
        End Get
        Set(ByVal Value As Integer)
            mvarMinFreeMB = Value
        End Set
    End Property
	Public Property Drive() As String
        Get
            Drive = mvarDrive
        End Get
        Set(ByVal Value As String)
            mvarDrive = Value
        End Set
    End Property
	Public Property StorageType() As Short
        Get
            StorageType = mvarStorageType
        End Get
        Set(ByVal Value As Short)
            mvarStorageType = Value
        End Set
    End Property
	Public Property ComputerId() As Integer
        Get
            ComputerId = mvarComputerID
        End Get
        Set(ByVal Value As Integer)
            mvarComputerID = Value
        End Set
    End Property
	Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property
	
	''' <summary>
	''' Call before editing. Only these three fields are snapshotted, so edits to drive, sizes or
	''' availability are neither detected by Changed nor reverted by UndoChanges.
	''' </summary>
	Friend Sub MakeCopy()
		mvarMinFreeMB2 = mvarMinFreeMB
		mvarReservedForStorage2 = mvarReservedForStorage
        mlflags2 = mlFlags
	End Sub
	
	''' <summary>
	''' Restores the three snapshotted fields; without a prior MakeCopy they are reset to 0 and
	''' False.
	''' </summary>
	Friend Sub UndoChanges()
		mvarMinFreeMB = mvarMinFreeMB2
		mvarReservedForStorage = mvarReservedForStorage2
        mlFlags = mlflags2
	End Sub
	
	''' <summary>
	''' Each field is checked against its copy. For example, MinFreeMB 500 against a snapshot of 400
	''' gives True whatever the other two hold.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim bChanged As Boolean
		bChanged = False
		If mvarMinFreeMB <> mvarMinFreeMB2 Then
			bChanged = True
		End If
		If mvarReservedForStorage <> mvarReservedForStorage2 Then
			bChanged = True
		End If
        If mlFlags <> mlflags2 Then
            bChanged = True
        End If
		Changed = bChanged
	End Function

	Private Sub Class_Initialize_Renamed()
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' After the references are cleared, ComputerName returns an empty string until System_Renamed
	''' is set again.
	''' </summary>
	Friend Sub PrepareDestroy()
		If Not mobjComputer Is Nothing Then
			mobjComputer = Nothing
		End If
		If Not mobjSystem Is Nothing Then
			mobjSystem = Nothing
		End If
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		If Not mobjComputer Is Nothing Then
			mobjComputer = Nothing
		End If
		If Not mobjSystem Is Nothing Then
			mobjSystem = Nothing
		End If
	End Sub
End Class
