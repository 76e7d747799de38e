' Wraps the comdlg32 colour, font, print, open and save dialogs, plus WinHelp, behind a
' property-based object: callers set properties, call one Show method, then read the same
' properties back. Each Show method records which dialog ran in Action and clears APIReturn and
' ExtendedError. It then copies the relevant fields into a Win32 structure, calls the API, and on
' OK copies the results back into those fields. In the dialog methods a return of 0 counts as
' cancel and raises error 32755 only when CancelError is True, while any other value besides 1
' stores CommDlgExtendedError in ExtendedError. Data the API needs by address is placed in
' GlobalAlloc memory, locked, filled through Marshal and freed after the call.
Option Strict Off
Option Explicit On

''' <summary>
''' Results read back after OK overwrite the inputs, so a second Show call on the same instance
''' starts from the previous result.
''' </summary>
Friend Class dsCommonDialog
	
	''' <summary>
	''' Mirrors OPENFILENAME, shared by the open and save calls; its String fields marshal as ANSI
	''' pointers because those functions are declared with their A aliases.
	''' </summary>
	Private Structure OpenFilename
		Dim lStructSize As Integer
		Dim hwndOwner As Integer
		Dim hInstance As Integer
		Dim lpstrFilter As String
		Dim lpstrCustomFilter As String
		Dim nMaxCustFilter As Integer
		Dim iFilterIndex As Integer
		Dim lpstrFile As String
		Dim nMaxFile As Integer
		Dim lpstrFileTitle As String
		Dim nMaxFileTitle As Integer
		Dim lpstrInitialDir As String
		Dim lpstrTitle As String
		Dim flags As Integer
		Dim nFileOffset As Short
		Dim nFileExtension As Short
		Dim lpstrDefExt As String
		Dim lCustData As Integer
		Dim lpfnHook As Integer
		Dim lpTemplateName As String
	End Structure
	
	''' <summary>
	''' Mirrors LOGFONT; ShowFont copies it into unmanaged memory and reads it back after the
	''' dialog, treating the byte style fields as 1/0 flags.
	''' </summary>
	Private Structure LOGFONT
		Dim lfHeight As Integer
		Dim lfWidth As Integer
		Dim lfEscapement As Integer
		Dim lfOrientation As Integer
		Dim lfWeight As Integer
		Dim lfItalic As Byte
		Dim lfUnderline As Byte
		Dim lfStrikeOut As Byte
		Dim lfCharSet As Byte
		Dim lfOutPrecision As Byte
		Dim lfClipPrecision As Byte
		Dim lfQuality As Byte
		Dim lfPitchAndFamily As Byte
		<VBFixedArray(LF_FACESIZE), MarshalAs(UnmanagedType.ByValArray, SizeConst:=LF_FACESIZE)> Public lfFaceName() As Byte

		''' <summary>
		''' Gives lfFaceName an array before the structure is copied to unmanaged memory; ShowFont
		''' calls it before anything else touches the structure.
		''' </summary>
		Public Sub Initialize()
			ReDim lfFaceName(LF_FACESIZE)
		End Sub
	End Structure
	
	''' <summary>
	''' Mirrors CHOOSEFONT; lpLogFont holds a raw address from GlobalLock, and iPointSize is in
	''' tenths of a point in both directions.
	''' </summary>
	Private Structure CHOOSEFONT
		Dim lStructSize As Integer
		Dim hwndOwner As Integer 'caller's window handle
		Dim hdc As Integer 'printer DC/IC or NULL
		Dim lpLogFont As Integer 'ptr. to a LOGFONT struct
		Dim iPointSize As Integer '10 * size in points of selected font
		Dim flags As Integer 'enum. type flags
		Dim rgbColors As Integer 'returned text color
		Dim lCustData As Integer 'data passed to hook fn.
		Dim lpfnHook As Integer 'ptr. to hook function
		Dim lpTemplateName As String 'custom template name
		Dim hInstance As Integer 'instance handle of.EXE that
		'contains cust. dlg. template
		Dim lpszStyle As String 'return the style field here
		Dim nFontType As Short 'same value reported to the EnumFonts
		'call back with the extra FONTTYPE_
		'bits added
		Dim MISSING_ALIGNMENT As Short
		Dim nSizeMin As Integer 'minimum pt size allowed &
		Dim nSizeMax As Integer 'max pt size allowed if
		'CF_LIMITSIZE is used
	End Structure
	
	''' <summary>
	''' Mirrors CHOOSECOLOR; lpCustColors must hold the address of unmanaged memory containing 16
	''' colour values, which ShowColor builds.
	''' </summary>
	Private Structure ChooseColor
		Dim lStructSize As Integer
		Dim hwndOwner As Integer 'caller's window handle
		Dim hInstance As Integer 'instance handle of.EXE that
		'contains cust. dlg. template
		Dim rgbResult As Integer 'returned text color
		Dim lpCustColors As Integer 'ptr to 16 custom colours
		Dim flags As Integer 'dialog box initialization flags
		Dim lCustData As Integer 'user defined data to pass to
		'hook procedure
		Dim lpfnHook As Integer 'pointer to a dialog box hook
		'procedure
		Dim lpTemplateName As String
	End Structure
	
	''' <summary>
	''' Mirrors PRINTDLG; the page and copy fields are Short, so ShowPrinter narrows the Integer
	''' properties when filling them.
	''' </summary>
	Private Structure PrintDlg
		Dim lStructSize As Integer
		Dim hwndOwner As Integer
		Dim hDevMode As Integer
		Dim hDevNames As Integer
		Dim hdc As Integer
		Dim flags As Integer
		Dim nFromPage As Short
		Dim nToPage As Short
		Dim nMinPage As Short
		Dim nMaxPage As Short
		Dim nCopies As Short
		Dim hInstance As Integer
		Dim lCustData As Integer
		Dim lpfnPrintHook As Integer
		Dim lpfnSetupHook As Integer
		Dim lpPrintTemplateName As String
		Dim lpSetupTemplateName As String
		Dim hPrintTemplate As Integer
		Dim hSetupTemplate As Integer
	End Structure
	
	''' <summary>
	''' Codes CommDlgExtendedError can report; the class stores the raw value in ExtendedError
	''' without comparing it to these.
	''' </summary>
	Private Const CDERR_DIALOGFAILURE As Short = &HFFFFs
	Private Const CDERR_FINDRESFAILURE As Short = 6
	Private Const CDERR_GENERALCODES As Short = &H0s
	Private Const CDERR_INITIALIZATION As Short = 2
	Private Const CDERR_LOADRESFAILURE As Short = 7
	Private Const CDERR_LOADSTRFAILURE As Short = 5
	Private Const CDERR_LOCKRESFAILURE As Short = 8
	Private Const CDERR_MEMALLOCFAILURE As Short = 9
	Private Const CDERR_MEMLOCKFAILURE As Short = 10
	Private Const CDERR_NOHINSTANCE As Short = 4
	Private Const CDERR_NOHOOK As Short = 11
	Private Const CDERR_NOTEMPLATE As Short = 3
	Private Const CDERR_REGISTERMSGFAIL As Short = 12
	Private Const CDERR_STRUCTSIZE As Short = 1
	Private Const FNERR_BUFFERTOOSMALL As Short = &H3003s
	Private Const FNERR_FILENAMECODES As Short = &H3000s
	Private Const FNERR_INVALIDFILENAME As Short = &H3002s
	Private Const FNERR_SUBCLASSFAILURE As Short = &H3001s
	Private Const GMEM_MOVEABLE As Short = &H2s
	Private Const GMEM_ZEROINIT As Short = &H40s
	''' <summary>
	''' GHND asks GlobalAlloc for movable, zero-filled memory, so the handle must be locked to
	''' obtain an address before writing.
	''' </summary>
	Private Const GHND As Short = GMEM_MOVEABLE Or GMEM_ZEROINIT
	Private Const LF_FACESIZE As Short = 32
	Private Const LF_FULLFACESIZE As Short = 64
	''' <summary>
	''' A weight at or above this is read back as bold, so 700 and 800 both set FontBold while 400
	''' clears it.
	''' </summary>
	Private Const FW_BOLD As Short = 700
	
	'***************************************************************
	'Win32 Declarations
	'***************************************************************
	Private Declare Function ChooseColor_Renamed Lib "comdlg32.dll"  Alias "ChooseColorA"(ByRef pChoosecolor As ChooseColor) As Integer
	''' <summary>
	''' A function spelled like its structure would clash in VB, so these declarations carry
	''' _Renamed; the A aliases select the ANSI entry points, which decides how String fields
	''' marshal.
	''' </summary>
	Private Declare Function CHOOSEFONT_Renamed Lib "comdlg32.dll"  Alias "ChooseFontA"(ByRef pChoosefont As CHOOSEFONT) As Integer
	Private Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
	Private Declare Function GetOpenFileName Lib "comdlg32.dll"  Alias "GetOpenFileNameA"(ByRef pOpenfilename As OpenFilename) As Integer
	Private Declare Function GetSaveFileName Lib "comdlg32.dll"  Alias "GetSaveFileNameA"(ByRef pOpenfilename As OpenFilename) As Integer
	Private Declare Function PrintDlg_Renamed Lib "comdlg32.dll"  Alias "PrintDlgA"(ByRef pPrintdlg As PrintDlg) As Integer
	''' <summary>
	''' Reports the error behind the last common-dialog call; the class reads it only after a dialog
	''' returns something other than 0 or 1, and after every WinHelp call.
	''' </summary>
	Private Declare Function CommDlgExtendedError Lib "comdlg32.dll" () As Integer
	Private Declare Function GlobalAlloc Lib "KERNEL32" (ByVal wFlags As Integer, ByVal dwBytes As Integer) As Integer
	Private Declare Function GlobalFree Lib "KERNEL32" (ByVal hMem As Integer) As Integer
	Private Declare Function GlobalLock Lib "KERNEL32" (ByVal hMem As Integer) As Integer
	Private Declare Function GlobalUnlock Lib "KERNEL32" (ByVal hMem As Integer) As Integer
	
	
	
	Private sFilter As String 'file filter
	Private sFileName As String 'selected file
	Private iAction As Short 'Dialog to show
	''' <summary>
	''' Passed to the file dialog as the initially selected filter entry.
	''' </summary>
	Private iFilterIndex As Short
	Private bCancelError As Boolean 'true to error when cancelled
	Private lColor As Integer 'selected color
	Private lCopies As Integer 'printer copys
	Private sDefaultExt As String 'extention if not specified
	Private sDialogTitle As String 'title for the dialog
	Private lFlags As Integer 'system flags
	Private bFontBold As Boolean 'font is bold
	Private bFontItalic As Boolean 'font is italic
	Private sFontName As String 'name of selected font
	Private lFontSize As Integer 'size of selected font
	Private bFontStrikethru As Boolean 'font is striked
	Private bFontUnderline As Boolean 'font is underlined
	Private lFromPage As Integer 'starting page
	Private lhdc As Integer 'device content for printing
	Private lHelpCommand As Integer 'action for help
	Private sHelpContext As String 'help context
	Private sHelpFile As String 'name of the help file
	Private sHelpKey As String
	Private sInitDir As String 'starting directory
	''' <summary>
	''' Page limits for the print dialog, sent in and copied back after OK, as is lMin.
	''' </summary>
	Private lMax As Integer
	''' <summary>
	''' Buffer length in characters for both file-dialog strings; the constructor sets 255, and zero
	''' or less also falls back to 255.
	''' </summary>
	Private lMaxFileSize As Integer
	Private lMin As Integer
	Private objObject As Object
	Private iPrinterDefault As Short
	Private lToPage As Integer 'ending page
	Private sFileTitle As String 'name of the file only
	Private lApiReturn As Integer 'return value from api call
	Private lExtendedError As Integer 'extended error from api
	
	'* * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	'Properties   * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	'* * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	Public Property Filter_Renamed() As String
		Get
			Filter_Renamed = sFilter
		End Get
		Set(ByVal Value As String)
			sFilter = Value
		End Set
	End Property
	
	Public Property FileName() As String
		Get
			FileName = sFileName
		End Get
		Set(ByVal Value As String)
			sFileName = Value
		End Set
	End Property
	
	''' <summary>
	''' Set by each Show method: 1 open, 2 save, 3 colour, 4 font, 5 printer, 6 help.
	''' </summary>
	Public ReadOnly Property Action() As Short
		Get
			Action = iAction
		End Get
	End Property
	
	Public Property FilterIndex() As Short
		Get
			FilterIndex = iFilterIndex
		End Get
		Set(ByVal Value As Short)
			iFilterIndex = Value
		End Set
	End Property
	
	''' <summary>
	''' When True, cancelling a colour, font, print or file dialog raises error 32755 to the caller;
	''' when False, cancel returns with the properties unchanged.
	''' </summary>
	Public Property CancelError() As Boolean
		Get
			CancelError = bCancelError
		End Get
		Set(ByVal Value As Boolean)
			bCancelError = Value
		End Set
	End Property
	
	''' <summary>
	''' The colour preselected in ShowColor and, after OK, the colour chosen.
	''' </summary>
	Public Property Color() As Integer
		Get
			Color = lColor
		End Get
		Set(ByVal Value As Integer)
			lColor = Value
		End Set
	End Property
	
	Public Property Copies() As Integer
		Get
			Copies = lCopies
		End Get
		Set(ByVal Value As Integer)
			lCopies = Value
		End Set
	End Property
	
	Public Property DefaultExt() As String
		Get
			DefaultExt = sDefaultExt
		End Get
		Set(ByVal Value As String)
			sDefaultExt = Value
		End Set
	End Property
	
	Public Property DialogTitle() As String
		Get
			DialogTitle = sDialogTitle
		End Get
		Set(ByVal Value As String)
			sDialogTitle = Value
		End Set
	End Property
	
	''' <summary>
	''' The same value goes unchanged into the flags of whichever dialog is shown next.
	''' </summary>
	Public Property flags() As Integer
		Get
			flags = lFlags
		End Get
		Set(ByVal Value As Integer)
			lFlags = Value
		End Set
	End Property
	
	Public Property FontBold() As Boolean
		Get
			FontBold = bFontBold
		End Get
		Set(ByVal Value As Boolean)
			bFontBold = Value
		End Set
	End Property
	
	Public Property FontItalic() As Boolean
		Get
			FontItalic = bFontItalic
		End Get
		Set(ByVal Value As Boolean)
			bFontItalic = Value
		End Set
	End Property
	
	Public Property FontName() As String
		Get
			FontName = sFontName
		End Get
		Set(ByVal Value As String)
			sFontName = Value
		End Set
	End Property
	
	''' <summary>
	''' Whole points; ShowFont multiplies by ten for the API and divides the returned value back.
	''' </summary>
	Public Property FontSize() As Integer
		Get
			FontSize = lFontSize
		End Get
		Set(ByVal Value As Integer)
			lFontSize = Value
		End Set
	End Property
	
	Public Property FontStrikethru() As Boolean
		Get
			FontStrikethru = bFontStrikethru
		End Get
		Set(ByVal Value As Boolean)
			bFontStrikethru = Value
		End Set
	End Property
	
	Public Property FontUnderline() As Boolean
		Get
			FontUnderline = bFontUnderline
		End Get
		Set(ByVal Value As Boolean)
			bFontUnderline = Value
		End Set
	End Property
	
	Public Property FromPage() As Integer
		Get
			FromPage = lFromPage
		End Get
		Set(ByVal Value As Integer)
			lFromPage = Value
		End Set
	End Property
	
	''' <summary>
	''' Used as the owner window handle for the colour and file dialogs and for WinHelp, but as the
	''' device context field in ShowPrinter.
	''' </summary>
	Public Property hdc() As Integer
		Get
			hdc = lhdc
		End Get
		Set(ByVal Value As Integer)
			lhdc = Value
		End Set
	End Property
	
	Public Property HelpCommand() As Integer
		Get
			HelpCommand = lHelpCommand
		End Get
		Set(ByVal Value As Integer)
			lHelpCommand = Value
		End Set
	End Property
	
	Public Property HelpContext() As String
		Get
			HelpContext = sHelpContext
		End Get
		Set(ByVal Value As String)
			sHelpContext = Value
		End Set
	End Property
	
	Public Property HelpFile() As String
		Get
			HelpFile = sHelpFile
		End Get
		Set(ByVal Value As String)
			sHelpFile = Value
		End Set
	End Property
	
	Public Property HelpKey() As String
		Get
			HelpKey = sHelpKey
		End Get
		Set(ByVal Value As String)
			sHelpKey = Value
		End Set
	End Property
	
	Public Property InitDir() As String
		Get
			InitDir = sInitDir
		End Get
		Set(ByVal Value As String)
			sInitDir = Value
		End Set
	End Property
	
	Public Property Max() As Integer
		Get
			Max = lMax
		End Get
		Set(ByVal Value As Integer)
			lMax = Value
		End Set
	End Property
	
	Public Property MaxFileSize() As Integer
		Get
			MaxFileSize = lMaxFileSize
		End Get
		Set(ByVal Value As Integer)
			lMaxFileSize = Value
		End Set
	End Property
	
	Public Property Min() As Integer
		Get
			Min = lMin
		End Get
		Set(ByVal Value As Integer)
			lMin = Value
		End Set
	End Property
	
	Public Property Object_Renamed() As Object
		Get
			Object_Renamed = objObject
		End Get
		Set(ByVal Value As Object)
			objObject = Value
		End Set
	End Property
	
	Public Property PrinterDefault() As Short
		Get
			PrinterDefault = iPrinterDefault
		End Get
		Set(ByVal Value As Short)
			iPrinterDefault = Value
		End Set
	End Property
	
	Public Property ToPage() As Integer
		Get
			ToPage = lToPage
		End Get
		Set(ByVal Value As Integer)
			lToPage = Value
		End Set
	End Property
	
	''' <summary>
	''' After OK in a file dialog this is the name without its directory; its current value also
	''' seeds the title buffer.
	''' </summary>
	Public Property FileTitle() As String
		Get
			FileTitle = sFileTitle
		End Get
		Set(ByVal Value As String)
			sFileTitle = Value
		End Set
	End Property
	
	''' <summary>
	''' For the dialogs, 1 means OK, 0 cancel and anything else an error; for ShowHelp it holds
	''' WinHelp's own result.
	''' </summary>
	Public ReadOnly Property APIReturn() As Integer
		Get
			APIReturn = lApiReturn
		End Get
	End Property
	
	''' <summary>
	''' Stays zero unless the last dialog returned neither 0 nor 1, or the last call was ShowHelp.
	''' </summary>
	Public ReadOnly Property ExtendedError() As Integer
		Get
			ExtendedError = lExtendedError
		End Get
	End Property
	
	'* * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	'Methods   * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	'* * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
	Public Sub ShowColor()
		' Errors other than the deliberate cancel raise jump to err_handler and are swallowed, so
		' failures show only through APIReturn and ExtendedError.
		On Error GoTo err_handler
		Dim CC As ChooseColor
		Dim alCustColors(15) As Integer
		Dim lpCustomColor As Integer
		Dim hMem As Integer
		Dim ihMemSize As Integer
		Dim i As Short
		
		' These are reset before anything can fail, so a failed allocation leaves APIReturn at 0,
		' which reads like a cancel but raises nothing even with CancelError set.
		iAction = 3
		lApiReturn = 0
		lExtendedError = 0
		
		CC.lStructSize = Len(CC)
		CC.hwndOwner = lhdc
		CC.rgbResult = lColor
		
		' All 16 custom slots start at &HFFFFFF on every call.
		For i = 0 To UBound(alCustColors)
			alCustColors(i) = &HFFFFFF
		Next i
		
		' An Integer has a Len of 4, so the block is 64 bytes for the 16 slots.
		ihMemSize = Len(alCustColors(0)) * 16
		
		hMem = GlobalAlloc(GHND, ihMemSize)
		
		If hMem = 0 Then
			Exit Sub
		End If
		
		' GHND memory is movable and must be locked to get an address the dialog can use.
		lpCustomColor = GlobalLock(hMem)
		
		If lpCustomColor = 0 Then
			GlobalFree(hMem)
			Exit Sub
		End If
		
		' Copies the 16 managed values into the locked block, whose address goes to the API as a
		' plain Integer.
		Marshal.Copy(alCustColors, 0, New IntPtr(lpCustomColor), alCustColors.Length)
		
		CC.lpCustColors = lpCustomColor
		
		CC.flags = lFlags
		lApiReturn = ChooseColor_Renamed(CC)
		' The block is released as soon as the call returns, before the result is examined, since
		' nothing is read from it afterwards.
		GlobalUnlock(hMem)
		GlobalFree(hMem)
		Select Case lApiReturn
			Case 0 'Cancel was selected;
				If bCancelError Then
					' The handler is switched off first so the cancel error reaches the caller
					' rather than jumping to err_handler, which would swallow it.
					On Error GoTo 0
					Err.Raise(32755, , "Cancel Pressed")
				End If
			Case 1 'OK was selected;
				lColor = CC.rgbResult
			Case Else 'Error
				lExtendedError = CommDlgExtendedError()
		End Select
		
		Exit Sub
err_handler: 
		Exit Sub
	End Sub
	
	''' <summary>
	''' Shows the font dialog seeded with the style flags and size; on OK all six font properties
	''' are replaced from the returned LOGFONT and point size.
	''' </summary>
	Public Sub ShowFont()
		Dim tCF As CHOOSEFONT
		Dim tLogFont As LOGFONT
		Dim lhMemLogFont As Integer
		Dim dwBytes As Integer
		Dim lpLogFont As Integer
		On Error GoTo err_handler
		tLogFont.Initialize()
		
		iAction = 4
		lApiReturn = 0
		lExtendedError = 0
		
		' Only the style fields are set, so height and the remaining LOGFONT fields stay zero.
		If bFontBold Then
			tLogFont.lfWeight = FW_BOLD
		End If
		
		If bFontItalic Then
			tLogFont.lfItalic = 1
		End If
		
		If bFontUnderline Then
			tLogFont.lfUnderline = 1
		End If
		
		If bFontStrikethru Then
			tLogFont.lfStrikeOut = 1
		End If
		
		tCF.lStructSize = Len(tCF)
		
		dwBytes = Len(tLogFont)
		
		' The LOGFONT has to sit in unmanaged memory because CHOOSEFONT holds only its address,
		' and the dialog writes the chosen font back there.
		lhMemLogFont = GlobalAlloc(GHND, dwBytes)
		
		If lhMemLogFont = 0 Then
			Exit Sub
		End If
		
		lpLogFont = GlobalLock(lhMemLogFont)
		
		If lpLogFont = 0 Then
			GlobalFree(lhMemLogFont)
			Exit Sub
		End If
		
		' False because the block was just zero-filled, so there is no earlier structure in it to
		' release.
		Marshal.StructureToPtr(tLogFont, New IntPtr(lpLogFont), False)
		
		tCF.lpLogFont = lpLogFont
		' For example, FontSize 12 becomes 120 tenths of a point.
		tCF.iPointSize = lFontSize * 10
		tCF.flags = lFlags
		
		lApiReturn = CHOOSEFONT_Renamed(tCF)
		
		Select Case lApiReturn
			Case 0 'Cancel was selected;
				If bCancelError Then
					' The raise below leaves the method before the shared cleanup at the end, so
					' the block is released here first.
					GlobalUnlock(lhMemLogFont)
					GlobalFree(lhMemLogFont)
					On Error GoTo 0
					Err.Raise(32755)
				End If
			Case 1 'OK was selected;
				' Reads the dialog's changes back from the same address that was passed in.
				tLogFont = CType(Marshal.PtrToStructure(New IntPtr(lpLogFont), GetType(LOGFONT)), LOGFONT)
				
				If tLogFont.lfWeight >= FW_BOLD Then
					bFontBold = True
				Else
					bFontBold = False
				End If
				
				' Only the exact value 1 counts as set for italic, underline and strikeout.
				If tLogFont.lfItalic = 1 Then
					bFontItalic = True
				Else
					bFontItalic = False
				End If
				
				If tLogFont.lfUnderline = 1 Then
					bFontUnderline = True
				Else
					bFontUnderline = False
				End If
				
				If tLogFont.lfStrikeOut = 1 Then
					bFontStrikethru = True
				Else
					bFontStrikethru = False
				End If
				' The face name ends at its first zero byte.
				FontName = sByteArrayToString(tLogFont.lfFaceName)
				' The division gives a Double that Option Strict Off narrows to Integer with
				' banker's rounding: 120 gives 12, 105 gives 10 and 115 gives 12.
				lFontSize = tCF.iPointSize / 10
			Case Else 'error
				lExtendedError = CommDlgExtendedError()
		End Select
		GlobalUnlock(lhMemLogFont)
		GlobalFree(lhMemLogFont)
		
		Exit Sub
err_handler: 
		Exit Sub
	End Sub
	
	''' <summary>
	''' Calls WinHelp with HelpFile and HelpCommand, passing a data value of 0 for every command.
	''' </summary>
	Public Sub ShowHelp()
		
		Dim iHelpCommand As Integer
		Dim lData As Integer
		On Error GoTo err_handler
		'set the return varible to 0
		iAction = 6
		lApiReturn = 0
		lExtendedError = 0
		
		iHelpCommand = lHelpCommand
		
		Select Case iHelpCommand
			Case 0
				lData = 0
			Case Else
				lData = 0
		End Select
		
		' APIReturn keeps WinHelp's result, and ExtendedError is read whichever value came back.
		lApiReturn = WinHelp(lhdc, sHelpFile, lHelpCommand, lData)
		
		Select Case lApiReturn
			Case 0
				lExtendedError = CommDlgExtendedError()
			Case Else
				lExtendedError = CommDlgExtendedError()
		End Select
		
		Exit Sub
err_handler: 
		Exit Sub
	End Sub
	
	''' <summary>
	''' Runs the shared file routine with action 1.
	''' </summary>
	Public Sub ShowOpen()
		ShowFileDialog(1)
	End Sub
	
	''' <summary>
	''' On OK the page range, page limits and copy count come back into their properties.
	''' </summary>
	Public Sub ShowPrinter()
		Dim DLL_PD As PrintDlg
		On Error GoTo err_handler
		
		iAction = 5
		lApiReturn = 0
		lExtendedError = 0
		
		DLL_PD.lStructSize = Len(DLL_PD)
		DLL_PD.hdc = lhdc
		DLL_PD.flags = lFlags
		' The Integer properties narrow to Short here; a value above 32767 raises an overflow that
		' err_handler swallows, so the dialog never appears and APIReturn stays 0.
		DLL_PD.nFromPage = lFromPage
		DLL_PD.nToPage = lToPage
		DLL_PD.nMinPage = lMin
		DLL_PD.nMaxPage = lMax
		DLL_PD.nCopies = lCopies
		lApiReturn = PrintDlg_Renamed(DLL_PD)
		' The device mode and device name blocks the dialog may allocate are freed straight away,
		' since nothing here reads them.
		If DLL_PD.hDevMode <> 0 Then GlobalFree(DLL_PD.hDevMode)
		If DLL_PD.hDevNames <> 0 Then GlobalFree(DLL_PD.hDevNames)
		Select Case lApiReturn
			Case 0 'Cancel was selected;
				If bCancelError Then
					On Error GoTo 0
					Err.Raise(32755)
				End If
			Case 1 'OK was selected;
				lFromPage = DLL_PD.nFromPage
				lToPage = DLL_PD.nToPage
				lMin = DLL_PD.nMinPage
				lMax = DLL_PD.nMaxPage
				lCopies = DLL_PD.nCopies
			Case Else 'Error
				lExtendedError = CommDlgExtendedError()
		End Select
		
		Exit Sub
err_handler: 
		Exit Sub
	End Sub
	
	''' <summary>
	''' Runs the shared file routine with action 2.
	''' </summary>
	Public Sub ShowSave()
		ShowFileDialog(2)
	End Sub
	
	''' <summary>
	''' Returns the text before the first Chr(0), or the whole string when there is none, so a.txt
	''' followed by Chr(0) and padding gives a.txt.
	''' </summary>
	Private Function sLeftOfNull(ByVal sIn As String) As Object
		Dim iPos As Integer
		sLeftOfNull = sIn
		iPos = InStr(sIn, Chr(0))
		If iPos > 0 Then
			sLeftOfNull = Left(sIn, iPos - 1)
		End If
	End Function
	
	''' <summary>
	''' Replaces each pipe with Chr(0) and appends one more, so Text|*.txt becomes Text, null,
	''' *.txt, null; an empty Filter yields a single Chr(0).
	''' </summary>
	Private Function sAPIFilter(ByRef sIn As Object) As Object
		Dim i As Integer
		Dim sFilter As String
		Dim sChar As String
		sFilter = ""
		For i = 1 To Len(sIn)
			sChar = Mid(sIn, i, 1)
			If sChar = "|" Then
				sFilter = sFilter & Chr(0)
			Else
				sFilter = sFilter & sChar
			End If
		Next i
		sFilter = sFilter & Chr(0)
		sAPIFilter = sFilter
	End Function
	
	''' <summary>
	''' Builds a string with one character per byte and stops at the first zero byte, so 65, 66, 0,
	''' 67 gives AB; an array with no zero byte is taken whole.
	''' </summary>
	Private Function sByteArrayToString(ByRef abBytes() As Byte) As String
		Dim iCount As Integer
		Dim iByte As Integer
		Dim sChar As String
		
		sChar = ""
		
		For iCount = LBound(abBytes) To UBound(abBytes)
			iByte = abBytes(iCount)
			If iByte = 0 Then
				sByteArrayToString = sChar
				Exit Function
			Else
				sChar = sChar & Chr(iByte)
			End If
		Next iCount
		
		sByteArrayToString = sChar
	End Function
	
	''' <summary>
	''' Any action other than 1 or 2 sets Action and returns without showing a dialog.
	''' </summary>
	Private Sub ShowFileDialog(ByVal iAction As Short)
		Dim OFN As OpenFilename
		Dim sFile As String
		Dim sTitle As String
		Dim lMaxFilename As Integer
		On Error GoTo err_handler
		' The parameter hides the field of the same name, so Me is needed to record Action.
		Me.iAction = iAction
		lApiReturn = 0
		lExtendedError = 0
		OFN.lStructSize = Len(OFN)
		OFN.hwndOwner = lhdc
		OFN.lpstrFilter = sAPIFilter(sFilter)
		OFN.iFilterIndex = iFilterIndex
		' With the constructor's default of 255 this builds a 254-character buffer plus the
		' terminating null, 255 in all; zero or a negative value falls back to the same 255.
		If lMaxFileSize > 0 Then
			lMaxFilename = lMaxFileSize
		Else
			lMaxFilename = 255
		End If
		sFile = sFileName
		' FileName is padded with spaces and cut to one less than the limit, so a longer name is
		' truncated and the null always lands in the last position.
		Do While Len(sFile) < lMaxFilename - 1
			sFile = sFile & " "
		Loop 
		sFile = Left(sFile, lMaxFilename - 1)
		sFile = sFile & vbNullChar
		OFN.lpstrFile = sFile
		' nMaxFile matches the length of the buffer built above.
		If lMaxFileSize > 0 Then
			OFN.nMaxFile = lMaxFileSize
		Else
			OFN.nMaxFile = lMaxFilename
		End If
		' The title buffer is built the same way and has the same length.
		sTitle = sFileTitle
		Do While Len(sTitle) < lMaxFilename - 1
			sTitle = sTitle & " "
		Loop 
		sTitle = Left(sTitle, lMaxFilename - 1)
		sTitle = sTitle & vbNullChar
		OFN.lpstrFileTitle = sTitle
		OFN.nMaxFileTitle = lMaxFilename
		OFN.lpstrInitialDir = sInitDir
		OFN.lpstrTitle = sDialogTitle
		OFN.flags = lFlags
		OFN.lpstrDefExt = sDefaultExt
		Select Case iAction
			Case 1
				' The API writes the chosen path into the lpstrFile buffer inside OFN, which is
				' why the structure is passed ByRef and read back below.
				lApiReturn = GetOpenFileName(OFN)
			Case 2
				lApiReturn = GetSaveFileName(OFN)
			Case Else
				Exit Sub
		End Select
		Select Case lApiReturn
			Case 0
				If bCancelError Then
					' The handler is still active here, so this jumps to err_handler, which raises
					' the error again with a fixed source and description.
					Err.Raise(32755)
				End If
			Case 1
				' Drops the null and the rest of the buffer from each returned string.
				sFileName = sLeftOfNull(OFN.lpstrFile)
				sFileTitle = sLeftOfNull(OFN.lpstrFileTitle)
			Case Else
				lExtendedError = CommDlgExtendedError()
		End Select
		Exit Sub
err_handler: 
		' Errors here are passed on to the caller rather than swallowed; only the cancel code
		' receives a new source and message.
		If Err.Number = 32755 Then
			Err.Raise(32755, "zcAsiCommonDialog", "User Canceled Dialog")
		Else
			Err.Raise(Err.Number, Err.Source, Err.Description)
		End If
		Exit Sub
	End Sub
	
	
	''' <summary>
	''' Called from the constructor so that MaxFileSize starts at 255.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		lMaxFileSize = 255
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
