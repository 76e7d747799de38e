''' <summary>
''' Holds one audio channel's number, name and recording flag, plus a position index and a snapshot
''' of the three editable values so that edits can be detected or reverted. The constructor sets the
''' index and number to -1 and the name to empty, then takes the snapshot. A fresh channel therefore
''' reports no changes, and it is not valid until it has a non-blank name and a number of zero or
''' more. MakeCopy sets a new baseline, Changed compares against it and UndoChanges restores it;
''' Index is not part of the snapshot.
''' </summary>
<System.Runtime.InteropServices.ProgId("dsAudioChannel_NET.dsAudioChannel")> Public Class dsAudioChannel
    Private Const MAX_CHANNEL_NAME_LENGTH As Short = 32
    Private miIndex As Short

    Private miChannelNumberCopy As Short
    Private mbRecordingCopy As Boolean
    Private msChannelNameCopy As String

    Private miChannelNumber As Short
    Private msChannelName As String
    Private mbRecording As Boolean
    Public Property Index() As Short
        Get
            Index = miIndex
        End Get
        Set(ByVal Value As Short)
            miIndex = Value
        End Set
    End Property
    ReadOnly Property MaxChannelNameLength() As Short
        Get
            MaxChannelNameLength = MAX_CHANNEL_NAME_LENGTH
        End Get
    End Property

    Public Property ChannelNumber() As Short
        Get
            ChannelNumber = miChannelNumber
        End Get
        Set(ByVal Value As Short)
            miChannelNumber = Value
        End Set
    End Property

    Public Property ChannelName() As String
        Get
            ChannelName = msChannelName
        End Get
        Set(ByVal Value As String)
            ' The name is stored trimmed and cut to MAX_CHANNEL_NAME_LENGTH characters. For
            ' example, a 40-character value with one leading space becomes 39 characters and then
            ' its first 32. The comparison uses the raw value, so a padded copy of the current
            ' name still passes and is stored trimmed.
            If msChannelName <> Value Then
                If Len(Trim(Value)) > MAX_CHANNEL_NAME_LENGTH Then
                    msChannelName = Left(Trim(Value), MAX_CHANNEL_NAME_LENGTH)
                Else
                    msChannelName = Trim(Value)
                End If
            End If
        End Set
    End Property

    Public Property ChannelRecording() As Boolean
        Get
            ChannelRecording = mbRecording
        End Get
        Set(ByVal Value As Boolean)
            mbRecording = Value
        End Set
    End Property

    Public ReadOnly Property Valid() As Boolean
        Get
            Valid = True
            If Trim(msChannelName) = "" Then
                Valid = False
            End If
            If miChannelNumber < 0 Then Valid = False
        End Get
    End Property

    Public Function IndexSet(ByVal NumberInList As Short) As Boolean
        ' True only when the index lies from 0 to NumberInList-1. With NumberInList 3, indexes 0,
        ' 1 and 2 pass, while the default -1 and the value 3 fail.
        If miIndex >= 0 And miIndex <= NumberInList - 1 Then
            IndexSet = True
        Else
            IndexSet = False
        End If
    End Function

    Public Function Changed() As Boolean
        Changed = False
        If mbRecording <> mbRecordingCopy Then
            Changed = True
        End If
        If miChannelNumber <> miChannelNumberCopy Then
            Changed = True
        End If
        If msChannelName <> msChannelNameCopy Then
            Changed = True
        End If
    End Function

    Friend Sub MakeCopy()
        msChannelNameCopy = msChannelName
        miChannelNumberCopy = miChannelNumber
        mbRecordingCopy = mbRecording
    End Sub
    Friend Sub UndoChanges()
        msChannelName = msChannelNameCopy
        miChannelNumber = miChannelNumberCopy
        mbRecording = mbRecordingCopy
    End Sub
    Private Sub Class_Initialize_Renamed()
        miIndex = -1
        mbRecording = False
        miChannelNumber = -1
        msChannelName = ""
        MakeCopy()
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
End Class
