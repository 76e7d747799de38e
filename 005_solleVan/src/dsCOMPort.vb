' Holds one serial port record: an ID, a port name, the ID of the computer it belongs to, and a
' reference to that computer's object. The owning dsCOMPorts fills these fields when it loads
' rows. It calls PrepareDestroy to drop the computer reference, and the finalizer drops it as
' well.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCOMPort_NET.dsCOMPort")> Public Class dsCOMPort

    Private mobjComputer As dsComputer

    Private mvarCOMPortID As Integer
    Private mvarComputerID As Integer
    Private mvarCOMPortName As String
    Public Property COMPortName() As String
        Get
            COMPortName = mvarCOMPortName
        End Get
        Set(ByVal Value As String)
            mvarCOMPortName = Value
        End Set
    End Property
    Public Property ComputerId() As Integer
        Get
            ComputerId = mvarComputerID
        End Get
        Set(ByVal Value As Integer)
            mvarComputerID = Value
        End Set
    End Property
    Public Property COMPortID() As Integer
        Get
            COMPortID = mvarCOMPortID
        End Get
        Set(ByVal Value As Integer)
            mvarCOMPortID = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object but stored in a dsComputer field, so with Option Strict Off a value of any
    ''' other type fails at run time.
    ''' </summary>
    Friend Property Computer() As Object
        Get
            Computer = mobjComputer
        End Get
        Set(ByVal Value As Object)
            mobjComputer = Value
        End Set
    End Property
    Private Sub Class_Initialize_Renamed()
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Friend Sub PrepareDestroy()
        If Not mobjComputer Is Nothing Then
            mobjComputer = Nothing
        End If
    End Sub
    Private Sub Class_Terminate_Renamed()
        If Not mobjComputer Is Nothing Then
            mobjComputer = Nothing
        End If
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
