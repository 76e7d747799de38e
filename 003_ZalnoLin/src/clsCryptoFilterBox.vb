Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the CryptoAPI base provider to encrypt and decrypt a string with an RC4 key derived from
''' the MD5 hash of Password. Callers set Password and InBuffer, call EncryptStr or Decrypt, then
''' read OutBuffer and Status. Each call acquires, uses and releases its own provider, hash and key
''' handles, so only the buffers, password, status and lngOsStat carry over between calls. Failures
''' surface as raised errors numbered from ASI_CRYPT_ERRORS.
''' </summary>
Friend Class clsCryptoFilterBox
    ''' <summary>
    ''' Raised only by EncryptStr, once, with 0, after a successful encryption; Decrypt never raises
    ''' it.
    ''' </summary>
    Public Event FileProgress(ByRef sngPercentage As Single)

    Const KEY_CONTAINER_NAME As String = "DSentry"
    ''' <summary>
    ''' Holds the platform id that EncryptStr reads through GetOSVersion on each call; the
    ''' constructor starts it at 0.
    ''' </summary>
    Public lngOsStat As Short

    Private Const OBJ_MODULE_NAME As String = "clsCryptoFilterBox: "

    Private mstrPassword As String
    Private mstrInBuffer As String
    Private mstrOutBuffer As String
    Private mstrSignature As String
    Private mlngStatus As Integer
    Private mintOSVersion As Integer
    Private Const ENCRYPT_PASSWORD As String = "<encryption-password>"

    Private Const GMEM_MOVEABLE As Short = 2
    Private Const GMEM_ZEROINIT As Short = 64
    Private Const GHND As Boolean = True

    Private Const MS_DEF_PROV As String = "Microsoft Base Cryptographic Provider v1.0"
    Private Const PROV_RSA_FULL As Short = 1
    Private Const CRYPT_NEWKEYSET As Short = 8
    ''' <summary>
    ''' As a VB Integer this hex literal is negative (-268435456), but the bit pattern passed to
    ''' CryptAcquireContext is the flag value. It asks for a context with no key container, which is
    ''' why EncryptStr and Decrypt pass an empty container name.
    ''' </summary>
    Private Const CRYPT_VERIFYCONTEXT As Integer = &HF0000000
    Private Const CRYPT_MACHINE_KEYSET As Short = 32
    Private Const PP_CONTAINER As Short = 6
    Const AT_KEYEXCHANGE As Short = 1
    Const AT_SIGNATURE As Short = 2

    Const SIMPLEBLOB As Short = &H1
    ''' <summary>
    ''' Class, type and sub-id are ORed into ALG_ID values: 24*2^10 is 24576 (&amp;H6000), so
    ''' CALG_RC4 = &amp;H6000 Or &amp;H800 Or 1 = &amp;H6801, and CALG_RC2 = &amp;H6000 Or &amp;H600
    ''' Or 2 = &amp;H6602.
    ''' </summary>
    Const ALG_CLASS_DATA_ENCRYPT As Short = 24 * 2 ^ 10
    ''' <summary>
    ''' 32*2^10 is 32768, one past the Short range, so this constant is Integer; CALG_MD5 works out
    ''' to &amp;H8000 Or 0 Or 3 = &amp;H8003.
    ''' </summary>
    Const ALG_CLASS_HASH As Integer = 32 * 2 ^ 10
    Const ALG_TYPE_ANY As Short = 0
    Const ALG_TYPE_BLOCK As Short = 3 * 2 ^ 9
    Const ALG_TYPE_STREAM As Short = 4 * 2 ^ 9
    Const ALG_SID_RC2 As Short = 2
    Const ALG_SID_RC4 As Short = 1
    Const ALG_SID_MD5 As Short = 3
    Const CALG_MD5 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5)
    Const CALG_RC2 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC2)
    Const CALG_RC4 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4)

    ''' <summary>
    ''' Declared as Integer, these HRESULTs are negative numbers. That matches the signed Integer
    ''' returned by GetLastError, so the equality tests in InitUser compare the same bit pattern.
    ''' </summary>
    Const NTE_NO_KEY As Integer = &H8009000D
    Const NTE_BAD_SIGNATURE As Integer = &H80090006

    ''' <summary>
    ''' Custom error numbers for Err.Raise. Members after the first count up by one, so
    ''' CryptCreateHash is 701, CryptDecrypt 707, CryptEncrypt 708 and CryptGenKey 712. The handlers
    ''' in EncryptStr, Decrypt and InitUser switch on these numbers to attach a source and a
    ''' message.
    ''' </summary>
    Private Enum ASI_CRYPT_ERRORS
        ASI_CRYPT_ERROR_CryptAcquireContext = 700
        ASI_CRYPT_ERROR_CryptCreateHash
        ASI_CRYPT_ERROR_CryptHashData
        ASI_CRYPT_ERROR_CryptSignHash
        ASI_CRYPT_ERROR_CryptGetUserKey
        ASI_CRYPT_ERROR_CryptVerifySignature
        ASI_CRYPT_ERROR_CryptDeriveKey
        ASI_CRYPT_ERROR_CryptDecrypt
        ASI_CRYPT_ERROR_CryptEncrypt
        ASI_CRYPT_ERROR_GetKeyContainer
        ASI_CRYPT_ERROR_GetUserName
        ASI_CRYPT_ERROR_InitUserFail
        ASI_CRYPT_ERROR_CryptGenKey
    End Enum

    ''' <summary>
    ''' Values stored in mlngStatus. EncryptStr and Decrypt set it to CFB_BUSY (0) on entry and to
    ''' CFB_READY (1) only after their handles are released, so a call that raises leaves it at 0.
    ''' </summary>
    Private Const CFB_BUSY As Short = 0
    Private Const CFB_READY As Short = 1
    Private Const CFB_VALID As Short = 2

    ''' <summary>
    ''' RC4 is a stream cipher, so the ciphertext is exactly as long as the plaintext. EncryptStr
    ''' relies on this when it sizes its buffer to the input length.
    ''' </summary>
    Private Const ENCRYPT_ALGORITHM As Integer = CALG_RC4
    Private Const ENCRYPT_BLOCK_SIZE As Short = 1

    Private Const CRYPT_EXPORTABLE As Short = &H1

    Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFO) As Integer
    Private Declare Function CryptAcquireContext Lib "advapi32.dll" Alias "CryptAcquireContextA" (ByRef phProv As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal pszContainer As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pszProvider As String, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptCreateHash Lib "advapi32.dll" (ByVal hProv As Integer, ByVal Algid As Integer, ByVal hKey As Integer, ByVal dwFlags As Integer, ByRef phHash As Integer) As Integer
    Private Declare Function CryptDeriveKey Lib "advapi32.dll" (ByVal hProv As Integer, ByVal Algid As Integer, ByVal hBaseData As Integer, ByVal dwFlags As Integer, ByRef phKey As Integer) As Integer
    Private Declare Function CryptDestroyHash Lib "advapi32.dll" (ByVal hHash As Integer) As Integer
    Private Declare Function CryptDestroyKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function CryptEncrypt Lib "advapi32.dll" (ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer, ByVal dwBufLen As Integer) As Integer
    Private Declare Function CryptDecrypt Lib "advapi32.dll" (ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer) As Integer
    Private Declare Function CryptExportKey Lib "advapi32.dll" (ByVal hKey As Integer, ByVal hExpKey As Integer, ByVal dwBlobType As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer) As Integer
    Private Declare Function CryptGenKey Lib "advapi32.dll" (ByVal hProv As Integer, ByVal Algid As Integer, ByVal dwFlags As Integer, ByRef phKey As Integer) As Integer
    Private Declare Function CryptGetProvParam Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwParam As Integer, ByRef pbData As Byte, ByRef pdwDataLen As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptGetUserKey Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwKeySpec As Integer, ByRef phUserKey As Integer) As Integer
    ''' <summary>
    ''' VBByRefStr hands over the string as an ANSI buffer, one byte per character. Len of the
    ''' password is therefore the number of bytes hashed.
    ''' </summary>
    Private Declare Function CryptHashData Lib "advapi32.dll" (ByVal hHash As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbData As String, ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptReleaseContext Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptSignHashA Lib "advapi32.dll" (ByVal hHash As Integer, ByVal dwKeySpec As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sDescription As String, ByVal dwFlags As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbSignature As String, ByRef pdwSigLen As Integer) As Integer
    Private Declare Function CryptVerifySignatureA Lib "advapi32.dll" (ByVal hHash As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbSignature As String, ByVal dwSigLen As Integer, ByVal hPubKey As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef sDescription As String, ByVal dwFlags As Integer) As Integer

    Private Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function GlobalAlloc Lib "kernel32" (ByVal wFlags As Integer, ByVal dwBytes As Integer) As Integer
    Private Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Sub CpyMemValAdrFromRefAdr Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As IntPtr, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef hpvSource As String, ByVal cbCopy As Integer)
    Private Declare Sub CpyMemRefAdrFromValAdr Lib "kernel32" Alias "RtlMoveMemory" (ByRef hpvDest As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hpvSource As String, ByVal cbCopy As Integer)

    ''' <summary>
    ''' Returns dwPlatformId as filled by GetVersionEx. If any step throws, it returns 0, sets
    ''' mintOSVersion to 1 and leaves through L0.
    ''' </summary>
    Public Function GetOSVersion() As Integer
        GetOSVersion = 0
        On Error GoTo L1

        Dim lngVersion As Integer
        Dim OS As OSVERSIONINFO
        OS = New OSVERSIONINFO
        ' 148 is the size of the ANSI OSVERSIONINFO layout: five 4-byte fields plus a
        ' 128-character version string, 5*4 + 128 = 148. GetVersionExA reads this field before it
        ' fills the structure.
        OS.dwOSVersionInfoSize = 148
        lngVersion = GetVersionEx(OS)
        GetOSVersion = OS.dwPlatformId
L0:
        Exit Function
L1:
        mintOSVersion = 1
        Resume L0
    End Function

    Public Property InBuffer() As String
        Get
            InBuffer = mstrInBuffer
        End Get
        Set(ByVal Value As String)
            mstrInBuffer = Value
        End Set
    End Property

    ''' <summary>
    ''' Written only by EncryptStr and Decrypt. Decrypt clears it on entry and EncryptStr does not,
    ''' so a failed Decrypt leaves it empty while a failed EncryptStr keeps the previous result.
    ''' </summary>
    Public ReadOnly Property OutBuffer() As String
        Get
            OutBuffer = mstrOutBuffer
        End Get
    End Property

    Public Property Signature() As String
        Get
            Signature = mstrSignature
        End Get
        Set(ByVal Value As String)
            mstrSignature = Value
        End Set
    End Property

    Public ReadOnly Property Status() As Integer
        Get
            Status = mlngStatus
        End Get
    End Property

    ''' <summary>
    ''' EncryptStr and Decrypt both hash this value to build the key. Decryption gives back the
    ''' plaintext only with the same Password that was used to encrypt.
    ''' </summary>
    Public Property Password() As String
        Get
            Password = mstrPassword
        End Get
        Set(ByVal strNewPass As String)
            mstrPassword = strNewPass
        End Set
    End Property

    ''' <summary>
    ''' Encrypts InBuffer with the password-derived RC4 key and leaves the ciphertext in OutBuffer;
    ''' the function's own return value stays the empty string. The steps run in dependency order:
    ''' the provider handle is needed to create the hash, the hashed password to derive the key, and
    ''' the key to encrypt.
    ''' </summary>
    Public Function EncryptStr() As String
        EncryptStr = ""
        On Error GoTo L0

        mlngStatus = 0

        Dim hProv As Integer
        Dim hHash As Integer
        Dim hKey As Integer
        Dim hXKey As Integer
        Dim lngReturn As Integer
        Dim lngLenData As Integer
        Dim lngLenBuf As Integer
        Dim sSignature As String

        Dim sKeyContainer As String
        sKeyContainer = vbNullChar
        Dim sProvider As String
        sProvider = vbNullChar

        sProvider = MS_DEF_PROV + vbNullChar
        ' An empty container name with CRYPT_VERIFYCONTEXT gives a temporary context that needs no
        ' stored user keys, because the key here comes only from the password.
        If CryptAcquireContext(hProv, sKeyContainer, sProvider, PROV_RSA_FULL, CRYPT_VERIFYCONTEXT) = 0 Then
            ' Raising here transfers control to L0. L0 releases whatever handles were already
            ' obtained and raises again with a source and message, so the Exit Function after this
            ' line is not reached.
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext)
            Exit Function
        End If

        If CryptCreateHash(hProv, CALG_MD5, 0, 0, hHash) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash)
            Exit Function
        End If

        If CryptHashData(hHash, mstrPassword, Len(mstrPassword), 0) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData)
            Exit Function
        End If

        ' Derives the RC4 session key from the MD5 digest with flags 0. The same password always
        ' yields the same key, which is what lets Decrypt undo the encryption.
        If CryptDeriveKey(hProv, ENCRYPT_ALGORITHM, hHash, 0, hKey) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey)
            Exit Function
        End If

        ' Once the key exists the hash is no longer needed. Zeroing hHash keeps the cleanup below
        ' and at L0 from destroying it a second time.
        lngReturn = CryptDestroyHash(hHash)
        hHash = 0

        ' Data length and buffer length are both the input length. RC4 adds nothing, so a
        ' 10-character input yields 10 bytes of ciphertext and the buffer has room.
        lngLenData = Len(mstrInBuffer)
        lngLenBuf = Len(mstrInBuffer)

        lngOsStat = GetOSVersion

        Dim bData As String
        ' LSet copies InBuffer into a string of exactly lngLenBuf characters, padding or
        ' truncating to that length. Here the two lengths are equal.
        bData = New String(Chr(0), lngLenBuf)
        bData = LSet(mstrInBuffer, Len(bData))

        ' Final is 1, so the whole buffer is treated as the last block. On return lngLenData holds
        ' the result length, which the next line uses to cut OutBuffer from bData.
        If CryptEncrypt(hKey, 0, 1, 0, bData, lngLenData, lngLenBuf) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptEncrypt)
        End If
        mstrOutBuffer = Mid(bData, 1, lngLenData)

        ' Releases the key and then the provider context. hHash was already set to 0, so its test
        ' below is skipped.
        If hKey Then
            lngReturn = CryptDestroyKey(hKey)
        End If

        If hXKey Then
            lngReturn = CryptDestroyKey(hXKey)
        End If

        If hHash Then
            lngReturn = CryptDestroyHash(hHash)
        End If

        If hProv Then
            lngReturn = CryptReleaseContext(hProv, 0)
        End If

        mlngStatus = CFB_READY

        RaiseEvent FileProgress(0)

        Exit Function
L0:
        ' On the failure path, any handles obtained before the error are released first, because
        ' the raise that follows leaves the method. Callers then see the error, and Status stays
        ' 0.
        If hKey Then lngReturn = CryptDestroyKey(hKey)
        If hHash Then lngReturn = CryptDestroyHash(hHash)
        If hProv Then lngReturn = CryptReleaseContext(hProv, 0)
        ' Known numbers are raised again with this method as source and a fixed message. Any other
        ' number keeps its own description.
        Select Case Err.Number
            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext, "EncryptStr Function", "CryptAcquireContext Error")
                Exit Function

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash, "EncryptStr Function", "CryptCreateHash Error")
                Exit Function

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData, "EncryptStr Function", "CryptHashData Error")
                Exit Function

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey, "EncryptStr Function", "CryptDeriveKey Error")
                Exit Function

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt, "Encrypt Function", "CryptDecrypt Error")
                Exit Function

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptEncrypt
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptEncrypt, "Encrypt Function", "CryptEncrypt Error")
                Exit Function

            Case Else
                Err.Raise(Err.Number, "Encrypt Function", Err.Description)
                Exit Function

        End Select
    End Function

    ''' <summary>
    ''' Reverses EncryptStr: it rebuilds the same RC4 key from the MD5 hash of Password and runs
    ''' CryptDecrypt over InBuffer, leaving the plaintext in OutBuffer. OutBuffer is cleared first,
    ''' so after a failure it is empty rather than holding an earlier result.
    ''' </summary>
    Public Sub Decrypt()
        On Error GoTo L1

        mlngStatus = 0
        mstrOutBuffer = ""

        Dim hProv As Integer
        Dim hHash As Integer
        Dim hKey As Integer
        Dim hXKey As Integer
        Dim lngReturn As Integer
        Dim lngLenData As Integer
        Dim lngLenBuf As Integer
        Dim sSignature As String

        Dim sKeyContainer As String
        sKeyContainer = vbNullChar

        Dim sProvider As String
        sProvider = vbNullChar
        sProvider = MS_DEF_PROV + vbNullChar

        If CryptAcquireContext(hProv, sKeyContainer, sProvider, PROV_RSA_FULL, CRYPT_VERIFYCONTEXT) = 0 Then
            ' Unlike in EncryptStr, these raises already carry a source and a message. The handler
            ' at L1 raises them again with the same values after releasing handles.
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext, "Decrypt Function", "CryptAcquireContext Error")
            Exit Sub
        End If

        If CryptCreateHash(hProv, CALG_MD5, 0, 0, hHash) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash, "Decrypt Function", "CryptCreateHash Error")
            Exit Sub
        End If

        If CryptHashData(hHash, mstrPassword, Len(mstrPassword), 0) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData, "Decrypt Function", "CryptHashData Error")
            Exit Sub
        End If

        If CryptDeriveKey(hProv, ENCRYPT_ALGORITHM, hHash, 0, hKey) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey, "Decrypt Function", "CryptDeriveKey Error")
            Exit Sub
        End If

        lngReturn = CryptDestroyHash(hHash)
        hHash = 0

        ' lngLength goes in as the ciphertext length and comes back as the plaintext length; for
        ' RC4 the two are equal, e.g. 10 bytes in, 10 bytes out.
        Dim lngLength As Integer
        lngLength = Len(mstrInBuffer)

        Dim bData As String
        bData = New String(Chr(0), lngLength)
        bData = LSet(mstrInBuffer, Len(bData))
        If CryptDecrypt(hKey, 0, 1, 0, bData, lngLength) = 0 Then
            Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt)
            Exit Sub
        End If

        mstrOutBuffer = Mid(bData, 1, lngLength)
' Cleanup for the success path: release the key, then the provider, then mark Status ready.
L0:
        If hKey Then
            lngReturn = CryptDestroyKey(hKey)
        End If

        If hXKey Then
            lngReturn = CryptDestroyKey(hXKey)
        End If

        If hHash Then
            lngReturn = CryptDestroyHash(hHash)
        End If

        If hProv Then
            lngReturn = CryptReleaseContext(hProv, 0)
        End If

        mlngStatus = CFB_READY

        Exit Sub
L1:
        ' These three releases are the failure-path cleanup. They run before each case raises
        ' again, because the raise leaves the method.
        If hKey Then lngReturn = CryptDestroyKey(hKey)
        If hHash Then lngReturn = CryptDestroyHash(hHash)
        If hProv Then lngReturn = CryptReleaseContext(hProv, 0)
        Select Case Err.Number
            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext, "Decrypt Function", "CryptAcquireContext Error")
                GoTo L0

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash, "Decrypt Function", "CryptCreateHash Error")
                GoTo L0

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData, "Decrypt Function", "CryptHashData Error")
                GoTo L0

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey, "Decrypt Function", "CryptDeriveKey Error")
                GoTo L0

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt, "Decrypt Functions", "CryptDecrypt Error")
                GoTo L0

            Case Else
                Err.Raise(Err.Number, "Decrypt Function", Err.Description)
                GoTo L0

        End Select
    End Sub

    ''' <summary>
    ''' Makes sure the current user has a key container in the base provider holding a signature key
    ''' pair and a key-exchange key pair, and creates the container or either missing pair as
    ''' needed. Returns True (-1 as an Integer) on success and 0 if generating the signature pair
    ''' fails; other failures are raised.
    ''' </summary>
    Private Function InitUser() As Integer
        Dim hProv As Integer
        Dim hKey As Integer
        Dim lngLen As Integer
        Dim bData(0 To 1000) As Byte
        Dim lngIndex As Integer
        Dim lngReturn As Integer

        Dim sData As String
        sData = ""

        On Error GoTo L0

        Dim sKeyContainer As String
        ' sKeyContainer for CryptAcquireContext must be of length zero
        sKeyContainer = vbNullChar
        Dim sProvider As String
        sProvider = MS_DEF_PROV + vbNullChar
        ' Flags 0 opens the existing default container. If that fails, CRYPT_NEWKEYSET creates it,
        ' and only in that case is the container name read back.
        If CryptAcquireContext(hProv, sKeyContainer, sProvider, PROV_RSA_FULL, 0) = 0 Then
            If CryptAcquireContext(hProv, sKeyContainer, sProvider, PROV_RSA_FULL, CRYPT_NEWKEYSET) = 0 Then
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_GetKeyContainer, "InitUser Function", "Error getting key container")
                Exit Function
            End If

            ' Buffer size in bytes: Len of one Byte is 1 and the array has 1001 elements (0 to
            ' 1000), so lngLen is 1001. The provider updates it to the actual name length.
            lngLen = Len(bData(0)) * (UBound(bData) + 1)
            If CryptGetProvParam(hProv, PP_CONTAINER, bData(0), lngLen, 0) = 0 Then
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_GetUserName)
                bData(0) = 0
            End If

            ' Copies bytes into sData up to the first zero byte. Setting lngIndex to UBound makes
            ' the following Next step past the end, which ends the loop. For the bytes of abc
            ' followed by a zero, sData becomes abc.
            For lngIndex = LBound(bData) To UBound(bData)
                If bData(lngIndex) Then
                    sData = sData & Chr(bData(lngIndex))
                Else
                    lngIndex = UBound(bData)
                End If
            Next
        End If

        ' A missing pair shows up in GetLastError as NTE_NO_KEY, and only then is a pair
        ' generated; any other failure is raised. The handle is destroyed right away, because
        ' generating the pair is what stores it in the container.
        If CryptGetUserKey(hProv, AT_SIGNATURE, hKey) = 0 Then
            If GetLastError = NTE_NO_KEY Then
                If CryptGenKey(hProv, AT_SIGNATURE, 0, hKey) = 0 Then
                    Exit Function
                End If
                lngReturn = CryptDestroyKey(hKey)
            Else
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGetUserKey)
                Exit Function
            End If
        End If

        ' Same check for the key-exchange pair, except that a failed CryptGenKey is raised instead
        ' of returning 0.
        If CryptGetUserKey(hProv, AT_KEYEXCHANGE, hKey) = 0 Then
            If GetLastError = NTE_NO_KEY Then
                If CryptGenKey(hProv, AT_KEYEXCHANGE, 0, hKey) = 0 Then
                    Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGenKey)
                    Exit Function
                End If
                lngReturn = CryptDestroyKey(hKey)
            Else
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGetUserKey)
                Exit Function
            End If
        End If

        lngReturn = CryptReleaseContext(hProv, 0)
        InitUser = True
        Exit Function
L0:
        ' Raises the error again with this method as source and a message chosen by number.
        ' GetKeyContainer has no case of its own, so it falls to Case Else and keeps the text it
        ' was raised with.
        Select Case Err.Number
            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptAcquireContext, "InitUser Function", "CryptAcquireContext Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptCreateHash, "InitUser Function", "CryptCreateHash Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptHashData, "InitUser Function", "CryptHashData Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDeriveKey, "InitUser Function", "CryptDeriveKey Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptDecrypt, "InitUser Function", "CryptDecrypt Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptEncrypt
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptEncrypt, "InitUser Function", "CryptEncrypt Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_GetUserName
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_GetUserName, "InitUser Function", "GetUserName Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGetUserKey
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGetUserKey, "InitUser Function", "GetUserKey Error")

            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGenKey
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_CryptGenKey, "InitUser Function", "CryptGenKey Error")

            Case Else
                Err.Raise(Err.Number, "InitUser Function", Err.Description)

        End Select
        Resume
    End Function

    ''' <summary>
    ''' Run by the constructor to set lngOsStat to 0. Any error here would be raised again with
    ''' OBJ_MODULE_NAME as the start of its source.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        On Error GoTo L1
        lngOsStat = 0
L0:
        On Error Resume Next
        Exit Sub
L1:
        Select Case Err.Number
            Case ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_InitUserFail
                Err.Raise(ASI_CRYPT_ERRORS.ASI_CRYPT_ERROR_InitUserFail, OBJ_MODULE_NAME & " Class_Initialize", "User Initialization Failure")

            Case Else
                Err.Raise(Err.Number, OBJ_MODULE_NAME & " Class_Initialize", Err.Description)
        End Select
        Resume L0
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
