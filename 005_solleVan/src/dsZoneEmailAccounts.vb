''' <summary>
''' Keeps a zone's e-mail accounts keyed by their trimmed, lower-cased name, so lookups ignore case
''' and surrounding spaces. Add and AddByObject both check AccountExists first, so a duplicate name
''' is silently skipped rather than raising. GetByAccountName turns a missing key into Nothing, and
''' AccountExists is built on it.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsZoneEmailAccounts_NET.dsZoneEmailAccounts")> Public Class dsZoneEmailAccounts
    Implements System.Collections.IEnumerable
	Private mCol As Collection
    ''' <summary>
    ''' Matches while ignoring case and surrounding spaces, so " Alarm " matches "ALARM". The result
    ''' is False unless a match is found.
    ''' </summary>
    Public Function StringInArray(ByRef arrArray As String(), ByVal ValueToCheck As String) As Boolean
        ' The index is Short, so the loop covers arrays with bounds up to 32767.
        Dim i As Short

        On Error Resume Next
        StringInArray = False
        For i = LBound(arrArray) To UBound(arrArray)
            If LCase(Trim(arrArray(i))) = LCase(Trim(ValueToCheck)) Then
                StringInArray = True
                Exit Function
            End If
        Next i
    End Function
    Public Function GetByAccountName(ByVal AccountName As String) As dsZoneEmailAccount
        On Error GoTo ErrorHandler
        Dim mbrEmailAccount As dsZoneEmailAccount
        ' Builds the same normalized key used when adding. A missing key makes Collection.Item
        ' raise, and the handler returns Nothing.
        mbrEmailAccount = mCol.Item(LCase(Trim(AccountName)))
        GetByAccountName = mbrEmailAccount
        mbrEmailAccount = Nothing
        Exit Function
ErrorHandler:
        GetByAccountName = Nothing
        Exit Function
    End Function
    Public Function AccountExists(ByVal AccountName As String) As Boolean
        Dim mbrEmailAccount As dsZoneEmailAccount
        mbrEmailAccount = GetByAccountName(Trim(AccountName))
        If mbrEmailAccount Is Nothing Then
            AccountExists = False
        Else
            AccountExists = True
            mbrEmailAccount = Nothing
        End If
    End Function
    Friend Sub AddByObject(ByRef objE As dsZoneEmailAccount)
        If Not Me.AccountExists(objE.AccountName) Then
            ' No Trim here: the AccountName setter has already trimmed, so this key equals the one
            ' Add builds.
            mCol.Add(objE, LCase(objE.AccountName))
        End If
    End Sub
    Friend Sub Add(ByVal AccountName As String, ByVal Active As Boolean, ByVal EmailId As Integer)
        Dim objNewMember As dsZoneEmailAccount
        If Not Me.AccountExists(Trim(AccountName)) Then
            objNewMember = New dsZoneEmailAccount
            With objNewMember
                .AccountName = Trim(AccountName)
                .Active = Active
                .EmailId = EmailId
            End With
            mCol.Add(objNewMember, LCase(Trim(AccountName)))
            objNewMember = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Accepts either a 1-based position or the lower-cased, trimmed account name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsZoneEmailAccount
        Get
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
    ''' <summary>
    ''' Removes by 1-based position or by the normalized name key; an unknown key raises from
    ''' Collection.Remove.
    ''' </summary>
    Friend Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

    Private Sub Class_Initialize_Renamed()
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
