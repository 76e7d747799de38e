''' <summary>
''' Holds IPIX radius, centre, rotation and reference pan and tilt values, together with a saved
''' snapshot of each, so callers can detect and undo edits. MakeCopy records the snapshot, Changed
''' compares all seven current values against it, and UndoChanges copies it back. A new object
''' starts with -1 radii and centre, zero for the rest, and a snapshot already taken, so it reports
''' as unchanged and not set.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsIPIXData_NET.dsIPIXData")> Public Class dsIPIXData

  Private mlRadiusX As Integer
  Private mlRadiusY As Integer
  Private mlCenterX As Integer
  Private mlCenterY As Integer
  Private mlRotation As Integer
  Private mlRefTilt As Integer
  Private mlRefPan As Integer

  ''' <summary>
  ''' Snapshot fields; they are written only by MakeCopy and read by Changed and UndoChanges.
  ''' </summary>
  Private mlRadiusX2 As Integer
  Private mlRadiusY2 As Integer
  Private mlCenterX2 As Integer
  Private mlCenterY2 As Integer
  Private mlRotation2 As Integer
  Private mlRefTilt2 As Integer
  Private mlRefPan2 As Integer

  ''' <summary>
  ''' True when any one of the seven values differs from its snapshot; every field is compared, with
  ''' no early exit.
  ''' </summary>
  Public Function Changed() As Boolean
    Dim bChanged As Boolean
    bChanged = False
    If mlRadiusX <> mlRadiusX2 Then
      bChanged = True
    End If

    If mlRadiusY <> mlRadiusY2 Then
      bChanged = True
    End If

    If mlCenterX <> mlCenterX2 Then
      bChanged = True
    End If
    If mlCenterY <> mlCenterY2 Then
      bChanged = True
    End If
    If mlRotation <> mlRotation2 Then
      bChanged = True
    End If
    If mlRefTilt <> mlRefTilt2 Then
      bChanged = True
    End If
    If mlRefPan <> mlRefPan2 Then
      bChanged = True
    End If
    Changed = bChanged

  End Function


  Public ReadOnly Property IPIXDataSet() As Boolean
    Get

      ' Only the radii and the centre are checked, and only for being negative; rotation and
      ' reference pan and tilt never affect the result. For example, after RadiusX and RadiusY are
      ' set to 100 while CenterX keeps its initial -1, the data still counts as not set.
      Dim bValid As Boolean
      bValid = True
      If mlRadiusX < 0 Then
        bValid = False
      End If

      If mlRadiusY < 0 Then
        bValid = False
      End If

      If mlCenterX < 0 Then
        bValid = False
      End If
      If mlCenterY < 0 Then
        bValid = False
      End If


      IPIXDataSet = bValid

    End Get
  End Property


  Public Property RefPan() As Integer
    Get
      RefPan = mlRefPan
    End Get
    Set(ByVal Value As Integer)
      mlRefPan = Value
    End Set
  End Property

  Public Property RefTilt() As Integer
    Get
      RefTilt = mlRefTilt
    End Get
    Set(ByVal Value As Integer)
      mlRefTilt = Value
    End Set
  End Property

  Public Property Rotation() As Integer
    Get
      Rotation = mlRotation
    End Get
    Set(ByVal Value As Integer)
      mlRotation = Value
    End Set
  End Property

  Public Property CenterY() As Integer
    Get
      CenterY = mlCenterY
    End Get
    Set(ByVal Value As Integer)
      mlCenterY = Value
    End Set
  End Property

  Public Property CenterX() As Integer
    Get
      CenterX = mlCenterX
    End Get
    Set(ByVal Value As Integer)
      mlCenterX = Value
    End Set
  End Property

  Public Property RadiusY() As Integer
    Get
      RadiusY = mlRadiusY
    End Get
    Set(ByVal Value As Integer)
      mlRadiusY = Value
    End Set
  End Property

  Public Property RadiusX() As Integer
    Get
      RadiusX = mlRadiusX
    End Get
    Set(ByVal Value As Integer)
      mlRadiusX = Value
    End Set
  End Property
  Public Sub UndoChanges()
    mlRadiusX = mlRadiusX2
    mlRadiusY = mlRadiusY2
    mlCenterX = mlCenterX2
    mlCenterY = mlCenterY2
    mlRotation = mlRotation2
    mlRefTilt = mlRefTilt2
    mlRefPan = mlRefPan2
  End Sub
  ''' <summary>
  ''' Friend, so only code in this assembly can move the baseline; outside callers can revert to it
  ''' but cannot accept edits.
  ''' </summary>
  Friend Sub MakeCopy()
    mlRadiusX2 = mlRadiusX
    mlRadiusY2 = mlRadiusY
    mlCenterX2 = mlCenterX
    mlCenterY2 = mlCenterY
    mlRotation2 = mlRotation
    mlRefTilt2 = mlRefTilt
    mlRefPan2 = mlRefPan
  End Sub
  Private Sub Class_Initialize_Renamed()
    mlRadiusX = -1
    mlRadiusY = -1
    mlCenterX = -1
    mlCenterY = -1
    mlRotation = 0
    mlRefTilt = 0
    mlRefPan = 0
    MakeCopy()
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
End Class
