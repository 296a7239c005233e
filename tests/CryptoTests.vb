Imports System.Security.Cryptography

Public Class CryptoTests
    Private ReadOnly folder As String = NewFolder()

    Private Function NewFile(ByVal name As String, ByVal length As Integer) As String
        Dim bytes(length - 1) As Byte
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
        crypto.EncryptFile(file, file & ".fbm", "secret", Nothing, 32)
        Assert.Equal("Encrypting " & file, status)
        Assert.Equal(4, percentages.Count)
        Assert.Equal(100.0, percentages.Last())
        Assert.True(percentages(0) > 0 AndAlso percentages(0) < 100)

        AddHandler crypto.CryptoProgress, Sub(sender, e) e.Cancel = True
        crypto.EncryptFile(file, file & ".2.fbm", "secret", Nothing, 32)
        Assert.False(IO.File.Exists(file & ".2.fbm"))
    End Sub
End Class
