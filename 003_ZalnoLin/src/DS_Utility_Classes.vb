' Encrypts and decrypts whole files or strings, plus a set of file helpers. cGalriRixEncrypt reads
' a file into one string through cFileUtil.GetFile, passes it to a clsCryptoFilterBox as InBuffer
' along with a password, and runs it. It then writes OutBuffer back with SaveTextToFile, either
' over the source or to a separate destination. cFileUtil supplies the existence checks, deletion,
' whole-file reads and writes, a block copy and text appends, and its SaveRSToCSV builds a
' cGalriRixEncrypt to encrypt a recordset dump. Failures surface as raised errors 555 to 558 or as
' the underlying error re-raised with a module source.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("cGalriRixEncrypt_NET.cGalriRixEncrypt")>
Public Class cGalriRixEncrypt

    Private Const OBJ_MODULE_NAME As String = "cGalriRixEncrypt: "
    Private Const ENCRYPT_PASSWORD As String = "ENCRYPTION_PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' Declared WithEvents so the filter box's FileProgress events reach the handler further down.
    ''' </summary>
    Private WithEvents mclsEncrypt As clsCryptoFilterBox
    Private mclsFileUt As cFileUtil
    ''' <summary>
    ''' Starts as the built-in key; setting Password replaces it for every later call that passes an
    ''' empty key.
    ''' </summary>
    Private mstrPassword As String = ENCRYPT_PASSWORD

    ''' <summary>
    ''' Forwarded unchanged from the filter box, so callers see the same percentage values it
    ''' reports.
    ''' </summary>
    Public Event FileProgress(ByRef sngPercentage As Single)

    Private Sub Class_Initialize_Renamed()
        mclsEncrypt = New clsCryptoFilterBox
    End Sub

    ''' <summary>
    ''' Both helpers are created here because every public method uses them without checking for
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mclsFileUt = New cFileUtil

        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mclsEncrypt = Nothing
        mclsFileUt = Nothing
    End Sub

    ''' <summary>
    ''' Decrypts a whole file and returns the path written, or raises 555 to 558. With an empty
    ''' destination the result replaces the source: DecryptFile("C:\in\a.dat") deletes a.dat, writes
    ''' the plain text under the same name and returns "C:\in\a.dat".
    ''' </summary>
    Public Function DecryptFile(ByVal astrSourceFileName As String,
                    Optional ByRef astrDestinationFileName As String = "",
                    Optional ByRef astrKey As String = "",
                    Optional ByRef ablnOverwriteDestFile As Boolean = True,
                    Optional ByRef ablnDeleteSourceFile As Boolean = False) As String

        Dim strSaveName As String
        Dim strEncBuff As String
        Dim strOutBuff As String
        Dim strDecryptFileName As String

        On Error GoTo ErrorHandlingEncryptFile

        ' The directory is taken as everything up to and including the last backslash. A missing
        ' directory raises 558 and a missing file raises 555, and both go to the handler below.
        DecryptFile = ""

        'check that it exists
        If mclsFileUt.DirExists(Left$(astrSourceFileName, InStrRev(astrSourceFileName, "\"))) = False Then
            Err.Raise(558)
            Exit Function
        Else
            If Not mclsFileUt.FileExists(astrSourceFileName) Then
                 Err.Raise(555)
            End If
        End If

        ' An existing destination is deleted when overwriting is allowed, otherwise 556 is raised.
        ' The delete matters because SaveTextToFile opens in Binary mode, which does not cut off
        ' an older, longer file.
        If Not astrDestinationFileName = vbNullString Then
            If mclsFileUt.FileExists(astrDestinationFileName) Then
                If ablnOverwriteDestFile Then
                    mclsFileUt.KillFile(astrDestinationFileName)
                Else
                    Err.Raise(556)
                End If
            End If
        End If

        ' The whole file is read into memory before any output is written, which is what allows
        ' the in-place rewrite below.
        strEncBuff = mclsFileUt.GetFile(astrSourceFileName)
        With mclsEncrypt
            .InBuffer = strEncBuff
            ' An empty key falls back to the Password set on this object, else the built-in key.
            ' Callers that pass no key on either side therefore share it.
            If Len(astrKey) = 0 Then
                .Password = mstrPassword
            Else
                .Password = astrKey
            End If
            .Decrypt()
        End With

        strOutBuff = mclsEncrypt.OutBuffer
        'if we are to overwrite the source file then use the source name
        'otherwise, use the destination name ...

        If astrDestinationFileName = vbNullString Then
            ' The source is deleted before the rewrite for the same non-truncating reason. From
            ' this point its content exists only in strOutBuff.
            mclsFileUt.KillFile(astrSourceFileName)
            strDecryptFileName = mclsFileUt.SaveTextToFile(astrSourceFileName, strOutBuff)
            strSaveName = astrSourceFileName
        Else
            strDecryptFileName = mclsFileUt.SaveTextToFile(astrDestinationFileName, strOutBuff)
            strSaveName = astrDestinationFileName
        End If


        'Added to prevent loss in transit of encrypted pricelist
        If Not CBool(strDecryptFileName) Then
            ' SaveTextToFile's Boolean is stored in a String as "True" or "False", and CBool turns
            ' it back. A False result becomes error 557.
            Err.Raise(557)
        Else
            DecryptFile = strSaveName
            ' The source is removed only when a separate destination was written, because an
            ' in-place run has already replaced it.
            If ablnDeleteSourceFile And Not astrDestinationFileName = vbNullString Then
                mclsFileUt.KillFile(astrSourceFileName)
            End If
        End If


ErrorHandlingEncryptFileExit:
        On Error GoTo 0

        Exit Function

ErrorHandlingEncryptFile:
        ' Each known code is re-raised with this class as source and a fixed message, and any
        ' other error keeps its number and description. An error raised inside the handler goes
        ' straight to the caller.
        Select Case Err.Number
            Case 555
                Err.Raise(555, "cGalriRixEncrypt:  EncryptFile", "File does not exist")
            Case 556
                Err.Raise(556, "cGalriRixEncrypt:  EncryptFile", "File already exists")
            Case 557
                Err.Raise(557, "cGalriRixEncrypt:  EncryptFile", "File could not be created")
            Case 558
                Err.Raise(558, "cGalriRixEncrypt:  EncryptFile", "Directory does not exist")
            Case Else
                Err.Raise(Err.Number, "cGalriRixEncrypt:  EncryptFile", Err.Description)
        End Select
        Resume ErrorHandlingEncryptFileExit

    End Function

    ''' <summary>
    ''' Follows the same steps as DecryptFile but calls EncryptStr, with the same key fallback,
    ''' in-place versus destination rule, source deletion and error codes.
    ''' </summary>
    Function EncryptFile(ByVal astrSourceFileName As String,
                    Optional ByRef astrDestinationFileName As String = "",
                    Optional ByRef astrKey As String = "",
                    Optional ByRef ablnOverwriteDestFile As Boolean = True,
                    Optional ByRef ablnDeleteSourceFile As Boolean = False) As String

        Dim strSaveName As String
        Dim strEncBuff As String
        Dim strOutBuff As String
        Dim strEncryptFileName As String

        On Error GoTo ErrorHandlingEncryptFile

        EncryptFile = ""

        'check that it exists
        If mclsFileUt.DirExists(Left$(astrSourceFileName, InStrRev(astrSourceFileName, "\"))) = False Then
            Err.Raise(558)
            Exit Function
        Else
            If Not mclsFileUt.FileExists(astrSourceFileName) Then
                Err.Raise(555)
            End If
        End If

        If Not astrDestinationFileName = vbNullString Then
            If mclsFileUt.FileExists(astrDestinationFileName) Then
                If ablnOverwriteDestFile Then
                    mclsFileUt.KillFile(astrDestinationFileName)
                Else
                    Err.Raise(556)
                End If
            End If
        End If

        strEncBuff = mclsFileUt.GetFile(astrSourceFileName)
        With mclsEncrypt
            .InBuffer = strEncBuff
            If Len(astrKey) = 0 Then
                .Password = mstrPassword
            Else
                .Password = astrKey
            End If
            .EncryptStr()
        End With

        strOutBuff = mclsEncrypt.OutBuffer
        'if we are to overwrite the source file then use the source name
        'otherwise, use the destination name ...

        If astrDestinationFileName = vbNullString Then
            mclsFileUt.KillFile(astrSourceFileName)
            strEncryptFileName = mclsFileUt.SaveTextToFile(astrSourceFileName, strOutBuff)
            strSaveName = astrSourceFileName
        Else
            strEncryptFileName = mclsFileUt.SaveTextToFile(astrDestinationFileName, strOutBuff)
            strSaveName = astrDestinationFileName
        End If


        'Added to prevent loss in transit of encrypted pricelist
        If Not CBool(strEncryptFileName) Then
            Err.Raise(557)
        Else
            EncryptFile = strSaveName
            If ablnDeleteSourceFile And Not astrDestinationFileName = vbNullString Then
                mclsFileUt.KillFile(astrSourceFileName)
            End If
        End If


ErrorHandlingEncryptFileExit:
        On Error GoTo 0

        Exit Function

ErrorHandlingEncryptFile:
        Select Case Err.Number
            Case 555
                Err.Raise(555, "cGalriRixEncrypt:  EncryptFile", "File does not exist")
            Case 556
                Err.Raise(556, "cGalriRixEncrypt:  EncryptFile", "File already exists")
            Case 557
                Err.Raise(557, "cGalriRixEncrypt:  EncryptFile", "File could not be created")
            Case 558
                Err.Raise(558, "cGalriRixEncrypt:  EncryptFile", "Directory does not exist")
            Case Else
                Err.Raise(Err.Number, "cGalriRixEncrypt:  EncryptFile", Err.Description)
        End Select
        Resume ErrorHandlingEncryptFileExit

    End Function

    ''' <summary>
    ''' Encrypts in memory with no file access and returns OutBuffer. An empty key falls back to the
    ''' stored password, as in the file methods.
    ''' </summary>
    Public Function EncryptString(ByVal astrEncStr As String,
                    Optional ByRef astrKey As String = "") As String

        Dim strEncryptString As String

        On Error GoTo ErrorHandlingEncryptFile

        With mclsEncrypt
            .InBuffer = astrEncStr
            If Len(astrKey) = 0 Then
                .Password = mstrPassword
            Else
                .Password = astrKey
            End If
            .EncryptStr()
        End With

        strEncryptString = mclsEncrypt.OutBuffer

ErrorHandlingEncryptFileExit:
        On Error GoTo 0

        EncryptString = strEncryptString
        Exit Function

ErrorHandlingEncryptFile:
        ' File codes are unlikely here, so in practice most errors arrive through Case Else with
        ' their original number.
        Select Case Err.Number
            Case 556
                Err.Raise(556, "cGalriRixEncrypt:  EncryptString", "File already exists")
            Case 557
                Err.Raise(557, "cGalriRixEncrypt:  EncryptString", "File could not be created")
            Case 555
                Err.Raise(555, "cGalriRixEncrypt:  EncryptString", "File does not exist")
            Case 558
                Err.Raise(558, "cGalriRixEncrypt:  EncryptString", "Directory does not exist")
            Case Else
                Err.Raise(Err.Number, "cGalriRixEncrypt:  EncryptString", Err.Description)
        End Select
        Resume ErrorHandlingEncryptFileExit

    End Function

    ''' <summary>
    ''' Relays the filter box's progress to this object's own FileProgress subscribers.
    ''' </summary>
    Private Sub mclsEncrypt_FileProgress(ByRef sngPercentage As Single) Handles mclsEncrypt.FileProgress
        RaiseEvent FileProgress(sngPercentage)
    End Sub

    ''' <summary>
    ''' Write-only, and it affects every later call that passes an empty key, including
    ''' EncryptString.
    ''' </summary>
    Public WriteOnly Property Password As String
        Set(ByVal Value As String)
            mstrPassword = Value
        End Set
    End Property

End Class

<System.Runtime.InteropServices.ProgId("cFileUtil_NET.cFileUtil")>
Public Class cFileUtil

    Private Const OBJ_MODULE_NAME As String = "cFileUtil:  "

    ''' <summary>
    ''' Copies in 4096-character blocks, then a partial last block. For a 10000-byte file that is 2
    ''' full blocks (8192) plus a read trimmed to 1808 characters. Returns True, or closes the open
    ''' handles and re-raises.
    ''' </summary>
    Friend Function CopyFile(ByRef astrSource As String, ByRef astrDestination As String) As Boolean

        Dim lngSource, lngDest As Short
        Dim lngCount As Integer
        Dim strBuff As New VB6.FixedLengthString(4096)
        Dim strLastBlock As String

        On Error GoTo ErrorHandlingCopyFile

        lngSource = FreeFile()
        FileOpen(lngSource, astrSource, OpenMode.Binary, OpenAccess.Read)
        ' FreeFile is called only after the source is open, so the two handles differ.
        lngDest = FreeFile()
        FileOpen(lngDest, astrDestination, OpenMode.Binary)

        For lngCount = 1 To (LOF(lngSource) \ 4096)
            FileGet(lngSource, strBuff.Value)
            FilePut(lngDest, strBuff.Value)
        Next

        lngCount = LOF(lngSource) Mod 4096
        If lngCount > 0 Then
            FileGet(lngSource, strBuff.Value)
            strLastBlock = Left(strBuff.Value, lngCount)
            FilePut(lngDest, strLastBlock)
        End If

        FileClose(lngSource)
        FileClose(lngDest)

        CopyFile = True

ErrorHandlingCopyFileExit:
        On Error GoTo 0

        Exit Function

ErrorHandlingCopyFile:
        ' A handle is non-zero only if FreeFile ran, so only files that were actually reached get
        ' closed.
        If lngSource <> 0 Then FileClose(lngSource)
        If lngDest <> 0 Then FileClose(lngDest)
        Err.Raise(Err.Number,, Err.Description)

        Resume ErrorHandlingCopyFileExit

    End Function

    ''' <summary>
    ''' Dumps a recordset as comma-separated text, optionally encrypted, and returns whether the
    ''' text write succeeded.
    ''' </summary>
    Public Function SaveRSToCSV(ByVal arsRecordSet As ADODB.Recordset,
                         ByVal astrFile As String,
                         Optional ByVal ablnEncrypt As Boolean = False,
                         Optional ByVal astrEncKey As String = "") As Boolean

        Dim objEncrypt As cGalriRixEncrypt
        Dim strBuffer As String
        Dim strTempFile As String
        Dim blnWriteOK As Boolean

        On Error GoTo ErrorHandlingSaveRSToCSV

        blnWriteOK = False

        ' The -1 takes all rows from the current position, "," separates columns and nulls become
        ' empty strings.
        strBuffer = arsRecordSet.GetString(ADODB.StringFormatEnum.adClipString, -1, ",", "", "")
        ' An old file is removed first because AppendToTextFile would otherwise add to it.
        If FileExists(astrFile) Then KillFile(astrFile)

        If ablnEncrypt Then
            ' Plain text goes to a side file first, for example "C:\out\p.csv_TEMP". EncryptFile
            ' then writes astrFile with overwrite on while keeping the side file, which is deleted
            ' afterwards.
            strTempFile = astrFile & "_TEMP"
            If FileExists(strTempFile) Then KillFile(strTempFile)
            blnWriteOK = AppendToTextFile(strTempFile, strBuffer)

            objEncrypt = New cGalriRixEncrypt

            If ablnEncrypt Then
                Call objEncrypt.EncryptFile(strTempFile, astrFile, astrEncKey, True, False)
            End If

            objEncrypt = Nothing
            If FileExists(strTempFile) Then KillFile(strTempFile)
        Else
            blnWriteOK = AppendToTextFile(astrFile, strBuffer)
        End If

SortRecordSetAndSaveExit:
        On Error GoTo 0

        ' Reflects only the plain-text write; an encryption failure arrives as a raised error
        ' instead.
        SaveRSToCSV = blnWriteOK
        Exit Function

ErrorHandlingSaveRSToCSV:
        Err.Raise(Err.Number, "cFileUtil:   SaveRSToCSV", Err.Description)

        Resume SortRecordSetAndSaveExit

    End Function

    ''' <summary>
    ''' Reads the entire file in Binary mode as one string of LOF characters, so an empty file gives
    ''' an empty string.
    ''' </summary>
    Public Function GetFile(ByRef astrFileName As String) As String

        Dim lngFileNo As Short
        Dim strFLBuff As String

        On Error GoTo ErrorHandlingGetFile

        lngFileNo = FreeFile()

        FileOpen(lngFileNo, astrFileName, OpenMode.Binary, OpenAccess.Read)
        strFLBuff = InputString(lngFileNo, LOF(lngFileNo))
        FileClose(lngFileNo)

GetFileExit:
        On Error GoTo 0

        GetFile = strFLBuff

        Exit Function

ErrorHandlingGetFile:
        If lngFileNo <> 0 Then FileClose(lngFileNo)
        Err.Raise(Err.Number, "cFileUtil:   GetFile", Err.Description)

        Resume GetFileExit

    End Function


    ''' <summary>
    ''' Append mode creates a missing file. PrintLine adds a line terminator after the text, so each
    ''' call ends with a new line.
    ''' </summary>
    Public Function AppendToTextFile(ByVal astrFileName As String,
                            ByVal astrText As String) As Boolean

        Dim lngFileNo As Short
        Dim blnReturnStat As Boolean

        On Error GoTo ErrorHandlingAppendToText

        lngFileNo = FreeFile()
        FileOpen(lngFileNo, astrFileName, OpenMode.Append)
        PrintLine(lngFileNo, astrText)
        FileClose(lngFileNo)

        blnReturnStat = True

AppendToTextExit:
        On Error GoTo 0
        AppendToTextFile = blnReturnStat

        Exit Function

ErrorHandlingAppendToText:
        If lngFileNo <> 0 Then FileClose(lngFileNo)
        Err.Raise(Err.Number,
                  "AppendToText",
                  Err.Description)

        Resume AppendToTextExit

    End Function

    ''' <summary>
    ''' Because of Resume Next, a missing file or a failed delete is ignored, and the function
    ''' returns True either way.
    ''' </summary>
    Public Function KillFile(ByRef astrFileName As String) As Boolean

        On Error Resume Next

        Kill(astrFileName)

        On Error GoTo ErrorHandlingKillFile
        KillFile = True
KillFileExit:
        On Error GoTo 0

        Exit Function

ErrorHandlingKillFile:
        Err.Raise(Err.Number,
                  Err.Description)
        Resume KillFileExit
    End Function
    ''' <summary>
    ''' Writes from the first byte in Binary mode without truncating, which is why the callers
    ''' delete the target beforehand.
    ''' </summary>
    Public Function SaveTextToFile(ByRef astrFileName As String, ByRef strBuff As String) As Boolean

        Dim lngFileNo As Short

        On Error GoTo ErrorHandlingSaveTextToFile

        lngFileNo = FreeFile()

        FileOpen(lngFileNo, astrFileName, OpenMode.Binary)
        FilePut(lngFileNo, strBuff)
        FileClose(lngFileNo)

        SaveTextToFile = True

SaveTextToFileExit:
        On Error GoTo 0

        Exit Function

ErrorHandlingSaveTextToFile:
        If lngFileNo <> 0 Then FileClose(lngFileNo)
        Err.Raise(Err.Number, "cFileUtil:   SaveTextToFile", Err.Description)

        SaveTextToFile = False
        Resume SaveTextToFileExit

    End Function
    ''' <summary>
    ''' Dir with "\." and the Directory attribute returns a non-empty name when the folder exists.
    ''' Any error raised during the lookup counts as not existing.
    ''' </summary>
    Public Function DirExists(ByVal argDirName As String) As Boolean

        On Error Resume Next
        Dim intDirLength As Short
        Dim tmpvalstring As Object
        DirExists = False
        tmpvalstring = Dir(argDirName & "\.", FileAttribute.Directory)

        intDirLength = Len(tmpvalstring)
        If (intDirLength > 0) And (Err.Number = 0) Then
            DirExists = True
        Else
            DirExists = False
        End If


        Exit Function
    End Function
    ''' <summary>
    ''' True only when Dir finds a matching name and raised no error. Resume Next keeps a bad path
    ''' from propagating.
    ''' </summary>
    Public Function FileExists(ByVal argFileName As String) As Boolean

        Dim intFileNameLength As Short
        On Error Resume Next

        intFileNameLength = Len(Dir(argFileName, FileAttribute.Normal))
        FileExists = (Err.Number = 0) And (intFileNameLength > 0)

    End Function


End Class
