''' <summary>
''' Registers the .fbm extension with the Windows shell so that opening such a file launches this
''' executable with the file's path, then shows the main form. With no arguments the form opens as
''' is; with a path it is preset to decrypt that file before its message loop starts.
''' </summary>
Module Main
    Public Sub Main(ByVal args() As String)
        'Register the filetype -------------------------------------------------
        Try
            ' The running module's path serves as both the icon source (index 0) and the open
            ' command target; any registry failure, such as lacking rights to write ClassesRoot,
            ' is swallowed so the form still opens.
            Dim ApplicationPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".fbm")
            Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(".fbm", True).SetValue("", "fbmfile")
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("fbmfile")
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("fbmfile\DefaultIcon")
            Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("fbmfile\DefaultIcon", True).SetValue("", ApplicationPath & ",0")
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("fbmfile\Shell")
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("fbmfile\Shell\Open")
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("fbmfile\Shell\Open\Command")
            ' Quoting both the executable and %1 keeps paths containing spaces as one argument,
            ' which then arrives here as args(0).
            Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("fbmfile\Shell\Open\Command", True).SetValue("", """" & ApplicationPath & """ ""%1""")
        Catch
        End Try
        'END FILETPYPE SETUP ---------------------------------------------------

        If args Is Nothing OrElse args.Length = 0 Then
            Application.Run(New frmMain)
        Else
            Dim tempfrmMain As New frmMain

            ' Only the first argument is used; any others are ignored.
            tempfrmMain.txtFile.Text = args(0)
            tempfrmMain._action = "decrypt"
            tempfrmMain.picDelete.Visible = False
            tempfrmMain.picDecrypt.Visible = True
            tempfrmMain.picEncrypt.Visible = False
            tempfrmMain.lblStatus.Text = "Enter your password then click the ""Start"" button below when you are ready to decrypt the file."

            Application.Run(tempfrmMain)
            ' Runs once Application.Run returns, which is after the form has closed.
            tempfrmMain.Dispose()
        End If

    End Sub
End Module
