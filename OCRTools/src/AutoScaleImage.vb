Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Partial Public NotInheritable Class AutoScaleImage

    Private mRegistered As Boolean

    Private mSalt0 As String = ""
    Private mSalt1 As String = ""
    Private mSalt2 As String = ""
    Private mSalt3 As String = ""
    Private mTargetPhrase As String = ""

    Private mRandomGenerator As New RNGCryptoServiceProvider
    Private mHash As HashAlgorithm = New SHA1CryptoServiceProvider
    Private mProductID As Integer = 999
    Private mDemoName As String = ""
    Private mProductName As String = ""
    Private mCustomerName As String = ""
    Private mOrderID As String = ""
    Private mRegistrationCodes As String = ""
    Private mActivationKey As String = ""
    Private INVALID As Boolean = True

    Public Sub New()
        Throw New OCR_RegistrationException("")
    End Sub

    Public Function QuickVerify() As Boolean

        Try

            If INVALID Then Throw New Exception("")

            If mCustomerName.ToUpper.Trim = mDemoName.ToUpper.Trim Then Return False

            If mRegistered Then Return True

            Return Verify()

        Catch
            Return False
        End Try

    End Function

    Public Function Verify() As Boolean

        Try

            If INVALID Then Throw New Exception("")

            Dim TELTETRO_TEXT_REPORT = ""
            Dim TELTETRO_PICTURE = ""
            Dim TELTETRO_WEB_PLUGIN = ""
            Dim TELTETRO_TEXT_TO_SPEECH = ""

            Dim cs = 0

            Dim tProductName = mProductName.ToUpper.Trim()
            Dim tCustomerName = mCustomerName.ToUpper.Trim
            Dim tOrderID = mOrderID.ToUpper.Trim
            Dim tCodes = mRegistrationCodes

            mRegistered = False

            mProductID = 999

            If tProductName = TELTETRO_TEXT_REPORT.ToUpper.Trim() Then
                mProductID = 0
            ElseIf tProductName = TELTETRO_PICTURE.ToUpper.Trim Then
                mProductID = 1
            ElseIf tProductName = TELTETRO_WEB_PLUGIN.ToUpper.Trim Then
                mProductID = 2
            ElseIf tProductName = TELTETRO_TEXT_TO_SPEECH.ToUpper.Trim Then
                mProductID = 3
            Else
                Throw New OCR_RegistrationException("")
            End If

            Dim PRODUCT_SALT As String = GetProductSalt(mProductID)
            Dim CUSTOMER As String = HashText(PRODUCT_SALT + tCustomerName + tOrderID + mTargetPhrase)
            cs = GetRegistrationNumber(CUSTOMER)

            If tCodes.Length <> 19 Then
                Return False
            End If

            If tCodes.Substring(4, 1) <> "-" OrElse tCodes.Substring(9, 1) <> "-" OrElse tCodes.Substring(14, 1) <> "-" Then
                Return False
            End If

            Dim nCode As String = tCodes.Replace("-", "")

            If nCode.Trim.Length <> 16 Then Return False

            Dim checksum = Convert.ToInt32(nCode.Substring(0, 4))

            If checksum Mod 11 <> 0 Then
                Return False
            End If

            nCode = nCode.Substring(4, 12)

            Dim cCUSTOMER As String = HashText(PRODUCT_SALT + tCustomerName + tOrderID + nCode)
            Dim cs2 = GetRegistrationNumber(cCUSTOMER) + GetCheckSum(nCode)

            If cs2 = cs AndAlso cCUSTOMER.Substring(0, 1) = CUSTOMER.Substring(0, 1) Then

                mRegistered = True

                Return True
            Else
                Return False
            End If

        Catch
            Return False
        End Try

    End Function

    Private Function HashText(ByVal plainText As String) As String
        Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
        Dim hashBytes As Byte() = mHash.ComputeHash(plainBytes)
        Return Convert.ToBase64String(hashBytes)
    End Function

    Private Function GetProductSalt(ByVal index As Integer) As String
        If index = 0 Then
            Return mSalt0
        End If

        If index = 1 Then
            Return mSalt1
        End If

        If index = 2 Then
            Return mSalt2
        End If

        If index = 3 Then
            Return mSalt3
        End If

        Return mSalt0
    End Function

    ' Generates a random string of digits with the given length
    Private Function RandomString(ByVal size As Integer) As String
        Dim result As String = ""
        For i As Integer = 0 To size - 1
            result += RandomNumber()
        Next

        Return result
    End Function

    Private Function RandomNumber() As String
        Dim randomBytes As Byte() = New Byte(0) {}
        mRandomGenerator.GetBytes(randomBytes)
        Dim nVal As Integer = Convert.ToInt32(randomBytes(0))

        Dim nCode = (nVal Mod 10).ToString

        Return nCode
    End Function

    Private Function GetRegistrationNumber(ByVal HashWord As String) As Integer
        Dim HashLength As Integer = HashWord.Length
        Dim Total As Integer = 0
        For i As Integer = 0 To HashLength - 1
            Dim CharVal As Char = Convert.ToChar(HashWord.Substring(i, 1))
            Total += Convert.ToInt32(CharVal)
        Next
        Return Total
    End Function

    Private Function GetCheckSum(ByVal HashWord As String) As Integer
        Dim HashLength As Integer = HashWord.Length
        Dim Total As Integer = 0
        Dim curTotal As Integer = 0

        For i As Integer = 0 To HashLength - 1
            curTotal = Convert.ToInt32(HashWord.Substring(i, 1))
            Total += curTotal
        Next
        Return Total
    End Function

    Public Function Encrypt(ByVal plainText As String) As String
        Dim passPhrase As String = "PASSPHRASE_PLACEHOLDER"
        Dim saltValue As String = "SALT_PLACEHOLDER"
        Dim hashAlgorithm As String = "SHA1"
        Dim passwordIterations As Integer = 2
        ' Must be 16 bytes
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        If INVALID Then Throw New Exception("")

        ' Convert strings into byte arrays.
        ' Let us assume that strings only contain ASCII codes.
        Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)

        ' Convert our plaintext into a byte array.
        ' Let us assume that plaintext contains UTF8-encoded characters.
        Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)

        ' First, we must create a password, from which the key will be derived.
        ' This password will be generated from the specified passphrase and
        ' salt value. The password will be created using the specified hash
        ' algorithm. Password creation can be done in several iterations.
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        ' Use the password to generate pseudo-random bytes for the encryption
        ' key. Specify the size of the key in bytes (instead of bits).
        Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

        ' Create uninitialized Rijndael encryption object.
        Dim bradavelKey As New RijndaelManaged()

        ' It is reasonable to set encryption mode to Cipher Block Chaining
        ' (CBC). Use default options for other bradavel key parameters.
        bradavelKey.Mode = CipherMode.CBC

        ' Generate encryptor from the existing key bytes and initialization
        ' vector. Key size will be defined based on the number of the key
        ' bytes.
        Dim encryptor As ICryptoTransform = bradavelKey.CreateEncryptor(keyBytes, initVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New MemoryStream()

        ' Define cryptographic stream (always use Write mode for encryption).
        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

        ' Start encrypting.
        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

        ' Finish encrypting.
        cryptoStream.FlushFinalBlock()

        ' Convert our encrypted data from a memory stream into a byte array.
        Dim cipherTextBytes As Byte() = memoryStream.ToArray()

        ' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        ' Convert encrypted data into a base64-encoded string.
        Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)

        ' Return encrypted string.
        Return cipherText

    End Function

    ' Decrypts specified ciphertext using Rijndael bradavel key algorithm.
    Public Function Decrypt(ByVal cipherText As String) As String
        Dim passPhrase As String = "PASSPHRASE_PLACEHOLDER"
        Dim saltValue As String = "SALT_PLACEHOLDER"
        Dim hashAlgorithm As String = "SHA1"
        Dim passwordIterations As Integer = 2
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        If INVALID Then Throw New Exception("")

        ' Convert strings defining encryption key characteristics into byte
        ' arrays. Let us assume that strings only contain ASCII codes.
        Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)

        ' Convert ciphertext into a byte array.
        Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

        ' First, we must create a password, from which the key will be 
        ' derived. This password will be generated from the specified 
        ' passphrase and salt value. The password will be created using
        ' the specified hash algorithm. Password creation can be done in
        ' several iterations.
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        ' Use the password to generate pseudo-random bytes for the encryption
        ' key. Specify the size of the key in bytes (instead of bits).
        Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

        ' Create uninitialized Rijndael encryption object.
        Dim bradavelKey As New RijndaelManaged()

        ' It is reasonable to set encryption mode to Cipher Block Chaining
        ' (CBC). Use default options for other bradavel key parameters.
        bradavelKey.Mode = CipherMode.CBC

        ' Generate decryptor from the existing key bytes and initialization 
        ' vector. Key size will be defined based on the number of the key 
        ' bytes.
        Dim decryptor As ICryptoTransform = bradavelKey.CreateDecryptor(keyBytes, initVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New MemoryStream(cipherTextBytes)

        ' Define cryptographic stream (always use Read mode for decryption).
        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

        ' Since at this point we don't know what the size of decrypted data
        ' will be, allocate the buffer long enough to hold ciphertext;
        ' plaintext is never longer than ciphertext.
        Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}

        ' Start decrypting.
        Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

        ' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        ' Convert decrypted data into a string. 
        ' Let us assume that the original plaintext string was UTF8-encoded.
        Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

        ' Return decrypted string.
        Return plainText

    End Function

    Public ReadOnly Property Registered() As Boolean
        Get
            Return Me.mRegistered
        End Get
    End Property

    Public Property ProductName() As String
        Get
            Return Me.mProductName
        End Get
        Set(ByVal value As String)
            Me.mProductName = value
        End Set
    End Property
    Public Property ProductID() As Integer
        Get
            Return Me.mProductID
        End Get
        Set(ByVal value As Integer)
            Me.mProductID = value
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return Me.mCustomerName
        End Get
        Set(ByVal value As String)
            Me.mCustomerName = value
        End Set
    End Property
    Public Property OrderID() As String
        Get
            Return Me.mOrderID
        End Get
        Set(ByVal value As String)
            Me.mOrderID = value
        End Set
    End Property
    Public Property RegistrationCodes() As String
        Get
            Return Me.mRegistrationCodes
        End Get
        Set(ByVal value As String)
            Me.mRegistrationCodes = value
        End Set
    End Property
    Public Property ActivationKey() As String
        Get
            Return Me.mActivationKey
        End Get
        Set(ByVal value As String)
            Me.mActivationKey = value
        End Set
    End Property

End Class
