' Keeps the current list of record schedules in mCol and a snapshot in mColCopy, so edits can be
' detected and undone. MakeCopy takes the snapshot after loading. Add, Remove and
' ResetCurrentSchedule edit the current list, Changed compares the two lists, and UndoChanges
' rebuilds the current list from the snapshot. Both copy steps build new dsRecordSchedule objects,
' so changing an item in one list never alters the other.
Imports System.Runtime.InteropServices
<ProgId("dsRecordSchedules_NET.dsRecordSchedules")> _
Public Class dsRecordSchedules
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Starts as an empty collection, so before MakeCopy runs, Changed reports True whenever the
    ''' current list holds anything.
    ''' </summary>
    Private mColCopy As Collection
    Private mCol As Collection
    Friend Function Changed() As Boolean
        'loop through the collection and determine whether
        'each attribute of each event is the same or not
        Dim objMySchedule As dsRecordSchedule
        Dim objMyScheduleCopy As dsRecordSchedule
        Dim lCount As Integer
        objMySchedule = Nothing
        objMyScheduleCopy = Nothing
        Changed = False
        If Not mColCopy Is Nothing Then
            ' The comparison goes by position, so the same entries in another order count as
            ' changed. Example: a snapshot of (0-60, 120-180) against a current list of (120-180,
            ' 0-60) returns True at position 1.
            If mColCopy.Count <> mCol.Count Then
                Changed = True
            Else
                For lCount = 1 To mCol.Count
                    objMySchedule = mCol.Item(lCount)
                    objMyScheduleCopy = mColCopy.Item(lCount)
                    With objMySchedule
                        If .RecordRules <> objMyScheduleCopy.RecordRules Then
                            Changed = True
                            Exit For
                        Else
                            If .EndMinuteOfWeek <> objMyScheduleCopy.EndMinuteOfWeek Then
                                Changed = True
                                Exit For
                            Else
                                If .StartMinuteOfWeek <> objMyScheduleCopy.StartMinuteOfWeek Then
                                    Changed = True
                                    Exit For
                                End If
                            End If
                        End If
                    End With
                Next lCount
            End If
        End If
        If Not objMySchedule Is Nothing Then
            objMySchedule = Nothing
        End If
        If Not objMyScheduleCopy Is Nothing Then
            objMyScheduleCopy = Nothing
        End If
    End Function
    Friend Sub ResetCurrentSchedule()
        ' Only the current list is cleared. The snapshot stays, so UndoChanges can still restore
        ' it, and Changed reports True if the snapshot had entries.
        mCol = New Collection
    End Sub
    Friend Sub UndoChanges()
        Dim objMySchedule As dsRecordSchedule
        Dim objMyScheduleCopy As dsRecordSchedule
        objMyScheduleCopy = Nothing
        objMySchedule = Nothing
        ' Entries come back without their original keys, so after an undo they can be reached only
        ' by position.
        mCol = New Collection
        For Each objMySchedule In mColCopy
            objMyScheduleCopy = New dsRecordSchedule
            With objMyScheduleCopy
                .RecordRules = objMySchedule.RecordRules
                .EndMinuteOfWeek = objMySchedule.EndMinuteOfWeek
                .StartMinuteOfWeek = objMySchedule.StartMinuteOfWeek
            End With
            mCol.Add(objMyScheduleCopy)
            objMyScheduleCopy = Nothing
        Next
        If Not objMySchedule Is Nothing Then
            objMySchedule = Nothing
        End If
    End Sub
    Friend Sub MakeCopy()
        Dim objRecordSchedule As dsRecordSchedule
        Dim objRecordScheduleCopy As dsRecordSchedule
        ' The old snapshot is discarded, and keys are not carried into the new one.
        mColCopy = New Collection
        objRecordScheduleCopy = Nothing
        For Each objRecordSchedule In mCol
            objRecordScheduleCopy = New dsRecordSchedule
            With objRecordScheduleCopy
                .RecordRules = objRecordSchedule.RecordRules
                .EndMinuteOfWeek = objRecordSchedule.EndMinuteOfWeek
                .StartMinuteOfWeek = objRecordSchedule.StartMinuteOfWeek
            End With
            mColCopy.Add(objRecordScheduleCopy)
            objRecordScheduleCopy = Nothing
        Next
        If Not objRecordSchedule Is Nothing Then
            objRecordSchedule = Nothing
        End If
    End Sub
    Friend Sub Add(ByVal StartMinuteOfWeek As Short, ByVal EndMinuteOfWeek As Short, ByVal RecordRules As Short, Optional ByVal sKey As String = "")
        Dim objMySchedule As dsRecordSchedule
        objMySchedule = New dsRecordSchedule
        objMySchedule.StartMinuteOfWeek = StartMinuteOfWeek
        objMySchedule.EndMinuteOfWeek = EndMinuteOfWeek
        objMySchedule.RecordRules = RecordRules
        ' An empty key adds the entry by position only. A key already in use makes Collection.Add
        ' raise an error.
        If Len(sKey) = 0 Then
            mCol.Add(objMySchedule)
        Else
            mCol.Add(objMySchedule, sKey)
        End If
        objMySchedule = Nothing
    End Sub
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As dsRecordSchedule
        Get
            ' A string argument is treated as a key, and a number as a 1-based position.
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    Friend Sub Remove(ByRef vntIndexKey As Object)
        ' Takes the same key or 1-based position as Item; entries after a removed position move
        ' down by one.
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
    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
        mColCopy = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
