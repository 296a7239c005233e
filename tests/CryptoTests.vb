Imports System.Security.Cryptography

Public Class CryptoTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test writes its files into a fresh,
    ''' empty temporary folder.
    ''' </summary>
    Private ReadOnly folder As String = NewFolder()

    Private Function NewFile(ByVal name As String, ByVal length As Integer) As String
        ' Bounds are inclusive, so the array holds exactly length bytes; a length of 0 gives an
        ' upper bound of -1 and an empty array, which the empty-file check at the end relies on.
        Dim bytes(length - 1) As Byte
        ' Seeding with the length gives the same content on every run for a given size, so a
        ' failing case repeats.
        Call New Random(length).NextBytes(bytes)
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllBytes(file, bytes)
        Return file
    End Function

    <Fact> Sub ProgressReportsEncryptingUpTo100PercentAndCancelDeletesTheOutput()
        Dim file As String = NewFile("a.txt", 100000)
        Dim crypto As New Crypto
        Dim status As String = Nothing, percentages As New List(Of Double)
        AddHandler crypto.CryptoProgress, Sub(sender, e)
                                              status = e.StatusDescription
                                              percentages.Add(e.PercentageDone)
                                          End Sub
        ' The handler keeps only the last status but every percentage; four reports are expected,
        ' the last exactly 100 and the first strictly between 0 and 100.
        crypto.EncryptFile(file, file & ".fbm", "secret", Nothing, 32)
        Assert.Equal("Encrypting " & file, status)
        Assert.Equal(4, percentages.Count)
        Assert.Equal(100.0, percentages.Last())
        Assert.True(percentages(0) > 0 AndAlso percentages(0) < 100)

        ' The first handler stays attached and keeps recording; this one cancels at the first
        ' report, and a cancelled run must leave no output file in either direction.
        AddHandler crypto.CryptoProgress, Sub(sender, e) e.Cancel = True
        crypto.EncryptFile(file, file & ".2.fbm", "secret", Nothing, 32)
        Assert.False(IO.File.Exists(file & ".2.fbm"))
        ' The input is the .fbm from the first, uncancelled run, so the missing output can only
        ' come from the cancel.
        crypto.DecryptFile(file & ".fbm", file & ".out", "secret", 32)
        Assert.False(IO.File.Exists(file & ".out"))
    End Sub

    <Fact> Sub FileRoundTripsWithDesRc2AndTripleDes()
        Dim file As String = NewFile("b.txt", 5000)
        Dim crypto As New Crypto
        ' Each pass writes over the .fbm and .out of the pass before, and decryption is given no
        ' provider, so the encrypted file alone must be enough to decrypt it.
        For Each provider As SymmetricAlgorithm In New SymmetricAlgorithm() {New DESCryptoServiceProvider(), New RC2CryptoServiceProvider(), New TripleDESCryptoServiceProvider()}
            crypto.EncryptFile(file, file & ".fbm", "secret", provider)
            crypto.DecryptFile(file & ".fbm", file & ".out", "secret")
            Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(file & ".out"))
        Next
    End Sub

    <Fact> Sub HashStringIsMd5OfTheAsciiBytes()
        ' The expected value is computed here with the framework's MD5 over the ASCII bytes, and
        ' both the raw and the Base64 results are checked against it.
        Dim md5 As Byte() = New MD5CryptoServiceProvider().ComputeHash(Text.Encoding.ASCII.GetBytes("password"))
        Assert.Equal(md5, New Crypto().HashStringToByteArray("password"))
        Assert.Equal(Convert.ToBase64String(md5), New Crypto().HashStringToBase64String("password"))
    End Sub

    <Fact> Sub StringRoundTripsAndRefusesAWrongPassword()
        Dim crypto As New Crypto
        Dim encrypted As String = crypto.EncryptStringToBase64String("a secret note", "secret")
        Assert.Equal("a secret note", crypto.DecryptStringFromBase64String(encrypted, "secret"))
        Assert.Equal("Grüße, 東京", crypto.DecryptStringFromBase64String(crypto.EncryptStringToBase64String("Grüße, 東京", "secret"), "secret"))
        ' AES is refused with an ArgumentException, while the file test shows DES, RC2 and
        ' TripleDES accepted.
        Assert.Throws(Of ArgumentException)(Sub() crypto.EncryptStringToBase64String("a secret note", "secret", New AesManaged()))
        Assert.Equal("The password specified is invalid.", Assert.Throws(Of ArgumentException)(Sub() crypto.DecryptStringFromBase64String(encrypted, "other")).Message)
    End Sub

    <Fact> Sub HashFileIsMd5OfTheFile()
        Dim file As String = NewFile("c.txt", 70000)
        Assert.Equal(Convert.ToBase64String(New MD5CryptoServiceProvider().ComputeHash(IO.File.ReadAllBytes(file))), New Crypto().HashFileToBase64String(file, Nothing, 32))
    End Sub

    <Fact> Sub OverwriteWithoutDeleteKeepsTheLengthAndChangesTheBytes()
        Dim file As String = NewFile("d.txt", 5000)
        Dim before As Byte() = IO.File.ReadAllBytes(file)
        Call New Crypto().OverwriteFile(file, False)
        Dim after As Byte() = IO.File.ReadAllBytes(file)
        Assert.Equal(before.Length, after.Length)
        ' xUnit compares arrays element by element, so this fails only if the overwrite left every
        ' byte as it was.
        Assert.NotEqual(before, after)
    End Sub

    <Fact> Sub DeleteFromDiskRemovesAnEmptyFolderAndRefusesAFullOne()
        Dim empty As String = Path.Combine(folder, "empty")
        Directory.CreateDirectory(empty)
        Call New Crypto().DeleteFromDisk(empty)
        Assert.Empty(Directory.GetFileSystemEntries(folder))

        Dim file As String = NewFile("e.txt", 10)
        ' Assert.Throws matches the exact type, so a plain Exception is required, not a subclass;
        ' a folder holding only a subfolder must be refused the same way.
        Assert.Throws(Of Exception)(Sub() Call New Crypto().DeleteFromDisk(folder))
        Assert.True(IO.File.Exists(file))

        Dim parent As String = Path.Combine(folder, "parent")
        Directory.CreateDirectory(Path.Combine(parent, "child"))
        Assert.Throws(Of Exception)(Sub() Call New Crypto().DeleteFromDisk(parent))
        Assert.True(Directory.Exists(parent))
    End Sub

    <Fact> Sub RefusesAMissingFileAnEmptyPasswordAnUnknownProviderAWrongPasswordAndAnEmptyFileToDecrypt()
        Dim crypto As New Crypto
        Assert.Throws(Of FileNotFoundException)(Sub() crypto.EncryptFile(Path.Combine(folder, "missing"), Path.Combine(folder, "out"), "secret"))
        Dim file As String = NewFile("f.txt", 10)
        Assert.Throws(Of ArgumentNullException)(Sub() crypto.EncryptFile(file, file & ".fbm", ""))
        Assert.Throws(Of ArgumentException)(Sub() crypto.EncryptFile(file, file & ".fbm", "secret", New AesManaged()))
        Dim before As Byte() = IO.File.ReadAllBytes(file)
        crypto.EncryptFile(file, file & ".fbm", "secret")
        ' The output path is the original plain file, so the next assertion checks that a failed
        ' decryption leaves an existing output untouched.
        Assert.Equal("The password specified is invalid.", Assert.Throws(Of ArgumentException)(Sub() crypto.DecryptFile(file & ".fbm", file, "wrong")).Message)
        Assert.Equal(before, IO.File.ReadAllBytes(file))
        Dim empty As String = NewFile("g.fbm", 0)
        ' NewFile with length 0 writes an empty file, and the message is compared word for word.
        Assert.Equal("The file length cannot be 0.", Assert.Throws(Of ArgumentException)(Sub() crypto.DecryptFile(empty, Path.Combine(folder, "g"), "secret")).Message)
    End Sub
End Class
