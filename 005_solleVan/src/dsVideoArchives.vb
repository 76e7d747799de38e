''' <summary>
''' Wraps a VB Collection of dsVideoArchive records. Items can be reached by a 1-based position or
''' by the optional string key given when they were added.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsVideoArchives_NET.dsVideoArchives")>
Public Class dsVideoArchives
    Implements System.Collections.IEnumerable

    'local variable to hold collection
    Private mCol As Collection

    ''' <summary>
    ''' Sets every field except RecordInfo, so records added here keep dsRecordInfoNotSet. Use
    ''' AddVer2 when the record type is known.
    ''' </summary>
    Friend Sub Add(StartTime As String, EndTime As String, NumberFileImages As Integer, NumberAlarmImages As Integer, _
                   NumberMotionImages As Integer, FileStatus As Integer, MediaLabels As String, _
                   FileSize As Integer, Optional NumberEventImages As Integer = 0, Optional sKey As String = "")

        Dim objVideoArchive As New dsVideoArchive()

        'set the properties passed into the method
        With objVideoArchive
            .StartTime = StartTime
            .EndTime = EndTime
            .NumberFileImages = NumberFileImages
            .NumberAlarmImages = NumberAlarmImages
            .NumberMotionImages = NumberMotionImages
            .NumberEventImages = NumberEventImages
            .FileStatus = FileStatus
            .MediaLabels = MediaLabels
            .FileSize = FileSize
        End With
        ' A Nothing or empty key adds the record without a key. It can then be reached only by
        ' position or enumeration. A key already in the collection makes Collection.Add throw.
        If Len(sKey) = 0 Then
            mCol.Add(objVideoArchive)
        Else
            mCol.Add(objVideoArchive, sKey)
        End If
        ' The collection holds its own reference, so clearing the local leaves the stored record
        ' in place.
        objVideoArchive = Nothing
    End Sub

    ''' <summary>
    ''' RecordInfo goes through the dsVideoArchive setter. A value outside 0 to 5 or 11 to 15 is
    ''' dropped, and the record stays dsRecordInfoNotSet.
    ''' </summary>
    Friend Sub AddVer2(StartTime As String, EndTime As String, NumberFileImages As Integer, NumberAlarmImages As Integer, _
                   NumberMotionImages As Integer, FileStatus As Integer, MediaLabels As String, ByVal FileSize As Integer, _
                   ByVal RecordInfo As Integer, Optional NumberEventImages As Integer = 0, Optional ByVal sKey As String = "")

        Dim objVideoArchive As New dsVideoArchive()

        'set the properties passed into the method
        With objVideoArchive
            .StartTime = StartTime
            .EndTime = EndTime
            .NumberFileImages = NumberFileImages
            .NumberAlarmImages = NumberAlarmImages
            .NumberMotionImages = NumberMotionImages
            .NumberEventImages = NumberEventImages
            .FileStatus = FileStatus
            .MediaLabels = MediaLabels
            .FileSize = FileSize
            .RecordInfo = RecordInfo
        End With
        If Len(sKey) = 0 Then
            mCol.Add(objVideoArchive)
        Else
            mCol.Add(objVideoArchive, sKey)
        End If
        objVideoArchive = Nothing
    End Sub

    ''' <summary>
    ''' A position below 1 or above Count, or a key that is not present, raises an error rather than
    ''' returning Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(vntIndexKey As Object) As dsVideoArchive
        Get
            'used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection,
            'this is why it is declared as a Variant
            'Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Return mCol(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements in the
            'collection. Syntax: Debug.Print x.Count
            Return mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' After removal by position, later records move down one place. Any position a caller has
    ''' stored then points at a different record.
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

End Class
