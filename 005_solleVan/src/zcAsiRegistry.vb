Option Compare Text
Option Strict Off
Option Explicit On
Friend Class zcAsiRegistry
	
	'-- use this to avoid double-checking for errors
	Const APPLICATION_ERROR_MASK As Integer = 536870912
	''' <summary>
	''' Win32 registry calls return 0 on success.
	''' </summary>
	Const ERROR_SEVERITY_SUCCESS As Integer = 0
	
	'-- APIs -----------------------
	'-- More info at
	'-- http://vb.mvps.org/knowledgebase/
	'-- and at
	'-- http://www.codeproject.com
	'---------------- Constants ----------------
	'-- open for read access
	Const READ_CONTROL As Integer = 131072
	Const SYNCHRONIZE As Integer = 1048576
	Const STANDARD_RIGHTS_READ As Integer = (READ_CONTROL)
	
	Const KEY_QUERY_VALUE As Integer = 1
	Const KEY_ENUMERATE_SUB_KEYS As Integer = 8
	Const KEY_NOTIFY As Integer = 16
	
	'-- open for read access
	Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))
	Const KEY_ALL_ACCESS As Integer = &HF003F
	
	'-- registry data types
	Const REG_NONE As Short = (0)
	Const REG_SZ As Short = (1)
	Const REG_EXPAND_SZ As Short = (2)
	Const REG_BINARY As Short = (3)
	Const REG_DWORD As Short = (4)
	''' <summary>
	''' Same value as REG_DWORD, so only REG_DWORD can appear as a Case label.
	''' </summary>
	Const REG_DWORD_LITTLE_ENDIAN As Short = (4)
	Const REG_DWORD_BIG_ENDIAN As Short = (5)
	Const REG_LINK As Short = (6)
	Const REG_MULTI_SZ As Short = (7)
	Const REG_RESOURCE_LIST As Short = (8)
	Const REG_FULL_RESOURCE_DESCRIPTOR As Short = (9)
	Const REG_RESOURCE_REQUIREMENTS_LIST As Short = (10)
	
	Const REG_INVALID_ACCESS_CODE As Short = 12
	Const REG_MISSING_VALUE As Short = 18
	
	'-- registry classes
	Const HKEY_CLASSES_ROOT As Integer = &H80000000
	Const HKEY_CURRENT_USER As Integer = &H80000001
	Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	Const HKEY_USERS As Integer = &H80000003
	Const HKEY_CURRENT_CONFIG As Integer = &H80000005
	Const HKEY_DYN_DATA As Integer = &H80000006
	
	'-- FILETIME is a structure that contains a datetime value assigned by a
	'-- system file, directory, or registry action;
	Private Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHightDateTime As Integer
	End Structure
	
	
	'---------------- Functions ----------------
	'-- CloseKey will close the specified key
	Private Declare Function asi_apiRegCloseKey Lib "advapi32" Alias "RegCloseKey" (ByVal hKey As Integer) As Integer
	
	
	'-- EnumKeyEx will return the name of the subkey identified by the index
	'-- specified by iSubkey. Before calling the asi_apiRegEnumKeyEx function,
	'-- set the lpcchName parameter to the size of the buffer pointed to by the
	'-- lpszName parameter. When the asi_apiRegEnumKeyEx function returns, the
	'-- lpcchName parameter is the number of characters stored in the buffer.
	Private Declare Function asi_apiRegEnumKeyEx Lib "advapi32" Alias "RegEnumKeyExA" (ByVal hKey As Integer, ByVal iSubkey As Integer, ByVal lpszName As String, ByRef lpcchName As Integer, ByVal lpdwReserved As Integer, ByVal lpszClass As String, ByRef lpcchClass As Integer, ByRef lpftLastWrite As FILETIME) As Integer
	
	
	'-- EnumValue will return the name of the value of the key identified by the
	'-- index specified by iValue. Before calling the asi_apiRegEnumValue function,
	'-- we will set the lpcchValue parameter to the size of the buffer pointed to
	'-- by the lpszValue parameter. When the asi_apiRegEnumValue function returns,
	'-- the lpcchValue parameter is the number of characters stored in the
	'-- lpszValue buffer.
	'-- The asi_apiRegEnumValue function also returns the type of the registry value
	'-- in the lpdwType parameter, as well as the value of the given registry value
	'-- in lpbData. The lpcbData parameter is the number of characters stored in
	'-- the lpbData buffer.
	Private Declare Function asi_apiRegEnumValue Lib "advapi32" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal iValue As Integer, ByVal lpszValue As String, ByRef lpcchValue As Integer, ByVal lpdwReserved As Integer, ByRef lpdwType As Integer, ByRef lpbData As Object, ByRef lpcbData As Integer) As Integer
	
	
	'-- OpenKeyEx will return a handle of the established subkey. We can use
	'-- the returned handle to set other information in the subkey.
	Private Declare Function asi_apiRegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpszSubKey As String, ByVal dwReserved As Integer, ByVal samDesired As Integer, ByRef p4 As Integer) As Integer
	
	
	'-- QueryInfoKey will return the information about the specified registry
	'-- key. In particular, we want the number of values associated with the
	'-- key; the maximum lengths of the value names, classes, and values, and
	'-- so on.
	Private Declare Function asi_apiRegQueryInfoKey Lib "advapi32" Alias "RegQueryInfoKeyA" (ByVal hKey As Integer, ByVal lpszClass As String, ByRef lpcchClass As Integer, ByVal lpdwReserved As Integer, ByRef lpcSubKeys As Integer, ByRef lpcchMaxSubkey As Integer, ByRef lpcchMaxClass As Integer, ByRef lpcValeus As Integer, ByRef lpcchMaxValueName As Integer, ByRef lpcbMaxValueData As Integer, ByRef lpcbSecurityDescriptor As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer
	
	
	'-- QueryValueEx will return the type and data for the specified value associated
	'-- with an open registry key.
	Private Declare Function asi_apiRegQueryValueEx Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpszValueName As String, lpdwReserved As Integer, ByRef lpdwType As Integer, ByRef lpbData As Object, ByRef lpcbData As Integer) As Integer
	
	'-- Same call with a string buffer; pass vbNullString to query only type and size.
	Private Declare Function asi_apiRegQueryValueExString Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpszValueName As String, ByVal lpdwReserved As Integer, ByRef lpdwType As Integer, ByVal lpbData As String, ByRef lpcbData As Integer) As Integer
	
	
	'-- AFAIK this is the way to change the (Default) value
	Private Declare Function CYSALIN_API_RegSetValueExString Lib "advapi32.dll"  Alias "RegSetValueExA"(ByVal lngHKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
	
	'--  returns the value of an entry for a given handle
	Private Declare Function CYSALIN_API_RegSetValueExLong Lib "advapi32.dll"  Alias "RegSetValueExA"(ByVal lngHKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer
	
	'-- Creating Keys with the Win32 API
	Private Declare Function CYSALIN_API_RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA"(ByVal lngHKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
	
	
	'-- CloseKey will close the specified key
	Private Declare Function CYSALIN_API_RegCloseKey Lib "advapi32.dll" Alias "RegCloseKey"(ByVal lngHKey As Integer) As Integer
	
	'-- To update or delete appinfor
	'-- This procedure is used to remove keys from the registry.
	'-- Always make sure you have a good backup or are absolutely sure
	'-- before you decide to remove or hide a key!!
	'-- these version works well in NT, who knows about 95?
	Private Declare Function RegDeleteKey Lib "advapi32" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String) As Integer ' Declare API.
	''' <summary>
	''' Removes one named value from an already open key, leaving the key itself in place.
	''' </summary>
	Private Declare Function RegDeleteValue Lib "advapi32" Alias "RegDeleteValueA" (ByVal hKey As Integer, ByVal lpValueName As String) As Integer
	
	''' <summary>
	''' Returns True only when both the open and the delete return 0. With On Error Resume Next, any
	''' runtime error also ends in False.
	''' </summary>
	Private Function DelValue(ByRef regTopKey As Integer, ByRef sFullPath As String, ByRef sLastKeyInPath As String) As Boolean
		
		Dim bOk As Boolean
		Dim lReturn As Integer
		Dim lHandle As Integer
		Dim sMessage As String
		
		On Error Resume Next
		
		bOk = False
		
		'-- open the registry path to the parent key of the value to delete
		lReturn = asi_apiRegOpenKeyEx(regTopKey, sFullPath, 0, KEY_ALL_ACCESS, lHandle)
		If lReturn = ERROR_SEVERITY_SUCCESS Then
			'-- attempt to delete value
			lReturn = RegDeleteValue(lHandle, sLastKeyInPath)
			If lReturn = ERROR_SEVERITY_SUCCESS Then
				'-- success
				bOk = True
			Else
				'-- get error
				sMessage = sMessage
			End If
			' Closed whenever the open succeeded, whether or not the delete did.
			lReturn = asi_apiRegCloseKey(lHandle)
		Else
			'-- get error
			sMessage = sMessage
		End If
		
		DelValue = bOk
		
	End Function
	
	
	''' <summary>
	''' Opens the parent path, then deletes the named subkey beneath it, and closes the parent
	''' handle afterwards.
	''' </summary>
	Private Function DelKey(ByRef regTopKey As Integer, ByRef sFullPath As String, ByRef sLastKeyInPath As String) As Boolean
		
		Dim bOk As Boolean
		Dim lReturn As Integer
		Dim lHandle As Integer
		Dim sMessage As String
		
		On Error Resume Next
		
		bOk = False
		
		'-- open the registry path to the parent key of the key to delete
		lReturn = asi_apiRegOpenKeyEx(regTopKey, sFullPath, 0, KEY_ENUMERATE_SUB_KEYS Or KEY_READ Or KEY_NOTIFY, lHandle)
		If lReturn = ERROR_SEVERITY_SUCCESS Then
			'-- attempt to delete key
			lReturn = RegDeleteKey(lHandle, sLastKeyInPath)
			If lReturn = ERROR_SEVERITY_SUCCESS Then
				'-- success
				bOk = True
			Else
				'-- get error
				sMessage = sMessage
			End If
			lReturn = asi_apiRegCloseKey(lHandle)
		Else
			'-- get error
			sMessage = sMessage
		End If
		
		DelKey = bOk
		
	End Function
	
	'****************************************************************
	'-- to read registry entries from the configuration file
	'-- (My Beginning challenge)
	'****************************************************************
	Function GetRegistryValueASI(ByRef argApp As String, ByRef argSection As String, ByRef argKey As String) As Object
		
		
		GetRegistryValueASI = Nothing
		
		On Error GoTo GetRegistryValueASI_err
		
		GetRegistryValueASI = GetSetting(argApp, argSection, argKey)
		
		
		Exit Function
		
GetRegistryValueASI_err: 
		' Rethrows to the caller with the original number and description, tagging this method as
		' the source.
		Err.Raise(Err.Number, "VB9001REG:cAsiRegistry GetRegistryValue Method", Err.Description)
	 	MsgBox(Err.Description)
		Exit Function
		
	End Function
	
	'****************************************************************
	'-- Returns a semi-colon delimited list of values from
	'-- a given handle of an open registry key.
	'****************************************************************
	Function GetRegistryKeys(ByVal hKey As Integer) As String
		
		
		Dim lReturn As Integer
		Dim i As Integer
		Dim strData As String
		Dim intDataType As Integer
		Dim lDataLenType As Integer
		Dim lDataLen As Integer
		Dim intBuffer As Integer
		Dim strBuffer As String
		Dim intBufferLen As Integer
		Dim lastWriteTime As FILETIME
		Dim strTemp As String
		Dim lngReturnDataLength As Integer
		Dim lngSubkeysCount As Integer
		Dim lngMaxSubkeyLength As Integer
		Dim lngMaxClassLength As Integer
		Dim lngValuesCount As Integer
		Dim lngValueLength As Integer
		Dim lngMaxValueNameLength As Integer
		Dim lngMaxValueDataLength As Integer
		Dim lngSecurityDescriptorLength As Integer
		
		GetRegistryKeys = ""
		
		' A 256-character class buffer, with its size passed in lDataLen.
		strTemp = Space(256)
		lDataLen = Len(strTemp)
		asi_apiRegQueryInfoKey(hKey, strTemp, lDataLen, 0, lngSubkeysCount, lngMaxSubkeyLength, lngMaxClassLength, lngValuesCount, lngMaxValueNameLength, lngMaxValueDataLength, lngSecurityDescriptorLength, lastWriteTime)
		For i = 0 To lngSubkeysCount - 1
			strBuffer = Space(lngMaxSubkeyLength)
			' The maximum lengths the API reports exclude the terminating null, hence the +1.
			intBufferLen = Len(strBuffer) + 1
			strData = Space(lngMaxClassLength)
			lDataLenType = Len(strData) + 1
			lReturn = asi_apiRegEnumKeyEx(hKey, i, strBuffer, intBufferLen, 0, strData, lDataLenType, lastWriteTime)
			Select Case lReturn And APPLICATION_ERROR_MASK
				Case ERROR_SEVERITY_SUCCESS
					'-- create the value block for this key
					strBuffer = Left(strBuffer, intBufferLen)
					GetRegistryKeys = GetRegistryKeys & strBuffer & ";"
				' Any other result ends the listing, and the names gathered so far are returned.
				Case Else
					System.Diagnostics.Debugger.Break()
					Exit For
			End Select
		Next i
		
	End Function
	
	
	
	'****************************************************************
	'-- Returns a semi-colon delimited list of values from
	'-- a given handle of an open registry key.
	'****************************************************************
	Function GetRegistryValues(ByVal hKey As Integer) As String
		
		
		Dim lReturn As Integer
		Dim i As Integer
		Dim intDataType As Integer
		Dim lDataLen As Integer
		Dim strBuffer As String
		Dim intBufferLen As Integer
		Dim lastWriteTime As FILETIME
		Dim strTemp As String
		Dim lngSubkeysCount As Integer
		Dim lngMaxSubkeyLength As Integer
		Dim lngMaxClassLength As Integer
		Dim lngValuesCount As Integer
		Dim lngValueLength As Integer
		Dim lngMaxValueNameLength As Integer
		Dim lngMaxValueDataLength As Integer
		Dim lngSecurityDescriptorLength As Integer
		
		GetRegistryValues = ""
		
		strTemp = Space(256)
		lDataLen = Len(strTemp)
		lReturn = asi_apiRegQueryInfoKey(hKey, strTemp, lDataLen, 0, lngSubkeysCount, lngMaxSubkeyLength, lngMaxClassLength, lngValuesCount, lngMaxValueNameLength, lngMaxValueDataLength, lngSecurityDescriptorLength, lastWriteTime)
		Select Case lReturn And APPLICATION_ERROR_MASK
			Case ERROR_SEVERITY_SUCCESS
				
				For i = 0 To lngValuesCount - 1
					strBuffer = Space(lngMaxValueNameLength)
					intBufferLen = Len(strBuffer) + 1
					lReturn = asi_apiRegEnumValue(hKey, i, strBuffer, intBufferLen, 0, intDataType, 0, lngValueLength)
					Select Case lReturn And APPLICATION_ERROR_MASK
						Case ERROR_SEVERITY_SUCCESS
							'-- create the value block for this key
							'-- Note: Potential Data Loss Could occure here
							strBuffer = Left(strBuffer, intBufferLen)
							GetRegistryValues = GetRegistryValues & strBuffer & ";"
						Case Else
							System.Diagnostics.Debugger.Break()
							Exit For
					End Select
				Next i
			Case Else
				System.Diagnostics.Debugger.Break()
		End Select
		
	End Function
	
	
	
	'****************************************************************
	'-- Returns a variable containing data corresponding to the
	'-- passed value
	'****************************************************************
	Function GetRegistryValue(ByVal hKey As Integer, ByVal strValue As String) As Object
		
		Dim lReturn As Integer
		Dim lDataLenType As Integer
		Dim lDataLen As Integer
		Dim strData As String
		Dim lngdata As Integer
		
		' Stays the result for types whose Case branches are empty, such as REG_BINARY and
		' REG_MULTI_SZ.
		GetRegistryValue = "<Binary Data>"
		
		lReturn = asi_apiRegQueryValueExString(hKey, strValue, 0, lDataLenType, vbNullString, lDataLen)
		
		'-- To do this NT, 95, 98 alike I noticed that if you pass a '0' for
		'-- the length of the buffer, then this call will always succeed but
		'-- will alos return the size of the buffer necessary to make this call work.
		If lReturn = ERROR_SEVERITY_SUCCESS Then
			Select Case lDataLenType
				Case REG_NONE
					GetRegistryValue = "REG_NONE"
				Case REG_SZ, REG_EXPAND_SZ
					' The reported size includes the terminating null. For example, "abc" reports
					' 4, reads "abc" plus Chr(0), and the check below trims it to "abc".
					strData = Space(lDataLen)
					lReturn = asi_apiRegQueryValueExString(hKey, strValue, 0, lDataLenType, strData, lDataLen)
					If Right(strData, 1) = Chr(0) Then
						strData = Left(strData, Len(strData) - 1)
					End If
					GetRegistryValue = strData
				Case REG_BINARY
				Case REG_DWORD
					' DWORD data is always 4 bytes and is returned as an Integer.
					lReturn = asi_apiRegQueryValueEx(hKey, strValue, 0, lDataLenType, lngdata, lDataLen)
					GetRegistryValue = lngdata
				Case REG_DWORD_BIG_ENDIAN
				Case REG_LINK
				Case REG_MULTI_SZ
				Case REG_RESOURCE_LIST
				Case REG_FULL_RESOURCE_DESCRIPTOR
				Case REG_RESOURCE_REQUIREMENTS_LIST
				Case REG_INVALID_ACCESS_CODE
					GetRegistryValue = "REG_INVALID_ACCESS_CODE"
				Case REG_MISSING_VALUE
					GetRegistryValue = "REG_MISSING_VALUE"
				Case Else
					GetRegistryValue = "General Error"
			End Select
		Else
			System.Diagnostics.Debugger.Break()
		End If
		
	End Function
	'****************************************************************
	'-- Returns a variable containing data corresponding to the
	'-- passed value
	'****************************************************************
	Function GetRegistryValueFromPath(ByRef strPath As Object) As Object
		
		Dim lHandle As Integer
		Dim strValue As String
		
		GetRegistryValueFromPath = Nothing
		
		If zPriv_GetKeyAndValueFromPath(CStr(strPath), lHandle, strValue) Is Nothing Then
			GetRegistryValueFromPath = GetRegistryValue(lHandle, strValue)
			' The handle opened by the path helper belongs to this method, so it is closed after
			' the read.
			asi_apiRegCloseKey(lHandle)
		End If
		
	End Function
	'********************************************
	'-- Delete's a registry value
	'********************************************
	Public Function DeleteRegistryValue(ByRef strHKEY_Value As String, ByRef strKeyName As String, ByRef strValueName As String) As Object
		
		Dim bOk As Boolean
		Dim lHKEY_Value As Integer
		
		DeleteRegistryValue = Nothing 'Error String
		bOk = True
		
		Select Case strHKEY_Value
			Case "HKEY_CLASSES_ROOT"
				lHKEY_Value = HKEY_CLASSES_ROOT
			Case "HKEY_CURRENT_USER"
				lHKEY_Value = HKEY_CURRENT_USER
			Case "HKEY_LOCAL_MACHINE"
				lHKEY_Value = HKEY_LOCAL_MACHINE
			Case "HKEY_USERS"
				lHKEY_Value = HKEY_USERS
			Case "HKEY_CURRENT_CONFIG"
				lHKEY_Value = HKEY_CURRENT_CONFIG
			Case "HKEY_DYN_DATA"
				lHKEY_Value = HKEY_DYN_DATA
			Case Else
				bOk = False
		End Select
		If bOk = True Then
			bOk = DelValue(lHKEY_Value, strKeyName, strValueName)
		End If
		If bOk = False Then
			DeleteRegistryValue = "Unable to delete registry value"
		End If
	End Function
	
	''' <summary>
	''' RegCreateKeyEx opens the key, or creates it if it is missing. The type text is matched
	''' case-insensitively: "string" writes REG_SZ and "long" writes REG_DWORD. Any other text
	''' leaves the type at 0, so the key is opened or created but no value is written. The result is
	''' True when no runtime error is raised; API result codes do not change it.
	''' </summary>
	Public Function SetRegistryValue(ByRef strHKEY_Value As String, ByRef strKeyName As String, ByRef strValueName As String, ByRef varValue As Object, ByRef strStringOrLong As String) As Boolean
		
		Dim lHKEY_Value As Integer ' numeric handle in terms of Windows API
		Dim lKeyHandle As Integer ' numeric handle to key
		Dim lDwReserved As Integer
		Dim lValueType As Integer ' Registry Value Type: REG_DWORD, REG_SZ, ....
		Dim lReturn As Integer ' Return value
		Dim lKeyValue As Integer ' key value to be stored
		Dim strKeyValue As String ' key value to be stored
		
		On Error GoTo SetRegistryValue_err
		
		Select Case strStringOrLong
			Case "string"
				lValueType = REG_SZ
			Case "long"
				lValueType = REG_DWORD
			Case "else"
				lValueType = REG_SZ ' default to a string value?
		End Select
		
		Select Case strHKEY_Value
			Case "HKEY_CLASSES_ROOT"
				lHKEY_Value = HKEY_CLASSES_ROOT
			Case "HKEY_CURRENT_USER"
				lHKEY_Value = HKEY_CURRENT_USER
			Case "HKEY_LOCAL_MACHINE"
				lHKEY_Value = HKEY_LOCAL_MACHINE
			Case "HKEY_USERS"
				lHKEY_Value = HKEY_USERS
			Case "HKEY_CURRENT_CONFIG"
				lHKEY_Value = HKEY_CURRENT_CONFIG
			Case "HKEY_DYN_DATA"
				lHKEY_Value = HKEY_DYN_DATA
		End Select
		
		lReturn = CYSALIN_API_RegCreateKeyEx(lHKEY_Value, strKeyName, 0, vbNullString, 0, KEY_ALL_ACCESS, 0, lKeyHandle, 0)
		Select Case lValueType
			Case REG_SZ
				strKeyValue = CStr(varValue)
				lReturn = CYSALIN_API_RegSetValueExString(lKeyHandle, strValueName, 0, lValueType, strKeyValue, Len(varValue))
			Case REG_DWORD
				' A non-numeric or out-of-range value raises here and makes the function return
				' False.
				lKeyValue = varValue
				lReturn = CYSALIN_API_RegSetValueExLong(lKeyHandle, strValueName, 0, lValueType, lKeyValue, 4)
				' varValue is ByRef, so the caller's variable now holds the converted Integer; for
				' example, "42" becomes 42.
				varValue = lKeyValue
		End Select
		lReturn = CYSALIN_API_RegCloseKey(lKeyHandle)
		SetRegistryValue = True
		Exit Function
		
SetRegistryValue_err: 
		If lKeyHandle <> 0 Then lReturn = CYSALIN_API_RegCloseKey(lKeyHandle)
		SetRegistryValue = False
		
	End Function
	
	
	
	
	
	''' <summary>
	''' Returns Nothing on success, or a message for an unknown hive. hKey ends as the handle of the
	''' deepest key opened.
	''' </summary>
	Private Function zPriv_GetKeyAndValueFromPath(ByVal strPath As String, ByRef hKey As Integer, ByRef strValue As String) As Object
		
		Dim lPos As Integer
		Dim lStart As Integer
		Dim lEnd As Integer
		Dim strHive As String
		Dim lHiveKey As Integer
		Dim lHandle As Integer
		Dim lReturn As Integer
		
		zPriv_GetKeyAndValueFromPath = Nothing
		
		'-- Find last backslash in strPath.
		For lPos = Len(strPath) To 1 Step -1
			If Mid(strPath, lPos, 1) = "\" Then
				'-- Everything after last backslash is the value name.
				strValue = Mid(strPath, lPos + 1)
				'-- Everything before last backslash is the key.
				strPath = Left(strPath, lPos)
				Exit For
			End If
		Next lPos
		
		'-- Find backslash separating hive name from rest of key.
		lStart = 2 '  skip first backslash
		lEnd = InStr(lStart, strPath, "\", vbTextCompare)
		'-- Everything up to first backslash is the hive name.
		strHive = Mid(strPath, lStart, lEnd - lStart)
		
		' Option Compare Text makes these hive names match regardless of case.
		Select Case strHive
			Case "HKEY_CLASSES_ROOT"
				hKey = HKEY_CLASSES_ROOT
			Case "HKEY_CURRENT_USER"
				hKey = HKEY_CURRENT_USER
			Case "HKEY_LOCAL_MACHINE"
				hKey = HKEY_LOCAL_MACHINE
			Case "HKEY_USERS"
				hKey = HKEY_USERS
			Case "HKEY_CURRENT_CONFIG"
				hKey = HKEY_CURRENT_CONFIG
			Case "HKEY_DYN_DATA"
				hKey = HKEY_DYN_DATA
			Case Else
				zPriv_GetKeyAndValueFromPath = "Unable to determine registry key"
				Exit Function
		End Select
		
		'-- Process each key along path and open a handle.
		'-- Might be only one if strPath is simply a hive name.
		lStart = lEnd + 1
		lEnd = InStr(lStart, strPath, "\", vbTextCompare)
		' Runs while InStr finds another backslash. In the example, the segments are "Software",
		' then "App", each opened relative to the handle before it.
		Do While lEnd
			lReturn = asi_apiRegOpenKeyEx(hKey, Mid(strPath, lStart, lEnd - lStart), 0, KEY_ALL_ACCESS, lHandle)
			If lReturn = ERROR_SEVERITY_SUCCESS Then
				' The previous handle is closed once the child opens, so only one handle stays
				' open for the caller.
				Call asi_apiRegCloseKey(hKey)
				hKey = lHandle
			Else
				System.Diagnostics.Debugger.Break()
			End If
			lStart = lEnd + 1
			lEnd = InStr(lStart, strPath, "\", vbTextCompare)
		Loop
		
	End Function
End Class
