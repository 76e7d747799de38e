' Holds the settings of one video overlay item for a camera: position and position format; text,
' background and shadow colors; font; visibility of text, background and shadow; and whether it is
' enabled. Each Boolean flag has an Int twin that reads and writes the same field as 1 or 0.
' SetVisible sets the three visibility flags in one call. A value written through one of these
' paths is seen through the others.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ADODB
<ProgId("dsCameraOSDSettingsNew_NET.dsCameraOSDSettingsNew")> Public Class dsCameraOSDSettingsNew
    ''' <summary>
    ''' Until set, the numeric fields default to 0, the flags to False and the font name to Nothing.
    ''' </summary>
    Private _CameraId As Integer
    Private _VideoOverlayItem As Integer
    Private _PositionX As Integer
    Private _PositionY As Integer
    Private _PositionFormat As Integer
    Private _ColorText As Integer
    Private _ColorBackground As Integer
    Private _ColorShadow As Integer
    Private _FontName As String
    Private _FontHeight As Integer
    Private _VisibleText As Boolean
    Private _VisibleBackground As Boolean
    Private _VisibleShadow As Boolean
    Private _Enabled As Boolean


    ''' <summary>
    ''' Performs no initialization beyond the field defaults.
    ''' </summary>
    Public Sub New()
        MyBase.New()



    End Sub


    Public Property CameraId() As Integer
        Get
            CameraId = _CameraId
        End Get
        Set(ByVal Value As Integer)
            _CameraId = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes the same fields as VisibleText, VisibleBackground and VisibleShadow. For example,
    ''' SetVisible(True, False, True) makes VisibleTextInt 1, VisibleBackgroundInt 0 and
    ''' VisibleShadowInt 1.
    ''' </summary>
    Public Sub SetVisible(ByVal VText As Boolean, ByVal VBackground As Boolean, ByVal VShadow As Boolean)
        _VisibleText = VText
        _VisibleBackground = VBackground
        _VisibleShadow = VShadow
    End Sub

    Public Property Enabled() As Boolean
        Get
            Enabled = _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps the flag to 1 or 0 when read. On write only 0 means False, so 1, -1 or 5 all give True
    ''' and then read back as 1.
    ''' </summary>
    Public Property EnabledInt() As Integer
        Get
            If _Enabled = True Then
                EnabledInt = 1
            Else
                EnabledInt = 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                _Enabled = False
            Else
                _Enabled = True
            End If
        End Set
    End Property
    Public Property VisibleShadow() As Boolean
        Get
            VisibleShadow = _VisibleShadow
        End Get
        Set(ByVal Value As Boolean)
            _VisibleShadow = Value
        End Set
    End Property
    ''' <summary>
    ''' Same 1/0 mapping as EnabledInt, applied to the shadow flag: any non-zero value switches the
    ''' shadow on.
    ''' </summary>
    Public Property VisibleShadowInt() As Integer
        Get
            If _VisibleShadow = True Then
                VisibleShadowInt = 1
            Else
                VisibleShadowInt = 0
            End If

        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                _VisibleShadow = False
            Else
                _VisibleShadow = True
            End If
        End Set
    End Property
    Public Property VisibleBackground() As Boolean
        Get
            VisibleBackground = _VisibleBackground
        End Get
        Set(ByVal Value As Boolean)
            _VisibleBackground = Value
        End Set
    End Property
    ''' <summary>
    ''' Same 1/0 mapping, applied to the background flag; writing 2 and then reading gives 1.
    ''' </summary>
    Public Property VisibleBackgroundInt() As Integer
        Get
            If _VisibleBackground = True Then
                VisibleBackgroundInt = 1
            Else
                VisibleBackgroundInt = 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                _VisibleBackground = False
            Else
                _VisibleBackground = True
            End If
        End Set
    End Property
    Public Property VisibleText() As Boolean
        Get
            VisibleText = _VisibleText
        End Get
        Set(ByVal Value As Boolean)
            _VisibleText = Value
        End Set
    End Property
    ''' <summary>
    ''' Same 1/0 mapping, applied to the text flag.
    ''' </summary>
    Public Property VisibleTextInt() As Integer
        Get

            If _VisibleText = True Then
                VisibleTextInt = 1
            Else
                VisibleTextInt = 0
            End If

        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                _VisibleText = False
            Else
                _VisibleText = True
            End If
        End Set
    End Property
    Public Property FontHeight() As Integer
        Get
            FontHeight = _FontHeight
        End Get
        Set(ByVal Value As Integer)
            _FontHeight = Value
        End Set
    End Property
    Public Property FontName() As String
        Get
            FontName = _FontName
        End Get
        Set(ByVal Value As String)
            _FontName = Value
        End Set
    End Property
    ''' <summary>
    ''' Colors are kept as plain integers with no validation or conversion.
    ''' </summary>
    Public Property ColorShadow() As Integer
        Get
            ColorShadow = _ColorShadow
        End Get
        Set(ByVal Value As Integer)
            _ColorShadow = Value
        End Set
    End Property
    Public Property ColorBackground() As Integer
        Get
            ColorBackground = _ColorBackground
        End Get
        Set(ByVal Value As Integer)
            _ColorBackground = Value
        End Set
    End Property
    Public Property ColorText() As Integer
        Get
            ColorText = _ColorText
        End Get
        Set(ByVal Value As Integer)
            _ColorText = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given. This class gives PositionFormat no meaning and does not combine it with
    ''' PositionX or PositionY.
    ''' </summary>
    Public Property PositionFormat() As Integer
        Get
            PositionFormat = _PositionFormat
        End Get
        Set(ByVal Value As Integer)
            _PositionFormat = Value

        End Set
    End Property
    Public Property PositionY() As Integer
        Get
            PositionY = _PositionY
        End Get
        Set(ByVal Value As Integer)
            _PositionY = Value

        End Set
    End Property
    Public Property PositionX() As Integer
        Get
            PositionX = _PositionX
        End Get
        Set(ByVal Value As Integer)
            _PositionX = Value

        End Set
    End Property
    ''' <summary>
    ''' Stored as given with no validation. Nothing here ties this value to the other properties.
    ''' </summary>
    Public Property VideoOverlayItem() As Integer
        Get
            VideoOverlayItem = _VideoOverlayItem
        End Get
        Set(ByVal Value As Integer)
            _VideoOverlayItem = Value

        End Set
    End Property

End Class
