''' <summary>
''' Holds one PTZ tour: its name, dwell time, active flag and ordered list of stops, plus a snapshot
''' of the name, dwell time, active flag and stops so edits can be detected and undone. MakeCopy
''' takes the snapshot and UndoChanges restores it; PTZTourId and CameraId are not part of it.
''' Changed checks the main fields first and only then the stops, and any error during the check is
''' reported as a change.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsPTZTour_NET.dsPTZTour")> Public Class dsPTZTour

  Private mbPTZTourActive As Boolean
  Private mbPTZTourActiveCopy As Boolean
  Private mlPTZTourId As Integer
  Private mlCameraId As Integer
  Private mvarPTZTourName As String
  Private msPTZTourNameCopy As String
  Private mobjPTZTourStops As dsPTZTourStops
  Private mobjPTZCopy As dsPTZTourStops
  Private miDwellTime As Short
  Private miDwellTimeCopy As Short


  Public Property PTZTourActive() As Boolean
    Get
      PTZTourActive = mbPTZTourActive
    End Get
    Set(ByVal Value As Boolean)
      mbPTZTourActive = Value
    End Set
  End Property

  Public Property DwellTime() As Short
    Get
      DwellTime = miDwellTime
    End Get
    Set(ByVal Value As Short)
      miDwellTime = Value
    End Set
  End Property

  Public Property PTZTourId() As Integer
    Get
      PTZTourId = mlPTZTourId
    End Get
    Set(ByVal Value As Integer)
      mlPTZTourId = Value
    End Set
  End Property

  Public Property CameraId() As Integer
    Get
      CameraId = mlCameraId
    End Get
    Set(ByVal Value As Integer)
      mlCameraId = Value
    End Set
  End Property

  Public ReadOnly Property PTZStops() As dsPTZTourStops
    Get
      PTZStops = mobjPTZTourStops
    End Get
  End Property
  Public Property PTZTourName() As String
    Get
      PTZTourName = mvarPTZTourName
    End Get
    Set(ByVal Value As String)
      mvarPTZTourName = Value
    End Set
  End Property

  Friend Function PTZStopsChanged() As Boolean

    Dim objStop As dsPTZTourStop = Nothing

    On Error GoTo ErrRtn
    PTZStopsChanged = False
    ' With no snapshot, the stops count as unchanged, and a different count counts as changed.
    ' Otherwise each current stop's preset is compared with the snapshot entry fetched by that
    ' stop's order number, and any error raised while comparing makes the result True.
    If mobjPTZCopy Is Nothing = False Then
      If mobjPTZTourStops.Count = mobjPTZCopy.Count Then
        For Each objStop In mobjPTZTourStops
          If objStop.PresetNumber <> mobjPTZCopy.Item(objStop.OrderNumber).PresetNumber Then
            PTZStopsChanged = True
            Exit For
          End If
        Next
        If objStop Is Nothing = False Then
          objStop = Nothing
        End If
      Else
        PTZStopsChanged = True
      End If
    End If
    Exit Function
ErrRtn:
    If objStop Is Nothing = False Then
      objStop = Nothing
    End If
    PTZStopsChanged = True
  End Function
  Public Function TourHasChanged() As Boolean

    TourHasChanged = Me.Changed()

  End Function
  Public Function TourMainDataChanged() As Boolean
    TourMainDataChanged = TourMainChanged()

  End Function
  Public Function TourStopsHaveChanged() As Boolean
    TourStopsHaveChanged = PTZStopsChanged

  End Function
  Friend Function TourMainChanged() As Boolean
    TourMainChanged = TourMainChangedDetail(True)
  End Function
  Private Function TourMainChangedDetail(ByVal UsePTZTourActive As Boolean)
    Dim bChanged As Boolean
    'Returns TRUE if at least one thing has been modified
    bChanged = False
    If msPTZTourNameCopy <> mvarPTZTourName Then
      bChanged = True
    End If
    If miDwellTime <> miDwellTimeCopy Then
      bChanged = True
    End If
    If UsePTZTourActive Then
      If mbPTZTourActive <> mbPTZTourActiveCopy Then
        bChanged = True
      End If
    End If

    ' Besides a real difference, a tour whose PTZTourId is 0 always counts as changed, even when
    ' no field differs.
    If bChanged Then
      TourMainChangedDetail = True
    ElseIf Me.PTZTourId = 0 Then
      TourMainChangedDetail = True
    Else
      TourMainChangedDetail = False
    End If

  End Function
  Public Function TourActiveChanged() As Boolean
    TourActiveChanged = (mbPTZTourActive <> mbPTZTourActiveCopy)
  End Function
  ''' <summary>
  ''' True only when the active flag is the one difference; for example, toggling the active flag on
  ''' tour 7 with the name, dwell time and stops untouched gives True. Because
  ''' TourMainChangedDetail(False) returns True for PTZTourId 0, a tour with ID 0 never reports an
  ''' active-only change.
  ''' </summary>
  Public Function ActiveOnlyChanged() As Boolean
    If mbPTZTourActive <> mbPTZTourActiveCopy Then
      If TourMainChangedDetail(False) Then
        ActiveOnlyChanged = False
      Else
        ActiveOnlyChanged = Not PTZStopsChanged
      End If
    Else
      ActiveOnlyChanged = False
    End If
  End Function
  Friend Function Changed() As Boolean
    On Error GoTo ErrRtn
    Changed = TourMainChanged()
    If Not Changed Then
      Changed = Me.PTZStopsChanged()
    End If
    Exit Function
ErrRtn:
    Changed = True
  End Function

  Private Sub CopyCol(ByRef objFrom As dsPTZTourStops, ByRef objTo As dsPTZTourStops)
    Dim objS As dsPTZTourStop = Nothing
    ' A new collection is assigned through the ByRef parameter, so the field passed in is replaced
    ' rather than refilled. References taken earlier from PTZStops keep pointing at the old list
    ' after UndoChanges.
    objTo = New dsPTZTourStops
    For Each objS In objFrom
      objTo.Add(objS.PresetNumber, objS.OrderNumber)
    Next
    If objS Is Nothing = False Then
      objS = Nothing
    End If

  End Sub
  Friend Sub MakeCopy()
    msPTZTourNameCopy = mvarPTZTourName
    miDwellTimeCopy = miDwellTime
    mbPTZTourActiveCopy = mbPTZTourActive
    CopyCol(mobjPTZTourStops, mobjPTZCopy)

  End Sub

  Friend Sub UndoChanges()
    mvarPTZTourName = msPTZTourNameCopy
    miDwellTime = miDwellTimeCopy
    mbPTZTourActive = mbPTZTourActiveCopy
    CopyCol(mobjPTZCopy, mobjPTZTourStops)

  End Sub
  Public Sub AddPTZStop(ByVal OrderNumber As Short, ByVal PresetNumber As Short)
    ' The arguments are swapped here because the stops collection's Add takes the preset number
    ' before the order number, as CopyCol also shows.
    mobjPTZTourStops.Add(PresetNumber, OrderNumber)
  End Sub
  Public Sub DeletePTZStop(ByVal OrderNumber As Short)
    ' Order numbers outside 1 to the current count are ignored; with three stops, 0 or 4 does
    ' nothing.
    If OrderNumber >= 1 And OrderNumber <= Me.PTZStops.Count Then
      mobjPTZTourStops.RemoveByOrder(OrderNumber)
    End If
  End Sub
  Public Sub DeleteAllPTZStops()
    ' Replaces the list instead of clearing it, so PTZStopsChanged then sees a count difference
    ' against a non-empty snapshot.
    mobjPTZTourStops = New dsPTZTourStops

  End Sub
  Private Sub Class_Initialize_Renamed()
    mobjPTZTourStops = New dsPTZTourStops
    mobjPTZCopy = New dsPTZTourStops
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  Private Sub Class_Terminate_Renamed()
    mobjPTZCopy = Nothing
    mobjPTZTourStops = Nothing
  End Sub
  Protected Overrides Sub Finalize()
    Class_Terminate_Renamed()
    MyBase.Finalize()
  End Sub
End Class
