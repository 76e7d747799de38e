''' <summary>
''' Describes one IP camera type: its numeric ID, its display description and its license key. The
''' ID alone decides the license family that LicenseType returns. LicenseKey falls back to a key
''' taken from that family when no key was stored.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsIPCameraType_NET.dsIPCameraType")> Public Class dsIPCameraType
  Private mlID As Integer
  Private msLicenseKey As String
  Private msDescription As String
  Public Enum enuIPLicenseTypes
    IPLicenseUnknown
    IPLicenseAxis
    IPLicenseIQEye
    IPLicenseOtherIPCams
    IPLicenseIPIX
  End Enum
  Public Property LicenseKey() As String
    Get
      ' An empty key is filled once from the license family. IDs 0 and 1 give the Axis key, 2 and
      ' 4 give the IPIX key, and any other ID leaves it empty. Once filled, the key is kept, so a
      ' later IPTypeID change does not alter it.
      If msLicenseKey = "" Then
        Select Case LicenseType()
          Case dsIPCameraType.enuIPLicenseTypes.IPLicenseAxis
            msLicenseKey = "Axis/MaxCameras"
          Case dsIPCameraType.enuIPLicenseTypes.IPLicenseIPIX
            msLicenseKey = "IPIX/MaxCameras"
        End Select
      End If
      LicenseKey = msLicenseKey
    End Get
    Set(ByVal Value As String)

      msLicenseKey = Value

    End Set
  End Property
  Public Property IPTypeID() As Integer
    Get
      IPTypeID = mlID
    End Get
    Set(ByVal Value As Integer)
      mlID = Value
    End Set
  End Property
  Public Property Description() As String
    Get
      Description = msDescription
    End Get
    Set(ByVal Value As String)
      ' The value is stored first, and the LCase tests below then ignore case, so "Axis Camera" or
      ' "axis camera" are both held as "AXIS Camera".
      msDescription = Value
      'Patch 44
      If LCase(msDescription) = "axis camera" Then
        'Fix current mis-spelling
        msDescription = "AXIS Camera"
      End If
      If LCase(msDescription) = "axis server" Then
        'Fix current mis-spelling
        msDescription = "AXIS Server"
      End If
      '/Patch 44
    End Set
  End Property
  Public Function LicenseType() As enuIPLicenseTypes

    Select Case mlID
      Case 0, 1
        LicenseType = enuIPLicenseTypes.IPLicenseAxis
      Case 2, 4
        LicenseType = enuIPLicenseTypes.IPLicenseIPIX
      Case 5
        LicenseType = enuIPLicenseTypes.IPLicenseIQEye
      Case Else
        LicenseType = enuIPLicenseTypes.IPLicenseOtherIPCams
    End Select

  End Function
End Class
