' Holds an email account's name and three message-category flags, with a snapshot used to track
' edits. MakeCopy saves the current values, Changed compares the live values with that snapshot,
' and UndoAllChanges writes the snapshot back. Callers should call MakeCopy after loading, since
' before that the snapshot holds default values.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<ProgId("dsEmailAccount_NET.dsEmailAccount")> _
Public Class dsEmailAccount

    Private msAccountNameCopy As String
	Private mbCriticalMessagesCopy As Boolean
	Private mbInformationalMessagesCopy As Boolean
	Private mbWarningMessagesCopy As Boolean
	
	Private mvarAccountName As String
	Private mvarCriticalMessages As Boolean
	Private mvarInformationalMessages As Boolean
	Private mvarWarningMessages As Boolean
	
	Friend Sub MakeCopy()
        msAccountNameCopy = mvarAccountName 'local copy
		mbCriticalMessagesCopy = mvarCriticalMessages
		mbInformationalMessagesCopy = mvarInformationalMessages
		mbWarningMessagesCopy = mvarWarningMessages
	End Sub
	
	Public Function Changed() As Boolean
		Dim bReturn As Boolean
		
		bReturn = False
		
        ' The setter trims the name, so setting " abc " over a snapshot of "abc" is not a change.
        ' VB string comparison also treats Nothing and "" as equal.
        If msAccountNameCopy <> mvarAccountName Then bReturn = True
        If mbCriticalMessagesCopy <> mvarCriticalMessages Then bReturn = True
        If mbInformationalMessagesCopy <> mvarInformationalMessages Then bReturn = True
        If mbWarningMessagesCopy <> mvarWarningMessages Then bReturn = True

        Changed = bReturn
    End Function


    ''' <summary>
    ''' If MakeCopy has never run, this resets the name to Nothing and all three flags to False.
    ''' </summary>
    Friend Sub UndoAllChanges()
        mvarAccountName = msAccountNameCopy ' local copy
        mvarCriticalMessages = mbCriticalMessagesCopy
		mvarInformationalMessages = mbInformationalMessagesCopy
		mvarWarningMessages = mbWarningMessagesCopy
	End Sub
	
	Public Property WarningMessages() As Boolean
		Get
			WarningMessages = mvarWarningMessages
		End Get
		Set(ByVal Value As Boolean)
			mvarWarningMessages = Value
		End Set
	End Property
	
	Public Property InformationalMessages() As Boolean
		Get
			
			InformationalMessages = mvarInformationalMessages
		End Get
		Set(ByVal Value As Boolean)
			mvarInformationalMessages = Value
		End Set
	End Property
	
	Public Property CriticalMessages() As Boolean
		Get
			
			CriticalMessages = mvarCriticalMessages
		End Get
		Set(ByVal Value As Boolean)
			mvarCriticalMessages = Value
		End Set
	End Property

    ''' <summary>
    ''' The name is trimmed on both set and get, so stored and returned values never carry outer
    ''' spaces.
    ''' </summary>
    Public Property AccountName() As String
        Get
            AccountName = Trim(mvarAccountName)
        End Get
        Set(ByVal value As String)
            mvarAccountName = Trim(value)
        End Set
    End Property
	
    Public Sub New()
		MyBase.New()
	End Sub
End Class
