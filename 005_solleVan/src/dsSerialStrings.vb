''' <summary>
''' List of dsSerialString items held in a 1-based VB Collection, with a second collection kept as
''' the snapshot for Changed and UndoChanges.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsSerialStrings_NET.dsSerialStrings")> Public Class dsSerialStrings
	Implements System.Collections.IEnumerable
	'collection member variables
	Private mColCopy As Collection
	Private mCol As Collection
	''' <summary>
	''' Matching ignores case and leading or trailing spaces, so AddString skips " abc" when "ABC"
	''' is already present.
	''' </summary>
	Public Function StringExists(ByVal TestString As String) As Boolean
		Dim bExists As Boolean
		Dim obj As dsSerialString = Nothing
		
		bExists = False
		
		For	Each obj In mCol
			If LCase(Trim(obj.SerialString)) = LCase(Trim(TestString)) Then
				bExists = True
				Exit For
			End If
		Next obj
		
		StringExists = bExists
		If Not obj Is Nothing Then
			obj = Nothing
		End If
		
	End Function
	
	
	''' <summary>
	''' Empties both the list and its snapshot, so Changed stays False until the list is modified.
	''' </summary>
	Friend Sub Reset_Renamed()
		mCol = New Collection
		mColCopy = New Collection
	End Sub
	
	''' <summary>
	''' Compares item by item in position order, so the same strings in a different order count as
	''' changed. String comparison ignores case but not spaces.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim bChanged As Boolean
		Dim obj As dsSerialString = Nothing
		Dim objOrig As dsSerialString = Nothing
		
		bChanged = False
		
		If Not mColCopy Is Nothing Then
			
			If mColCopy.Count <> mCol.Count Then
				bChanged = True
			Else
				Dim i As Integer
				For i = 1 To mCol.Count
					obj = mCol.Item(i)
					objOrig = mColCopy.Item(i)
					With obj
						If .SerialID <> objOrig.SerialID Then
							bChanged = True
							Exit For
						End If
						If LCase(.SerialString) <> LCase(objOrig.SerialString) Then
							bChanged = True
							Exit For
						End If
					End With
				Next 
			End If
		End If
		
		If Not obj Is Nothing Then
			obj = Nothing
		End If
		
		If Not objOrig Is Nothing Then
			objOrig = Nothing
		End If
		
		Changed = bChanged
		
	End Function
	
	''' <summary>
	''' Rebuilds the list from new copies, so later edits to the list never reach the snapshot.
	''' </summary>
	Friend Sub UndoChanges()
		Dim obj As dsSerialString
		Dim objOrig As dsSerialString = Nothing
		
		mCol = New Collection
		For	Each objOrig In mColCopy
			obj = New dsSerialString
			With obj
				.SerialID = objOrig.SerialID
				.SerialString = objOrig.SerialString
			End With
			mCol.Add(obj)
			obj = Nothing
		Next objOrig
		If Not objOrig Is Nothing Then
			objOrig = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Copies each item's values rather than keeping references, so in-place edits to list items
	''' still show up in Changed.
	''' </summary>
	Friend Sub MakeCopy()
		Dim objOrig As dsSerialString = Nothing
		Dim objNew As dsSerialString = Nothing
		mColCopy = New Collection
		For	Each objOrig In mCol
			objNew = New dsSerialString
			With objNew
				.SerialID = objOrig.SerialID
				.SerialString = objOrig.SerialString
			End With
			mColCopy.Add(objNew)
			objNew = Nothing
		Next
		If Not objOrig Is Nothing Then
			objOrig = Nothing
		End If
	End Sub
	
	Public Sub AddString(ByVal SerialID As Integer, ByVal SerialString As String)
		If Not StringExists(SerialString) Then
			Add(SerialID, SerialString)
		End If
	End Sub
	
	''' <summary>
	''' Unlike StringExists, matching here is exact in case and spaces. Only the first match is
	''' removed.
	''' </summary>
	Public Sub RemoveString(ByVal SerialString As String)
		Dim bRemove As Boolean
		Dim intIndex As Short
		Dim objString As dsSerialString = Nothing
		
		bRemove = False
		For intIndex = 1 To mCol.Count
			objString = mCol.Item(intIndex)
			If objString.SerialString = SerialString Then
				bRemove = True
				Exit For
			End If
		Next 
		
		If Not objString Is Nothing Then
			objString = Nothing
		End If
		If bRemove Then
			' intIndex still holds the matching position, because Exit For leaves the loop before
			' the counter advances.
			Remove(intIndex)
		End If
	End Sub
	
	Friend Sub Add(ByVal SerialID As Integer, ByVal SerialString As String, Optional ByVal sKey As String = "")
		Dim objNewMember As dsSerialString
		objNewMember = New dsSerialString
		
		'set the properties passed into the method
		objNewMember.SerialID = SerialID
		objNewMember.SerialString = SerialString
		If Len(sKey) = 0 Then
			mCol.Add(objNewMember)
		Else
			' Collection.Add throws if sKey is already in use.
			mCol.Add(objNewMember, sKey)
		End If
		
		objNewMember = Nothing
		
		
	End Sub
	
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsSerialString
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
			Count = mCol.Count
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		'NEW: You can use the new IEnumerator for each...Next statements
		'Syntax: For Each dsSerialString in colSerialString    or
		'        For Each SerialID in colSerialString.MyMethod (custom)
		
		GetEnumerator = mCol.GetEnumerator
	End Function
	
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
		mColCopy = New Collection
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		'destroys collection when this class is terminated
		mCol = Nothing
		mColCopy = Nothing
	End Sub
	
End Class
