Imports Microsoft.Win32

Public Class MainTests
    Private Shared ReadOnly Program As Action = Sub() FileBarricader_2006_Mobile.Main.Main(New String() {})

    <Fact> Sub StartRegistersFbmAndOpensMainWindow()
        Registry.ClassesRoot.DeleteSubKeyTree(".fbm", False)
        Registry.ClassesRoot.DeleteSubKeyTree("fbmfile", False)
        Answering(Program,
                  Sub(f)
                      Dim main As frmMain = Assert.IsType(Of frmMain)(f)
                      Assert.NotNull(main.picEncrypt.Image)
                      Assert.NotNull(main.Icon)
                      Assert.Equal(New String() {"File", "Exit"}, main.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
                      main.Close()
                  End Sub)
        Dim exe As String = GetType(frmMain).Assembly.GetModules()(0).FullyQualifiedName
        Assert.Equal("fbmfile", Registry.ClassesRoot.OpenSubKey(".fbm").GetValue(""))
        Assert.Equal(exe & ",0", Registry.ClassesRoot.OpenSubKey("fbmfile\DefaultIcon").GetValue(""))
        Assert.Equal("""" & exe & """ ""%1""", Registry.ClassesRoot.OpenSubKey("fbmfile\Shell\Open\Command").GetValue(""))
    End Sub

    <Fact> Sub AboutOpensFrmAboutAndOkClosesIt()
        Answering(Program,
                  Sub(f)
                      DirectCast(f, frmMain).mnuAbout.PerformClick()
                      f.Close()
                  End Sub,
                  Sub(about)
                      Assert.Equal("FileBarricader™ 2006 Mobile", Assert.IsType(Of frmAbout)(about).lblName.Text)
                      DirectCast(about, frmAbout).mnuOK.PerformClick()
                  End Sub)
    End Sub
End Class
