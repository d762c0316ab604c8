Option Strict Off
Option Explicit On
 
Friend Class CryptoX
  Private Declare Function CryptAcquireContext _
    Lib "advapi32.dll" Alias "CryptAcquireContextA" _
    (ByRef phProv As Integer, _
    ByVal pszContainer As String, _
    ByVal pszProvider As String, _
    ByVal dwProvType As Integer, _
    ByVal dwFlags As Integer) As Integer

  Private Declare Function CryptCreateHash _
  Lib "advapi32.dll" _
  (ByVal hProv As Integer, _
   ByVal algID As Integer, _
   ByVal hKey As Integer, _
   ByVal dwFlags As Integer, _
   ByRef phHash As Integer) As Integer


  Private Declare Function CryptDeriveKey _
  Lib "advapi32.dll" _
  (ByVal hProv As Integer, _
   ByVal algID As Integer, _
   ByVal hBaseData As Integer, _
   ByVal dwFlags As Integer, _
   ByRef phKey As Integer) As Integer

  Private Declare Function CryptDestroyHash _
     Lib "advapi32.dll" _
     (ByVal hHash As Integer) As Integer

  Private Declare Function CryptDestroyKey _
    Lib "advapi32.dll" _
    (ByVal hKey As Integer) As Integer

  Private Declare Function CryptEncrypt _
  Lib "advapi32.dll" _
  (ByVal hKey As Integer, _
  ByVal hHash As Integer, _
  ByVal Final As Integer, _
  ByVal dwFlags As Integer, _
  ByVal pbData As String, _
  ByRef pdwDataLen As Integer, _
  ByVal dwBufLen As Integer) As Integer

  Private Declare Function CryptDecrypt _
  Lib "advapi32.dll" _
  (ByVal hKey As Integer, _
  ByVal hHash As Integer, _
  ByVal Final As Integer, _
  ByVal dwFlags As Integer, _
  ByVal pbData As String, _
  ByRef pdwDataLen As Integer) As Integer

  Private Declare Function CryptHashData _
   Lib "advapi32.dll" _
  (ByVal hHash As Integer, _
  ByVal pbData As String, _
  ByVal dwDataLen As Integer, _
  ByVal dwFlags As Integer) As Integer

  Private Declare Function CryptReleaseContext _
   Lib "advapi32.dll" _
  (ByVal hProv As Integer, _
  ByVal dwFlags As Integer) As Integer

  ''' <summary>
  ''' Values 32771 for CALG_MD5, 26114 for CALG_RC2 and 26625 for CALG_RC4 come from OR-ing the
  ''' class, type and SID parts below, for example 32768 Or 0 Or 3 = 32771.
  ''' </summary>
  Private Const PROV_RSA_FULL = 1
  Private Const CRYPTO_PROVIDER = _
     "Microsoft Base Cryptographic Provider v1.0"
  Private Const ALG_CLASS_HASH = 32768
  Private Const ALG_TYPE_ANY = 0
  Private Const ALG_SID_MD5 = 3
  Private Const CALG_MD5 = ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5
  Private Const ALG_CLASS_DATA_ENCRYPT = 24576
  Private Const ALG_TYPE_BLOCK = 1536
  Private Const ALG_TYPE_STREAM = 2048
  Private Const ALG_SID_RC2 = 2
  Private Const ALG_SID_RC4 = 1
  Private Const CALG_RC2 = _
     ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC2
  Private Const CALG_RC4 = _
     ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4

  ''' <summary>
  ''' The verify-context flag asks for a provider handle without a stored key container, which is
  ''' enough here because every key is derived on the fly from the keyword.
  ''' </summary>
  Private Const CRYPT_VERIFYCONTEXT = &HF0000000
  Private Const CRYPT_NO_SALT = &H10

  ''' <summary>
  ''' Provider handle set once in the constructor and shared by every hash and key that
  ''' EncryptDecrypt creates; it stays 0 if acquiring the context fails.
  ''' </summary>
  Private m_lProvider As Integer
    ''' <summary>
    ''' Errors are reported only through this text, never raised; Encrypt and Decrypt clear it on
    ''' entry, so a caller checks it after each call.
    ''' </summary>
    Dim mErrorMsg As String
    Dim mKeyword As String
    Dim mEncrypted As String
    Dim mAsHex As Boolean
    Dim mMethod As EncryptionMethod
    ''' <summary>
    ''' StreamEncryption takes the value 2; any other value makes Encrypt and Decrypt refuse to run.
    ''' </summary>
    Enum EncryptionMethod
        BlockEncryption = 1
        StreamEncryption
    End Enum

    ''' <summary>
    ''' These codes are written into the start of mErrorMsg as numbers, e.g. vbObjectError + 1064
    ''' gives "-2147220440: Crypto.Encrypt - Invalid encryption type specified".
    ''' </summary>
    Enum CryptoErrors
        ErrorAquiringContext = vbObjectError + 1056
        ErrorCreatingHash = vbObjectError + 1057
        ErrorCreatingHashData = vbObjectError + 1058
        ErrorDerivingKey = vbObjectError + 1059
        ErrorEncryptingData = vbObjectError + 1060
        ErrorDecryptingData = vbObjectError + 1061
        ErrorInvalidHexString = vbObjectError + 1062
        ErrorMissingParameter = vbObjectError + 1063
        ErrorBadEncryptionType = vbObjectError + 1064
    End Enum
    Private Const ERROR_AQUIRING_CONTEXT = "Could not acquire context"
    Private Const ERROR_CREATING_HASH = "Could not create hash"
    Private Const ERROR_CREATING_HASH_DATA = "Could not create hash data"
    Private Const ERROR_DERIVING_KEY = "Could not derive key"
    Private Const ERROR_ENCRYPTING_DATA = "Could not encrypt data"
    Private Const ERROR_DECRYPTING_DATA = "Could not decrypt data"
    Private Const ERROR_INVALID_HEX_STRING = "Not a valid hex string"
    Private Const ERROR_MISSING_PARAMETER = _
        "Both a string and a key are required"
    Private Const ERROR_BAD_ENCRYPTION_TYPE = _
        "Invalid encryption type specified"

    Public Property ErrorMsg() As String
        Get
            ErrorMsg = mErrorMsg
        End Get
        Set(ByVal Value As String)
            mErrorMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' Hashed as raw text to derive the key, so the same keyword always gives the same key; it must
    ''' be non-empty for either direction.
    ''' </summary>
    Public Property Keyword() As String
        Get
            Keyword = mKeyword
        End Get
        Set(ByVal Value As String)
            mKeyword = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the last result of Encrypt, in hex when AsHex is set; inside Decrypt the name refers
    ''' to its parameter instead.
    ''' </summary>
    Public Property Encrypted() As String
        Get
            Encrypted = mEncrypted
        End Get
        Set(ByVal Value As String)
            mEncrypted = Value
        End Set
    End Property

    Public Property Method() As EncryptionMethod
        Get
            Method = mMethod
        End Get
        Set(ByVal Value As EncryptionMethod)
            mMethod = Value
        End Set
    End Property
    Public Property AsHex() As Boolean
        Get
            AsHex = mAsHex
        End Get
        Set(ByVal Value As Boolean)
            mAsHex = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing on any failure, with the reason in mErrorMsg; Method, Keyword and AsHex must
    ''' match the values used when encrypting.
    ''' </summary>
    Public Function Decrypt(ByVal Encrypted As String) As String

        mErrorMsg = ""

        If Method <> EncryptionMethod.BlockEncryption And
           Method <> EncryptionMethod.StreamEncryption Then
            mErrorMsg = CryptoErrors.ErrorBadEncryptionType &
            ": Crypto.Decrypt - " &
            ERROR_BAD_ENCRYPTION_TYPE
            Exit Function
        End If

        If Encrypted = "" Or Keyword = "" Then
            mErrorMsg = CryptoErrors.ErrorMissingParameter &
            ": Crypto.Decrypt - " &
            ERROR_MISSING_PARAMETER
            Exit Function
        End If

        If AsHex Then
            Encrypted = ConvertStringFromHex(Encrypted)
            ' ConvertStringFromHex signals bad input only by filling mErrorMsg, which was cleared
            ' above, so non-empty text here means the hex was rejected.
            If mErrorMsg <> "" Then Exit Function
        End If

        Decrypt = EncryptDecrypt(Encrypted, Keyword, False, Method)

    End Function
    ''' <summary>
    ''' RawData goes to EncryptDecrypt by value, so the caller's string is left as it was.
    ''' </summary>
    Public Function Encrypt(ByRef RawData As String) As String

        mErrorMsg = ""
        mEncrypted = ""

        If Method <> EncryptionMethod.BlockEncryption And
           Method <> EncryptionMethod.StreamEncryption Then
            mErrorMsg = CryptoErrors.ErrorBadEncryptionType &
                        ": Crypto.Encrypt - " &
                         ERROR_BAD_ENCRYPTION_TYPE
            Exit Function
        End If

        If RawData = "" Or Keyword = "" Then
            mErrorMsg = CryptoErrors.ErrorMissingParameter &
            ": Crypto.Encrypt - " &
            ERROR_MISSING_PARAMETER

            Exit Function
        End If
        Dim Dummy As String
        Dummy = EncryptDecrypt(RawData, Keyword, True, Method)
        ' Hex output gives two characters per byte, e.g. 10 characters under RC2 become 16 cipher
        ' bytes and then 32 hex characters.
        If AsHex Then
            Encrypt = ConvertStringToHex(Dummy)
        Else
            Encrypt = Dummy
        End If
        mEncrypted = Encrypt
    End Function

    ''' <summary>
    ''' Hashes the keyword with MD5, derives an RC2 or RC4 key from that hash without salt, then
    ''' runs one final encrypt or decrypt call; every exit path passes through CleanUpAndExit so the
    ''' hash and key handles are released.
    ''' </summary>
    Private Function EncryptDecrypt(ByVal sText As String,
    ByVal sKeyRoot As String,
    ByVal bEncrypt As Boolean,
    ByVal Method As EncryptionMethod) As String

        Dim lAlgo As Integer
        Dim lFlags As Integer
        Dim lABytes As Integer
        Dim lTBytes As Integer
        Dim lBytesHash As Integer
        Dim lKeyHandle As Integer
        Dim lHashHandle As Integer
        Dim lSuccess As Integer
        Dim lHandleError As Integer
        Dim sHandleError As String

        On Error GoTo HandleErr

        ' Failures in this function set mErrorMsg without an error number, unlike the messages
        ' built in Encrypt and Decrypt, and leave the result as Nothing.
        lSuccess = CryptCreateHash(m_lProvider,
         CALG_MD5, 0, 0, lHashHandle)

        If CBool(lSuccess) = False Then
            mErrorMsg = ERROR_CREATING_HASH
            GoTo CleanUpAndExit
        End If

        lBytesHash = Len(sKeyRoot)

        lSuccess = CryptHashData(lHashHandle,
                    sKeyRoot, lBytesHash, 0)

        If CBool(lSuccess) = False Then
            mErrorMsg = ERROR_CREATING_HASH_DATA
            GoTo CleanUpAndExit
        End If

        If Method = EncryptionMethod.BlockEncryption Then
            lAlgo = CALG_RC2
        Else
            lAlgo = CALG_RC4
        End If

        lFlags = CRYPT_NO_SALT
        lSuccess = CryptDeriveKey(m_lProvider,
                    lAlgo, lHashHandle,
                    lFlags, lKeyHandle)

        If CBool(lSuccess) = False Then
            mErrorMsg = ERROR_DERIVING_KEY
            GoTo CleanUpAndExit
        End If

        lTBytes = Len(sText)

        If bEncrypt Then

            lABytes = lTBytes
            ' With no buffer, this call only turns lTBytes into the size the ciphertext needs,
            ' while lABytes keeps the plaintext length, e.g. 10 stays in lABytes and lTBytes
            ' becomes 16 for RC2's 8-byte blocks, or stays 10 for RC4.
            lSuccess = CryptEncrypt(lKeyHandle, 0, 1, 0, vbNullString, lTBytes, lABytes)
            ' The added spaces are only room for block padding: the next call still passes the
            ' original length as the data length and the padded length as the buffer size, and the
            ' ciphertext is read back from sText.
            sText = sText & New String(" "c, lTBytes - lABytes)
            lSuccess = CryptEncrypt(lKeyHandle,
                    0, 1, 0, sText, lABytes, lTBytes)

            If CBool(lSuccess) = False Then
                mErrorMsg = ERROR_ENCRYPTING_DATA
                GoTo CleanUpAndExit
            End If

        Else

            ' lTBytes goes in as the ciphertext length and comes back as the plaintext length once
            ' block padding is removed, e.g. 16 becomes 10, which the next line uses to trim
            ' sText.
            lSuccess = CryptDecrypt(lKeyHandle,
                    0, 1, 0, sText, lTBytes)

            sText = Left(sText, lTBytes)

            If CBool(lSuccess) = False Then
                mErrorMsg = ERROR_DECRYPTING_DATA
                GoTo CleanUpAndExit
            End If

        End If

        ' Reached only on success; execution falls through into the cleanup below.
        EncryptDecrypt = sText

CleanUpAndExit:

        ' Cleanup must not itself jump back to HandleErr, so errors here are ignored.
        On Error Resume Next

        If CBool(lHashHandle) Then
            lSuccess = CryptDestroyHash(lHashHandle)
        End If

        If CBool(lKeyHandle) Then
            lSuccess = CryptDestroyKey(lKeyHandle)
        End If

        Err.Clear()

        ' A runtime error caught by HandleErr replaces any message set earlier.
        If CBool(lHandleError) Then
            mErrorMsg = lHandleError & ": Crypto Error! - " & sHandleError
        End If

        Exit Function

' Saves the runtime error before Resume clears it, so the cleanup can report it.
HandleErr:

        lHandleError = Err.Number
        sHandleError = Err.Description
        Resume CleanUpAndExit

    End Function

    ''' <summary>
    ''' Writes each character as two uppercase hex digits, padding single digits, e.g. "A" gives 65
    ''' and then "41", and character 10 gives "0A"; an empty input returns Nothing.
    ''' </summary>
    Private Function ConvertStringToHex(sText As String) As String

        Dim sTemp As String
        Dim sChar As String
        Dim nCount As Integer

        For nCount = 1 To Len(sText)

            sChar = Hex(Asc(Mid(sText, nCount, 1)))

            If Len(sChar) = 1 Then sChar = "0" & sChar

            sTemp = sTemp & sChar

        Next nCount

        ConvertStringToHex = sTemp

    End Function


    Private Function ConvertStringFromHex(sText As String) As String

        Dim sTemp As String
        Dim sChar As String
        Dim nByteCount As Integer
        Dim nCount As Integer

        nByteCount = Len(sText)

        ' Each byte needs exactly two digits, so an odd length cannot be decoded.
        If nByteCount Mod 2 <> 0 Then
            mErrorMsg = CryptoErrors.ErrorInvalidHexString &
            ": Crypo.ConvertStringFromHex - " &
            ERROR_INVALID_HEX_STRING
            Exit Function
        End If

        For nCount = 1 To nByteCount
            sChar = Mid(sText, nCount, 1)
            ' Only uppercase digits are accepted, matching what ConvertStringToHex produces; "4a"
            ' is rejected.
            If (sChar < "0" Or sChar > "9") And
              (sChar < "A" Or sChar > "F") Then

                mErrorMsg = CryptoErrors.ErrorInvalidHexString &
                ": Crypto.ConvertStringFromHex - " &
                ERROR_INVALID_HEX_STRING
                Exit Function
            End If
        Next nCount

        ' Each pair is read as a hex number and turned back into one character, e.g. "41" becomes
        ' &H41, that is 65, and then "A".
        For nCount = 1 To nByteCount Step 2
            sTemp = sTemp &
            Chr(CInt("&H" & Mid(sText, nCount, 2)))
        Next nCount

        ConvertStringFromHex = sTemp

    End Function

    ''' <summary>
    ''' If the context cannot be acquired, the defaults below are skipped, so Method stays 0 and
    ''' later Encrypt or Decrypt calls replace this message with the bad encryption type error.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        Dim lSuccess As Integer

        lSuccess = CryptAcquireContext(m_lProvider, Nothing, CRYPTO_PROVIDER, PROV_RSA_FULL, CRYPT_VERIFYCONTEXT)
        If lSuccess = 0 Then
            mErrorMsg = CryptoErrors.ErrorAquiringContext &
                            ": Crypto.Class_Initialize - " &
                            ERROR_AQUIRING_CONTEXT
            Exit Sub
        End If

        ' Default modes
        Me.Method = EncryptionMethod.BlockEncryption
        ' Block mode with hex output is the starting setup; both can be changed before calling
        ' Encrypt or Decrypt.
        Me.AsHex = True

    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' The provider handle is released only if it was acquired, since it stays 0 when
    ''' CryptAcquireContext fails.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()

        Dim lSuccess As Integer
        If m_lProvider <> 0 Then
            lSuccess = CryptReleaseContext(m_lProvider, 0)
        End If

    End Sub
End Class
