''' <summary>
''' Holds one tour stop: the preset number to visit and the stop's position in the tour. The tour's
''' PTZStopsChanged matches stops against its snapshot by this order number.
''' </summary>
<System.Runtime.InteropServices.ProgIdAttribute("dsPTZTourStop_NET.dsPTZTourStop")> Public Class dsPTZTourStop

  Private mvarPresetNumber As Short
  Private mvarOrderNumber As Short


  Public Property OrderNumber() As Short
    Get
      OrderNumber = mvarOrderNumber
    End Get
    Set(ByVal Value As Short)
      mvarOrderNumber = Value
    End Set
  End Property

  Public Property PresetNumber() As Short
    Get
      PresetNumber = mvarPresetNumber
    End Get
    Set(ByVal Value As Short)
      mvarPresetNumber = Value
    End Set
  End Property
End Class
