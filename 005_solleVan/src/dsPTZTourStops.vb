<System.Runtime.InteropServices.ProgId("dsPTZTourStops_NET.dsPTZTourStops")> Public Class dsPTZTourStops
    Implements System.Collections.IEnumerable
    Private mCol As Collection
    Public Function SwapOrder(ByVal OrderFrom As Short, ByVal OrderTo As Short) As Object

        Dim tmpPresetFrom As dsPTZTourStop
        Dim tmpPresetTo As dsPTZTourStop
        SwapOrder = Nothing

        ' Order numbers are expected to run 1..Count with no gaps. The function always returns
        ' Nothing.
        If (OrderFrom >= 1 And OrderFrom <= Count) AndAlso (OrderTo >= 1 And OrderTo <= Count) Then
            tmpPresetFrom = GetByOrderNum(OrderFrom)
            tmpPresetTo = GetByOrderNum(OrderTo)
            If tmpPresetFrom IsNot Nothing Then
                If tmpPresetTo IsNot Nothing AndAlso OrderFrom <> OrderTo Then
                    ' Both stops leave the collection before either is re-added, because each
                    ' one's new key is still held by the other and a duplicate key raises an
                    ' error.
                    mCol.Remove(CStr(tmpPresetFrom.OrderNumber))
                    mCol.Remove(CStr(tmpPresetTo.OrderNumber))
                    tmpPresetFrom.OrderNumber = OrderTo
                    tmpPresetTo.OrderNumber = OrderFrom
                    mCol.Add(tmpPresetFrom, CStr(tmpPresetFrom.OrderNumber))
                    mCol.Add(tmpPresetTo, CStr(tmpPresetTo.OrderNumber))
                    tmpPresetTo = Nothing
                End If
                tmpPresetFrom = Nothing
            End If

        End If

    End Function
    Friend Function StopExists(ByVal OrderNumber As Short) As Boolean
        Dim tmp As dsPTZTourStop

        On Error GoTo MISSING
        ' A missing key raises an error, which is taken as no stop.
        tmp = mCol(CStr(OrderNumber))
        tmp = Nothing
        StopExists = True

        Exit Function
MISSING:
        StopExists = False
    End Function
    Friend Sub RemoveByOrder(ByVal OrderNumber As Short)
        Dim tmpPreset As dsPTZTourStop
        Dim bFound As Boolean
        Dim i As Short

        If OrderNumber >= 1 And OrderNumber <= Count Then

            mCol.Remove(CStr(OrderNumber))

            ' Adjust rest to fill order
            bFound = True
            ' Each later stop is rekeyed one lower, so removing 2 from stops 1..4 turns 3 into 2
            ' and 4 into 3. The lower key is always free because its stop was just removed. The
            ' loop ends at the first order number with no stop.
            i = OrderNumber + 1

            While bFound
                tmpPreset = GetByOrderNum(i)
                If tmpPreset Is Nothing Then
                    bFound = False
                Else
                    Remove(CStr(tmpPreset.OrderNumber))
                    tmpPreset.OrderNumber = (tmpPreset.OrderNumber - 1)
                    mCol.Add(tmpPreset, CStr(tmpPreset.OrderNumber))
                    i = (i + 1)
                    tmpPreset = Nothing
                End If
            End While
        End If

    End Sub
    Friend Sub Add(ByVal PresetNumber As Short, ByVal OrderNumber As Short)
        Dim tmpPreset As New dsPTZTourStop
        With tmpPreset
            .PresetNumber = PresetNumber
            .OrderNumber = OrderNumber
        End With
        ' The order number is the key, so a duplicate raises an error.
        mCol.Add(tmpPreset, CStr(OrderNumber))
        tmpPreset = Nothing
    End Sub
    Public Function GetByOrderNum(ByVal OrderNumber As Short) As dsPTZTourStop
        Dim bFound As Boolean
        Dim tmpStop As dsPTZTourStop
        For Each tmpStop In mCol
            If tmpStop.OrderNumber = OrderNumber Then
                ' The flag is needed because after a full loop tmpStop still holds the last item.
                bFound = True
                Exit For
            End If
        Next
        If bFound Then
            GetByOrderNum = tmpStop
        Else
            GetByOrderNum = Nothing
        End If
        tmpStop = Nothing
    End Function
    Default Public Overloads ReadOnly Property Item(ByVal vntIndexKey As Object) As dsPTZTourStop
        Get
            ' used when referencing an element in the collection
            ' vntIndexKey contains either the Index or Key to the collection,
            ' this is why it is declared as an Object
            ' Syntax: foo = x.Item(xyz) or foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            ' used when retrieving the number of elements in the
            ' collection. Syntax: Debug.Print x.Count
            Count = mCol.Count()
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' this property allows you to enumerate
        ' this collection with the For...Each syntax
        GetEnumerator = mCol.GetEnumerator
    End Function
    Friend Sub Remove(ByRef vntIndexKey As Object)
        ' used when removing an element from the collection
        ' vntIndexKey contains either the Index or Key, which is why
        ' it is declared as an Object
        ' Syntax: x.Remove(xyz)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' creates the collection when this class is created
        mCol = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        ' destroys collection when this class is terminated
        mCol = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
