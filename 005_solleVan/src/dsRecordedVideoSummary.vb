' Caches a summary of recorded video: the oldest video on disk and on tape, and a day count for
' each, all exposed read-only. The constructor starts every field at an empty string or zero.
' SetValues fills the fields from loosely typed values that may be DBNull and stamps the refresh
' time. NeedToRefresh compares that stamp with the current time to tell callers whether the data
' is more than a day old.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsRecordedVideoSummary_NET.dsRecordedVideoSummary")> _
Public Class dsRecordedVideoSummary

    ''' <summary>
    ''' Holds Date.MinValue until SetValues runs, so a fresh object always reports that it needs a
    ''' refresh.
    ''' </summary>
    Private mdteRefreshDate As Date
    Private msOldestVideoOnDisk As String
    Private msOldestVideoOnTape As String
    Private miVideoOnDiskDays As Short
    Private miVideoOnTapeDays As Short

    Public ReadOnly Property VideoOnTapeDays() As Short
        Get
            VideoOnTapeDays = miVideoOnTapeDays
        End Get
    End Property

    Public ReadOnly Property VideoOnDiskDays() As Short
        Get
            VideoOnDiskDays = miVideoOnDiskDays
        End Get
    End Property

    Public ReadOnly Property OldestVideoOnDisk() As String
        Get
            OldestVideoOnDisk = msOldestVideoOnDisk
        End Get
    End Property

    Public ReadOnly Property OldestVideoOnTape() As String
        Get
            OldestVideoOnTape = msOldestVideoOnTape
        End Get
    End Property

    Friend ReadOnly Property NeedToRefresh() As Boolean
        Get
            Dim dteNow As Date

            dteNow = Now()

            If IsDate(mdteRefreshDate) Then
                ' DateDiff by hour counts hour boundaries crossed. Stamped at 09:00, it returns 24
                ' at 09:00 the next day, which gives False; at 10:00 it returns 25, which gives
                ' True.
                If DateDiff(DateInterval.Hour, mdteRefreshDate, dteNow) > 24 Then
                    NeedToRefresh = True
                Else
                    NeedToRefresh = False
                End If
            Else
                NeedToRefresh = True
            End If
        End Get
    End Property


    Private Sub Class_Initialize_Renamed()
        msOldestVideoOnDisk = ""
        msOldestVideoOnTape = ""
        miVideoOnDiskDays = 0
        miVideoOnTapeDays = 0
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '-- Call this sub when you want to refresh the data in this class
    Friend Sub SetValues(ByVal OldestDisk As Object, ByVal OldestTape As Object, ByVal DiskDays As Object, ByVal TapeDays As Object)

        '-- Save the refresh date so that other objects will know when
        '-- the data was collected
        mdteRefreshDate = Now()

        '-- OldestDisk
        On Error GoTo OLDESTDISK_ERROR

        ' DBNull becomes an empty string or 0. Any other value is converted implicitly because
        ' Option Strict is off.
        If IsDBNull(OldestDisk) = True Then
            msOldestVideoOnDisk = ""
        Else
            msOldestVideoOnDisk = OldestDisk
        End If

        '-- OldestTape
        On Error GoTo OLDESTTAPE_ERROR

        If IsDBNull(OldestTape) = True Then
            msOldestVideoOnTape = ""
        Else
            msOldestVideoOnTape = OldestTape
        End If

        '-- DiskDays
        On Error GoTo DISKDAYS_ERROR

        If IsDBNull(DiskDays) = True Then
            miVideoOnDiskDays = 0
        Else
            ' A value that cannot convert to Short raises an error, such as non-numeric text or
            ' 40000, which is above 32767. The handler then stores 0.
            miVideoOnDiskDays = DiskDays
        End If

        '-- TapeDays
        On Error GoTo TAPEDAYS_ERROR

        If IsDBNull(TapeDays) = True Then
            miVideoOnTapeDays = 0
        Else
            miVideoOnTapeDays = TapeDays
        End If

        ' Keeps the normal path from falling into the handlers below.
        Exit Sub

' Each handler resets only its own field. Resume Next continues after the failing assignment, so
' the later fields are still set.
OLDESTDISK_ERROR:
        msOldestVideoOnDisk = ""

        '-- resume next will exit the sub
        Resume Next

OLDESTTAPE_ERROR:
        msOldestVideoOnTape = ""

        '-- resume next will exit the sub
        Resume Next

DISKDAYS_ERROR:
        miVideoOnDiskDays = 0

        '-- resume next will exit the sub
        Resume Next

TAPEDAYS_ERROR:
        miVideoOnTapeDays = 0

        '-- resume next will exit the sub
        Resume Next

    End Sub
End Class
