' Lets the user browse the device's folders from the root and pick either a folder or a file,
' optionally filtered by a file mask. The constructors attach the system small icon list to the
' list view, then LoadItems fills it with a ".." entry, sorted subfolders and, unless
' folders-only, sorted files. Each item's Tag holds its full path. Activating a folder reloads the
' list from that Tag, and OK copies the selected Tag into SelectedItem before closing.
Imports System.IO
Public Class frmSelectFolderFile
    ''' <summary>
    ''' When True, files are neither listed nor accepted, and OK needs a folder selection.
    ''' </summary>
    Dim _foldersOnly As Boolean
    ''' <summary>
    ''' Search pattern for Directory.GetFiles. The two-argument constructor leaves it Nothing, which
    ''' VB treats as equal to "", so all files are listed.
    ''' </summary>
    Dim _mask As String
    ''' <summary>
    ''' Stays Nothing unless OK was taken.
    ''' </summary>
    Dim _selectedItem As String
    ' Without mask:
    Public Sub New(ByVal foldersOnly As Boolean, ByVal text As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Me.Text = text

        _foldersOnly = foldersOnly
        Dim objFileIcons As New FileBarricader_2006_Mobile.FileIcons
        ' The ImageIndex values set in LoadItems are indices into the system image list, so the
        ' list must be attached before the first load.
        objFileIcons.SetListViewImageList(lvwItems.Handle, False)
        objFileIcons.Dispose()
        LoadItems("\")
    End Sub
    ' With file mask:
    Public Sub New(ByVal foldersOnly As Boolean, ByVal text As String, ByVal mask As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Me.Text = text
        _foldersOnly = foldersOnly
        _mask = mask
        Dim objFileIcons As New FileBarricader_2006_Mobile.FileIcons
        objFileIcons.SetListViewImageList(lvwItems.Handle, False)
        objFileIcons.Dispose()
        LoadItems("\")
    End Sub
    Private Sub LoadItems(ByVal path As String)
        ' A missing path leaves the current listing and selection as they were.
        If Not IO.Directory.Exists(path) Then Exit Sub
        lvwItems.Items.Clear()
        ' The cleared list has no selection, so OK is disabled (Mono raises no SelectedIndexChanged here).
        mnuOK.Enabled = False
        lvwItems.BeginUpdate()

        If path <> "\" Then
            Dim Ico As New FileBarricader_2006_Mobile.FileIcons
            Dim dirp As New ListViewItem("..")
            ' Parent of the current folder, e.g. "\Windows\Fonts" gives "\Windows".
            dirp.Tag = IO.Path.GetDirectoryName(path)
            dirp.ImageIndex = Ico.GetAssociatedFolderIconIndex(dirp.Text, False)
            lvwItems.Items.Add(dirp)
            Ico.Dispose()
        End If

        'Loading directories
        Dim Directories As String() = Directory.GetDirectories(path)
        Dim DirectoryFullName As String
        ' Siblings share the same path prefix, so sorting full paths orders them by name.
        Array.Sort(Directories)
        For Each DirectoryFullName In Directories
            Dim Objicon As New FileBarricader_2006_Mobile.FileIcons
            Dim Dir As New ListViewItem(IO.Path.GetFileName(DirectoryFullName))
            ' Mono gives the root's entries as "\/name", which it then takes for a network path.
            Dir.Tag = DirectoryFullName.Replace("\/", "\")
            Dir.ImageIndex = Objicon.GetAssociatedFolderIconIndex(DirectoryFullName, False)
            lvwItems.Items.Add(Dir)
            Objicon.Dispose()
        Next

        If Not _foldersOnly Then

            'Loading files
            Dim Files As String()
            If _mask = "" Then
                Files = Directory.GetFiles(path)
            Else
                ' A mask such as "*.txt" limits files only; folders are always listed so the user
                ' can navigate.
                Files = Directory.GetFiles(path, _mask)
            End If

            Dim FileFullName As String
            Array.Sort(Files)
            For Each FileFullName In Files
                Dim Objicon As New FileBarricader_2006_Mobile.FileIcons
                Dim fileItem As New ListViewItem(IO.Path.GetFileName(FileFullName))
                fileItem.Tag = FileFullName.Replace("\/", "\")
                fileItem.ImageIndex = Objicon.GetAssociatedFileIconIndex(FileFullName, False)
                lvwItems.Items.Add(fileItem)
                Objicon.Dispose()
            Next
        End If

        lvwItems.EndUpdate()
    End Sub
    Public ReadOnly Property SelectedItem() As String
        Get
            Return _selectedItem
        End Get
    End Property

    Private Sub lvwItems_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwItems.ItemActivate
        ' In files mode a file is accepted at once. Anything else, including a folder or "..", is
        ' opened by reloading the list from its Tag.
        If File.Exists(lvwItems.Items.Item(lvwItems.SelectedIndices(0)).Tag.ToString()) AndAlso (Not _foldersOnly) Then Me.mnuOK_Click(Nothing, Nothing) : Exit Sub
        LoadItems(lvwItems.Items.Item(lvwItems.SelectedIndices(0)).Tag.ToString())
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub mnuOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOK.Click
        ' OK is enabled only while an item of the right kind is selected, so index 0 exists here.
        _selectedItem = lvwItems.Items.Item(lvwItems.SelectedIndices(0)).Tag.ToString()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lvwItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwItems.SelectedIndexChanged
        If lvwItems.SelectedIndices.Count = 0 Then mnuOK.Enabled = False : Exit Sub
        If _foldersOnly Then
            If Directory.Exists(lvwItems.Items.Item(lvwItems.SelectedIndices(0)).Tag.ToString()) Then mnuOK.Enabled = True : Exit Sub
        Else
            If File.Exists(lvwItems.Items.Item(lvwItems.SelectedIndices(0)).Tag.ToString()) Then mnuOK.Enabled = True : Exit Sub
        End If
        ' A selection that is not of the mode's kind, such as a folder in files mode, cannot be taken.
        mnuOK.Enabled = False

    End Sub
End Class
