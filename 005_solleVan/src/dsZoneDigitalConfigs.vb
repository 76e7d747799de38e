''' <summary>
''' Keeps the set of digital input point IDs chosen for one configuration, each keyed by the string
''' form of its ID. Point names are turned into IDs through the assigned dsDigitalInputPoints, so
''' that property must be set before AddPoint, DeletePoint or PointExists is called. A separate
''' snapshot collection, filled by MakeCopy, is the baseline that Changed compares against and that
''' UndoChanges restores. The snapshot starts empty, so MakeCopy should run after the initial load.
''' </summary>
Friend Class dsZoneDigitalConfigs
    Implements System.Collections.IEnumerable
	''' <summary>
	''' Snapshot taken by MakeCopy. It holds its own objects, so edits to the current items do not
	''' alter it.
	''' </summary>
	Dim mColCopy As Collection
	Private mCol As Collection
    Private mobjDigitalInputPoints As dsDigitalInputPoints
	Friend WriteOnly Property DigitalInputPoints() As dsDigitalInputPoints
		Set(ByVal Value As dsDigitalInputPoints)
			mobjDigitalInputPoints = Value
		End Set
	End Property
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsZoneDigitalConfig
        Get
            Return mCol.Item(vntIndexKey)
        End Get
	End Property
    ReadOnly Property Count() As Integer
        Get
            Return mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator
    End Function
	''' <summary>
	''' Adds only when the point is absent. This avoids the error Collection.Add raises on a
	''' duplicate key.
	''' </summary>
	Friend Function AddPoint(ByVal PointName As String) As Object
        Dim DigitalPoint As Object = Nothing
		Dim lPointID As Integer
		If Not PointExists(PointName) Then
			' Calls the lookup a second time; PointExists already resolved the same name.
			lPointID = mobjDigitalInputPoints.Item(PointName).PointID
			Add(lPointID)
		End If
	End Function
	Friend Function DeletePoint(ByVal PointName As String) As Object
        Dim DigitalPoint As Object = Nothing
		Dim lPointID As Integer
		If PointExists(PointName) Then
			lPointID = mobjDigitalInputPoints.Item(PointName).PointID
			Remove(CStr(lPointID))
		End If
	End Function
	''' <summary>
	''' Resolves the name to an ID and then tries the collection key. A missing key raises, the
	''' handler swallows the error, and bExists stays False.
	''' </summary>
	Friend Function PointExists(ByVal PointName As String) As Boolean
		Dim DigitalPoint As dsZoneDigitalConfig
		Dim lPointID As Integer
		Dim bExists As Boolean
		' This lookup runs before the error handler is enabled. If it raises, the error reaches
		' the caller rather than becoming False.
		lPointID = mobjDigitalInputPoints.Item(PointName).PointID
		On Error GoTo ErrorHandler
		DigitalPoint = mCol.Item(CStr(lPointID))
		bExists = True
		GoTo CleanUp
ErrorHandler: 
		'Do nothing
		GoTo CleanUp
CleanUp: 
		DigitalPoint = Nothing
		PointExists = bExists
	End Function
	''' <summary>
	''' Compares the count first, then the IDs position by position. Order therefore matters: a
	''' snapshot of 5,7 against current items 7,5 reports a change. If the snapshot is Nothing, the
	''' result is False.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim bChanged As Boolean
		Dim oNew As dsZoneDigitalConfig
		Dim oCopy As dsZoneDigitalConfig
		Dim i As Integer
		
		If Not mColCopy Is Nothing Then
			If mColCopy.Count <> mCol.Count Then
				bChanged = True
			Else
				' Collection indexes are 1-based, so the loop runs from 1 to Count.
				For i = 1 To mCol.Count
                    oNew = mCol.Item(i)
                    oCopy = mColCopy.Item(i)
                    With oNew
                        If .DigitalPointID <> oCopy.DigitalPointID Then
                            bChanged = True
                            Exit For
                        End If
                    End With
                Next i
			End If
		End If
		
		If Not oNew Is Nothing Then
			oNew = Nothing
		End If
		
		If Not oCopy Is Nothing Then
			oCopy = Nothing
		End If
		
		Changed = bChanged
	End Function
	Friend Sub MakeCopy()
        mColCopy = New Collection
        Dim oNew As dsZoneDigitalConfig
		
		Dim oCopy As dsZoneDigitalConfig
		For Each oCopy In mCol
			oNew = New dsZoneDigitalConfig
			oNew.DigitalPointID = oCopy.DigitalPointID
			mColCopy.Add(oNew, CStr(oNew.DigitalPointID))
			oNew = Nothing
		Next oCopy
		
		If Not oCopy Is Nothing Then
			oCopy = Nothing
		End If
	End Sub
	''' <summary>
	''' Clears only the current items and leaves the snapshot in place, so Changed can report the
	''' reset and UndoChanges can restore it.
	''' </summary>
	Friend Sub ResetZoneDigitalConfig()
		Dim i As Integer
        mCol = New Collection
	End Sub
	''' <summary>
	''' Rebuilds the current items from the snapshot with fresh objects. The snapshot itself is
	''' kept, so undo can be repeated.
	''' </summary>
	Friend Sub UndoChanges()
        mCol = New Collection
		Dim oNew As dsZoneDigitalConfig
		
		Dim oCopy As dsZoneDigitalConfig
		For Each oCopy In mColCopy
			oNew = New dsZoneDigitalConfig
			oNew.DigitalPointID = oCopy.DigitalPointID
			mCol.Add(oNew, CStr(oNew.DigitalPointID))
			oNew = Nothing
		Next oCopy
		
		If Not oCopy Is Nothing Then
			oCopy = Nothing
		End If
	End Sub
	''' <summary>
	''' The key is CStr of the ID. Unlike AddPoint, this does not check for duplicates, so adding an
	''' ID already present raises.
	''' </summary>
	Friend Sub Add(ByVal DigitalPointID As Integer)
		Dim objNewMember As dsZoneDigitalConfig
		objNewMember = New dsZoneDigitalConfig
		
		objNewMember.DigitalPointID = DigitalPointID
		
		mCol.Add(objNewMember, CStr(objNewMember.DigitalPointID))
		
		
		
		objNewMember = Nothing
		
	End Sub
	
	''' <summary>
	''' Expects the string key built in Add, as DeletePoint passes it, or a 1-based position.
	''' </summary>
	Private Sub Remove(ByRef vntIndexKey As Object)
		
		mCol.Remove(vntIndexKey)
		
	End Sub
	
	
	Private Sub Class_Initialize_Renamed()
		mCol = New Collection
		mColCopy = New Collection
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	''' <summary>
	''' After this runs, both collections are Nothing, and any later call that touches them fails.
	''' </summary>
	Friend Sub PrepareDestroy()
		mColCopy = Nothing
		mCol = Nothing
		If Not mobjDigitalInputPoints Is Nothing Then
			mobjDigitalInputPoints = Nothing
		End If
	End Sub
	Private Sub Class_Terminate_Renamed()
		mColCopy = Nothing
		mCol = Nothing
		If Not mobjDigitalInputPoints Is Nothing Then
			mobjDigitalInputPoints = Nothing
		End If
	End Sub
	
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
