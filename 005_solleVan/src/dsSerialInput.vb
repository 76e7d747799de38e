' Holds the editable settings of one serial input, plus a keyed list of serial ID and text pairs.
' Each class can snapshot its state and later report or roll back edits. dsSerialConfigs keeps its
' live entries in one Collection and a separate snapshot in another: MakeCopy fills the snapshot,
' Changed compares against it, and UndoChanges rebuilds the live list from it. dsSerialinput keeps
' each tracked setting beside a shadow field ending in 2 and passes MakeCopy, UndoChanges and
' Changed on to its four dsSerialStrings lists. MakeCopy must run before Changed or UndoChanges
' gives meaningful results, because until then the shadows hold only default values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports solleVanFile
''' <summary>
''' Entries are kept in insertion order under the key CStr(ID) &amp; text, so ID 3 with text "ABC"
''' is stored under "3ABC". Collection keys compare without regard to case, and adding a key that is
''' already present raises an error.
''' </summary>
Friend Class dsSerialConfigs
	Implements System.Collections.IEnumerable
	''' <summary>
	''' The snapshot is created empty by the constructor, so before the first MakeCopy, Changed
	''' reports True whenever the live list has any entries.
	''' </summary>
	Private mColCopy As Collection

	Private mCol As Collection
	''' <summary>
	''' Adds only when no entry has the same key, which avoids the error Collection.Add raises on a
	''' duplicate. Add itself has no such guard.
	''' </summary>
	Friend Sub AddSerialInput(ByVal SerialID As Integer, ByVal SerialText As String)
		If Not SerialInputExists(SerialID, SerialText) Then
			Me.Add(SerialID, SerialText)
		End If



	End Sub
	''' <summary>
	''' Removes only when the entry exists, so asking to delete an absent ID and text does nothing
	''' instead of raising.
	''' </summary>
	Friend Sub DeleteSerialInput(ByVal InputID As Integer, ByVal SerialText As String)
		If SerialInputExists(InputID, SerialText) Then
			Me.Remove(CStr(InputID) & SerialText)
		End If



	End Sub
	''' <summary>
	''' Looks up the entry by its composite key. A missing key raises an error, which jumps to
	''' NotExists and leaves the result at its default of False. When an entry is found, the result
	''' also requires a matching stored ID and text, with the text compared ignoring case.
	''' </summary>
	Friend Function SerialInputExists(ByVal InputID As Integer, ByVal SerialText As String) As Boolean
		Dim sp As dsSerialConfig

		On Error GoTo NotExists
		sp = mCol.Item(CStr(InputID) & SerialText)
		SerialInputExists = (sp.SerialID = InputID) AndAlso (LCase(sp.SerialString) = LCase(SerialText))

		sp = Nothing

NotExists:

	End Function
	''' <summary>
	''' Compares the live list with the snapshot. It checks the counts first, then compares entries
	''' pair by pair by position and stops at the first differing ID or text. Text is compared
	''' case-sensitively here. The same entries in a different order count as a change: live [1A,
	''' 2B] against snapshot [2B, 1A] differs on ID at position 1, giving True.
	''' </summary>
	Friend Function Changed() As Boolean
		Dim sp1 As dsSerialConfig
		Dim sp2 As dsSerialConfig
		Dim ret As Boolean

		sp1 = Nothing
		sp2 = Nothing

		' Check For Changes
		If Not (mColCopy Is Nothing) Then
			' Differing counts settle the answer without walking the entries, and this also keeps
			' the positional loop from indexing past the end of the shorter list.
			If mColCopy.Count <> mCol.Count Then
				ret = True
			Else
				For i As Integer = 1 To mCol.Count Step 1
					sp1 = mCol.Item(i)
					sp2 = mColCopy.Item(i)

					With sp1
						If .SerialID <> sp2.SerialID Then
							ret = True
							Exit For
						End If

						If .SerialString <> sp2.SerialString Then
							ret = True
							Exit For
						End If

					End With
				Next i
			End If
		End If

		If Not (sp1 Is Nothing) Then
			sp1 = Nothing
		End If
		If Not (sp2 Is Nothing) Then
			sp2 = Nothing
		End If

		Changed = ret
	End Function

	''' <summary>
	''' Replaces the snapshot with new dsSerialConfig objects holding the current IDs and texts, so
	''' the snapshot holds its own objects rather than those in the live list.
	''' </summary>
	Friend Sub MakeCopy()
		Dim sp1 As dsSerialConfig
		Dim sp2 As dsSerialConfig

		sp1 = Nothing
		sp2 = Nothing

		mColCopy = New Collection

		For Each sp2 In mCol
			sp1 = New dsSerialConfig
			With sp1
				.SerialID = sp2.SerialID
				.SerialString = sp2.SerialString
			End With
			' Uses the same key format as Add, so the snapshot can be looked up in the same way as
			' the live list.
			mColCopy.Add(sp1, CStr(sp2.SerialID) & sp2.SerialString)
			sp1 = Nothing
		Next sp2

		If Not (sp2 Is Nothing) Then
			sp2 = Nothing
		End If
	End Sub

	''' <summary>
	''' Empties only the live list and leaves the snapshot untouched. Changed then reports True if
	''' the snapshot had entries, and UndoChanges can still bring them back.
	''' </summary>
	Friend Sub ResetSerialConfig()
		mCol = New Collection
	End Sub

	''' <summary>
	''' Rebuilds the live list from fresh copies of the snapshot entries, in the snapshot's order.
	''' The snapshot itself is kept, so the undo can be repeated.
	''' </summary>
	Friend Sub UndoChanges()
		Dim sp As dsSerialConfig
		Dim sp1 As dsSerialConfig

		sp = Nothing
		sp1 = Nothing

		mCol = New Collection
		For Each sp1 In mColCopy
			sp = New dsSerialConfig
			With sp
				.SerialID = sp1.SerialID
				.SerialString = sp1.SerialString
			End With
			mCol.Add(sp, CStr(sp.SerialID) & sp1.SerialString)
			sp = Nothing
		Next sp1

		If Not (sp1 Is Nothing) Then
			sp1 = Nothing
		End If
	End Sub

	''' <summary>
	''' No duplicate check is made here, so a repeated ID and text raises the Collection error;
	''' AddSerialInput is the guarded path.
	''' </summary>
	Friend Sub Add(ByVal SerialID As Integer, ByVal SerialString As String)
		Dim sp As dsSerialConfig

		sp = New dsSerialConfig
		sp.SerialID = SerialID
		sp.SerialString = SerialString
		mCol.Add(sp, CStr(sp.SerialID) & sp.SerialString)
		'UPGRADE_NOTE: Object sp may not be destroyed until it is garbage collected.
		sp = Nothing
	End Sub
	''' <summary>
	''' Passes the argument straight to Collection.Item, so it accepts either a 1-based position or
	''' a composite key string such as "3ABC".
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As dsSerialConfig
		Get
			'UPGRADE_WARNING: Couldn't resolve default property of object mCol().
			'UPGRADE_WARNING: Couldn't resolve default property of object vntIndexKey.
			Item = mCol.Item(vntIndexKey)
		End Get
	End Property
	Public ReadOnly Property Count() As Integer
		Get
			Count = mCol.Count
		End Get
	End Property
	''' <summary>
	''' Hands back the Collection's own enumerator, so For Each yields the dsSerialConfig entries in
	''' insertion order.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mCol.GetEnumerator
	End Function

	''' <summary>
	''' Takes the composite key string. Being private, it is reached only through DeleteSerialInput,
	''' which checks existence first.
	''' </summary>
	Private Sub Remove(ByRef vntIndexKey As Object)
		mCol.Remove(vntIndexKey)
	End Sub

	Private Sub Class_Initialize_Renamed()
		mCol = New Collection
		mColCopy = New Collection
	End Sub
	''' <summary>
	''' Both collections are created here so that the other members never find them set to Nothing.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
    Private Sub Class_Terminate_Renamed()
        mColCopy = Nothing
        mCol = Nothing
    End Sub
End Class
	
    ''' <summary>
    ''' Settings of one serial input, exposed to COM under the given ProgId. Tracked settings have a
    ''' shadow copy used for change detection and undo. SerialId and SerialString have no shadow and
    ''' are never compared.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("dsSerialinput_NET.dsSerialinput")> Public Class dsSerialinput
        ''' <summary>
        ''' PTZRemoved treats a value below 1 as no PTZ type.
        ''' </summary>
        Private miPTZTypeId As Short
        Private miPTZTypeId2 As Short

        Private mobjNormalText As dsSerialStrings

        Private mobjSerialAlarmText As dsSerialStrings

        Private mobjSerialFilter As dsSerialStrings

        Private mobjSerialResetText As dsSerialStrings

        ''' <summary>
        ''' Source for ComputerName and COMPortName, so it must be assigned through Computer before
        ''' either of those is read. It is not part of the snapshot.
        ''' </summary>
        Private mobjComputer As dsComputer
        Private mvarSerialID As Integer
        Private msSerialString As String
        Private mvarDescription As String
        Private mvarCOMPortID As Integer
        Private mvarBaudRate As Integer
        Private mvarParity As Short
        Private mvarStopBits As Short
        Private mvarMaxLineSize As Short
        Private mvarEndOfLine1 As Short
        Private mvarEndOfLine2 As Short
        Private mvarEndOfLine3 As Short
        Private mvarSerialComTypeID As Short
        Private mvarActive As Boolean
        Private mvarDescription2 As String
        Private mvarCOMPortID2 As Integer
        Private mvarBaudRate2 As Integer
        Private mvarParity2 As Short
        Private mvarStopBits2 As Short
        Private mvarMaxLineSize2 As Short
        Private mvarEndOfLine12 As Short
        Private mvarEndOfLine22 As Short
        Private mvarEndOfLine32 As Short
        Private mvarSerialComTypeID2 As Short
        Private mvarActive2 As Boolean
        ''' <summary>
        ''' Copies every tracked setting into its shadow and snapshots the four string lists. The
        ''' computer reference, SerialId and SerialString are left as they are.
        ''' </summary>
        Friend Sub MakeCopy()
            miPTZTypeId2 = miPTZTypeId

            mvarDescription2 = mvarDescription
            mvarCOMPortID2 = mvarCOMPortID
            mvarBaudRate2 = mvarBaudRate
            mvarParity2 = mvarParity
            mvarStopBits2 = mvarStopBits
            mvarMaxLineSize2 = mvarMaxLineSize
            mvarEndOfLine12 = mvarEndOfLine1
            mvarEndOfLine22 = mvarEndOfLine2
            mvarEndOfLine32 = mvarEndOfLine3
            mvarSerialComTypeID2 = mvarSerialComTypeID
            mvarActive2 = mvarActive
            mobjNormalText.MakeCopy()
            mobjSerialAlarmText.MakeCopy()
            mobjSerialFilter.MakeCopy()
            mobjSerialResetText.MakeCopy()
        End Sub

        ''' <summary>
        ''' Writes each shadow back into its live field and rolls back the four string lists,
        ''' reversing every edit made since the last MakeCopy.
        ''' </summary>
        Public Sub UndoChanges()
            miPTZTypeId = miPTZTypeId2

            mvarDescription = mvarDescription2
            mvarCOMPortID = mvarCOMPortID2
            mvarBaudRate = mvarBaudRate2
            mvarParity = mvarParity2
            mvarStopBits = mvarStopBits2
            mvarMaxLineSize = mvarMaxLineSize2
            mvarEndOfLine1 = mvarEndOfLine12
            mvarEndOfLine2 = mvarEndOfLine22
            mvarEndOfLine3 = mvarEndOfLine32
            mvarSerialComTypeID = mvarSerialComTypeID2
            mvarActive = mvarActive2
            mobjNormalText.UndoChanges()
            mobjSerialAlarmText.UndoChanges()
            mobjSerialFilter.UndoChanges()
            mobjSerialResetText.UndoChanges()
        End Sub

        ''' <summary>
        ''' True only when the current PTZ type is below 1 and differs from the snapshot. Snapshot 4
        ''' with current 0 gives True; snapshot 0 with current 0 gives False; snapshot 4 with
        ''' current 5 gives False. And does not short-circuit, so both tests are always evaluated.
        ''' </summary>
        Friend Function PTZRemoved() As Boolean
            If (miPTZTypeId < 1) And (miPTZTypeId2 <> miPTZTypeId) Then
                PTZRemoved = True
            Else
                PTZRemoved = False
            End If
        End Function

        ''' <summary>
        ''' Compares every tracked field with its shadow without stopping early; any single
        ''' difference makes the result True. VB string comparison treats Nothing and "" as equal,
        ''' so switching a Description between the two does not count as a change.
        ''' </summary>
        Friend Function InputDataChanged() As Boolean
            Dim ret As Boolean = False

            If mvarEndOfLine12 <> mvarEndOfLine1 Then
                ret = True

            End If
            If mvarEndOfLine22 <> mvarEndOfLine2 Then
                ret = True

            End If
            If mvarEndOfLine32 <> mvarEndOfLine3 Then
                ret = True

            End If
            If mvarSerialComTypeID2 <> mvarSerialComTypeID Then
                ret = True

            End If
            If mvarActive2 <> mvarActive Then
                ret = True

            End If
            If mvarMaxLineSize2 <> mvarMaxLineSize Then
                ret = True

            End If
            If mvarStopBits2 <> mvarStopBits Then
                ret = True

            End If
            If mvarParity2 <> mvarParity Then
                ret = True

            End If
            If mvarBaudRate2 <> mvarBaudRate Then
                ret = True

            End If
            If mvarDescription2 <> mvarDescription Then
                ret = True

            End If
            If mvarCOMPortID2 <> mvarCOMPortID Then
                ret = True

            End If

            If miPTZTypeId2 <> miPTZTypeId Then
                ret = True

            End If

            InputDataChanged = ret

        End Function
        ''' <summary>
        ''' Checks this input's own fields first, then the alarm, filter, reset and normal text
        ''' lists in that order, and stops at the first one that reports a change.
        ''' </summary>
        Public Function Changed() As Boolean
            Dim ret As Boolean

            ' Check for Changes on this Serialinput
            ret = InputDataChanged()
            If Not ret Then

                ' ===========================================================
                ' = Check for Changes on SerialAlarmtext / SerialFilterText =
                ' ===========================================================
                If mobjSerialAlarmText.Changed Then
                    ret = True

                End If
                If Not ret Then
                    If (mobjSerialFilter.Changed) Then
                        ret = True
                    End If
                End If
                If Not ret Then
                    If (mobjSerialResetText.Changed) Then
                        ret = True
                    End If
                End If
                If Not ret Then
                    If (mobjNormalText.Changed) Then
                        ret = True
                    End If
                End If
            End If


            Changed = ret
        End Function


        ''' <summary>
        ''' Stores and returns the reference itself, so later changes made through the dsComputer
        ''' object show up here.
        ''' </summary>
        Friend Property Computer() As dsComputer
            Get

                ' Set Database Object Property get rule
                Computer = mobjComputer

            End Get
            Set(ByVal Value As dsComputer)

                mobjComputer = Value


            End Set
        End Property
        Public Property NormalText() As dsSerialStrings
            Get
                NormalText = mobjNormalText
            End Get
            Set(ByVal Value As dsSerialStrings)
                mobjNormalText = Value
            End Set
        End Property
        Public Property SerialAlarmText() As dsSerialStrings
            Get
                SerialAlarmText = mobjSerialAlarmText
            End Get
            Set(ByVal Value As dsSerialStrings)
                mobjSerialAlarmText = Value
            End Set
        End Property
        Public Property SerialFilter() As dsSerialStrings
            Get
                SerialFilter = mobjSerialFilter
            End Get
            Set(ByVal Value As dsSerialStrings)
                mobjSerialFilter = Value
            End Set
        End Property
        Public Property SerialResetText() As dsSerialStrings
            Get
                SerialResetText = mobjSerialResetText
            End Get
            Set(ByVal Value As dsSerialStrings)
                mobjSerialResetText = Value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Active = mvarActive
            End Get
            Set(ByVal Value As Boolean)
                mvarActive = Value
            End Set
        End Property


        Public Property SerialComTypeID() As Short
            Get
                SerialComTypeID = mvarSerialComTypeID
            End Get
            Set(ByVal Value As Short)
                mvarSerialComTypeID = Value
            End Set
        End Property

        Public Property EndOfLine3() As Short
            Get
                EndOfLine3 = mvarEndOfLine3
            End Get
            Set(ByVal Value As Short)
                mvarEndOfLine3 = Value
            End Set
        End Property


        Public Property EndOfLine2() As Short
            Get
                EndOfLine2 = mvarEndOfLine2
            End Get
            Set(ByVal Value As Short)
                mvarEndOfLine2 = Value
            End Set
        End Property


        Public Property EndOfLine1() As Short
            Get
                EndOfLine1 = mvarEndOfLine1
            End Get
            Set(ByVal Value As Short)
                mvarEndOfLine1 = Value
            End Set
        End Property


        Public Property MaxLineSize() As Short
            Get
                MaxLineSize = mvarMaxLineSize
            End Get
            Set(ByVal Value As Short)
                mvarMaxLineSize = Value
            End Set
        End Property


        Public Property StopBITS() As Short
            Get
                StopBITS = mvarStopBits
            End Get
            Set(ByVal Value As Short)
                mvarStopBits = Value
            End Set
        End Property


        Public Property Parity() As Short
            Get
                Parity = mvarParity
            End Get
            Set(ByVal Value As Short)
                mvarParity = Value
            End Set
        End Property


        Public Property BaudRate() As Integer
            Get
                ' Reading this property when the field is 0 stores 9600 in the field. If the
                ' snapshot was taken while the value was 0, this first read is enough to make
                ' InputDataChanged report True, since 9600 no longer matches the shadow 0.
                If mvarBaudRate = 0 Then
                    mvarBaudRate = 9600
                End If
                BaudRate = mvarBaudRate
            End Get
            Set(ByVal Value As Integer)
                mvarBaudRate = Value
            End Set
        End Property

        Public Property PTZTypeId() As Short
            Get

                PTZTypeId = miPTZTypeId
            End Get
            Set(ByVal Value As Short)
                miPTZTypeId = Value
            End Set
        End Property

        Public Property COMPortID() As Integer
            Get

                COMPortID = mvarCOMPortID
            End Get
            Set(ByVal Value As Integer)
                mvarCOMPortID = Value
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

        Public Property SerialString() As String
            Get

                SerialString = msSerialString
            End Get
            Set(ByVal Value As String)
                msSerialString = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads straight through mobjComputer, so it raises an error if no computer has been
        ''' assigned.
        ''' </summary>
        Public ReadOnly Property ComputerName() As String
            Get

                ComputerName = mobjComputer.ComputerName
            End Get
        End Property

        ''' <summary>
        ''' Looks up the name of port COMPortID in the computer's COMPorts list. The result is the
        ''' empty string when the port does not exist, and also when any error occurs, such as a
        ''' missing computer or a port ID outside the Short range for CShort, because On Error jumps
        ''' to Videos_Failed with retval still "".
        ''' </summary>
        Public ReadOnly Property COMPortName() As String
            Get
                Dim retval As String
                Dim objCom As dsCOMPorts

                retval = ""

                On Error GoTo Videos_Failed

                objCom = mobjComputer.COMPorts

                ' Set Database Object Name Property get rule
                If objCom.COMPortExists(CShort(COMPortID)) Then
                    retval = objCom.Item(CStr(COMPortID)).COMPortName
                End If

                objCom = Nothing

Videos_Failed:

                COMPortName = retval
            End Get
        End Property

        Public Property SerialId() As Integer
            Get

                SerialId = mvarSerialID
            End Get
            Set(ByVal Value As Integer)
                mvarSerialID = Value
            End Set
        End Property


        ''' <summary>
        ''' Creates the four string lists so that MakeCopy, UndoChanges and Changed can call into
        ''' them immediately after construction.
        ''' </summary>
        Private Sub Class_Initialize_Renamed()
            mobjNormalText = New dsSerialStrings
            mobjSerialAlarmText = New dsSerialStrings
            mobjSerialFilter = New dsSerialStrings
            mobjSerialResetText = New dsSerialStrings
        End Sub
        Public Sub New()
            MyBase.New()

            Class_Initialize_Renamed()
        End Sub

        ''' <summary>
        ''' Drops the references to the computer and the four string lists. After this call,
        ''' MakeCopy, UndoChanges, Changed, ComputerName and COMPortName can no longer use them.
        ''' </summary>
        Friend Sub PrepareDestroy()
            If Not (mobjComputer Is Nothing) Then
                mobjComputer = Nothing
            End If

            If Not (mobjNormalText Is Nothing) Then
                mobjNormalText = Nothing
            End If

            If Not (mobjSerialAlarmText Is Nothing) Then
                mobjSerialAlarmText = Nothing
            End If

            If Not (mobjSerialFilter Is Nothing) Then
                mobjSerialFilter = Nothing
            End If

            If Not (mobjSerialResetText Is Nothing) Then
                mobjSerialResetText = Nothing
            End If
        End Sub


        Private Sub Class_Terminate_Renamed()
            If Not (mobjComputer Is Nothing) Then
                mobjComputer = Nothing
            End If

            If Not (mobjNormalText Is Nothing) Then
                mobjNormalText = Nothing
            End If

            If Not (mobjSerialAlarmText Is Nothing) Then
                mobjSerialAlarmText = Nothing
            End If

            If Not (mobjSerialFilter Is Nothing) Then
                mobjSerialFilter = Nothing
            End If

            If Not (mobjSerialResetText Is Nothing) Then
                mobjSerialResetText = Nothing
            End If
        End Sub

End Class
