''' <summary>
''' Holds the alarm settings of one zone: name, ID, description, display text, pre-, post- and
''' re-alarm times, priority, and the audible, report and active flags. Text setters trim their
''' input, and display text is also cut to a fixed length. The location and zone type getters turn
''' an unset value of 0 into 1. The constructor and finalizer call empty hook methods, so creating
''' or collecting an instance does nothing beyond field defaults.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsZoneDetail_NET.dsZoneDetail")> Public Class dsZoneDetail
	Private mvarZoneName As String
	Private mvarZoneID As Integer
	Private mvarDescription As String
	Private mvarDisplayText As String
	''' <summary>
	''' The three alarm times and Priority are Short, so they hold values from -32768 to 32767;
	''' assigning a larger Integer raises an overflow.
	''' </summary>
	Private mvarPreAlarmTime As Short
	Private mvarPostAlarmTime As Short
	Private mvarReAlarmTime As Short
	Private mvarAudible As Boolean
	Private mvarPriority As Short
	Private mvarReportAlarm As Boolean
	Private mvarReportRestoration As Boolean
	Private mvarActive As Boolean
	
	Private mvarZoneTypeID As Integer
	Private mvarAutoDial As Boolean
    Private mvarLocationID As Integer

    ''' <summary>
    ''' A stored 0 is replaced by 1 inside the getter and written back to the field. So a new zone
    ''' reads 1, and explicitly setting 0 also reads back as 1.
    ''' </summary>
    Friend Property LocationID As Integer
        Get
            If mvarLocationID = 0 Then
                mvarLocationID = 1
            End If
            Return mvarLocationID
        End Get
        Set(value As Integer)
            mvarLocationID = value
        End Set
    End Property

    Friend Property AutoDial() As Boolean
        Get
            Return mvarAutoDial
        End Get
        Set(ByVal Value As Boolean)
            mvarAutoDial = Value
        End Set
    End Property

	''' <summary>
	''' Same defaulting as LocationID: 0 becomes 1 the first time it is read and stays 1.
	''' </summary>
	Friend Property ZoneTypeID() As Integer
        Get
            If mvarZoneTypeID = 0 Then
                mvarZoneTypeID = 1
            End If
            Return mvarZoneTypeID
        End Get
        Set(ByVal Value As Integer)
            mvarZoneTypeID = Value
        End Set
    End Property
	
	Public Property Active() As Boolean
        Get
            Return mvarActive
        End Get
        Set(ByVal Value As Boolean)
            mvarActive = Value
        End Set
    End Property
	
	Public Property ReportRestoration() As Boolean
        Get
            Return mvarReportRestoration
        End Get
        Set(ByVal Value As Boolean)
            mvarReportRestoration = Value
        End Set
    End Property
	
	Public Property ReportAlarm() As Boolean
        Get
            Return mvarReportAlarm
        End Get
        Set(ByVal Value As Boolean)
            mvarReportAlarm = Value
        End Set
    End Property
	
	Public Property Priority() As Short
        Get
            Return mvarPriority
        End Get
        Set(ByVal Value As Short)
            mvarPriority = Value
        End Set
    End Property
	
	Public Property Audible() As Boolean
        Get
            Return mvarAudible
        End Get
        Set(ByVal Value As Boolean)
            mvarAudible = Value
        End Set
    End Property
	
	Public Property ReAlarmTime() As Short
        Get
            Return mvarReAlarmTime
        End Get
        Set(ByVal Value As Short)
            mvarReAlarmTime = Value
        End Set
    End Property
	
	Public Property PostAlarmTime() As Short
        Get
            Return mvarPostAlarmTime
        End Get
        Set(ByVal Value As Short)
            mvarPostAlarmTime = Value
        End Set
    End Property
	
	Public Property PreAlarmTime() As Short
        Get
            Return mvarPreAlarmTime
        End Get
        Set(ByVal Value As Short)
            mvarPreAlarmTime = Value
        End Set
    End Property
	
	''' <summary>
	''' Trims first and then keeps at most 20 characters. For example, "  Rear loading dock north  "
	''' trims to 23 characters and is stored as "Rear loading dock no".
	''' </summary>
	Friend Property DisplayText() As String
        Get
            Return mvarDisplayText
        End Get
        Set(ByVal Value As String)
            If Len(Trim(Value)) > 20 Then
                mvarDisplayText = Left(Trim(Value), 20)
            Else
                mvarDisplayText = Trim(Value)
            End If
        End Set
    End Property
	
	Public Property Description() As String
        Get
            Return mvarDescription
        End Get
        Set(ByVal Value As String)
            ' Stored trimmed, so comparisons against this value see no surrounding spaces.
            mvarDescription = Trim(Value)
        End Set
    End Property
	
	Public Property ZoneID() As Integer
        Get
            Return mvarZoneID
        End Get
        Set(ByVal Value As Integer)
            mvarZoneID = Value
        End Set
    End Property
	
	Public Property ZoneName() As String
        Get
            Return mvarZoneName
        End Get
        Set(ByVal Value As String)
            ' Trimmed on set. Other code that keys collections by ZoneName therefore gets the
            ' trimmed form.
            mvarZoneName = Trim(Value)
        End Set
    End Property
	
	
	
	''' <summary>
	''' Empty initialization hook; the constructor calls it, so anything added here runs on every
	''' new instance.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		
		
	End Sub
	
	
	''' <summary>
	''' Runs the empty terminate hook when the garbage collector finalizes the object, not at a
	''' predictable time.
	''' </summary>
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
