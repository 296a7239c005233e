<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtConfirm = New System.Windows.Forms.TextBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pgbProgress = New System.Windows.Forms.ProgressBar
        Me.picEncrypt = New System.Windows.Forms.PictureBox
        Me.picDecrypt = New System.Windows.Forms.PictureBox
        Me.picDelete = New System.Windows.Forms.PictureBox
        Me.imageList = New System.Windows.Forms.ImageList
        Me.mainMenu = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuEncrypt = New System.Windows.Forms.MenuItem
        Me.mnuDecrypt = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.btnStart = New System.Windows.Forms.Button
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.Text = "Selected file:"
        '
        'txtFile
        '
        Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile.Location = New System.Drawing.Point(3, 23)
        Me.txtFile.Multiline = True
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        Me.txtFile.Size = New System.Drawing.Size(234, 66)
        Me.txtFile.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 16)
        Me.Label2.Text = "Password:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.Text = "Confirm:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(77, 95)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(160, 21)
        Me.txtPassword.TabIndex = 0
        Me.txtPassword.WordWrap = False
        '
        'txtConfirm
        '
        Me.txtConfirm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConfirm.Location = New System.Drawing.Point(77, 122)
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirm.Size = New System.Drawing.Size(160, 21)
        Me.txtConfirm.TabIndex = 1
        Me.txtConfirm.WordWrap = False
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblStatus.Location = New System.Drawing.Point(41, 151)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(196, 64)
        '
        'pgbProgress
        '
        Me.pgbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbProgress.Location = New System.Drawing.Point(3, 218)
        Me.pgbProgress.Name = "pgbProgress"
        Me.pgbProgress.Size = New System.Drawing.Size(234, 20)
        '
        'picEncrypt
        '
        Me.picEncrypt.Image = CType(resources.GetObject("picEncrypt.Image"), System.Drawing.Image)
        Me.picEncrypt.Location = New System.Drawing.Point(3, 166)
        Me.picEncrypt.Name = "picEncrypt"
        Me.picEncrypt.Size = New System.Drawing.Size(32, 32)
        Me.picEncrypt.Visible = False
        '
        'picDecrypt
        '
        Me.picDecrypt.Image = CType(resources.GetObject("picDecrypt.Image"), System.Drawing.Image)
        Me.picDecrypt.Location = New System.Drawing.Point(3, 166)
        Me.picDecrypt.Name = "picDecrypt"
        Me.picDecrypt.Size = New System.Drawing.Size(32, 32)
        Me.picDecrypt.Visible = False
        '
        'picDelete
        '
        Me.picDelete.Image = CType(resources.GetObject("picDelete.Image"), System.Drawing.Image)
        Me.picDelete.Location = New System.Drawing.Point(3, 166)
        Me.picDelete.Name = "picDelete"
        Me.picDelete.Size = New System.Drawing.Size(32, 32)
        Me.picDelete.Visible = False
        '
        'imageList
        '
        Me.imageList.Images.Clear()
        Me.imageList.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imageList.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imageList.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imageList.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imageList.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        '
        'mainMenu
        '
        Me.mainMenu.MenuItems.Add(Me.mnuFile)
        Me.mainMenu.MenuItems.Add(Me.mnuExit)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuEncrypt)
        Me.mnuFile.MenuItems.Add(Me.mnuDecrypt)
        Me.mnuFile.MenuItems.Add(Me.mnuDelete)
        Me.mnuFile.MenuItems.Add(Me.MenuItem1)
        Me.mnuFile.MenuItems.Add(Me.mnuAbout)
        Me.mnuFile.Text = "File"
        '
        'mnuEncrypt
        '
        Me.mnuEncrypt.Text = "Encrypt a file"
        '
        'mnuDecrypt
        '
        Me.mnuDecrypt.Text = "Decrypt a file"
        '
        'mnuDelete
        '
        Me.mnuDelete.Text = "Securely delete a file"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About"
        '
        'mnuExit
        '
        Me.mnuExit.Text = "Exit"
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Enabled = False
        Me.btnStart.Location = New System.Drawing.Point(165, 244)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(72, 22)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "Start"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.picDelete)
        Me.Controls.Add(Me.picDecrypt)
        Me.Controls.Add(Me.picEncrypt)
        Me.Controls.Add(Me.pgbProgress)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mainMenu
        Me.Name = "frmMain"
        Me.Text = "FileBarricader™ 2006 Mobile"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtConfirm As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pgbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents picEncrypt As System.Windows.Forms.PictureBox
    Friend WithEvents picDecrypt As System.Windows.Forms.PictureBox
    Friend WithEvents picDelete As System.Windows.Forms.PictureBox
    Friend WithEvents imageList As System.Windows.Forms.ImageList
    Friend WithEvents mainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEncrypt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDecrypt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents openFileDialog As System.Windows.Forms.OpenFileDialog

End Class
