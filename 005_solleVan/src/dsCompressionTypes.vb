' Keeps the list of compression types as dsCompressionType objects and looks them up by ID or
' description. GetData rebuilds the list. When the database passes the version check, it reads
' rows from spGetCompressionTypes through the connection; otherwise it adds three fixed types.
' Every entry goes through AddCompressionType, which rejects any ID or description already
' present, so both stay unique. System_Renamed must be set before GetData, because the version
' check and connection credentials come from that system object.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCompressionTypes_NET.dsCompressionTypes")> Public Class dsCompressionTypes
    Implements System.Collections.IEnumerable
    'local variable to hold the collection

    Private mobjMyConnection As clsMyConnection

    Private mobjMySystem As dsSystem
    Private mCol As Collection


    ''' <summary>
    ''' Scans the list in order and returns the first match or Nothing. The bResult flag is needed
    ''' because after a full loop without Exit For, obj still holds the last element, which would
    ''' otherwise be returned for a missing ID.
    ''' </summary>
    Public Function GetByTypeId(ByVal TypeID As Integer) As dsCompressionType
        Dim obj As dsCompressionType
        Dim objData As dsCompressionType
        Dim bResult As Boolean


        obj = Nothing
        objData = Nothing
        bResult = False
        For Each obj In mCol
            If obj.CompressionTypeID = TypeID Then
                bResult = True
                Exit For
            End If
        Next obj
        If bResult = True Then
            objData = obj
        End If

        GetByTypeId = objData

        'clean up
        obj = Nothing
    End Function
    Public Function TypeIDExists(ByVal TypeID As Integer) As Boolean
        Dim bResult As Boolean
        Dim rsData As dsCompressionType

        bResult = False
        rsData = GetByTypeId(TypeID)
        If rsData Is Nothing Then
            TypeIDExists = False
        Else
            TypeIDExists = True
            rsData = Nothing
        End If
    End Function
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' Matches case-insensitively after trimming the argument, e.g. " mjpeg " finds "MJPEG". Stored
    ''' descriptions are already trimmed by AddCompressionType. bResult guards the same last-element
    ''' case as in GetByTypeId.
    ''' </summary>
    Public Function GetByDescription(ByVal Desc As String) As dsCompressionType
        Dim obj As dsCompressionType
        Dim objData As dsCompressionType
        Dim bResult As Boolean


        obj = Nothing
        objData = Nothing
        bResult = False
        For Each obj In mCol
            If LCase(obj.Description) = Trim$(LCase(Desc)) Then
                bResult = True
                Exit For
            End If
        Next obj
        If bResult = True Then
            objData = obj
        End If

        GetByDescription = objData

        'clean up
        obj = Nothing

    End Function
    Public Function DescriptionExists(ByVal Desc As String) As Boolean
        Dim bResult As Boolean
        Dim rsData As dsCompressionType

        bResult = False
        rsData = GetByDescription(Desc)
        If rsData Is Nothing Then
            DescriptionExists = False
        Else
            DescriptionExists = True
            rsData = Nothing
        End If
    End Function
    Private Sub AddCompressionType(ByVal TypeID As Integer, ByVal Desc As String)

        Dim objNewMember As dsCompressionType
        objNewMember = New dsCompressionType
        ' Silently skips a row whose ID or description is already in the list, e.g. a later row
        ' with ID 2 or description "ivex" is dropped. The object created above is then discarded.
        If (Not TypeIDExists(TypeID) And Not DescriptionExists(Desc)) Then
            Call objNewMember.SetValues(TypeID, Trim$(Desc))

            ' Added without a key, so Item resolves only by 1-based position.
            mCol.Add(objNewMember)
        End If

        'clean up
        objNewMember = Nothing
    End Sub
    Friend Sub GetData()

        Dim objResultData As System.Data.DataSet
        Dim lTypeID As Integer
        Dim sCompressionType As String

        Dim sSQL As String
        Dim objDataRow As System.Data.DataRow

        ' Set the collection object
        mCol = New Collection

        ' The list has just been cleared, so each branch starts empty. Invalid connection info
        ' leaves it empty, and the fallback adds IDs 1 to 3.
        If mobjMySystem.DatabaseInfo.DatabaseVersionCheck("4.0.0.0") = True Then
            If ConnectionInfoValid = True Then
                sSQL = "spGetCompressionTypes"
                objResultData = mobjMyConnection.GetDataSetFromSQL(sSQL, False)
                ' Finally disposes the data set even when a row fails to convert, e.g. a null
                ' CompressionTypeId raises in Convert.ToInt32. The error then reaches the caller.
                Try
                    If objResultData.Tables.Count > 0 Then
                        For Each objDataRow In objResultData.Tables(0).Rows
                            ' Convert.ToInt32 raises on a null or non-numeric CompressionTypeId. A
                            ' null Description becomes an empty string through ToString.
                            lTypeID = Convert.ToInt32(objDataRow.Item("CompressionTypeId"))
                            sCompressionType = objDataRow.Item("Description").ToString

                            AddCompressionType(lTypeID, sCompressionType)
                        Next
                    End If
                Finally
                    If Not objResultData Is Nothing Then
                        objResultData.Dispose()

                    End If
                End Try
                objResultData = Nothing
            End If
        Else
            ' Fixed list used when the version check fails. The order gives these types positions
            ' 1, 2 and 3 in Item.
            AddCompressionType(1, "Wavelet")
            AddCompressionType(2, "iVEX")
            AddCompressionType(3, "MJPEG")
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    ''' <summary>
    ''' Must be set before GetData, which reads the database info and credentials from this object.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)

            mobjMySystem = Value

        End Set
    End Property

    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get

            ConnectionInfo = mobjMyConnection

        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsCompressionType
        Get
            'Used when referencing an element in the collection
            'vntIndexKey is S referenced as Atringan
            'syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements an the
            'collection
            'syntax: Debug.Print x.Count
            Count = mCol.Count()
        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function


    ''' <summary>
    ''' Copies user ID, password and server address from the system object into the connection on
    ''' every call, then returns the connection's own validity check. Returns False when there is no
    ''' connection.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean

        If mobjMyConnection Is Nothing Then
            ConnectionInfoValid = False
        Else
            With mobjMyConnection
                .UserName = mobjMySystem.UserID
                .Password = mobjMySystem.Password
                .ServerIP = mobjMySystem.TCPIPAddress
            End With
            ConnectionInfoValid = mobjMyConnection.ConnectionInfoValid()
        End If

    End Function

    Private Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey is S referenced as Atringan
        'syntax: x.Remove(xyz)
        mCol.Remove(vntIndexKey)
    End Sub
    ''' <summary>
    ''' Drops the collection, system and connection references, after which the object cannot load
    ''' data or serve lookups.
    ''' </summary>
    Friend Sub PrepareDestroy()

        mCol = Nothing

        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If
        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub

    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
        mobjMyConnection = New clsMyConnection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        mCol = Nothing
        If Not mobjMySystem Is Nothing Then
            mobjMySystem = Nothing
        End If

        If Not mobjMyConnection Is Nothing Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

End Class
