' Holds one page of event results, where each row carries a start time, an end time, zone and
' daylight biases, a transaction ID and a list of cameras. A caller first sets PageSize or
' TotalResults, which sizes the row array and marks it ready. It then calls AddTDEvent for each
' row, and AddTDCameraToEvent for each camera in that row. Every public getter checks mbInit and
' the index bounds, and returns the type's default value when either check fails. The time getters
' decode the stored Decimal back into a FILETIME and then a SystemTime, and format it in the
' machine's day or month order.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("dsTDResult_NET.dsTDResult")>
Public Class dsTDResult
	
	Private Const ARRAY_START_HERE As Short = 0

	Private miUSDate As Short '0 = need to calculate this, 1 = US dates, 2 = not US.
	
	Private mdteQueryStart As Date 'what the start of the query was.
	Private mdteQueryEnd As Date 'what the end of the query was.
	
	Private mlSizeOfPageInQuery As Integer 'can't get this from the array, this is what the user asked for.
	
	Private mlPageStart As Integer 'index that page starts from, for paging
	
	''' <summary>
	''' Set True only by the PageSize setter, so until PageSize or TotalResults is assigned, every
	''' indexed read returns a default value.
	''' </summary>
	Private mbInit As Boolean
	
	Private Structure mtResults
		
		''' <summary>
		''' Start and end times are kept as the Decimal that ConvertFileTimeToCurrency builds from
		''' the high and low 32-bit halves given to AddTDEvent.
		''' </summary>
		Dim cStartTime As Decimal
		Dim cEndTime As Decimal
		Dim NumOfCameras As Short
		''' <summary>
		''' AddTDEvent allocates this with an upper bound of NumOfCameras, so three cameras give
		''' slots 0 to 3.
		''' </summary>
		Dim Cameras() As tCamInfo
		''' <summary>
		''' Minutes added to the decoded time by the server-local getters, together with the
		''' matching daylight bias.
		''' </summary>
		Dim TimeZoneBias As Integer
		Dim StartDaylightBias As Integer
		Dim StopDaylightBias As Integer

		Dim TransactionIDHigh As Integer
		Dim TransactionIDLow As Integer
	End Structure

	Private Structure tCamInfo
		
		Dim CameraNumber As Integer
		Dim CameraName As String
		Dim VideoServerIP As String
		Dim PortNumber As Integer
	End Structure

	''' <summary>
	''' Indexed from 0 to mlNumOnPage - 1; the PageSize setter reallocates it and clears any rows
	''' already added.
	''' </summary>
	Private marrResults() As mtResults
	''' <summary>
	''' MaxIndex derives from this; with 0, MaxIndex is -1 and every index check fails.
	''' </summary>
	Private mlNumOnPage As Integer
	Private mlTotalResults As Integer
	''' <summary>
	''' Returns 0 when the array is not ready or the index is out of range, because the function
	''' result is never assigned.
	''' </summary>
	Function TransactionIDHigh(ByVal [Index] As Integer) As Integer
		
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				TransactionIDHigh = marrResults([Index]).TransactionIDHigh
			End If
		End If
	End Function
	Function TransactionIDLow(ByVal [Index] As Integer) As Integer
		
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				TransactionIDLow = marrResults([Index]).TransactionIDLow
			End If
		End If
	End Function
	''' <summary>
	''' A zero high part returns the low part as is, so High 0 and Low 42 give 42; otherwise both
	''' parts are combined by ConvertFileTimeToCurrency.
	''' </summary>
	Function TransactionIDCurrency(ByVal [Index] As Integer) As Decimal
		
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				If marrResults([Index]).TransactionIDHigh = 0 Then
					Return marrResults([Index]).TransactionIDLow
				Else
					Return ConvertFileTimeToCurrency(marrResults([Index]).TransactionIDHigh, marrResults([Index]).TransactionIDLow)
				End If
			End If
		End If
	End Function
	
	''' <summary>
	''' An invalid index is ignored without error.
	''' </summary>
	Friend Sub TransactionIDSet(ByVal [Index] As Integer, ByVal IDHigh As Integer, ByVal IDLow As Integer)
		
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				marrResults([Index]).TransactionIDHigh = IDHigh
				marrResults([Index]).TransactionIDLow = IDLow
			End If
		End If
	End Sub
    ''' <summary>
    ''' Caches the result of CalcComputerUSDateFormat in miUSDate, so later calls skip the check;
    ''' only the value 1 counts as US order.
    ''' </summary>
    Public Function ComputerSetToUSDate() As Boolean
        If miUSDate = 0 Then miUSDate = CalcComputerUSDateFormat()
        If miUSDate = 1 Then ComputerSetToUSDate = True Else ComputerSetToUSDate = False
    End Function

    ''' <summary>
    ''' Performs no bounds check of its own; every public caller checks mbInit and the index first.
    ''' Returns an empty string if the decoded value cannot be turned into a SystemTime.
    ''' </summary>
    Private Function GetLongDateByIndex(ByVal [Index] As Integer, ByVal UseStartDate As Boolean, ByVal ReturnGMT As Boolean) As String


        'allows you to pick whether you want start or stop time

        Dim udtCurr As MungeCurr
        Dim udtMungeTime As Munge2Long
        Dim datTempBack As Date
        Dim udtFT As FILETIME
        Dim udtST As SystemTime
        Dim strTemp As String
        Dim lResult As Integer
        Dim lDaylightBias As Integer

        If UseStartDate Then
            udtCurr.Value = marrResults([Index]).cStartTime
            lDaylightBias = (marrResults([Index]).StartDaylightBias)
        Else
            udtCurr.Value = marrResults([Index]).cEndTime
            lDaylightBias = (marrResults([Index]).StopDaylightBias)
        End If

        udtMungeTime = ConvertCurrencyToFileTime(udtCurr.Value)

        'Note that the time zone bias for day light saving is handled automatically
        lDaylightBias = lDaylightBias + marrResults([Index]).TimeZoneBias

        udtFT.dwHightDateTime = udtMungeTime.HiValue
        udtFT.dwLowDateTime = udtMungeTime.LoValue

        lResult = FileTimeToSystemTime(udtFT, udtST)
        strTemp = ""
        If lResult <> 0 Then
            ' GMT text is built straight from the SystemTime fields without padding, so hour 9,
            ' minute 5 and second 3 give 9:5:3; only the milliseconds are padded to three digits,
            ' so 7 becomes 007.
            If ReturnGMT Then
                If ComputerSetToUSDate Then
                    strTemp = udtST.wMonth & "/" & udtST.wDay & "/" & udtST.wYear
                Else
                    strTemp = udtST.wDay & "/" & udtST.wMonth & "/" & udtST.wYear
                End If
                strTemp = strTemp & " " & udtST.wHour & ":" & udtST.wMinute & ":" & udtST.wSecond & "." & VB6.Format(udtST.wMilliseconds, "00#")
            Else
                ' The date is built in the machine's own day and month order so that IsDate and
                ' CDate parse it the same way before the bias is added.
                If ComputerSetToUSDate Then
                    strTemp = udtST.wMonth & "/" & udtST.wDay & "/" & udtST.wYear
                Else
                    strTemp = udtST.wDay & "/" & udtST.wMonth & "/" & udtST.wYear
                End If
                strTemp = strTemp & " " & udtST.wHour & ":" & udtST.wMinute & ":" & udtST.wSecond
                If IsDate(strTemp) Then
                    datTempBack = DateAdd(DateInterval.Minute, lDaylightBias, CDate(strTemp))
                    If ComputerSetToUSDate Then
                        ' "nn" is the minutes token here; milliseconds are appended afterwards
                        ' because the parsed Date holds none.
                        strTemp = VB6.Format(datTempBack, "mm/dd/yyyy hh:nn:ss")
                    Else
                        strTemp = VB6.Format(datTempBack, "dd/mm/yyyy hh:nn:ss")
                    End If
                    strTemp = strTemp & "." & VB6.Format(udtST.wMilliseconds, "00#")
                Else
                    ' If the text does not parse, the bias is not applied and the unshifted GMT
                    ' fields are returned.
                    strTemp = strTemp & "." & VB6.Format(udtST.wMilliseconds, "00#")
                End If

            End If
        End If

        GetLongDateByIndex = strTemp

    End Function
	''' <summary>
	''' Same decoding as GetLongDateByIndex, but returns a Date without milliseconds. When decoding
	''' or parsing fails, it returns the default Date.
	''' </summary>
	Private Function GetVBDateByIndex(ByVal [Index] As Integer, ByVal UseStartDate As Boolean, ByVal ReturnGMT As Boolean) As Date

		'allows you to pick whether you want start or stop time

		Dim udtCurr As MungeCurr
		Dim udtMungeTime As Munge2Long
		Dim datTempBack As Date
		Dim udtFT As FILETIME
		Dim udtST As SystemTime
		Dim strTemp As String
		Dim lResult As Integer
		Dim lDaylightBias As Integer
		
		If UseStartDate Then
			udtCurr.Value = marrResults([Index]).cStartTime
			lDaylightBias = (marrResults([Index]).StartDaylightBias)
		Else
			udtCurr.Value = marrResults([Index]).cEndTime
			lDaylightBias = (marrResults([Index]).StopDaylightBias)
		End If
		
		udtMungeTime = ConvertCurrencyToFileTime(udtCurr.Value)
		
		'Note that the time zone bias for day light saving is handled automatically
		lDaylightBias = lDaylightBias + marrResults([Index]).TimeZoneBias
		
		udtFT.dwHightDateTime = udtMungeTime.HiValue
		udtFT.dwLowDateTime = udtMungeTime.LoValue
		
		lResult = FileTimeToSystemTime(udtFT, udtST)
		strTemp = ""
		If lResult <> 0 Then
			If ComputerSetToUSDate Then
				strTemp = udtST.wMonth & "/" & udtST.wDay & "/" & udtST.wYear
			Else
				strTemp = udtST.wDay & "/" & udtST.wMonth & "/" & udtST.wYear
			End If
			strTemp = strTemp & " " & udtST.wHour & ":" & udtST.wMinute & ":" & udtST.wSecond
			If IsDate(strTemp) Then
				If ReturnGMT Then
					GetVBDateByIndex = CDate(strTemp)
				Else
					GetVBDateByIndex = DateAdd(DateInterval.Minute, lDaylightBias, CDate(strTemp))
				End If
			End If
		End If
	End Function
	Public Property QueryEnd() As Date
		Get
			QueryEnd = mdteQueryEnd
		End Get
		Set(ByVal Value As Date)
			mdteQueryEnd = Value
		End Set
	End Property
	
	Public Property QueryStart() As Date
		Get
			QueryStart = mdteQueryStart
		End Get
		Set(ByVal Value As Date)
			mdteQueryStart = Value
		End Set
	End Property
	
	Public Property PageSizeInQuery() As Integer
		Get
			PageSizeInQuery = mlSizeOfPageInQuery
		End Get
		Set(ByVal Value As Integer)
			mlSizeOfPageInQuery = Value
		End Set
	End Property
	
	Public ReadOnly Property ArrayInited() As Boolean
		Get
			ArrayInited = mbInit
		End Get
	End Property
	
	Public Property PageStart() As Integer
		Get
			PageStart = mlPageStart
		End Get
		Set(ByVal Value As Integer)
			mlPageStart = Value
		End Set
	End Property
	
	Public Property TotalResults() As Integer
		Get
			TotalResults = mlTotalResults
		End Get
		Set(ByVal lNum As Integer)
			mlTotalResults = lNum
			' Also sets PageSize, which reallocates the rows, so TotalResults must be set before
			' any AddTDEvent call or the added rows are lost.
			PageSize = mlTotalResults
		End Set
	End Property
	
	Public Property PageSize() As Integer
		Get
			PageSize = mlNumOnPage
		End Get
		Set(ByVal lNum As Integer)
			' A zero or negative size keeps the old array, but MaxIndex falls to -1 or below, so
			' no index passes; mbInit still becomes True.
			If lNum > 0 Then
				ReDim marrResults(lNum - 1)
			End If
			mlNumOnPage = lNum
			mbInit = True
		End Set
	End Property
	
	''' <summary>
	''' Returns the count stored by AddTDEvent, or 0 when the array is not ready or the index is out
	''' of range.
	''' </summary>
	Default Public ReadOnly Property NumberOfCameras(ByVal [Index] As Integer) As Short
		Get
			Dim lNum As Short
			lNum = 0
			If mbInit Then
				If [Index] >= 0 And [Index] <= MaxIndex() Then
					lNum = marrResults([Index]).NumOfCameras
				End If
			End If
			NumberOfCameras = lNum
		End Get
	End Property
	
	''' <summary>
	''' Rounds up the division of total results by the requested page size; a page size of 0 or no
	''' results gives 0.
	''' </summary>
	Public Function NumberOfPages() As Integer
		
		'if 0 then error
		'return number of pages in passed query
		Dim lPages As Integer
		
		If mlTotalResults > 0 Then
			If mlTotalResults <= mlSizeOfPageInQuery Then
				NumberOfPages = 1
			Else
				If mlSizeOfPageInQuery > 0 Then
					' CInt may round the quotient down or up, and the remainder check adds a page
					' only when it rounded down. For 25 results with a page size of 10, 2.5 rounds
					' to 2 and the remainder of 0.5 makes 3. For 27 results, 2.7 rounds to 3 and
					' stays 3.
					lPages = CInt(mlTotalResults / mlSizeOfPageInQuery)
					If ((mlTotalResults / mlSizeOfPageInQuery) - lPages) > 0 Then
						lPages = lPages + 1
					End If
					NumberOfPages = lPages
				Else
					NumberOfPages = 0
				End If
			End If
		Else
			NumberOfPages = 0
		End If
		
	End Function
	
	Public Function MinIndex() As Integer
		MinIndex = ARRAY_START_HERE
	End Function
	
	Public Function MaxIndex() As Integer
		MaxIndex = mlNumOnPage - 1
	End Function
	
	''' <summary>
	''' AddTDEvent must have run for this row with a camera count above 0; otherwise
	''' IndexForCameraOK fails and nothing is stored.
	''' </summary>
	Friend Sub AddTDCameraToEvent(ByVal [Index] As Integer, ByVal CameraIndex As Short, ByVal CameraNumber As Integer, ByVal CameraName As String, ByVal VideoServerIP As String, ByVal PortNumber As Integer)
		'before calling have to increment the number of cameras and redim array
		'if index OK then
		
		'after this called have to close the recordset and increment the result index.
		If IndexForCameraOK([Index], CameraIndex) Then
			With marrResults([Index]).Cameras(CameraIndex)
				.CameraName = CameraName
				.CameraNumber = CameraNumber
				.PortNumber = PortNumber
				.VideoServerIP = VideoServerIP
			End With
		End If
	End Sub
	
	''' <summary>
	''' Stores both times in converted form. The camera array is allocated only when NumOfCameras is
	''' above 0, and allocating it clears any cameras already added to that row.
	''' </summary>
	Friend Sub AddTDEvent(ByVal [Index] As Integer, ByVal StartHigh As Integer, ByVal StartLow As Integer, ByVal EndHigh As Integer, ByVal EndLow As Integer, ByVal NumOfCameras As Short, ByVal TimeZoneBias As Integer, ByVal StartDaylightBias As Integer, ByVal StopDaylightBias As Integer)
		
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				With marrResults([Index])
					.cEndTime = ConvertFileTimeToCurrency(EndHigh, EndLow)
					.cStartTime = ConvertFileTimeToCurrency(StartHigh, StartLow)
					.NumOfCameras = NumOfCameras
					
					.TimeZoneBias = TimeZoneBias
					.StartDaylightBias = StartDaylightBias
					.StopDaylightBias = StopDaylightBias
					
					If NumOfCameras > 0 Then
						ReDim .Cameras(NumOfCameras)
					End If
				End With
				
			End If
		End If
	End Sub
	''' <summary>
	''' This getter and the other time and bias getters return 0 for an index that is not ready or
	''' is out of range.
	''' </summary>
	Public Function TimeZoneBias(ByVal [Index] As Integer) As Integer
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			TimeZoneBias = marrResults([Index]).TimeZoneBias
		End If
	End Function
	Public Function StartTimeDaylightBias(ByVal [Index] As Integer) As Integer
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeDaylightBias = marrResults([Index]).StartDaylightBias
		End If
	End Function
	Public Function EndTimeDaylightBias(ByVal [Index] As Integer) As Integer
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeDaylightBias = marrResults([Index]).StopDaylightBias
		End If
	End Function
	Public Function EndTimeCur(ByVal [Index] As Integer) As Decimal
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeCur = marrResults([Index]).cEndTime
		End If
	End Function
	Public Function StartTimeCur(ByVal [Index] As Integer) As Decimal
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeCur = marrResults([Index]).cStartTime
		End If
	End Function
	''' <summary>
	''' True for ReturnGMT gives the unshifted text; the ServerLocal variants pass False so the
	''' biases are added.
	''' </summary>
	Public Function EndTimeLong(ByVal [Index] As Integer) As String
		
		EndTimeLong = ""
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeLong = GetLongDateByIndex([Index], False, True)
		End If
	End Function
	Public Function EndTimeLongServerLocal(ByVal [Index] As Integer) As String
		
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeLongServerLocal = GetLongDateByIndex([Index], False, False)
		End If
	End Function
	Public Function StartTimeLong(ByVal [Index] As Integer) As String
		
		StartTimeLong = ""
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeLong = GetLongDateByIndex([Index], True, True)
		End If
	End Function
	Public Function StartTimeLongServerLocal(ByVal [Index] As Integer) As String
		
		StartTimeLongServerLocal = ""
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeLongServerLocal = GetLongDateByIndex([Index], True, False)
		End If
	End Function
	
	''' <summary>
	''' Returns the default Date when the index is rejected or decoding fails.
	''' </summary>
	Public Function StartTimeVBDate(ByVal [Index] As Integer) As Date
		
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeVBDate = GetVBDateByIndex([Index], True, True)
		End If
	End Function
	Public Function StartTimeServerLocalVBDate(ByVal [Index] As Integer) As Date
		
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			StartTimeServerLocalVBDate = GetVBDateByIndex([Index], True, False)
		End If
	End Function
	Public Function EndTimeVBDate(ByVal [Index] As Integer) As Date
		
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeVBDate = GetVBDateByIndex([Index], False, True)
		End If
	End Function
	Public Function EndTimeServerLocalVBDate(ByVal [Index] As Integer) As Date
		
		If mbInit And [Index] >= 0 And [Index] <= MaxIndex() Then
			EndTimeServerLocalVBDate = GetVBDateByIndex([Index], False, False)
		End If
	End Function
	''' <summary>
	''' This getter and the other camera getters return 0 or an empty string when IndexForCameraOK
	''' rejects the pair.
	''' </summary>
	Public Function CameraNumber(ByVal [Index] As Integer, ByVal CameraIndex As Short) As Integer
		Dim lNum As Integer
		
		lNum = 0
		If IndexForCameraOK([Index], CameraIndex) Then
			lNum = marrResults([Index]).Cameras(CameraIndex).CameraNumber
		End If
		CameraNumber = lNum
	End Function
	Public Function PortNumber(ByVal [Index] As Integer, ByVal CameraIndex As Short) As Integer
		PortNumber = 0
		If IndexForCameraOK([Index], CameraIndex) Then
			PortNumber = marrResults([Index]).Cameras(CameraIndex).PortNumber
		End If
	End Function
	Public Function VideoServerIP(ByVal [Index] As Integer, ByVal CameraIndex As Short) As String
		VideoServerIP = ""
		If IndexForCameraOK([Index], CameraIndex) Then
			VideoServerIP = marrResults([Index]).Cameras(CameraIndex).VideoServerIP
		End If
	End Function
	Public Function CameraName(ByVal [Index] As Integer, ByVal CameraIndex As Short) As String
		Dim strTemp As String
		
		strTemp = ""
		If IndexForCameraOK([Index], CameraIndex) Then
			strTemp = marrResults([Index]).Cameras(CameraIndex).CameraName
		End If
		CameraName = strTemp
	End Function
	''' <summary>
	''' Accepts camera indexes from LBound to UBound of the row's array, that is 0 to NumOfCameras.
	''' A row with a camera count of 0 is always rejected, even if it still holds an older array.
	''' </summary>
	Public Function IndexForCameraOK(ByVal [Index] As Integer, ByVal CameraIndex As Short) As Boolean
		
		'for this particular camera.
		Dim bTemp As Boolean
		
		bTemp = False
		If mbInit Then
			If [Index] >= 0 And [Index] <= MaxIndex() Then
				If marrResults([Index]).NumOfCameras > 0 Then
					If CameraIndex >= LBound(marrResults([Index]).Cameras) And CameraIndex <= UBound(marrResults([Index]).Cameras) Then
						bTemp = True
					End If
				End If
			End If
		End If
		IndexForCameraOK = bTemp
	End Function
	
	
	''' <summary>
	''' Called from New, so a fresh object has no rows and reports ArrayInited as False.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		
		mbInit = False
		mlNumOnPage = 0
		mlTotalResults = 0
	End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
