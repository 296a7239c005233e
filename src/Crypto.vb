#Region " Imports "

Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

#End Region

Public Class Crypto
    Implements IDisposable

#Region " Cryptography Class "

    ''' <summary>
    ''' Provides hashing, encryption, and decryption functionalty.
    ''' </summary>

    Public Sub New()
    End Sub

#End Region

#Region " Disposable Region "
#Region " IDisposable Implementation "

#Region " Public "

    ''' <summary>
    ''' Releases all resources used by this Component.
    ''' </summary>

    Public Sub Dispose() Implements IDisposable.Dispose

        '
        ' Call the Dispose logic
        '

        Dispose(True)

        '
        ' Tell the CLR to skip the Finalize logic by calling GC.SuppressFinalize
        '
        ' Unless called from the Finalize method by the system itself, the next
        ' line of code would need to be added in the Dispose logic,
        ' to prevent the system from unecessarily calling the 'Finalize' method  
        ' as the latter is not needed because resources have already been 
        ' released successfully.
        '
        ' Because SuppressFinalize actually removes the Object from the 
        ' finalization queue, it does not matter if the manual Dispose logic
        ' method is called multiple times. If the object is found in the 
        ' Finalization queue when SuppressFinalize is called, the Object
        ' will be removed and the Finalize method will not be called.
        '
        ' In case of a multiple call to Dispose, the already removed
        ' Object from the Finalization Queue will not be found by the CLR
        ' and the 'Finalize' method will therefore not be called again, regardless
        ' of the fact that SuppressFinalize is being called more than once.
        '
        ' If SupressFinalize is not called, the object will be in the 
        ' Finalization Queue when Dispose is called manually, but instead of 
        ' being marked for removal from the Queue, it will simply be Finalized 
        ' again, for the SECOND time. Objects can only be Finalized once, 
        ' except if they are resurrrected.
        '

        GC.SuppressFinalize(Me)

    End Sub

#End Region
#Region " Protected "

    ''' <summary>
    ''' Releases the unmanaged resources used and optionally release the managed resources.
    ''' </summary>
    ''' <param name="disposing">If true, the method has been called directly or indirectly by a user's 
    ''' code. Only then should managed objects be disposed.</param>

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Dispose managed Objects
            '
            ' All references made within this block should be to managed
            ' objects only. Objects that inherit the IDisposable interface
            ' may have references to unmanaged objects, but should clean up
            ' their own unmanaged references when their Dispose method is
            ' called.
            '
            ' Managed objects are not guaranteed to be disposed as you do not know
            ' in what order the Garbage Collector will release them.
        End If

        ' Dispose unmanaged Objects
        '
        ' All references made within this block should be to unmanaged
        ' objects only.
    End Sub

#End Region
#End Region
#End Region
#Region " Events "

    ''' <summary>
    ''' Occurs when a hash, encryption, or decryption operation is started.
    ''' </summary>

    Public Event CryptoStarted As CryptoStartedEventHandler

    ''' <summary>
    ''' Occurs periodically while a conversion is running.
    ''' </summary>

    Public Event CryptoProgress As CryptoProgressEventHandler

    ''' <summary>
    ''' Occurs when the operation is completed.
    ''' </summary>

    Public Event CryptoCompleted As CryptoCompletedEventHandler

#End Region
#Region " String Hashing "
#Region " HashStringToBase64String "

    ''' <overloads>Returns the specified string as a hash byte array or Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified string as a hash Base-64 string.
    ''' </summary>
    ''' <param name="value">The string value to hash.</param>
    ''' <returns>Specified string as a hash Base-64 string.</returns>

    Public Function HashStringToBase64String(ByVal value As String) As String
        Return HashStringToBase64String(value, Nothing)
    End Function

    ''' <overloads>Returns the specified string as a hash byte array or Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified string as a hash Base-64 string.
    ''' </summary>
    ''' <param name="value">The string value to hash.</param>
    ''' <param name="provider">The HashAlgorithm provider.</param>
    ''' <returns>Specified string as a hash Base-64 string.</returns>

    Public Function HashStringToBase64String(ByVal value As String, ByVal provider As HashAlgorithm) As String

        '
        ' Validate parameters
        '

        If value Is Nothing OrElse value = "" Then Throw New ArgumentNullException("value", "'value' should not be Nothing (null in C#) or String.Empty.")
        If provider Is Nothing Then provider = New MD5CryptoServiceProvider()

        '
        ' Get byte array
        '

        Dim buf() As Byte = ASCIIEncoding.ASCII.GetBytes(value)

        '
        ' Calculate hash
        '

        buf = provider.ComputeHash(buf)

        '
        ' Clear provider
        '

        provider.Clear()

        '
        ' Return string
        '

        Return Convert.ToBase64String(buf)

    End Function

#End Region
#Region " HashStringToByteArray "

    ''' <overloads>Returns the specified string as a hash byte array or Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified string as a hash byte array.
    ''' </summary>
    ''' <param name="value">The string value to hash.</param>
    ''' <returns>Specified string as a hash byte array.</returns>

    Public Function HashStringToByteArray(ByVal value As String) As Byte()
        Return HashStringToByteArray(value, Nothing)
    End Function

    ''' <overloads>Returns the specified string as a hash byte array or Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified string as a hash byte array.
    ''' </summary>
    ''' <param name="value">The string value to hash.</param>
    ''' <param name="provider">The HashAlgorithm provider.</param>
    ''' <returns>Specified string as a hash byte array.</returns>

    Public Function HashStringToByteArray(ByVal value As String, ByVal provider As HashAlgorithm) As Byte()

        '
        ' Validate parameters
        '

        If value Is Nothing OrElse value = "" Then Throw New ArgumentNullException("value", "'value' should not be Nothing (null in C#) or String.Empty.")
        If provider Is Nothing Then provider = New MD5CryptoServiceProvider()

        '
        ' Get byte array
        '

        Dim buf() As Byte = ASCIIEncoding.ASCII.GetBytes(value)

        '
        ' Calculate hash
        '

        buf = provider.ComputeHash(buf)

        '
        ' Clear provider
        '

        provider.Clear()

        '
        ' Return string
        '

        Return buf

    End Function

#End Region
#End Region

#Region " String Encryption/Decryption "
#Region " EncryptStringToBase64String "

    ''' <overloads>Encrypts a string and returns the result as a Base-64 string.</overloads>
    ''' <summary>
    ''' Encrypts a string and returns the result as a Base-64 string.
    ''' </summary>
    ''' <param name="value">The string to encrypt.</param>
    ''' <param name="password">The password to use for encryption.</param>
    ''' <returns>Specified string encrypted as a Base-64 string.</returns>
    ''' <remarks>
    ''' Because this code uses an unsalted hash for password storage, you should not use it 
    ''' for highly sensitive data.  Also remember that any attacker with physical access to 
    ''' your computer can certainly "brute-force" a short password if they try for long 
    ''' enough.  To counteract the "brute-force" ability of an attacker, passwords should 
    ''' be at least 8 characters long, and contain characters randomized across uppercase, 
    ''' lowercase, numerals, and symbols.  To further prevent attacking, you may want to 
    ''' regularly change the password, and give it an expiration time, forcing you to renew. 
    ''' Increasing the length of the password and it's randomness will also make it more likely 
    ''' to make regular changes necessary.
    ''' </remarks>

    Public Function EncryptStringToBase64String(ByVal value As String, ByVal password As String) As String
        Return EncryptStringToBase64String(value, password, Nothing)
    End Function

    ''' <overloads>Encrypts a string and returns the result as a Base-64 string.</overloads>
    ''' <summary>
    ''' Encrypts a string and returns the result as a Base-64 string.
    ''' </summary>
    ''' <param name="value">The string to encrypt.</param>
    ''' <param name="password">The password to use for encryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm provider.</param>
    ''' <returns>Specified string encrypted as a Base-64 string.</returns>
    ''' <remarks>
    ''' Because this code uses an unsalted hash for password storage, you should not use it 
    ''' for highly sensitive data.  Also remember that any attacker with physical access to 
    ''' your computer can certainly "brute-force" a short password if they try for long 
    ''' enough.  To counteract the "brute-force" ability of an attacker, passwords should 
    ''' be at least 8 characters long, and contain characters randomized across uppercase, 
    ''' lowercase, numerals, and symbols.  To further prevent attacking, you may want to 
    ''' regularly change the password, and give it an expiration time, forcing you to renew. 
    ''' Increasing the length of the password and it's randomness will also make it more likely 
    ''' to make regular changes necessary.
    ''' </remarks>

    Public Function EncryptStringToBase64String(ByVal value As String, ByVal password As String, ByVal provider As SymmetricAlgorithm) As String

        '
        ' Validate parameters
        '

        If value Is Nothing OrElse value = "" Then Throw New ArgumentNullException("value", "'value' should not be Nothing (null in C#) or String.Empty.")
        If password Is Nothing OrElse password.Length = 0 Then Throw New ArgumentNullException("password", "'password' should not be Nothing (null in C#) or String.Empty.")
        If provider Is Nothing Then provider = New RijndaelManaged()

        Dim s As String

        '
        ' Convert the hash to bytes and truncate it to fit just key
        ' without IV.
        '

        Dim key(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize


        Dim passwordHash() As Byte = HashStringToByteArray(password)
        Array.Copy(passwordHash, key, Math.Min(passwordHash.Length, key.Length))

        provider.Key = key
        provider.GenerateIV()

        s = HashStringToBase64String(Convert.ToBase64String(passwordHash) & _
        Convert.ToBase64String(provider.IV)).PadRight(127) & Convert.ToBase64String(provider.IV).PadRight(127)

        If TypeOf provider Is DESCryptoServiceProvider Then
            s &= "01"
        ElseIf TypeOf provider Is RC2CryptoServiceProvider Then
            s &= "02"
        ElseIf TypeOf provider Is TripleDESCryptoServiceProvider Then
            s &= "03"
        ElseIf TypeOf provider Is RijndaelManaged Then
            s &= "04"
        Else
            Throw New ArgumentException("The provider specified is not supported.")
        End If

        '
        ' Encrypt string
        '

        Dim ms As New MemoryStream
        ms.SetLength(0)

        Dim cs As New CryptoStream(ms, provider.CreateEncryptor(), CryptoStreamMode.Write)
        cs.Write(Encoding.UTF8.GetBytes(value), 0, Encoding.UTF8.GetBytes(value).Length)

        cs.FlushFinalBlock()

        Dim s2 As String = s & Convert.ToBase64String(ms.ToArray)

        ms.Close()
        cs.Clear()

        provider.Clear()

        Return s2

    End Function

#End Region
#Region " DecryptStringFromBase64String "

    ''' <summary>
    ''' Decrypts a Base-64 string that has been encrypted.
    ''' </summary>
    ''' <param name="value">The string to decrypt.</param>
    ''' <param name="password">The password to use for decryption.</param>
    ''' <returns>Specified string decrypted from a Base-64 string.</returns>

    Public Function DecryptStringFromBase64String(ByVal value As String, ByVal password As String) As String

        Dim provider As SymmetricAlgorithm = Nothing

        '
        ' Validate parameters
        '

        If value Is Nothing OrElse value = "" Then Throw New ArgumentNullException("value", "'value' should not be Nothing (null in C#) or String.Empty.")
        If password Is Nothing OrElse password.Length = 0 Then Throw New ArgumentNullException("password", "'password' should not be Nothing (null in C#) or String.Empty.")

        Dim s As String = value.Substring(254, 2)

        If s = "01" Then
            provider = New DESCryptoServiceProvider()
        ElseIf s = "02" Then
            provider = New RC2CryptoServiceProvider()
        ElseIf s = "03" Then
            provider = New TripleDESCryptoServiceProvider()
        ElseIf s = "04" Then
            provider = New RijndaelManaged()
        End If

        '
        ' Convert the hash to bytes and truncate it to fit just key
        ' without IV.
        '

        Dim key(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize

        Dim passwordHash() As Byte = HashStringToByteArray(password)
        Array.Copy(passwordHash, key, Math.Min(passwordHash.Length, key.Length))

        provider.Key = key
        provider.IV = Convert.FromBase64String(value.Substring(127, 127).Trim)

        If value.Substring(0, 127).Trim <> HashStringToBase64String(Convert.ToBase64String(passwordHash) & _
        Convert.ToBase64String(provider.IV)) Then
            provider.Clear()

            Throw New ArgumentException("The password specified is invalid.")
        End If

        '
        ' Decrypt string
        '

        Dim ms As New MemoryStream
        ms.SetLength(0)

        Dim cs As New CryptoStream(ms, provider.CreateDecryptor(), CryptoStreamMode.Write)
        cs.Write(Convert.FromBase64String(value.Substring(256)), 0, Convert.FromBase64String(value.Substring(256)).Length)

        cs.FlushFinalBlock()

        Dim s2 As String = Encoding.UTF8.GetString(ms.ToArray, 0, ms.ToArray.Length)

        ms.Close()
        cs.Clear()
        provider.Clear()

        Return s2

    End Function

#End Region
#End Region
#Region " File Encryption/Decryption "
#Region " EncryptFile "

    ''' <overloads>Encrypts a file.</overloads>
    ''' <summary>
    ''' Encrypts a file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to save the encrypted file to.</param>
    ''' <param name="password">The password to use for encryption.</param>
    ''' <remarks>
    ''' Because this code uses an unsalted hash for password storage, you should not use it 
    ''' for highly sensitive data.  Also remember that any attacker with physical access to 
    ''' your computer can certainly "brute-force" a short password if they try for long 
    ''' enough.  To counteract the "brute-force" ability of an attacker, passwords should 
    ''' be at least 8 characters long, and contain characters randomized across uppercase, 
    ''' lowercase, numerals, and symbols.  To further prevent attacking, you may want to 
    ''' regularly change the password, and give it an expiration time, forcing you to renew. 
    ''' Increasing the length of the password and it's randomness will also make it more likely 
    ''' to make regular changes necessary.
    ''' </remarks>

    Public Sub EncryptFile(ByVal inFile As String, ByVal outFile As String, ByVal password As String)
        EncryptFile(inFile, outFile, password, Nothing, Nothing)
    End Sub

    ''' <overloads>Encrypts a file.</overloads>
    ''' <summary>
    ''' Encrypts a file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to save the encrypted file to.</param>
    ''' <param name="password">The password to use for encryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm provider.</param>
    ''' <remarks>
    ''' Because this code uses an unsalted hash for password storage, you should not use it 
    ''' for highly sensitive data.  Also remember that any attacker with physical access to 
    ''' your computer can certainly "brute-force" a short password if they try for long 
    ''' enough.  To counteract the "brute-force" ability of an attacker, passwords should 
    ''' be at least 8 characters long, and contain characters randomized across uppercase, 
    ''' lowercase, numerals, and symbols.  To further prevent attacking, you may want to 
    ''' regularly change the password, and give it an expiration time, forcing you to renew. 
    ''' Increasing the length of the password and it's randomness will also make it more likely 
    ''' to make regular changes necessary.
    ''' </remarks>

    Public Sub EncryptFile(ByVal inFile As String, ByVal outFile As String, ByVal password As String, ByVal provider As SymmetricAlgorithm)
        EncryptFile(inFile, outFile, password, provider, Nothing)
    End Sub

    ''' <overloads>Encrypts a file.</overloads>
    ''' <summary>
    ''' Encrypts a file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to save the encrypted file to.</param>
    ''' <param name="password">The password to use for encryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm provider.</param>
    ''' <param name="bufferSize">The size of the buffer in kilobytes to use.</param>
    ''' <remarks>
    ''' Because this code uses an unsalted hash for password storage, you should not use it 
    ''' for highly sensitive data.  Also remember that any attacker with physical access to 
    ''' your computer can certainly "brute-force" a short password if they try for long 
    ''' enough.  To counteract the "brute-force" ability of an attacker, passwords should 
    ''' be at least 8 characters long, and contain characters randomized across uppercase, 
    ''' lowercase, numerals, and symbols.  To further prevent attacking, you may want to 
    ''' regularly change the password, and give it an expiration time, forcing you to renew. 
    ''' Increasing the length of the password and it's randomness will also make it more likely 
    ''' to make regular changes necessary.
    ''' </remarks>

    Public Sub EncryptFile(ByVal inFile As String, ByVal outFile As String, ByVal password As String, ByVal provider As SymmetricAlgorithm, ByVal bufferSize As Integer)
        If bufferSize = Nothing Then bufferSize = 256

        '
        ' Validate parameters
        '

        If inFile Is Nothing OrElse inFile = "" Then Throw New ArgumentNullException("inFile", "'inFile' should not be Nothing (null in C#) or String.Empty.")
        If outFile Is Nothing OrElse outFile = "" Then Throw New ArgumentNullException("outFile", "'outFile' should not be Nothing (null in C#) or String.Empty.")
        If Not File.Exists(inFile) Then Throw New FileNotFoundException("The specified file does not exist.")
        If password Is Nothing OrElse password.Length = 0 Then Throw New ArgumentNullException("password", "'password' should not be Nothing (null in C#) or String.Empty.")


        '
        ' Open input file
        '

        Dim fs As New FileStream(inFile, FileMode.Open, FileAccess.Read, FileShare.None, bufferSize * 1024 - 1)

        Dim fs2 As FileStream = Nothing
        Try
            '
            ' Open output file
            '

            ' If this fails, the Catch below closes the input file.
            fs2 = New FileStream(outFile, FileMode.Create, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)

            '
            ' If an encryption provider was not passed, use the default.
            '

            If provider Is Nothing Then provider = New RijndaelManaged()

            Dim key(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte, _
            buffer(bufferSize * 1024 - 1) As Byte, _
            bytesRead As Integer, _
            bytesReadTotal As Long

            Dim e As CryptoEventArgs = New CryptoEventArgs()

            e.StartTimeInternal = Now                            ' Start the timer
            e.StatusDescriptionInternal = "Encrypting " & inFile ' Describe the status
            provider.BlockSize = provider.LegalBlockSizes(0).MaxSize

            Dim passwordHash() As Byte = HashStringToByteArray(password)
            Array.Copy(passwordHash, key, Math.Min(passwordHash.Length, key.Length))
            Array.Reverse(passwordHash)
            If key.Length > 15 Then Array.Copy(passwordHash, 0, key, 15, Math.Min(passwordHash.Length, key.Length - 15))

            provider.Key = key
            provider.GenerateIV()

            Dim s As String = HashStringToBase64String(Convert.ToBase64String(passwordHash) & _
            Convert.ToBase64String(provider.IV)).PadRight(127) & Convert.ToBase64String(provider.IV).PadRight(127)

            If TypeOf provider Is DESCryptoServiceProvider Then
                s &= "01"
            ElseIf TypeOf provider Is RC2CryptoServiceProvider Then
                s &= "02"
            ElseIf TypeOf provider Is TripleDESCryptoServiceProvider Then
                s &= "03"
            ElseIf TypeOf provider Is RijndaelManaged Then
                s &= "04"
            Else
                Throw New ArgumentException("The provider specified is not supported.")
            End If

            '
            ' Initialize length of original file
            '
            Dim length As Long = fs.Length

            e.BytesTotalInternal = length ' Update information

            RaiseEvent CryptoStarted(Me, e)

            fs2.Write(ASCIIEncoding.ASCII.GetBytes(s), 0, s.Length)

            Dim cs As New CryptoStream(fs2, provider.CreateEncryptor(), CryptoStreamMode.Write)

            ' Keep reading and processing until EOF...
            Do While bytesReadTotal < length
                ' How far have we gone?
                bytesRead = fs.Read(buffer, 0, buffer.Length)
                bytesReadTotal += bytesRead

                e.BytesThisCycleInternal = bytesRead                        ' How many bytes this cycle?
                e.BytesDoneInternal = bytesReadTotal                        ' Total number of bytes completed thus far
                cs.Write(buffer, 0, bytesRead)
                e.EndTimeInternal = Now

                RaiseEvent CryptoProgress(Me, e)

                If e.Cancel Then Exit Do
            Loop

            cs.FlushFinalBlock()
            cs.Close()

            cs.Clear()

            '
            ' Close files
            '
            fs2.Close()
            fs.Close()
            provider.Clear()

            '
            ' If cancelled, delete destination file
            '
            If e.Cancel Then
                File.Delete(outFile)
            End If

            e.EndTimeInternal = Now
            RaiseEvent CryptoCompleted(Me, e)

            e.Dispose()
        Catch
            If fs2 IsNot Nothing Then fs2.Close()
            fs.Close()
            Throw
        End Try
    End Sub

#End Region
#Region " DecryptFile "

    ''' <overloads>Decrypts a file.</overloads>
    ''' <summary>
    ''' Decrypts a file.
    ''' </summary>
    ''' <param name="inFile">The file to decrypt.</param>
    ''' <param name="outFile">The file to save the decrypted file to.</param>
    ''' <param name="password">The password to use for decryption.</param>

    Public Sub DecryptFile(ByVal inFile As String, ByVal outFile As String, ByVal password As String)
        DecryptFile(inFile, outFile, password, Nothing)
    End Sub

    ''' <overloads>Decrypts a file.</overloads>
    ''' <summary>
    ''' Decrypts a file.
    ''' </summary>
    ''' <param name="inFile">The file to decrypt.</param>
    ''' <param name="outFile">The file to save the decrypted file to.</param>
    ''' <param name="password">The password to use for decryption.</param>
    ''' <param name="bufferSize">The size of the buffer in kilobytes to use.</param>

    Public Sub DecryptFile(ByVal inFile As String, ByVal outFile As String, ByVal password As String, ByVal bufferSize As Integer)
        Dim provider As SymmetricAlgorithm = Nothing,
        header(255) As Byte

        If bufferSize = Nothing Then bufferSize = 256

        '
        ' Validate parameters
        '

        If inFile Is Nothing OrElse inFile = "" Then Throw New ArgumentNullException("inFile", "'inFile' should not be Nothing (null in C#) or String.Empty.")
        If outFile Is Nothing OrElse outFile = "" Then Throw New ArgumentNullException("outFile", "'outFile' should not be Nothing (null in C#) or String.Empty.")
        If Not File.Exists(inFile) Then Throw New FileNotFoundException("The specified file does not exist.")
        If password Is Nothing OrElse password.Length = 0 Then Throw New ArgumentNullException("password", "'password' should not be Nothing (null in C#) or String.Empty.")

        '
        ' Open input file
        '

        Dim fs As New FileStream(inFile, FileMode.Open, FileAccess.Read, FileShare.None, bufferSize * 1024 - 1)
        If fs.Length = 0 Then
            fs.Close()
            Throw New ArgumentException("The file length cannot be 0.")
        End If

        Dim fs2 As FileStream = Nothing
        Try
            Dim buffer(bufferSize * 1024 - 1) As Byte

            Dim e As CryptoEventArgs = New CryptoEventArgs()

            e.StartTimeInternal = Now                            ' Start the timer
            e.StatusDescriptionInternal = "Decrypting " & inFile ' Describe the status

            Dim bytesRead As Integer, _
            length As Long, _
            bytesReadTotal As Long, _
            data As String

            '
            ' Initialize length of original file
            '

            length = fs.Length

            e.BytesTotalInternal = length

            RaiseEvent CryptoStarted(Me, e)

            bytesRead = fs.Read(header, 0, header.Length)
            data = ASCIIEncoding.ASCII.GetString(header, 0, header.Length)

            ' How far have we gone?
            bytesReadTotal += bytesRead

            e.BytesThisCycleInternal = bytesRead                        ' How many bytes this cycle?
            e.BytesDoneInternal = bytesReadTotal                        ' Total number of bytes completed thus far
            e.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, e)

            Dim s As String = data.Substring(data.Length - 2)

            If s = "01" Then
                provider = New DESCryptoServiceProvider()
            ElseIf s = "02" Then
                provider = New RC2CryptoServiceProvider()
            ElseIf s = "03" Then
                provider = New TripleDESCryptoServiceProvider()
            ElseIf s = "04" Then
                provider = New RijndaelManaged()
            End If

            Dim key(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
            provider.BlockSize = provider.LegalBlockSizes(0).MaxSize


            Dim passwordHash() As Byte = HashStringToByteArray(password)
            Array.Copy(passwordHash, key, Math.Min(passwordHash.Length, key.Length))
            Array.Reverse(passwordHash)
            If key.Length > 15 Then Array.Copy(passwordHash, 0, key, 15, Math.Min(passwordHash.Length, key.Length - 15))

            provider.Key = key
            provider.IV = Convert.FromBase64String(data.Substring(127, 127).Trim)

            If data.Substring(0, 127).Trim <> HashStringToBase64String(Convert.ToBase64String(passwordHash) & _
            Convert.ToBase64String(provider.IV)) Then
                e.Dispose()
                provider.Clear()

                Throw New ArgumentException("The password specified is invalid.")
            End If

            '
            ' Open output file
            '

            ' If this fails, the Catch below closes the input file.
            fs2 = New FileStream(outFile, FileMode.Create, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)

            ' Create decrypting stream
            Dim cs As New CryptoStream(fs2, provider.CreateDecryptor(), CryptoStreamMode.Write)

            ' Keep reading and processing until EOF...
            Do While bytesReadTotal < length
                ' How far have we gone?
                bytesRead = fs.Read(buffer, 0, buffer.Length)
                bytesReadTotal += bytesRead

                e.BytesThisCycleInternal = bytesRead                        ' How many bytes this cycle?
                e.BytesDoneInternal = bytesReadTotal                        ' Total number of bytes completed thus far
                cs.Write(buffer, 0, bytesRead)
                e.EndTimeInternal = Now

                RaiseEvent CryptoProgress(Me, e)

                If e.Cancel Then Exit Do
            Loop

            ' A cancelled run stops short of the padded last block, so that block is not flushed.
            If Not e.Cancel Then
                cs.FlushFinalBlock()
                cs.Close()

                cs.Clear()
            End If

            '
            ' Close files
            '

            fs2.Close()
            fs.Close()
            provider.Clear()

            '
            ' If cancelled, delete destination file
            '

            If e.Cancel Then
                File.Delete(outFile)
            End If

            e.EndTimeInternal = Now
            RaiseEvent CryptoCompleted(Me, e)

            e.Dispose()

        Catch
            If fs2 IsNot Nothing Then fs2.Close()
            fs.Close()
            Throw
        End Try
    End Sub

#End Region
#Region " HashFileToBase64String "

    ''' <overloads>Returns the specified file as a hash Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified file as a hash Base-64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <returns>Specified file as a hash Base-64 string.</returns>

    Public Function HashFileToBase64String(ByVal file As String) As String
        Return HashFileToBase64String(file, Nothing, Nothing)
    End Function

    ''' <overloads>Returns the specified file as a hash Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified file as a hash Base-64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm provider.</param>
    ''' <returns>Specified file as a hash Base-64 string.</returns>

    Public Function HashFileToBase64String(ByVal file As String, ByVal provider As HashAlgorithm) As String
        Return HashFileToBase64String(file, provider, Nothing)
    End Function

    ''' <overloads>Returns the specified file as a hash Base-64 string.</overloads>
    ''' <summary>
    ''' Returns the specified file as a hash Base-64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm provider.</param>
    ''' <param name="bufferSize">The size of the buffer in kilobytes to use.</param>
    ''' <returns>Specified file as a hash Base-64 string.</returns>

    Public Function HashFileToBase64String(ByVal file As String, ByVal provider As HashAlgorithm, ByVal bufferSize As Integer) As String
        Dim s As String = Nothing

        If bufferSize = Nothing Then bufferSize = 256

        '
        ' Validate parameters
        '

        If file Is Nothing OrElse file = "" Then Throw New ArgumentNullException("file", "'file' should not be Nothing (null in C#) or String.Empty.")
        If Not IO.File.Exists(file) Then Throw New FileNotFoundException("The specified file does not exist.")

        '
        ' Get file
        '

        Dim fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None, bufferSize * 1024 - 1)
        If fs.Length = 0 Then
            fs.Close()
            Throw New ArgumentException("The file length cannot be 0.")
        End If

        '
        ' Ensure provider
        '

        If provider Is Nothing Then provider = New MD5CryptoServiceProvider()

        '
        ' Setup variables
        '

        Dim array(bufferSize * 1024 - 1), output(bufferSize * 1024 - 1) As Byte, bytesRead As Integer, bytesReadTotal As Long

        Dim e As CryptoEventArgs = New CryptoEventArgs()

        e.StartTimeInternal = Now                                       ' Start the timer
        e.StatusDescriptionInternal = "Calculating hash value for " & _
            file                                                        ' Describe the status
        Dim length As Long = fs.Length

        e.BytesTotalInternal = length                                   ' Update information

        RaiseEvent CryptoStarted(Me, e)

        Do While bytesReadTotal < length
            bytesRead = fs.Read(array, 0, array.Length)
            bytesReadTotal += bytesRead

            e.BytesThisCycleInternal = bytesRead                        ' How many bytes this cycle?
            e.BytesDoneInternal = bytesReadTotal                        ' Total number of bytes completed thus far

            '
            ' Determine if this is the last cycle
            ' If it is, use TransformFinalBlock else use TransformBlock
            '
            If bytesReadTotal <> length Then
                provider.TransformBlock(array, 0, bytesRead, output, 0)
            Else
                provider.TransformFinalBlock(array, 0, bytesRead)
            End If
            e.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, e)

            If e.Cancel Then Exit Do
        Loop

        fs.Close()

        '
        ' If cancelled, don't try to retrieve the hash value
        ' because TransformFinalBlock was not called
        '

        If Not e.Cancel Then s = Convert.ToBase64String(provider.Hash)

        provider.Clear()

        e.EndTimeInternal = Now
        RaiseEvent CryptoCompleted(Me, e)

        e.Dispose()

        Return s

    End Function

#End Region
#Region " OverwriteFile "

    ''' <overloads>Overwrites a file.</overloads>
    ''' <summary>
    ''' Overwrites a file.
    ''' </summary>
    ''' <param name="[file]">The file to overwrite.</param>

    Public Sub OverwriteFile(ByVal file As String)
        OverwriteFile(file, Nothing, True)
    End Sub

    ''' <overloads>Overwrites a file.</overloads>
    ''' <summary>
    ''' Overwrites a file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The size of the buffer in kilobytes to use.</param>

    Public Sub OverwriteFile(ByVal file As String, ByVal bufferSize As Integer)
        OverwriteFile(file, bufferSize, True)
    End Sub

    ''' <overloads>Overwrites a file.</overloads>
    ''' <summary>
    ''' Overwrites a file.
    ''' </summary>
    ''' <param name="[file]">The file to overwrite.</param>
    ''' <param name="deleteFile">Determines whether to delete the file after overwriting.</param>

    Public Sub OverwriteFile(ByVal file As String, ByVal deleteFile As Boolean)
        OverwriteFile(file, Nothing, deleteFile)
    End Sub

    ''' <overloads>Overwrites a file.</overloads>
    ''' <summary>
    ''' Overwrites a file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The size of the buffer in kilobytes to use.</param>
    ''' <param name="deleteFile">Determines whether to delete the file after overwriting.</param>

    Public Sub OverwriteFile(ByVal file As String, ByVal bufferSize As Integer, ByVal deleteFile As Boolean)
        Dim length, bytesReadTotal As Long

        If bufferSize = Nothing Then bufferSize = 256

        '
        ' Validate parameters
        '

        If file Is Nothing OrElse file = "" Then Throw New ArgumentNullException("file", "'file' should not be Nothing (null in C#) or String.Empty.")
        If Not IO.File.Exists(file) Then Throw New FileNotFoundException("The specified file does not exist.")

        '
        ' Get file
        '

        Dim fs As New FileStream(file, FileMode.Open, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)
        If fs Is Nothing Then Throw New IOException("The file could not be opened for overwriting.")


        ' Check for 0 length files
        If fs.Length = 0 Then
            fs.Close()
            If deleteFile Then
                DeleteFromDisk(file)
                Exit Sub
            End If
        Else

            '
            ' Setup variables
            '

            Dim r As RandomNumberGenerator = RandomNumberGenerator.Create(), _
            array(bufferSize * 1024 - 1) As Byte

            r.GetBytes(array)

            Dim e As CryptoEventArgs = New CryptoEventArgs()

            e.StartTimeInternal = Now                                       ' Start the timer
            e.StatusDescriptionInternal = "Overwriting " & file & _
                " with random bytes"                                        ' Describe the status

            length = fs.Length

            e.BytesTotalInternal = length                               ' Update information

            RaiseEvent CryptoStarted(Me, e)

            ' Keep looping until an exit condition is found
            Do
                ' Check if we need to resize array to avoid overwriting bytes past EOF
                If length - bytesReadTotal < array.Length Then
                    array = New Byte(Convert.ToInt32(length - bytesReadTotal - 1)) {}
                    r.GetBytes(array)
                End If

                ' Write blah
                fs.Write(array, 0, array.Length)
                bytesReadTotal += array.Length

                ' Update event args
                e.BytesThisCycleInternal = array.Length     ' How many bytes this cycle?
                e.BytesDoneInternal = bytesReadTotal               ' Total number of bytes completed thus far
                e.EndTimeInternal = Now

                RaiseEvent CryptoProgress(Me, e)

                ' Should we stop?
                If e.Cancel Then Exit Do

                ' Exit condition
            Loop While bytesReadTotal < length

            ' Close out
            fs.Close()

            If Not e.Cancel Then
                '====================================================================================
                fs = New FileStream(file, FileMode.Open, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)
                array = New Byte(bufferSize * 1024 - 1) {}

                For i As Integer = 0 To array.Length - 1
                    array(i) = &HFF
                Next
                e = New CryptoEventArgs()

                e.StartTimeInternal = Now                                       ' Start the timer
                e.StatusDescriptionInternal = "Overwriting " & file & _
                    " with byte 255"                                        ' Describe the status

                length = fs.Length

                e.BytesTotalInternal = length                               ' Update information

                RaiseEvent CryptoStarted(Me, e)

                bytesReadTotal = Nothing
                Do While bytesReadTotal < length
                    ' Check if we need to resize array to avoid overwriting bytes past EOF
                    If length - bytesReadTotal < array.Length Then
                        array = New Byte(Convert.ToInt32(length - bytesReadTotal - 1)) {}

                        For i As Integer = 0 To array.Length - 1
                            array(i) = &HFF
                        Next
                    End If

                    fs.Write(array, 0, array.Length)
                    bytesReadTotal += array.Length

                    ' Update event args
                    e.BytesThisCycleInternal = array.Length                         ' How many bytes this cycle?
                    e.BytesDoneInternal = bytesReadTotal
                    e.EndTimeInternal = Now

                    RaiseEvent CryptoProgress(Me, e)

                    ' Exit condition or cancelled?
                    If e.Cancel Then Exit Do
                Loop
                fs.Close()
            End If
            '====================================================================================

            If Not e.Cancel Then
                '====================================================================================
                fs = New FileStream(file, FileMode.Open, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)
                array = New Byte(bufferSize * 1024 - 1) {}

                e = New CryptoEventArgs()

                e.StartTimeInternal = Now                                       ' Start the timer
                e.StatusDescriptionInternal = "Overwriting " & file & _
                    " with byte 0"                                        ' Describe the status

                length = fs.Length

                e.BytesTotalInternal = length                               ' Update information

                RaiseEvent CryptoStarted(Me, e)

                bytesReadTotal = Nothing
                Do While bytesReadTotal < length
                    ' Check if we need to resize array to avoid overwriting bytes past EOF
                    If length - bytesReadTotal < array.Length Then
                        array = New Byte(Convert.ToInt32(length - bytesReadTotal - 1)) {}
                    End If

                    fs.Write(array, 0, array.Length)
                    bytesReadTotal += array.Length

                    ' Update event args
                    e.BytesThisCycleInternal = array.Length                         ' How many bytes this cycle?
                    e.BytesDoneInternal = bytesReadTotal
                    e.EndTimeInternal = Now

                    RaiseEvent CryptoProgress(Me, e)

                    ' Exit condition or cancelled?
                    If e.Cancel Then Exit Do
                Loop

                fs.Close()
            End If
            '====================================================================================

            ' Destroy the file
            If deleteFile AndAlso Not e.Cancel Then DeleteFromDisk(file)

            e.EndTimeInternal = Now
            RaiseEvent CryptoCompleted(Me, e)

            e.Dispose()
        End If
    End Sub

#End Region
#Region " DeleteFromDisk "

    ''' <summary>
    ''' Renames and deletes a file or folder from disk. Ensures that the file or folder cannot be recovered.
    ''' </summary>
    ''' <param name="path">The path to the file or folder to destroy.</param>

    Public Sub DeleteFromDisk(ByVal path As String)

        '
        ' Destroy a folder
        '

        If Directory.Exists(path) Then

            '
            ' Delete only folders that don't have 
            ' files or sub-folders in them.
            '

            If Directory.GetFileSystemEntries(path).Length = 0 Then

                ' Initialize the length of the folder to keep the
                ' temporary name at the same length
                Dim length As Integer = IO.Path.GetFileName(path).Length, _
                    randomBase64 As String

                '
                ' Rename folder 25 times
                '

                For i As Integer = 1 To 25

                    ' Get a random string to use as a temporary name
                    randomBase64 = HashStringToBase64String(path)

                    ' Remove invalid characters and keep the same length
                    For Each c As Char In IO.Path.GetInvalidPathChars
                        randomBase64 = randomBase64.Replace(c, "")
                    Next
                    ' Replace common path characters with nothing
                    randomBase64 = randomBase64.Replace("\", "")
                    randomBase64 = randomBase64.Replace("/", "")
                    Try
                        randomBase64 = randomBase64.Substring(0, length)
                    Catch
                    End Try

                    ' Rename the directory
                    Directory.Move(path, IO.Path.GetDirectoryName(path) & "\" & randomBase64)

                    ' Update the path to reflect the new name
                    path = IO.Path.GetDirectoryName(path) & "\" & randomBase64

                Next

                '
                ' Delete the Folder
                ' 

                Directory.Delete(path)

            Else
                ' Folder must be empty, so throw an error
                Throw New Exception("The folder still contains files and/or sub-folders.")
            End If

            '
            ' Destroy a file
            '

        ElseIf File.Exists(path) Then


            ' Initialize the length of the folder to keep the
            ' temporary name at the same length
            Dim length As Integer = IO.Path.GetFileName(path).Length, _
            randomBase64 As String

            '
            ' Rename the file 25 times
            '

            For i As Integer = 1 To 25

                ' Get a random string to use as a temporary name
                randomBase64 = HashStringToBase64String(path)

                ' Remove invalid characters and keep the same length
                For Each c As Char In IO.Path.GetInvalidPathChars
                    randomBase64 = randomBase64.Replace(c, "")
                Next
                ' Replace common path characters with nothing
                randomBase64 = randomBase64.Replace("\", "")
                randomBase64 = randomBase64.Replace("/", "")
                Try
                    randomBase64 = randomBase64.Substring(0, length)
                Catch
                End Try

                ' Rename the file
                File.Move(path, IO.Path.GetDirectoryName(path) & "\" & randomBase64)

                ' Update the path to reflect the new name
                path = IO.Path.GetDirectoryName(path) & "\" & randomBase64

            Next

            '
            ' Delete the file
            '

            File.Delete(path)

        End If

    End Sub

#End Region
#End Region
#Region " Delegates "

    Public Delegate Sub CryptoStartedEventHandler(ByVal sender As Object, ByVal e As CryptoEventArgs)
    Public Delegate Sub CryptoProgressEventHandler(ByVal sender As Object, ByVal e As CryptoEventArgs)
    Public Delegate Sub CryptoCompletedEventHandler(ByVal sender As Object, ByVal e As CryptoEventArgs)

#End Region

End Class
