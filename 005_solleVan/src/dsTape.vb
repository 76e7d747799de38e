' Holds one tape's display values (label, status, file range, counts, space used) and two editable
' flags, availability and write protection, plus a pending force-format request. Each flag exists
' twice: the mvar fields hold the current value, and the mb fields hold a snapshot taken by
' MakeCopy. Changed compares the two sets and also reports a pending force format, while
' UndoChanges copies the snapshot back. MakeCopy should run after the current values are loaded,
' since until then the snapshot fields are False and Changed compares against those.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("dsTape_NET.dsTape")> Public Class dsTape
	Public Enum dsTapeAction
        dsActionNotProtected = 1
        dsActionWriteProtect = 2
        dsActionForceFormat = 3
	End Enum
	
	Private mbWriteProtected As Boolean
	Private mbAvailable As Boolean
	Private mbForceFormat As Boolean
	Private mvarLabel As String
	Private mvarFormated As String
	Private mvarStatus As String
	Private mvarMostRecentFile As String
	Private mvarOldestFile As String
	Private mvarNumVideoFiles As Integer
	Private mvarSpaceUsed As Integer
	Private mvarRowNum As Integer
	Private mvarAvailable As Boolean
	Private mvarWriteProtected As Boolean
	
	
	
	''' <summary>
	''' Force format outranks write protection when the value is read: with mbForceFormat True and
	''' WriteProtected True the getter returns dsActionForceFormat.
	''' </summary>
	Public Property Action() As dsTapeAction
        Get
            If mbForceFormat = True Then
                Action = dsTapeAction.dsActionForceFormat
            ElseIf WriteProtected = True Then
                Action = dsTapeAction.dsActionWriteProtect
            Else
                Action = dsTapeAction.dsActionNotProtected
            End If
        End Get
        Set(ByVal Value As dsTapeAction)
            ' Choosing ForceFormat leaves WriteProtected as it was, and either of the other two
            ' actions clears a pending force format; any value outside the enum changes nothing.
            Select Case Value
                Case dsTapeAction.dsActionWriteProtect
                    WriteProtected = True
                    mbForceFormat = False
                Case dsTapeAction.dsActionNotProtected
                    WriteProtected = False
                    mbForceFormat = False
                Case dsTapeAction.dsActionForceFormat
                    ' Can't determine whether it is formated from this,
                    ' This is handled elsewhere
                    mbForceFormat = True
            End Select
        End Set
	End Property
	
	
	''' <summary>
	''' OriginalAvailable and OriginalProtected read and write the snapshot fields, not the current
	''' values behind Available and WriteProtected.
	''' </summary>
	Friend Property OriginalAvailable() As Boolean
		Get
			OriginalAvailable = mbAvailable
		End Get
		Set(ByVal Value As Boolean)
			mbAvailable = Value
		End Set
	End Property
	
	Friend Property OriginalProtected() As Boolean
		Get
			OriginalProtected = mbWriteProtected
		End Get
		Set(ByVal Value As Boolean)
			mbWriteProtected = Value
		End Set
	End Property
	
	Friend Property WriteProtected() As Boolean
		Get
			WriteProtected = mvarWriteProtected
		End Get
		Set(ByVal Value As Boolean)
			mvarWriteProtected = Value
		End Set
	End Property
	
	
	Friend Property Available() As Boolean
		Get
			Available = mvarAvailable
		End Get
		Set(ByVal Value As Boolean)
			mvarAvailable = Value
		End Set
	End Property
	
	
	
	Public Property RowNum() As Integer
		Get
			RowNum = mvarRowNum
		End Get
		Set(ByVal Value As Integer)
			mvarRowNum = Value
		End Set
	End Property
    Public Property SpaceUsed() As Integer
        Get
            SpaceUsed = mvarSpaceUsed
        End Get
        Set(ByVal Value As Integer)
            mvarSpaceUsed = Value
        End Set
    End Property

    Public ReadOnly Property SpaceUsedFormatted() As String
        Get
            ' Commas group thousands and the final 0 keeps a digit, so 1234567 shows as
            ' "1,234,567" and 0 shows as "0".
            SpaceUsedFormatted = VB6.Format(CStr(mvarSpaceUsed), "###,###,##0")
        End Get
    End Property
	
	Public Property NumVideoFiles() As Integer
		Get
			NumVideoFiles = mvarNumVideoFiles
		End Get
		Set(ByVal Value As Integer)
			mvarNumVideoFiles = Value
		End Set
	End Property
	
	Public Property OldestFile() As String
		Get
			OldestFile = mvarOldestFile
		End Get
		Set(ByVal Value As String)
			mvarOldestFile = Value
		End Set
	End Property
	Public Property MostRecentFile() As String
		Get
			MostRecentFile = mvarMostRecentFile
		End Get
		Set(ByVal Value As String)
			mvarMostRecentFile = Value
		End Set
	End Property
	
	
	Public Property Status() As String
		Get
			Status = mvarStatus
		End Get
		Set(ByVal Value As String)
			mvarStatus = Value
		End Set
	End Property
	
	Public Property Formatted() As String
		Get
			Formatted = mvarFormated
		End Get
		Set(ByVal Value As String)
			mvarFormated = Value
		End Set
	End Property
	Public Property Label() As String
		Get
			Label = mvarLabel
		End Get
		Set(ByVal Value As String)
			mvarLabel = Value
		End Set
	End Property
	
	
	''' <summary>
	''' Restores the current flags from the snapshot and drops any force-format request, so Changed
	''' returns False afterwards.
	''' </summary>
	Friend Sub UndoChanges()
		
		mvarAvailable = mbAvailable
		mvarWriteProtected = mbWriteProtected
		
		mbForceFormat = False
		
	End Sub
	
	Public Function Changed() As Boolean
		' For example, a snapshot Available of True with a current Available of False gives True,
		' as does any pending force format even when both flags match.
		If (mbAvailable <> mvarAvailable) Or (mbWriteProtected <> mvarWriteProtected) Or mbForceFormat Then
			Changed = True
		Else
			Changed = False
		End If
	End Function
	
	
	
	''' <summary>
	''' Takes the snapshot of the current flags and clears force format, so Changed starts at False
	''' from this point.
	''' </summary>
	Friend Sub MakeCopy()
		mbAvailable = mvarAvailable
		mbWriteProtected = mvarWriteProtected
		mbForceFormat = False
	End Sub
	
	Private Sub Class_Initialize_Renamed()
		mbForceFormat = False
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
	End Sub

    Protected Overloads Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
