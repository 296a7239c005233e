' Main window that encrypts, decrypts or overwrites a chosen file through a Crypto object. A menu
' handler picks the file, records the mode in _action and sets which picture and password boxes
' show. txt_Changed enables Start from _action and the text boxes. The Start handler runs the
' chosen operation, shows progress from the CryptoProgress event, optionally overwrites the source
' file, then resets the form and reports success from the value _action still holds.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Read by txt_Changed and the Start handler; it is set only by the menu handlers and cleared
    ''' when an operation throws.
    ''' </summary>
    Friend _action As String
    ''' <summary>
    ''' WithEvents connects CryptoProgress to the handler below; the Start handler replaces it with
    ''' a new instance on every run.
    ''' </summary>
    Private WithEvents _crypto As Crypto
    'action = "encrypt"/"decrypt"/"delete"

    Private Sub txt_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged, txtConfirm.TextChanged, txtFile.TextChanged

        ' Deleting needs no password, so it checks only that a file is chosen; encrypt and
        ' decrypt also check the password fields.
        If _action = "delete" Then
            ' Any non-empty path passes; unlike encrypt and decrypt, the file is not checked for
            ' existence here.
            btnStart.Enabled = txtFile.Text <> ""
        ElseIf txtConfirm.Text = "" OrElse txtFile.Text = "" OrElse txtPassword.Text = "" Then
            btnStart.Enabled = False
        ElseIf txtPassword.Text <> txtConfirm.Text Then
            btnStart.Enabled = False
        ElseIf Not System.IO.File.Exists(txtFile.Text) Then
            btnStart.Enabled = False
        Else
            btnStart.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Raised while a Crypto call is still running, so the form updates on the same thread before
    ''' the work continues.
    ''' </summary>
    Private Sub _crypto_CryptoProgress(ByVal sender As Object, ByVal e As CryptoEventArgs) Handles _crypto.CryptoProgress

        ' For example, 42.5 percent at 2048 bytes per second shows "42.50% @ 2.00 KB/s." under the
        ' status description.
        lblStatus.Text = e.StatusDescription & "." & vbCrLf & e.PercentageDone.ToString("#,##0.00") & "% @ " & (e.BytesPerSecond / 1024).ToString("#,##0.00") & " KB/s."
        pgbProgress.Value = Convert.ToInt32(e.PercentageDone)
        ' Lets the label and bar repaint before control returns to the running Crypto call.
        Application.DoEvents()

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        picDecrypt.BackColor = Color.White
        picDelete.BackColor = Color.White
        picEncrypt.BackColor = Color.White

    End Sub

    Private Sub mnuEncrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEncrypt.Click

        openFileDialog.Filter = "All files|*.*"

        If openFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' ToLower makes the check case-insensitive, so ".FBM" is refused too; on refusal txtFile
        ' and _action keep their earlier values.
        If System.IO.Path.GetExtension(openFileDialog.FileName).ToLower = ".fbm" Then
            System.Windows.Forms.MessageBox.Show("The selected file is already encrypted and cannot be encrypted again.", "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            btnStart.Enabled = False
            Exit Sub
        End If

        txtFile.Text = openFileDialog.FileName

        _action = "encrypt"
        ' txtFile changed before _action was set, or not at all, so Start is checked again here.
        txt_Changed(Nothing, Nothing)

        picDelete.Visible = False
        picDecrypt.Visible = False
        picEncrypt.Visible = True

        txtPassword.Enabled = True
        txtConfirm.Enabled = True

        lblStatus.Text = "Enter your password then click the ""Start"" button below when you are ready to encrypt the file."

    End Sub

    Private Sub mnuDecrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDecrypt.Click

        openFileDialog.Filter = "FileBarricader™ 2006 Mobile files|*.fbm"

        If openFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        txtFile.Text = openFileDialog.FileName

        _action = "decrypt"
        ' txtFile changed before _action was set, or not at all, so Start is checked again here.
        txt_Changed(Nothing, Nothing)

        picDelete.Visible = False
        picDecrypt.Visible = True
        picEncrypt.Visible = False

        txtPassword.Enabled = True
        txtConfirm.Enabled = True

        lblStatus.Text = "Enter your password then click the ""Start"" button below when you are ready to decrypt the file."

    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        openFileDialog.Filter = "All files|*.*"

        If openFileDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' Always non-empty after OK, which is why Start is enabled directly instead of through
        ' txt_Changed.
        txtFile.Text = openFileDialog.FileName

        _action = "delete"

        picDelete.Visible = True
        picDecrypt.Visible = False
        picEncrypt.Visible = False

        txtPassword.Enabled = False
        txtConfirm.Enabled = False

        btnStart.Enabled = True

        lblStatus.Text = "Click the ""Start"" button below when you are ready to delete the file."

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Dim frm As frmAbout = New frmAbout

        frm.ShowDialog()
        ' A form shown with ShowDialog is hidden rather than disposed when closed, so it is
        ' released here.
        frm.Dispose()

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click

        If System.Windows.Forms.MessageBox.Show("Do you want to exit FileBarricader™ 2006 Mobile?", "Exit", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        Application.Exit()

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        ' Disabling the whole form keeps DoEvents in the progress handler from letting the user
        ' start another run or change fields mid-operation.
        Me.Enabled = False

        _crypto = New Crypto

        Try
            Select Case _action
                Case "encrypt"
                    ' The output path is the input path with ".fbm" appended.
                    _crypto.EncryptFile(txtFile.Text, txtFile.Text & ".fbm", txtPassword.Text, Nothing, 32)

                Case "decrypt"
                    ' Drops the last four characters, so "report.doc.fbm" becomes "report.doc";
                    ' this relies on the ".fbm" filter in mnuDecrypt.
                    _crypto.DecryptFile(txtFile.Text, txtFile.Text.Substring(0, txtFile.Text.Length - 4), txtPassword.Text, 32)

                Case "delete"
                    _crypto.OverwriteFile(txtFile.Text, 32)

            End Select

            ' For encrypt the overwritten file is the plain original; for decrypt it is the ".fbm"
            ' file. Delete skips the prompt because its file is already overwritten.
            If _action <> "delete" AndAlso System.Windows.Forms.MessageBox.Show("Do you want to securely overwrite and delete the original file?", "Delete", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                picDelete.Visible = True
                picDecrypt.Visible = False
                picEncrypt.Visible = False
                _crypto.OverwriteFile(txtFile.Text, 32)
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            ' Nothing was completed, so no completion message follows the error.
            _action = Nothing

        Finally
            If Not (_crypto Is Nothing) Then _crypto.Dispose()

        End Try

        ' Clearing these fields raises txt_Changed, which leaves Start disabled, because either
        ' txtFile is empty in delete mode or a required field is empty otherwise.
        txtConfirm.Text = ""
        txtFile.Text = ""
        txtPassword.Text = ""
        lblStatus.Text = ""
        picDecrypt.Visible = False
        picDelete.Visible = False
        picEncrypt.Visible = False
        pgbProgress.Value = 0

        ' After an exception _action is Nothing, so no case matches; it otherwise keeps the last
        ' mode, and txt_Changed still reads that value until a menu sets a new one.
        Select Case _action
            Case "encrypt"
                System.Windows.Forms.MessageBox.Show("Encryption has been completed!", "Encryption done!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)

            Case "decrypt"
                System.Windows.Forms.MessageBox.Show("Decryption has been completed!", "Decryption done!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)

            Case "delete"
                System.Windows.Forms.MessageBox.Show("Deletion has been completed!", "Deletion done!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)

        End Select
        ' Re-enabled only after the completion message closes, so that message is modal over a
        ' still-disabled form.
        Me.Enabled = True

    End Sub

End Class
