Imports Microsoft.Win32

Public Class MainTests
    ''' <summary>
    ''' Runs the program's entry point with no arguments, as a start without a file does; most tests
    ''' hand it to Answering.
    ''' </summary>
    Private Shared ReadOnly Program As Action = Sub() FileBarricader_2006_Mobile.Main.Main(New String() {})

    <Fact> Sub StartRegistersFbmAndOpensMainWindow()
        ' Both keys are removed first, with False so that absent keys raise nothing, so the
        ' assertions below prove that a start writes them anew.
        Registry.ClassesRoot.DeleteSubKeyTree(".fbm", False)
        Registry.ClassesRoot.DeleteSubKeyTree("fbmfile", False)
        Answering(Program,
                  Sub(f)
                      Dim main As frmMain = Assert.IsType(Of frmMain)(f)
                      Assert.NotNull(main.picEncrypt.Image)
                      Assert.NotNull(main.Icon)
                      ' Each answer runs on the form's own thread, so controls can be read and
                      ' clicked directly.
                      Assert.Equal(New String() {"File", "Exit"}, main.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
                      main.Close()
                  End Sub)
        Dim exe As String = GetType(frmMain).Assembly.GetModules()(0).FullyQualifiedName
        Assert.Equal("fbmfile", Registry.ClassesRoot.OpenSubKey(".fbm").GetValue(""))
        Assert.Equal(exe & ",0", Registry.ClassesRoot.OpenSubKey("fbmfile\DefaultIcon").GetValue(""))
        ' The command quotes both the path and the %1 placeholder, so a path with spaces stays one
        ' argument.
        Assert.Equal("""" & exe & """ ""%1""", Registry.ClassesRoot.OpenSubKey("fbmfile\Shell\Open\Command").GetValue(""))
    End Sub

    <Fact> Sub AboutOpensFrmAboutAndOkClosesIt()
        Answering(Program,
                  Sub(f)
                      ' Clicking About brings up the about box, which the timer hands to the
                      ' second answer; the main form is closed only after this click returns.
                      DirectCast(f, frmMain).mnuAbout.PerformClick()
                      f.Close()
                  End Sub,
                  Sub(about)
                      Assert.Equal("FileBarricader™ 2006 Mobile", Assert.IsType(Of frmAbout)(about).lblName.Text)
                      DirectCast(about, frmAbout).mnuOK.PerformClick()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Every instance gets its own folder, and the constructor writes a.txt with these 20 ASCII
    ''' bytes before each test.
    ''' </summary>
    Private ReadOnly folder As String = NewFolder()
    Private ReadOnly file As String = Path.Combine(folder, "a.txt")
    Private ReadOnly bytes As Byte() = Text.Encoding.ASCII.GetBytes("The bytes of a file.")
    ''' <summary>
    ''' Exact text of the question asked before the original is overwritten and deleted; the tests
    ''' answer it Yes or No.
    ''' </summary>
    Private Const AskDelete As String = "Do you want to securely overwrite and delete the original file?"

    Public Sub New()
        IO.File.WriteAllBytes(file, bytes)
    End Sub

    ''' <summary>
    ''' Leaves only a.txt.fbm in the folder, so a decryption test can show that it brings the plain
    ''' file back.
    ''' </summary>
    Private Sub Encrypt()
        Dim crypto As New Crypto
        crypto.EncryptFile(file, file & ".fbm", "secret", Nothing, 32)
        IO.File.Delete(file)
    End Sub

    Private Shared Sub Start(ByVal main As frmMain, ByVal password As String)
        main.txtPassword.Text = password
        main.txtConfirm.Text = password
        main.btnStart.PerformClick()
    End Sub

    <Fact> Sub EncryptWritesFbmAndYesDeletesTheOriginal()
        Answering(Program,
                  Sub(f)
                      Dim main As frmMain = DirectCast(f, frmMain)
                      ' Answers are used in order: the first Pick goes to the delete menu's dialog
                      ' and the second to the encrypt menu's, after which txtFile must hold the
                      ' file.
                      main.mnuDelete.PerformClick()
                      main.mnuEncrypt.PerformClick()
                      Assert.Equal(file, main.txtFile.Text)
                      ' Start stays disabled until both boxes are filled and match exactly; secret
                      ' and secreT differ only in case.
                      Assert.False(main.btnStart.Enabled)
                      main.txtPassword.Text = "secret"
                      Assert.False(main.btnStart.Enabled)
                      main.txtConfirm.Text = "secreT"
                      Assert.False(main.btnStart.Enabled)
                      Start(main, "secret")
                      Assert.True(IO.File.Exists(file & ".fbm"))
                      Assert.False(IO.File.Exists(file))
                      ' Choosing the .fbm for encryption is refused with a message, after which
                      ' the file box is cleared and Start disabled again.
                      main.mnuEncrypt.PerformClick()
                      Assert.Equal("", main.txtFile.Text)
                      Assert.False(main.btnStart.Enabled)
                      main.Close()
                  End Sub,
                  Pick(file),
                  Pick(file),
                  Reply(AskDelete, "Yes"),
                  Reply("Encryption has been completed!", "OK"),
                  Pick(file & ".fbm"),
                  Reply("The selected file is already encrypted and cannot be encrypted again.", "OK"))
        Assert.Equal(New String() {file & ".fbm"}, Directory.GetFiles(folder))
    End Sub

    <Fact> Sub DecryptRestoresTheFileAndRefusesAWrongPassword()
        Encrypt()
        Answering(Program,
                  Sub(f)
                      Dim main As frmMain = DirectCast(f, frmMain)
                      main.mnuDecrypt.PerformClick()
                      ' A wrong password is reported and must not create the plain file.
                      Start(main, "wrong")
                      Assert.False(IO.File.Exists(file))
                      main.mnuDecrypt.PerformClick()
                      Start(main, "secret")
                      main.Close()
                  End Sub,
                  Pick(file & ".fbm"),
                  Reply("The password specified is invalid.", "OK"),
                  Pick(file & ".fbm"),
                  Reply(AskDelete, "No"),
                  Reply("Decryption has been completed!", "OK"))
        ' After No to the delete question, the decrypted file must hold the original 20 bytes.
        Assert.Equal(bytes, IO.File.ReadAllBytes(file))
    End Sub

    <Fact> Sub SecurelyDeleteRemovesTheFile()
        Answering(Program,
                  Sub(f)
                      Dim main As frmMain = DirectCast(f, frmMain)
                      main.mnuDelete.PerformClick()
                      ' Deletion needs no password: Start is clicked with both boxes empty.
                      main.btnStart.PerformClick()
                      main.Close()
                  End Sub,
                  Pick(file),
                  Reply("Deletion has been completed!", "OK"))
        Assert.Empty(Directory.GetFileSystemEntries(folder))
    End Sub

    <Fact> Sub OpenWithAnFbmDecryptsIt()
        Encrypt()
        ' With an .fbm path as the argument, as the registered open command passes it, the program
        ' starts in decrypt mode with the file already chosen, so no Pick answer is needed.
        Answering(Sub() FileBarricader_2006_Mobile.Main.Main(New String() {file & ".fbm"}),
                  Sub(f)
                      Dim main As frmMain = DirectCast(f, frmMain)
                      Assert.Equal(file & ".fbm", main.txtFile.Text)
                      Assert.True(main.picDecrypt.Visible)
                      Start(main, "secret")
                      main.Close()
                  End Sub,
                  Reply(AskDelete, "No"),
                  Reply("Decryption has been completed!", "OK"))
        Assert.Equal(bytes, IO.File.ReadAllBytes(file))
    End Sub

    <Fact> Sub ExitAsksAndYesEndsTheProgram()
        Const AskExit As String = "Do you want to exit FileBarricader™ 2006 Mobile?"
        Answering(Program,
                  Sub(f)
                      DirectCast(f, frmMain).mnuExit.PerformClick()
                      ' No keeps the main window open; the second click, answered Yes, ends the
                      ' program, which lets Answering's thread finish.
                      Assert.True(f.Visible)
                      DirectCast(f, frmMain).mnuExit.PerformClick()
                  End Sub,
                  Reply(AskExit, "No"),
                  Reply(AskExit, "Yes"))
    End Sub
End Class
