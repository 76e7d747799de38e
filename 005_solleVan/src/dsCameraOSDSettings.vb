' Holds a camera's on-screen display settings in two forms. One is fixed position and on/off
' values for time, date and text overlays. The other is a collection of dsCameraOSDSettingsNew
' entries that callers append one at a time. HasNewSettings reports whether that collection has
' any entries, and Count, Item and enumeration all read the same collection. The two Boolean flags
' default to False and are only stored here; nothing in the class acts on them.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCameraOSDSettings_NET.dsCameraOSDSettings")> Public Class dsCameraOSDSettings
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Positions and on/off flags for the three fixed overlays. X and Y are stored as given, with
    ''' no range check.
    ''' </summary>
    Private _CameraId As Integer
    Private _TimeDisplayX As Integer
    Private _TimeDisplayY As Integer
    Private _TimeDisplayOn As Boolean
    Private _DateDisplayX As Integer
    Private _DateDisplayY As Integer
    Private _DateDisplayOn As Boolean
    Private _TextDisplayX As Integer
    Private _TextDisplayY As Integer
    Private _TextDisplayOn As Boolean

    ''' <summary>
    ''' Both start False and are only read and written through their properties.
    ''' </summary>
    Private _sp_GetCameraOSDSettingsExists As Boolean = False
    Private _dataSetFromDatabase As Boolean = False
    ''' <summary>
    ''' Created with the instance, so Count, Item and enumeration work before anything is added;
    ''' Count is then 0.
    ''' </summary>
    Private _NewOSDSettings As Collection = New Collection


    ''' <summary>
    ''' Counts only the collection entries. The fixed time, date and text values are not included.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements an the
            'collection
            'syntax: Debug.Print x.Count
            Count = _NewOSDSettings.Count()
        End Get

    End Property
    ''' <summary>
    ''' Entries are added without a key, so this resolves only by 1-based position. A string key or
    ''' an out-of-range index raises.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsCameraOSDSettingsNew
        Get
            'Used when referencing an element in the collection
            'vntIndexKey is S referenced as Atringan
            'syntax: Set foo = x.Item(xyz) or Set foo = x.Item(5)
            Item = _NewOSDSettings.Item(vntIndexKey)
        End Get
    End Property
    ''' <summary>
    ''' Yields the dsCameraOSDSettingsNew objects in the order they were added.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = _NewOSDSettings.GetEnumerator
    End Function
    Public Property DataSetFromDatabase() As Boolean
        Get
            DataSetFromDatabase = _dataSetFromDatabase
        End Get
        Set(ByVal Value As Boolean)
            _dataSetFromDatabase = Value
        End Set
    End Property
    Public Sub AddNewOSDSettings(ByVal newosd As dsCameraOSDSettingsNew)
        ' Appends without a key and without a duplicate check, so the same object or camera can
        ' appear more than once.
        _NewOSDSettings.Add(newosd)

    End Sub

    Public ReadOnly Property HasNewSettings() As Boolean
        Get
            ' True as soon as one entry exists, e.g. Count 1 gives True and Count 0 gives False.
            If _NewOSDSettings.Count() > 0 Then
                HasNewSettings = True
            Else
                HasNewSettings = False
            End If
        End Get

    End Property

    Public Property sp_GetCameraOSDSettingsExists() As Boolean
        Get
            sp_GetCameraOSDSettingsExists = _sp_GetCameraOSDSettingsExists
        End Get
        Set(ByVal Value As Boolean)
            _sp_GetCameraOSDSettingsExists = Value
        End Set
    End Property
    Public Property TimeDisplayOn() As Boolean
        Get
            TimeDisplayOn = _TimeDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            _TimeDisplayOn = Value
        End Set
    End Property
    Public Property TimeDisplayY() As Integer
        Get
            TimeDisplayY = _TimeDisplayY
        End Get
        Set(ByVal Value As Integer)
            _TimeDisplayY = Value
        End Set
    End Property
    Public Property TimeDisplayX() As Integer
        Get
            TimeDisplayX = _TimeDisplayX
        End Get
        Set(ByVal Value As Integer)
            _TimeDisplayX = Value
        End Set
    End Property
    Public Property DateDisplayOn() As Boolean
        Get
            DateDisplayOn = _DateDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            _DateDisplayOn = Value
        End Set
    End Property
    Public Property DateDisplayY() As Integer

        Get
            DateDisplayY = _DateDisplayY
        End Get
        Set(ByVal Value As Integer)
            _DateDisplayY = Value
        End Set
    End Property
    Public Property DateDisplayX() As Integer
        Get
            DateDisplayX = _DateDisplayX
        End Get
        Set(ByVal Value As Integer)
            _DateDisplayX = Value
        End Set
    End Property
    Public Property TextDisplayOn() As Boolean
        Get
            TextDisplayOn = _TextDisplayOn
        End Get
        Set(ByVal Value As Boolean)
            _TextDisplayOn = Value
        End Set
    End Property
    Public Property TextDisplayY() As Integer
        Get
            TextDisplayY = _TextDisplayY
        End Get
        Set(ByVal Value As Integer)
            _TextDisplayY = Value
        End Set
    End Property
    Public Property TextDisplayX() As Integer
        Get
            TextDisplayX = _TextDisplayX
        End Get
        Set(ByVal Value As Integer)
            _TextDisplayX = Value
        End Set
    End Property
    Public Property CameraId() As Integer
        Get
            CameraId = _CameraId
        End Get
        Set(ByVal Value As Integer)
            _CameraId = Value
        End Set
    End Property

End Class
