Option Strict On

<System.Runtime.InteropServices.ProgIdAttribute("dsUserRightDbRoles_NET.dsUserRightDbRoles")> _
Public Class dsUserRightDbRoles
    Implements IEnumerable

#Region "CLASS"


    Private _roles As New Collection

    ''' <summary>
    ''' If the role or member is empty or only spaces, it is ignored. Values are stored trimmed and
    ''' without a key, so duplicate pairs are kept.
    ''' </summary>
    Public Sub AddMemberDbRole(ByVal MemberName As String, ByVal DbRole As String)
        On Error Resume Next
        Dim s As New dsUserRightDBRole
        If Not Trim(DbRole) = "" And Not Trim(MemberName) = "" Then
            s.DbRole = Trim(DbRole)
            s.MemberName = Trim(MemberName)

            _roles.Add(s)
            s = Nothing
        End If
    End Sub


    Public ReadOnly Property Count() As Integer
        Get
            Return _roles.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsUserRightDBRole
        Get
            ' Used when referencing an element in the collection.
            ' vntIndexKey contains either the Index or Key to the collection,
            ' this is why it is declared as a Variant
            ' Syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = CType(_roles.Item(vntIndexKey), dsUserRightDBRole)
        End Get
    End Property

    ''' <summary>
    ''' Enumerates in the order the entries were added.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        GetEnumerator = _roles.GetEnumerator
    End Function

    Public Sub New()
        MyBase.New()
    End Sub


#End Region


End Class
