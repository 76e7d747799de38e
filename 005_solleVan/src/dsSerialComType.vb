' Holds one serial communication type as an ID and a description. dsSerialComTypes fills both from
' the SerialComType table and searches the descriptions for PTZ.
Imports System.Runtime.InteropServices
<ProgId("dsSerialComType_NET.dsSerialComType")> _
Public Class dsSerialComType
    Private mvarID As Integer
    Private mvarDescription As String
    Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property
    Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property
    ''' <summary>
    ''' These initialize and terminate hooks are empty; the constructor and Finalize call them.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
