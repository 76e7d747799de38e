' Holds one archived video record: start and end time strings, image counts, file size, media
' labels, a raw integer file status and a recording kind. The record is a plain data holder, and
' dsVideoArchives.Add and AddVer2 create one and fill its properties. LocationOfVideo maps the
' stored FileStatus integer onto the dsVideoLocation enum. RecordInfo only accepts values within
' two numeric ranges. The constructor resets RecordInfo to NotSet so that every new record starts
' with a defined kind.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsVideoArchive_NET.dsVideoArchive")>
Public Class dsVideoArchive
    ''' <summary>
    ''' Each Continuous member equals its single kind plus 10: Alarm 1 becomes 11, Motion 2 becomes
    ''' 12, TimeLapse 3 becomes 13 and Event 5 becomes 15.
    ''' </summary>
    Public Enum dsVidRecordInfo
        dsRecordInfoNotSet = 0
        dsRecordInfoAlarm = 1
        dsRecordInfoMotion = 2
        dsRecordInfoTimeLapse = 3
        dsRecordInfoContinuous = 4
        dsRecordInfoEvent = 5
        dsRecordInfoAlarmContinuous = 11
        dsRecordInfoMotionContinuous = 12
        dsRecordInfoTimeLapseContinuous = 13
        dsRecordInfoEventContinuous = 15
    End Enum

    ''' <summary>
    ''' These numbers are compared directly against the FileStatus integer, so they must match the
    ''' status codes stored there.
    ''' </summary>
    Public Enum dsVideoLocation
        dsVideoOnDisk = 1
        dsVideoRestoredFromTape = 2
        dsVideoOnTapeLibrary = 3
        dsVideoOnTape = 4
        dsOnDiskRequireArchive = 5
        dsVideoOnVAU = 10
        dsVideoOnVAUToBeCopied = 11
        dsVideoOnNetworkStorage = 12
    End Enum

    Private mRecordInfo As dsVidRecordInfo

    Public Property RecordInfo() As dsVidRecordInfo
        Get
            RecordInfo = mRecordInfo
        End Get

        Set(Value As dsVidRecordInfo)
            ' A value is stored only if it lies in 0 to 5 or in 11 to 15. Otherwise it is dropped
            ' without error and the previous value stays. For example, 7 leaves the old kind in
            ' place, while 12 stores MotionContinuous.
            If ((Value >= dsVidRecordInfo.dsRecordInfoNotSet And Value <= dsVidRecordInfo.dsRecordInfoEvent) Or
                (Value >= dsVidRecordInfo.dsRecordInfoAlarmContinuous And Value <= dsVidRecordInfo.dsRecordInfoEventContinuous)) Then
                mRecordInfo = Value
            End If

        End Set
    End Property

    Public ReadOnly Property LocationOfVideo() As dsVideoLocation
        Get
            ' Option Strict Off lets the Integer status be compared with the enum cases. If the
            ' status matches no case, for example 0 or 6, no branch assigns anything and the
            ' getter returns the default 0, which is not a dsVideoLocation member.
            Select Case mvarFileStatus
                Case dsVideoLocation.dsVideoOnDisk
                    LocationOfVideo = dsVideoLocation.dsVideoOnDisk
                Case dsVideoLocation.dsVideoRestoredFromTape
                    LocationOfVideo = dsVideoLocation.dsVideoRestoredFromTape
                Case dsVideoLocation.dsVideoOnTapeLibrary
                    LocationOfVideo = dsVideoLocation.dsVideoOnTapeLibrary
                Case dsVideoLocation.dsVideoOnTape
                    LocationOfVideo = dsVideoLocation.dsVideoOnTape
                Case dsVideoLocation.dsOnDiskRequireArchive
                    LocationOfVideo = dsVideoLocation.dsOnDiskRequireArchive
                Case dsVideoLocation.dsVideoOnVAU
                    LocationOfVideo = dsVideoLocation.dsVideoOnVAU
                Case dsVideoLocation.dsVideoOnVAUToBeCopied
                    LocationOfVideo = dsVideoLocation.dsVideoOnVAUToBeCopied
                Case dsVideoLocation.dsVideoOnNetworkStorage
                    LocationOfVideo = dsVideoLocation.dsVideoOnNetworkStorage
            End Select
        End Get
    End Property

    Private mvarFileSize As Integer

    Public Property FileSize() As Integer
        Get
            FileSize = mvarFileSize
        End Get

        Set(Value As Integer)
            mvarFileSize = Value
        End Set
    End Property

    Private mvarMediaLabels As String

    Public Property MediaLabels() As String
        Get
            MediaLabels = mvarMediaLabels
        End Get

        Set(Value As String)
            mvarMediaLabels = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any integer without checks; LocationOfVideo is the only reader that interprets it.
    ''' </summary>
    Private mvarFileStatus As Integer

    Public Property FileStatus() As Integer
        Get
            FileStatus = mvarFileStatus
        End Get

        Set(Value As Integer)
            mvarFileStatus = Value
        End Set
    End Property

    Private mvarNumberMotionImages As Integer

    Public Property NumberMotionImages() As Integer
        Get
            NumberMotionImages = mvarNumberMotionImages
        End Get

        Set(Value As Integer)
            mvarNumberMotionImages = Value
        End Set
    End Property

    Private mvarNumberAlarmImages As Integer

    Public Property NumberAlarmImages() As Integer
        Get
            NumberAlarmImages = mvarNumberAlarmImages
        End Get

        Set(Value As Integer)
            mvarNumberAlarmImages = Value
        End Set
    End Property

    Private mvarNumberFileImages As Integer

    Public Property NumberFileImages() As Integer
        Get
            NumberFileImages = mvarNumberFileImages
        End Get

        Set(Value As Integer)
            mvarNumberFileImages = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, the same as the optional NumberEventImages default in the collection's Add
    ''' methods.
    ''' </summary>
    Private mvarNumberEventImages As Integer = 0

    Public Property NumberEventImages() As Integer
        Get
            NumberEventImages = mvarNumberEventImages
        End Get

        Set(Value As Integer)
            mvarNumberEventImages = Value
        End Set
    End Property

    Private mvarEndTime As String

    Public Property EndTime() As String
        Get
            EndTime = mvarEndTime
        End Get

        Set(Value As String)
            mvarEndTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given with no parsing, and nothing checks it against EndTime.
    ''' </summary>
    Private mvarStartTime As String

    Public Property StartTime() As String
        Get
            StartTime = mvarStartTime
        End Get

        Set(Value As String)
            mvarStartTime = Value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        mRecordInfo = dsVidRecordInfo.dsRecordInfoNotSet
    End Sub

    ''' <summary>
    ''' Runs the initializer so RecordInfo is NotSet before any caller sets properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
