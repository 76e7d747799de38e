Option Strict Off
Option Explicit On
''' <summary>
''' Module state is shared by all callers in the process, and each query overwrites
''' udtTZInformation.
''' </summary>
Module modDateTime
	
	Private Declare Function GetTimeZoneInformation Lib "kernel32"  (ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer
	Private Declare Sub GetSystemTime Lib "kernel32"  (ByRef lpSystemTime As SYSTEMTIME)
	Private Declare Function SystemTimeToFileTime Lib "kernel32"  (ByRef lpSystemTime As SYSTEMTIME, ByRef lpFileTime As FILETIME) As Integer
	Private Declare Function SystemTimeToTzSpecificLocalTime Lib "kernel32"  (ByRef lpTimeZone As TIME_ZONE_INFORMATION, ByRef lpUniversalTime As SYSTEMTIME, ByRef lpLocalTime As SYSTEMTIME) As Integer
	
	Public Declare Function SetTimeZoneInformation Lib "kernel32"  (ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer
	
	Public Declare Function FileTimeToLocalFileTime Lib "kernel32"  (ByRef lpFileTime As FILETIME, ByRef lpLocalFileTime As FILETIME) As Integer
	
	Private udtTZInformation As TIME_ZONE_INFORMATION
	
	Private mdteCurrentTimeServer As FILETIME
	Private msServerS As SYSTEMTIME
	Private msServerL As SYSTEMTIME
	
	'This module derived from Items 4 & 5, Microsoft Article Q186494
	'
	' * Function to retrieve current Time and other properties of the
	' * time zone the system is in and fill in the module-level
	' * date/time data when not set.
	' * Return True on success, False on failure.
	'
	
	Friend Function SetServerInfo() As Boolean
		Dim lTZID As Integer
		
		Dim lst As SYSTEMTIME
		Dim ft As FILETIME
		lst.wMilliseconds = 0
		
		' This call already refreshes udtTZInformation. When it reports False, the function
		' returns True without reading the clock.
		If TZInformationSet Then
			' GetSystemTime gives UTC, which is then converted to server-local time in lst.
			GetSystemTime(msServerS)
			
			lTZID = GetTimeZoneInformation(udtTZInformation)
			If lTZID <> 0 Then
				If SystemTimeToTzSpecificLocalTime(udtTZInformation, msServerS, lst) <> 0 Then
					ft.dwHightDateTime = lst.wHour
					msServerL = lst
					SystemTimeToFileTime(msServerL, mdteCurrentTimeServer)
					SetServerInfo = True
				End If
			End If
		Else
			SetServerInfo = True
		End If
		
    End Function
	
	'
	' * Return the current time zone information
	'
	Friend Function TZInformationSet() As Boolean
		'- QUERY THE LOCAL TIME ZONE SETTING
		If GetTimeZoneInformation(udtTZInformation) <> 0 Then
			' Nonzero means standard (1) or daylight (2) time is in effect. A zone without
			' daylight saving returns 0 and leaves this False.
			TZInformationSet = True
		End If
	End Function
End Module
