' Holds one compression type as a numeric ID and a description. The values are filled in by
' dsCompressionTypes when it loads the list.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCompressionType_NET.dsCompressionType")> Public Class dsCompressionType
    Private mlCompressionTypeID As Integer
    Private msCompressionTypeDescription As String

    Public Property CompressionTypeID() As Integer
        Get
            CompressionTypeID = mlCompressionTypeID
        End Get
        Set(ByVal Value As Integer)
            mlCompressionTypeID = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = msCompressionTypeDescription
        End Get
        Set(ByVal Value As String)
            msCompressionTypeDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets the ID and description together. dsCompressionTypes calls it with the description
    ''' already trimmed; no duplicate check is made here.
    ''' </summary>
    Friend Sub SetValues(ByVal TypeID As Integer, ByVal Desc As String)
        mlCompressionTypeID = TypeID
        msCompressionTypeDescription = Desc
    End Sub

End Class
