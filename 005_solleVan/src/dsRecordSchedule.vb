' Holds one recording schedule entry: a start minute and an end minute within the week, plus a
' rules value. dsRecordSchedules reads and writes them through plain properties.
Imports System.Runtime.InteropServices
<ProgId("dsRecordSchedule_NET.dsRecordSchedule")> _
Public Class dsRecordSchedule
    ''' <summary>
    ''' A week has 10080 minutes, which fits within the Short limit of 32767.
    ''' </summary>
    Private mvarStartMinuteOfWeek As Short 'local copy
    Private mvarEndMinuteOfWeek As Short 'local copy
    Private mvarContinuousRules As Short 'local copy

    ''' <summary>
    ''' RecordRules reads and writes the field mvarContinuousRules.
    ''' </summary>
    Property RecordRules() As Short
        Get
            RecordRules = mvarContinuousRules
        End Get
        Set(ByVal Value As Short)
            mvarContinuousRules = Value
        End Set
    End Property
    Property EndMinuteOfWeek() As Short
        Get
            EndMinuteOfWeek = mvarEndMinuteOfWeek
        End Get
        Set(ByVal Value As Short)
            mvarEndMinuteOfWeek = Value
        End Set
    End Property
    Property StartMinuteOfWeek() As Short
        Get
            StartMinuteOfWeek = mvarStartMinuteOfWeek
        End Get
        Set(ByVal Value As Short)
            mvarStartMinuteOfWeek = Value
        End Set
    End Property

End Class
