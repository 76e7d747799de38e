' Holds a system id and a database version string as settable properties, with a read-only flag
' telling whether a version has been assigned.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("clsDBVER_NET.clsDBVER")> Public Class clsDBVER

    'local variable to hold property value
    Private mlSystemId As Integer
    Private msVersion As String

    Public ReadOnly Property VersionSet() As Boolean
        Get
            ' True only for a non-empty version; VB string comparison treats Nothing as "", so an
            ' unset version also gives False.
            VersionSet = msVersion <> ""
        End Get
    End Property
    Public Property SystemId() As Integer
        Get
            SystemId = mlSystemId
        End Get
        Set(ByVal Value As Integer)
            mlSystemId = Value
        End Set
    End Property
    Public Property DBVersion() As String
        Get
            DBVersion = msVersion
        End Get
        Set(ByVal Value As String)
            msVersion = Value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        'default options
        msVersion = ""
    End Sub
    Public Sub New()
        MyBase.New()
        ' Starts the version empty, so VersionSet reads False until DBVersion is set.
        Class_Initialize_Renamed()
    End Sub
End Class
