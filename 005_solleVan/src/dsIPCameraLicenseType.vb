' Holds one IP camera license entry: a key, a description and the number of camera licenses it
' grants, as plain read/write properties.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsIPCameraLicenseType_NET.dsIPCameraLicenseType")> Public Class dsIPCameraLicenseType
    'local variable(s) to hold property value(s)
	Private miNumberOfCameraLicense As Short
	Private msLicenseKey As String

	Private msLicenseDescription As String
    ''' <summary>
    ''' Kept as a Short, so the count is limited to that type's range.
    ''' </summary>
    Public Property NumberOfCameraLicenses() As Short
        Get

            NumberOfCameraLicenses = miNumberOfCameraLicense

        End Get
        Set(ByVal Value As Short)

            miNumberOfCameraLicense = Value

        End Set
    End Property
    ''' <summary>
    ''' The value that dsIPCameraLicenseTypes compares with = when counting or finding entries.
    ''' </summary>
    Public Property LicenseKey() As String
        Get

            LicenseKey = msLicenseKey

        End Get
        Set(ByVal Value As String)

            msLicenseKey = Value

        End Set
    End Property

    Public Property LicenseDescription() As String
        Get

            LicenseDescription = msLicenseDescription

        End Get
        Set(ByVal Value As String)

            msLicenseDescription = Value

        End Set
    End Property
End Class
