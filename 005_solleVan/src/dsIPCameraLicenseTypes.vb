' Keeps IP camera license entries in a VB Collection, filled through the Friend Add method and
' searched by license key. Several entries may share a key: NumberOfLicenses counts them, while
' LicenseByKey, the default property, returns only the first match and LicenseExists builds on it.
' Item and the enumerator pass straight through to the Collection.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("dsIPCameraLicenseTypes_NET.dsIPCameraLicenseTypes")> Public Class dsIPCameraLicenseTypes
	Implements System.Collections.IEnumerable
	'local variable to hold collection
    Private mCol As Collection

	''' <summary>
	''' Appended without a Collection key, so entries are reached only by position or by scanning,
	''' and duplicate license keys are accepted.
	''' </summary>
	Friend Sub Add(ByVal LicenseKey As String, ByVal LicenseDescription As String, ByVal NumberOfCameras As Short)
		'create a new object
		Dim objNewMember As dsIPCameraLicenseType
		objNewMember = New dsIPCameraLicenseType
		
		
		'set the properties passed into the method
		objNewMember.LicenseDescription = LicenseDescription
		objNewMember.LicenseKey = LicenseKey
		objNewMember.NumberOfCameraLicenses = NumberOfCameras
		mCol.Add(objNewMember)
		
		objNewMember = Nothing
		
		
	End Sub
	
	''' <summary>
	''' Counts matching entries rather than adding up their camera numbers. For example, two entries
	''' with the same key holding 4 and 8 cameras give 2.
	''' </summary>
	Public Function NumberOfLicenses(ByVal LicenseKey As String) As Short
		'Return the number of licenses with the given license key
		Dim iCount As Short
		Dim objLicenseType As dsIPCameraLicenseType
		
		iCount = 0
		For	Each objLicenseType In mCol
			If objLicenseType.LicenseKey = LicenseKey Then
				iCount = iCount + 1
			End If
		Next objLicenseType
		
		NumberOfLicenses = iCount
	End Function
	
	Public Function LicenseExists(ByVal LicenseKey As String) As Boolean
		Dim objLicenseType As dsIPCameraLicenseType
		
		
		objLicenseType = Me.LicenseByKey(LicenseKey)
		If objLicenseType Is Nothing Then
			LicenseExists = False
		Else
			objLicenseType = Nothing
			LicenseExists = True
		End If
	End Function
	
	Default Public ReadOnly Property LicenseByKey(ByVal LicenseKey As String) As dsIPCameraLicenseType
		Get
			Dim objThisLicenseType As dsIPCameraLicenseType
			Dim objLicenseType As dsIPCameraLicenseType
			Dim bFound As Boolean
			
			objThisLicenseType = Nothing
			objLicenseType = Nothing
			bFound = False
			
			' The flag, not the loop variable, decides the result, because after a full loop the
			' variable can still hold the last entry.
			For	Each objLicenseType In mCol
				If objLicenseType.LicenseKey = LicenseKey Then
					bFound = True
					Exit For
				End If
			Next objLicenseType
			
			If bFound Then
				objThisLicenseType = objLicenseType
			End If
			
			objLicenseType = Nothing
			LicenseByKey = objThisLicenseType
			
		End Get
    End Property
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsIPCameraLicenseType
        Get
            ' Passes the argument to the Collection as given; positions start at 1.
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
End Class
