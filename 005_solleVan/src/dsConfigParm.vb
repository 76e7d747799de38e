''' <summary>
''' Holds one configuration parameter: its parent and sub key, value, description, and hidden and
''' user-update/delete flags. It also keeps the original value and description so edits can be
''' detected with Changed and undone with CancelUpdate. The original fields are Friend, so only code
''' in the same assembly sets them.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsConfigParm_NET.dsConfigParm")> _
Public Class dsConfigParm

    ''' <summary>
    ''' Baseline for change tracking, compared against the current value and description.
    ''' </summary>
    Dim msOrigValue, msOrigDesc As String
    Friend Property OriginalValue() As String
        Get
            OriginalValue = msOrigValue
        End Get
        Set(ByVal Value As String)
            msOrigValue = Value
        End Set
    End Property
    Friend Property OriginalDescription() As String
        Get
            OriginalDescription = msOrigDesc
        End Get
        Set(ByVal Value As String)
            msOrigDesc = Value
        End Set
    End Property
    'local variable(s) to hold property value(s)
    Private mvarParentKey As String 'local copy
    Private mvarSubKey As String 'local copy
    Private mvarValue As String 'local copy
    Private mvarHidden As Boolean 'local copy
    Private mvarDescription As String 'local copy
    Private mvarUserUpdate As Boolean 'local copy
    Private mvarUserDelete As Boolean 'local copy
    '*******************************************************************
    Public Property UserDelete() As Boolean
        Get
            UserDelete = mvarUserDelete
        End Get
        Set(ByVal Value As Boolean)
            mvarUserDelete = Value
        End Set
    End Property
    Public Property UserUpdate() As Boolean
        Get
            UserUpdate = mvarUserUpdate
        End Get
        Set(ByVal Value As Boolean)
            mvarUserUpdate = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property
    Public Property Hidden() As Boolean
        Get
            Hidden = mvarHidden
        End Get
        Set(ByVal Value As Boolean)
            mvarHidden = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Value = mvarValue
        End Get
        Set(ByVal Value As String)
            mvarValue = Value
        End Set
    End Property
    Public Property SubKey() As String
        Get
            SubKey = mvarSubKey
        End Get
        Set(ByVal Value As String)
            mvarSubKey = Value
        End Set
    End Property
    Public Property ParentKey() As String
        Get
            ParentKey = mvarParentKey
        End Get
        Set(ByVal Value As String)
            mvarParentKey = Value
        End Set
    End Property
    ''' <summary>
    ''' Joins the two parts without a separator, so "A"+"BC" and "AB"+"C" both give "ABC".
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Key = mvarParentKey & mvarSubKey
        End Get

    End Property

    ''' <summary>
    ''' True when either the value or the description differs from the original. VB string
    ''' comparison treats Nothing and "" as equal, so an unset original and an empty value count as
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property Changed() As Boolean
        Get
            If msOrigValue <> mvarValue Then
                Changed = True
            ElseIf msOrigDesc <> mvarDescription Then
                Changed = True
            Else
                Changed = False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Restores both the value and the description to their originals; the flags are left as they
    ''' are.
    ''' </summary>
    Public Sub CancelUpdate()
        mvarValue = msOrigValue
        mvarDescription = msOrigDesc
    End Sub
    Private Sub Class_Initialize_Renamed()


    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()

    End Sub

End Class
