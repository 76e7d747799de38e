' Describes one PTZ type: its number, name, address range and preset limit, plus a table of which
' camera and serial ID hold each address. The owning collection sets the properties, calls
' InitInUse to size and clear the table, and then calls AddressInUseBy for each occupied address.
' After that, AddressInUse and AddressInUseByCOMPort tell whether another camera already holds an
' address.
Imports System.Runtime.InteropServices
<ProgId("dsPTZType_NET.dsPTZType")> _
Public Class dsPTZType
    Private mlMaxPresets As Integer
    ''' <summary>
    ''' Indexed directly by address number, so a slot's index is its address; a SerialId of 0 marks
    ''' a free slot.
    ''' </summary>
    Private marrInUse() As AddRs
    Private mlAddressMin As Integer
    Private mlAddressMax As Integer
    Private miPTZTypeNumber As Short
    Private msPTZTypeName As String
    Private Structure AddRs
        Dim CameraId As Integer 'the camera using it
        Dim SerialId As Integer 'the serial port the camera applies to
    End Structure
    ReadOnly Property Covi() As Boolean
        Get
            ' True only when PTZTypeNumber is 18, which MaxPresets checks before using its stored
            ' value.
            Covi = miPTZTypeNumber = 18
        End Get
    End Property
    Property MaxPresets() As Integer
        Get
            'a hack for covi -- says 20 presets even though only 16 addresses
            'this was a physical change the installers always did instead of setting the software max preset to 33
            'avoid hacks if you can
            If Covi Then
                ' The value stored through the setter is ignored for this type.
                MaxPresets = 20
            Else
                MaxPresets = mlMaxPresets
            End If
        End Get
        Set(ByVal Value As Integer)
            mlMaxPresets = Value
        End Set
    End Property
    ReadOnly Property AddressInUse(ByVal AddressNumber As Integer, ByVal CameraId As Integer) As Boolean
        Get
            ' Addresses outside the table count as free. InitInUse must have sized the table
            ' first, because LBound on an unsized array raises an error.
            If AddressNumber >= LBound(marrInUse) And AddressNumber <= UBound(marrInUse) Then
                'don't count this as in use by this camera
                If (marrInUse(AddressNumber).CameraId <> CameraId) And (marrInUse(AddressNumber).SerialId > 0) Then
                    AddressInUse = True
                Else
                    AddressInUse = False
                End If
            Else
                AddressInUse = False
            End If
        End Get
    End Property
    Property AddressMax() As Integer
        Get
            AddressMax = mlAddressMax
        End Get
        Set(ByVal Value As Integer)
            mlAddressMax = Value
        End Set
    End Property
    Property AddressMin() As Integer
        Get
            AddressMin = mlAddressMin
        End Get
        Set(ByVal Value As Integer)
            mlAddressMin = Value
        End Set
    End Property
    Property PTZTypeName() As String
        Get
            PTZTypeName = msPTZTypeName
        End Get
        Set(ByVal Value As String)
            msPTZTypeName = Value
        End Set
    End Property
    Property PTZTypeNumber() As Short
        Get
            PTZTypeNumber = miPTZTypeNumber
        End Get
        Set(ByVal Value As Short)
            miPTZTypeNumber = Value
        End Set
    End Property

    Friend Sub InitInUse()
        Dim lCount As Integer

        ' Without Preserve this drops all old entries and makes slots 0 to AddressMax, so
        ' AddressMax 16 gives 17 slots. AddressMax must be set before this call.
        ReDim marrInUse(mlAddressMax)
        For lCount = mlAddressMin To mlAddressMax
            marrInUse(lCount).CameraId = 0
            marrInUse(lCount).SerialId = 0
        Next lCount

    End Sub

    Public Function AddressInUseByCOMPort(ByVal AddressNumber As Integer, ByVal CameraId As Integer, ByVal SerialId As Integer) As Boolean

        Dim bInUse As Boolean

        bInUse = False
        If (AddressNumber >= LBound(marrInUse) And AddressNumber <= UBound(marrInUse)) Then
            ' The same test as AddressInUse, narrowed to one serial ID. With slot 5 held by camera
            ' 7 on serial 2, camera 3 gets True on serial 2 but False on serial 4.
            If (marrInUse(AddressNumber).CameraId <> CameraId) AndAlso (marrInUse(AddressNumber).SerialId > 0) Then
                If (marrInUse(AddressNumber).SerialId = SerialId) Then
                    bInUse = True
                End If
            End If
        End If

        AddressInUseByCOMPort = bInUse

    End Function

    Friend Sub AddressInUseBy(ByVal AddressNumber As Integer, ByVal CameraId As Integer, ByVal SerialId As Integer)
        ' Out-of-range addresses are ignored without error, and a later call for the same address
        ' replaces its owner.
        If AddressNumber >= LBound(marrInUse) And AddressNumber <= UBound(marrInUse) Then
            marrInUse(AddressNumber).CameraId = CameraId
            marrInUse(AddressNumber).SerialId = SerialId
        End If

    End Sub

End Class
