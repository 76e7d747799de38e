' Holds one member name paired with a database role name as two plain string properties with no
' checks; dsUserRightDbRoles creates these only with both values trimmed and non-blank.
Option Strict On

<System.Runtime.InteropServices.ProgIdAttribute("dsUserRightDBRole_NET.dsUserRightDBRole")> _
Public Class dsUserRightDBRole

    Private _DBRole As String
    Private _MemberName As String

    Public Property MemberName() As String
        Get
            MemberName = _MemberName
        End Get
        Set(ByVal Value As String)
            _MemberName = Value
        End Set
    End Property

    Public Property DbRole() As String
        Get
            DbRole = _DBRole
        End Get
        Set(ByVal Value As String)
            _DBRole = Value
        End Set
    End Property

End Class
