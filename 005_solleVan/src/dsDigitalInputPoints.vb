' Holds the digital input points read from a stored procedure, keyed by point name, and offers
' lookups over them. GetData first calls ConnectionInfoValid, which copies the user ID, password
' and TCP/IP address from the system object into the connection. GetData then rebuilds the
' collection from the recordset, passing each complete row to Add. The system object must be
' assigned through System_Renamed before GetData runs, because ConnectionInfoValid reads it
' whenever a connection exists. Lookups by device and point number or by point ID scan the whole
' collection in order, and PrepareDestroy drops every held reference.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<ProgId("dsDigitalInputPoints_NET.dsDigitalInputPoints")> _
Public Class dsDigitalInputPoints
	Implements System.Collections.IEnumerable
	
    Private mobjMyConnection As clsMyConnection
    Private mobjMySystem As dsSystem
	
    Private mCol As Collection
	
	Friend WriteOnly Property System_Renamed() As dsSystem
		Set(ByVal Value As dsSystem)
			mobjMySystem = Value
		End Set
	End Property
	
	''' <summary>
	''' The key can be a one-based position or a point name, the key that Add and AddByObject store.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsDigitalInputPoint
		Get
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	
	Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
		mobjMyConnection.UseTrustedConnection = _useTrusted
	End Sub
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function

	Friend ReadOnly Property ConnectionInfo() As clsMyConnection
		Get
			ConnectionInfo = mobjMyConnection
		End Get
	End Property
	
	Friend Sub GetData()
		Dim bContinue As Boolean
		Dim oRs As ADODB.Recordset
		
		oRs = Nothing
		
		' The collection is replaced before the connection check, so an invalid connection leaves
		' it empty.
		mCol = New Collection
		
		Try
		If ConnectionInfoValid Then
			oRs = mobjMyConnection.GetRecordsetFromSQL("sp_GetAvailableDigitalInputPoints", False)
			If oRs Is Nothing = False Then
				With oRs
					Do While Not .EOF
						bContinue = True
						
						' A null in any of the five required fields skips the row, so it is never
						' converted into a typed argument of Add.
						If IsDBNull(.Fields("DigitalInputPointId").Value) Then bContinue = False
						If IsDBNull(.Fields("DigitalInputPointNumber").Value) Then bContinue = False
						If IsDBNull(.Fields("DigitalInputDeviceId").Value) Then bContinue = False
						If IsDBNull(.Fields("DigitalInputPointName").Value) Then bContinue = False
						If IsDBNull(.Fields("NormallyOpen").Value) Then bContinue = False
						
						If bContinue Then
							' Each row is keyed by point name, so a second row with the same name
							' makes Collection.Add throw; the Finally block still closes the
							' recordset.
							Add(.Fields("DigitalInputPointId").Value, _
							.Fields("DigitalInputPointNumber").Value, _
							.Fields("DigitalInputDeviceId").Value, _
							.Fields("DigitalInputPointName").Value, _
							.Fields("NormallyOpen").Value)
						End If
						
						.MoveNext()
					Loop 
				End With
				oRs.Close()
				oRs = Nothing
			End If
		End If
		Finally
		' This runs only when an exception left the loop, because the normal path has already
		' closed the recordset and set it to Nothing.
		If oRs Is Nothing = False Then
			oRs.Close()
			oRs = Nothing
		End If
		End Try
	End Sub
	
	Friend Function GetByDeviceNumber(ByVal DeviceID As Integer, ByVal InputNumber As Short) As dsDigitalInputPoint
		Dim bFound As Boolean
		Dim oReturn As dsDigitalInputPoint
		
		Dim oItem As dsDigitalInputPoint
		
		oReturn = Nothing
		oItem = Nothing
		
		' bFound is needed because after a full loop without a match, oItem still holds the last
		' element rather than Nothing.
		For	Each oItem In mCol
			If oItem.DeviceID = DeviceID Then
				' The stored point number is a string, so "3" matches InputNumber 3, while a
				' non-numeric string makes CShort throw.
				If CShort(oItem.PointNumber) = InputNumber Then
					bFound = True
					Exit For
				End If
			End If
		Next 
		
		If bFound Then
			oReturn = oItem
		End If
		
		GetByDeviceNumber = oReturn
	End Function

	Friend Function GetByPointID(ByVal PointID As Integer) As dsDigitalInputPoint
		Dim oItem As dsDigitalInputPoint
		Dim bFound As Boolean
		
		oItem = Nothing
		
		bFound = False
		
		For	Each oItem In mCol
			' The first point whose ID matches wins, and with no match Nothing is returned.
			If oItem.PointID = PointID Then
				bFound = True
				Exit For
			End If
		Next 
		If bFound Then
			GetByPointID = oItem
		Else
			GetByPointID = Nothing
		End If
	End Function
	
	''' <summary>
	''' Like Add, this keys the object by point name, so a name that is already present raises an
	''' error.
	''' </summary>
	Friend Sub AddByObject(ByRef obj As dsDigitalInputPoint)
		mCol.Add(obj, obj.PointName)
	End Sub
	
	Private Sub Add(ByVal PointID As Integer, ByVal PointNumber As String, ByVal DeviceID As Integer, ByVal PointName As String, ByVal NormallyOpen As Boolean)
		Dim objNewMember As dsDigitalInputPoint
		
		objNewMember = New dsDigitalInputPoint
		With objNewMember
			.PointID = PointID
			.PointNumber = PointNumber
			.DeviceID = DeviceID
			.PointName = PointName
			.NormallyOpen = NormallyOpen
		End With
		mCol.Add(objNewMember, objNewMember.PointName)
		
		'UPGRADE_NOTE: Object objNewMember may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objNewMember = Nothing
	End Sub
	
	Private Sub Remove(ByRef vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub
	
	Private Function ConnectionInfoValid() As Boolean
		
		If mobjMyConnection Is Nothing Then
			ConnectionInfoValid = False
		Else
			With mobjMyConnection
				.UserName = mobjMySystem.UserID
				.Password = mobjMySystem.Password
				.ServerIP = mobjMySystem.TCPIPAddress
			End With
			' The connection's own check decides the result, after the three fields above have
			' been filled in.
			ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid
		End If
	End Function

    Private Sub Class_Initialize_Renamed()
		mCol = New Collection
		mobjMyConnection = New clsMyConnection
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' After this call GetData yields an empty collection, because ConnectionInfoValid returns
	''' False once the connection is Nothing.
	''' </summary>
	Friend Sub PrepareDestroy()
		mCol = Nothing
        If mobjMySystem Is Nothing = False Then mobjMySystem = Nothing
		
		If mobjMyConnection Is Nothing = False Then mobjMyConnection = Nothing
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		mCol = Nothing
        If mobjMySystem Is Nothing = False Then mobjMySystem = Nothing

        If mobjMyConnection Is Nothing = False Then mobjMyConnection = Nothing
	End Sub
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
        MyBase.Finalize()
	End Sub
End Class
