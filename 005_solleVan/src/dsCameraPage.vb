''' <summary>
''' Values 7 to 12 split the first three pages into MPEG-only and non-MPEG variants.
''' </summary>
Public Enum dsCameraPage
    dsGeneralCamera = 1
    dsMotionScheduleCamera = 2
    dsContinuousScheduleCamera = 3
    dsOSDCamera = 4
    dsMotionSettingsCamera = 5
    dsVideoSettingsCamera = 6
    dsGeneralCameraMPEG_ONLY = 7
    dsGeneraCameraNON_MPEG = 8
    dsMotionScheduleMPEG_Only = 9
    dsMotionScheduleNON_MPEG = 10
    dsContinuousScheduleMPEG_ONLY = 11
    dsContinuousScheduleNON_MPEG = 12
End Enum
