''' <summary>
''' Presets are stored without keys. Nothing stops two entries with the same camera and number, and
''' GetPreset returns the first.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsIPIXPresets_NET.dsIPIXPresets")> Public Class dsIPIXPresets
  Implements System.Collections.IEnumerable

  'local variable to hold collection
  Private mCol As Collection

  ''' <summary>
  ''' The result holds the same preset objects, not copies, so edits made through it change this
  ''' collection's presets too. A camera with no presets gives an empty collection.
  ''' </summary>
  Public Function GetAllPresetForCamera(ByVal CameraID As Integer) As dsIPIXPresets
    Dim nuCol As dsIPIXPresets
    Dim objPreset As dsIPIXPreset
    nuCol = New dsIPIXPresets

    For Each objPreset In mCol
      If objPreset.CameraID = CameraID Then
        nuCol.AddByObject(objPreset)
      End If
    Next

    GetAllPresetForCamera = nuCol
    nuCol = Nothing
  End Function
  Friend Sub AddByObject(ByRef objIPIXPreset As dsIPIXPreset)
    mCol.Add(objIPIXPreset)

  End Sub

  Public Function PresetExists(ByVal CameraID As Integer, ByVal PresetNumber As Integer) As Boolean
    Dim objItem As dsIPIXPreset

    objItem = GetPreset(CameraID, PresetNumber)
    If objItem Is Nothing Then
      PresetExists = False
    Else
      objItem = Nothing
      PresetExists = True
    End If

  End Function

  Public Function GetPreset(ByVal CameraID As Integer, ByVal PresetNumber As Integer) As dsIPIXPreset

    Dim bFound As Boolean
    Dim objReturn As dsIPIXPreset = Nothing
    Dim objItem As dsIPIXPreset = Nothing
    bFound = False

    For Each objItem In mCol
      ' Both the camera and the preset number must match.
      If objItem.CameraID = CameraID And objItem.PresetNumber = PresetNumber Then
        bFound = True
        Exit For
      End If
    Next

    ' Without this flag, a search with no match would return the last preset, which objItem holds
    ' after the loop.
    If bFound Then
      objReturn = objItem
    End If

    objItem = Nothing
    GetPreset = objReturn

  End Function

  ''' <summary>
  ''' The count is a Short, so more than 32767 presets for one camera overflows and raises an error.
  ''' </summary>
  Public Function PresetCountForCamera(ByVal CameraID As Integer) As Short
    Dim iTotal As Short
    Dim objItem As dsIPIXPreset
    iTotal = 0

    For Each objItem In mCol
      If objItem.CameraID = CameraID Then
        iTotal = iTotal + 1
      End If
    Next

    PresetCountForCamera = iTotal

  End Function
  Public Function CameraHasPresets(ByVal CameraID As Integer) As Boolean

    Dim bHas As Boolean
    Dim objItem As dsIPIXPreset
    bHas = False

    For Each objItem In mCol
      If objItem.CameraID = CameraID Then
        bHas = True
        Exit For
      End If
    Next

    CameraHasPresets = bHas

  End Function

  Friend Sub Add(ByVal CameraID As Integer, ByVal PresetNumber As Integer, ByVal Pan As Integer, ByVal Tilt As Integer, ByVal Zoom As Integer, ByVal ComputerID As Integer)

    'create a new object
    Dim objNewMember As dsIPIXPreset
    objNewMember = New dsIPIXPreset

    'set the properties passed into the method
    With objNewMember
      .CameraID = CameraID
      .PresetNumber = PresetNumber
      .Pan = Pan
      .Tilt = Tilt
      .Zoom = Zoom
      .ComputerID = ComputerID
    End With

    mCol.Add(objNewMember)

    'destroy the object
    objNewMember = Nothing

  End Sub

  ''' <summary>
  ''' Add stores no key, so only 1-based positions find an item here.
  ''' </summary>
  Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsIPIXPreset
    Get
      'used when referencing an element in the collection
      'vntIndexKey contains either the Index or Key to the collection,
      'this is why it is declared as a Variant
      'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
      Item = mCol.Item(vntIndexKey)
    End Get
  End Property
  Public ReadOnly Property Count() As Integer
    Get
      'used when retrieving the number of elements in the
      'collection. Syntax: Debug.Print x.Count

      Count = mCol.Count()
    End Get
  End Property
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    GetEnumerator = mCol.GetEnumerator
  End Function

  ''' <summary>
  ''' Positions only, since there are no keys. Later items move down one position.
  ''' </summary>
  Friend Sub Remove(ByRef vntIndexKey As Object)
    'used when removing an element from the collection
    'vntIndexKey contains either the Index or Key, which is why
    'it is declared as a Variant
    'Syntax: x.Remove(xyz)

    mCol.Remove(vntIndexKey)
  End Sub

  Private Sub Class_Initialize_Renamed()
    'creates the collection when this class is created
    mCol = New Collection
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  Private Sub Class_Terminate_Renamed()
    'destroys collection when this class is terminated
    mCol = Nothing
  End Sub
  Protected Overrides Sub Finalize()
    Class_Terminate_Renamed()
    MyBase.Finalize()
  End Sub
End Class
