' Loads the list of end-of-line characters from the database and exposes it as a keyed, enumerable
' collection of dsEndOfLineChar objects. The system object has to be assigned through
' System_Renamed before GetData runs, because each validity check copies the user id, password and
' server address from it into the connection. GetData runs the sp_getEndOfLineChar procedure,
' rebuilds the collection from scratch, and passes any error back to the caller after closing the
' recordset. PrepareDestroy drops every held reference.
Option Strict Off
Option Explicit On

Imports ADODB
<System.Runtime.InteropServices.ProgId("dsEndOfLineChars_NET.dsEndOfLineChars")> Public Class dsEndOfLineChars
    Implements System.Collections.IEnumerable
    '2006-11-01 Converting to use dalteVia

    'local variable(s) to hold property value(s)
    'local variable to hold collection
    Private mobjMyConnection As clsMyConnection
    Private mobjMySystem As dsSystem
    Private mCol As Collection
    ''' <summary>
    ''' GetData depends on this being set first, because ConnectionInfoValid reads the credentials
    ''' from this object.
    ''' </summary>
    Friend WriteOnly Property System_Renamed() As dsSystem
        Set(ByVal Value As dsSystem)
            'used when creating this collection from the system object
            mobjMySystem = Value
        End Set
    End Property
    Friend ReadOnly Property ConnectionInfo() As clsMyConnection
        Get
            ConnectionInfo = mobjMyConnection
        End Get
    End Property
    Friend Sub GetData()
        Dim rs As ADODB.Recordset
        Dim iNumericValue As Integer
        Dim sDescription As String

        rs = Nothing
        On Error GoTo ErrHandler

        If ConnectionInfoValid() = True Then
            ' A fresh collection on each successful check stops repeated calls from piling up
            ' entries or clashing on keys. When the check fails, the old contents stay as they
            ' were.
            mCol = New Collection
            With mobjMyConnection
                rs = .GetRecordsetFromSQL("sp_getEndOfLineChar", False)

                If rs Is Nothing = False Then
                    With rs
                        Do While .EOF = False
                            ' Integer.MinValue marks a null numeric column, and a null text column
                            ' becomes an empty string. A row is added only when both are present,
                            ' so (13, " CR ") is stored as 13 with description "CR", while (10,
                            ' null) or (null, "LF") is skipped.
                            If IsDBNull(.Fields("EndOfLineDec").Value) = True Then
                                iNumericValue = Integer.MinValue
                            Else
                                iNumericValue = .Fields("EndOfLineDec").Value
                            End If
                            If IsDBNull(.Fields("EndOfLineText").Value) = True Then
                                sDescription = Trim("")
                            Else
                                sDescription = Trim(.Fields("EndOfLineText").Value)
                            End If
                            If iNumericValue <> Integer.MinValue And sDescription <> "" Then
                                ' Keyed by the trimmed description, so two rows with the same text
                                ' make Collection.Add raise on the second one. That passes control
                                ' to ErrHandler and leaves the collection only partly filled.
                                Me.Add(iNumericValue, sDescription)
                            End If
                            .MoveNext()
                        Loop
                        .Close()
                    End With
                    ' Cleared after closing, so CleanUp does not close the recordset a second
                    ' time.
                    rs = Nothing
                End If

            End With
        End If

CleanUp:
        If rs Is Nothing = False Then
            rs.Close()
            rs = Nothing
        End If
        Exit Sub
ErrHandler:
        ' Closes the recordset, then passes the error to the caller with its original number,
        ' source and description.
        Dim lErrNumber As Integer = Err.Number
        Dim sErrSource As String = Err.Source
        Dim sErrDescription As String = Err.Description
        If rs Is Nothing = False Then
            rs.Close()
            rs = Nothing
        End If
        Err.Raise(lErrNumber, sErrSource, sErrDescription)
        Resume CleanUp
    End Sub
    Public Sub SetConnectionTrusted(ByRef _useTrusted As Boolean)
        mobjMyConnection.UseTrustedConnection = _useTrusted
    End Sub
    ''' <summary>
    ''' The credentials are copied from the system object on every call, and the final answer comes
    ''' from the connection's own check. The result is False only when no connection object exists,
    ''' which happens after PrepareDestroy.
    ''' </summary>
    Private Function ConnectionInfoValid() As Boolean

        If mobjMyConnection Is Nothing = True Then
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

    ''' <summary>
    ''' Only GetData adds entries. The description doubles as the key, so Item can look up an entry
    ''' by its text.
    ''' </summary>
    Private Sub Add(ByVal NumericValue As Integer, ByVal Description As String)
        'create a new object

        Dim objNewMember As dsEndOfLineChar
        objNewMember = New dsEndOfLineChar


        'set the properties passed into the method
        objNewMember.NumericValue = NumericValue
        objNewMember.Description = Description
        mCol.Add(objNewMember, Description, Nothing, Nothing)

        objNewMember = Nothing

    End Sub

    ''' <summary>
    ''' Accepts either a description key or a 1-based position.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsEndOfLineChar
        Get
            Item = CType(mCol.Item(vntIndexKey), dsEndOfLineChar)

        End Get
    End Property


    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count

        End Get
    End Property



    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator

    End Function

    Friend Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub


    ''' <summary>
    ''' The connection is created here, so ConnectionInfoValid sees an object until PrepareDestroy
    ''' clears it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection

        mobjMyConnection = New clsMyConnection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Once the connection is released, ConnectionInfoValid returns False, so later GetData calls
    ''' load nothing.
    ''' </summary>
    Friend Sub PrepareDestroy()
        mCol = Nothing

        If mobjMySystem Is Nothing = False Then
            mobjMySystem = Nothing
        End If
        If mobjMyConnection Is Nothing = False Then
            mobjMyConnection = Nothing
        End If
    End Sub
    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        mCol = Nothing

        If mobjMySystem Is Nothing = False Then
            mobjMySystem = Nothing
        End If
        If mobjMyConnection Is Nothing = False Then
            mobjMyConnection = Nothing
        End If
    End Sub


End Class
