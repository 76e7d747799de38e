''' <summary>
''' Keeps a list of IP camera types that only this assembly can fill, and answers lookups by ID or
''' by description. Both existence checks call the matching Get function and only test its result
''' for Nothing. Items are stored without keys, so Item works by 1-based position and enumeration
''' follows insertion order.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsIPCameraTypes_NET.dsIPCameraTypes")> Public Class dsIPCameraTypes
    Implements System.Collections.IEnumerable
  ''local copy of collection Object
  Private mCol As Collection
  Public Function TypeExistsDescription(ByVal Description As String) As Boolean
    Dim objItem As dsIPCameraType

    objItem = GetTypeByDescription(Description)
    If objItem Is Nothing Then
      TypeExistsDescription = False
    Else
      objItem = Nothing
      TypeExistsDescription = True
    End If

  End Function
  Public Function TypeExistsID(ByVal IPTypeID As Integer) As Boolean
    Dim objItem As dsIPCameraType

    objItem = GetTypeByID(IPTypeID)
    If objItem Is Nothing Then
      TypeExistsID = False
    Else
      objItem = Nothing
      TypeExistsID = True
    End If

  End Function
  ''' <summary>
  ''' Does a linear scan in which the first match in insertion order wins, so with duplicate IDs the
  ''' later entries are never returned. Returns Nothing when no item matches or the list is empty.
  ''' </summary>
  Public Function GetTypeByID(ByVal IPTypeID As Integer) As dsIPCameraType
    Dim bFound As Boolean
    Dim objReturn As dsIPCameraType = Nothing
    Dim objItem As dsIPCameraType
    bFound = False
    For Each objItem In mCol
      If objItem.IPTypeID = IPTypeID Then
        bFound = True
        Exit For
      End If
    Next
    If bFound Then
      objReturn = objItem
    End If
    objItem = Nothing
    GetTypeByID = objReturn
  End Function
  Public Function GetTypeByDescription(ByVal Description As String) As dsIPCameraType
    Dim bFound As Boolean
    Dim objReturn As dsIPCameraType = Nothing
    Dim objItem As dsIPCameraType
    bFound = False
    For Each objItem In mCol
      ' Compares against the stored description, which the type's setter may have recased; for
      ' example, an input of "axis server" is held as "AXIS Server".
      If objItem.Description = Description Then
        bFound = True
        Exit For
      End If
    Next
    If bFound Then
      objReturn = objItem
    End If
    objItem = Nothing

    GetTypeByDescription = objReturn
  End Function
  Friend Sub Add(ByVal Description As String, ByVal IPTypeID As Integer, ByVal LicenseKey As String)
    'create a new object
    Dim objNewMember As dsIPCameraType
    objNewMember = New dsIPCameraType
    ' LicenseKey is stored as given; if it is empty, the type derives its key from IPTypeID when
    ' the key is read.
    With objNewMember
      .Description = Description
      .IPTypeID = IPTypeID
      .LicenseKey = LicenseKey
    End With
    mCol.Add(objNewMember)
    objNewMember = Nothing
  End Sub

  Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsIPCameraType
    Get
      Item = mCol.Item(vntIndexKey)
    End Get
  End Property
  Public ReadOnly Property Count() As Integer
    Get
      Count = mCol.Count
    End Get
  End Property
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    GetEnumerator = mCol.GetEnumerator
  End Function

  Private Sub Remove(ByRef vntIndexKey As Object)

    mCol.Remove(vntIndexKey)
  End Sub

  Private Sub Class_Initialize_Renamed()
    ' The list must exist before any call, because every method here dereferences mCol.
    mCol = New Collection
  End Sub
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  Private Sub Class_Terminate_Renamed()
    mCol = Nothing
  End Sub
  Protected Overrides Sub Finalize()
    Class_Terminate_Renamed()
    MyBase.Finalize()
  End Sub


End Class
