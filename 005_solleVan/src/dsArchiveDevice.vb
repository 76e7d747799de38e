' Holds one archive device's settings along with a snapshot used for change tracking. MakeCopy
' saves the name, active flag, drive ID and reserved-for-restore flag into the fields ending in 2.
' Changed compares the current values against that snapshot, and UndoChanges copies the snapshot
' back. MaintenanceMode and ArchiveDeviceId are not part of the snapshot, so editing them never
' counts as a change and is never undone.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("dsArchiveDevice_NET.dsArchiveDevice")> Public Class dsArchiveDevice
    ''' <summary>
    ''' These snapshot fields are written only by MakeCopy. Before it is first called they hold
    ''' Nothing, False and 0, so Changed compares against those defaults.
    ''' </summary>
    Private msArchiveDeviceName2 As String
    Private mbActive2 As Boolean
    Private miDriveId2 As Short
    Private mbReservedForRestore2 As Boolean
    Private mbMaintenanceMode As Boolean

    Private mbReservedForRestore As Boolean
    Private mvarArchiveDeviceId As Integer
    Private mvarArchiveDeviceName As String
    Private mvarActive As Boolean
    Private mvarDriveId As Short

    ''' <summary>
    ''' Looks only at the reserved-for-restore flag, unlike Changed, which checks all four tracked
    ''' fields.
    ''' </summary>
    Friend Function ReservedForRestoreChanged() As Boolean
        ReservedForRestoreChanged = Not (mbReservedForRestore2 = mbReservedForRestore)
    End Function

    Public Property MaintenanceMode() As Boolean
        Get
            MaintenanceMode = mbMaintenanceMode
        End Get
        Set(ByVal Value As Boolean)
            mbMaintenanceMode = Value
        End Set
    End Property

    Public Property ReservedForRestore() As Boolean
        Get
            ReservedForRestore = mbReservedForRestore
        End Get
        Set(ByVal value As Boolean)
            mbReservedForRestore = value
        End Set
    End Property

    Public Property DriveID() As Short
        Get
            DriveID = mvarDriveId
        End Get
        Set(ByVal Value As Short)
            mvarDriveId = Value
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Active = mvarActive
        End Get
        Set(ByVal Value As Boolean)
            mvarActive = Value
        End Set
    End Property
    Public Property ArchiveDeviceName() As String
        Get
            ArchiveDeviceName = mvarArchiveDeviceName
        End Get
        Set(ByVal Value As String)
            mvarArchiveDeviceName = Value
        End Set
    End Property
    Public Property ArchiveDeviceId() As Integer
        Get
            ArchiveDeviceId = mvarArchiveDeviceId
        End Get
        Set(ByVal Value As Integer)
            mvarArchiveDeviceId = Value
        End Set
    End Property

    ''' <summary>
    ''' The name is compared with VB string rules, so an empty name against a Nothing snapshot does
    ''' not count as a change.
    ''' </summary>
    Public Function Changed() As Boolean
        Dim bolDataChanged As Boolean
        bolDataChanged = False
        'check to see if any property has been changed
        If mvarArchiveDeviceName <> msArchiveDeviceName2 Then bolDataChanged = True
        If mvarActive <> mbActive2 Then bolDataChanged = True
        If miDriveId2 <> mvarDriveId Then bolDataChanged = True
        If mbReservedForRestore2 <> mbReservedForRestore Then bolDataChanged = True
        Changed = bolDataChanged
    End Function

    Public Sub UndoChanges()
        mbReservedForRestore = mbReservedForRestore2
        mvarArchiveDeviceName = msArchiveDeviceName2
        mvarActive = mbActive2
        mvarDriveId = miDriveId2
    End Sub

    Friend Sub MakeCopy()
        'use to set the original values, so later we can see if anything changed
        mbReservedForRestore2 = mbReservedForRestore
        msArchiveDeviceName2 = mvarArchiveDeviceName
        mbActive2 = mvarActive
        miDriveId2 = mvarDriveId
    End Sub

    ''' <summary>
    ''' New devices start outside maintenance mode.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mbMaintenanceMode = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
    End Sub

End Class
