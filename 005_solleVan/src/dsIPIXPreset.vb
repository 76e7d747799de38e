''' <summary>
''' One stored pan, tilt and zoom position. Lookups identify it by CameraID and PresetNumber
''' together; ComputerID plays no part.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsIPIXPreset_NET.dsIPIXPreset")> Public Class dsIPIXPreset

  ''' <summary>
  ''' Each backing field starts at 0 until set, and no property checks its range, so any Integer,
  ''' negative values included, is stored exactly as given.
  ''' </summary>
  Private mlCameraId As Integer
  Private mlPresetNumber As Integer
  Private mlComputerId As Integer
  Private mlPan As Integer
  Private mlTilt As Integer
  Private mlZoom As Integer
  ''' <summary>
  ''' Getters return the value by assigning to the property name instead of using Return, and
  ''' setters overwrite the field with no validation.
  ''' </summary>
  Public Property ComputerID() As Integer
    Get
      ComputerID = mlComputerId
    End Get
    Set(ByVal Value As Integer)
      mlComputerId = Value
    End Set
  End Property

  ''' <summary>
  ''' Zoom, Tilt and Pan are stored separately, so setting one never changes the others.
  ''' </summary>
  Public Property Zoom() As Integer
    Get
      Zoom = mlZoom
    End Get
    Set(ByVal Value As Integer)
      mlZoom = Value
    End Set
  End Property

  Public Property Tilt() As Integer
    Get
      Tilt = mlTilt
    End Get
    Set(ByVal Value As Integer)
      mlTilt = Value
    End Set
  End Property

  Public Property Pan() As Integer
    Get
      Pan = mlPan
    End Get
    Set(ByVal Value As Integer)
      mlPan = Value
    End Set
  End Property

  Public Property PresetNumber() As Integer
    Get
      PresetNumber = mlPresetNumber
    End Get
    Set(ByVal Value As Integer)
      mlPresetNumber = Value
    End Set
  End Property

  Public Property CameraID() As Integer
    Get
      CameraID = mlCameraId
    End Get
    Set(ByVal Value As Integer)
      mlCameraId = Value
    End Set
  End Property

End Class
