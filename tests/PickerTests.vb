''' <summary>
''' Drives the folder and file picker dialog on a thread of its own through Answering, walking from
''' the root into a fresh temporary folder that holds a subfolder, a .txt file and a .dat file.
''' Items are activated as a double-click would, by raising the list view's item activation through
''' reflection. Each test then checks the listed names, when OK is enabled, and the result and
''' SelectedItem the dialog returns.
''' </summary>
Public Class PickerTests
    Private ReadOnly folder As String = NewFolder()

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        IO.File.WriteAllText(Path.Combine(folder, "a.txt"), "a")
        IO.File.WriteAllText(Path.Combine(folder, "b.dat"), "b")
    End Sub

    ''' <summary>Selects the item of that text and activates it, as a double-click does.</summary>
    Private Shared Sub Activate(ByVal picker As frmSelectFolderFile, ByVal text As String)
        picker.lvwItems.Items.Cast(Of ListViewItem).First(Function(i) i.Text = text).Selected = True
        ' OnItemActivate is protected, so reflection calls it on the list to raise ItemActivate
        ' with the item already selected.
        GetType(ListView).GetMethod("OnItemActivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(picker.lvwItems, New Object() {EventArgs.Empty})
    End Sub

    Private Function Listed(ByVal picker As frmSelectFolderFile) As String()
        Return picker.lvwItems.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Goes from the root "\" into the test's folder.</summary>
    Private Sub GoToFolder(ByVal picker As frmSelectFolderFile)
        ' Splitting the absolute path on / gives its folder names from the root down, each
        ' activated in turn; for /tmp/x it activates tmp, then x.
        For Each part As String In folder.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Activate(picker, part)
        Next
    End Sub

    <Fact> Sub FilesModeListsFoldersAndMaskedFilesAndActivatingAFilePicksIt()
        Dim picker As New frmSelectFolderFile(False, "Pick a file", "*.txt")
        Dim result As DialogResult
        Answering(Sub() result = picker.ShowDialog(),
                  Sub(f)
                      GoToFolder(picker)
                      ' The .dat file is hidden by the *.txt mask, and .. and the folder come
                      ' before the file.
                      Assert.Equal(New String() {"..", "sub", "a.txt"}, Listed(picker))
                      picker.lvwItems.Items(2).Selected = True
                      ' A ctrl-click adds the folder to the selection.
                      picker.lvwItems.Items(1).Selected = True
                      ' OK stays disabled while a folder is selected together with the file.
                      Assert.False(picker.mnuOK.Enabled)
                      picker.lvwItems.Items(1).Selected = False
                      Activate(picker, "a.txt")
                  End Sub)
        Assert.Equal(DialogResult.OK, result)
        ' SelectedItem must be the full path of a.txt, whose content is a.
        Assert.Equal("a", IO.File.ReadAllText(picker.SelectedItem))
    End Sub

    <Fact> Sub FoldersModeListsNoFilesGoesBackByDotDotAndOkTakesTheFolder()
        Dim picker As New frmSelectFolderFile(True, "Pick a folder")
        Dim result As DialogResult
        Answering(Sub() result = picker.ShowDialog(),
                  Sub(f)
                      GoToFolder(picker)
                      Activate(picker, "sub")
                      ' In folders mode the empty subfolder lists only .., and activating .. goes
                      ' back up.
                      Assert.Equal(New String() {".."}, Listed(picker))
                      Activate(picker, "..")
                      Assert.Equal(New String() {"..", "sub"}, Listed(picker))
                      Assert.False(picker.mnuOK.Enabled)
                      picker.lvwItems.Items(1).Selected = True
                      Assert.True(picker.mnuOK.Enabled)
                      picker.mnuOK.PerformClick()
                  End Sub)
        Assert.Equal(DialogResult.OK, result)
        Assert.True(Directory.Exists(picker.SelectedItem))
        Assert.Equal("sub", Path.GetFileName(picker.SelectedItem))
    End Sub

    <Fact> Sub CancelReturnsCancel()
        Dim picker As New frmSelectFolderFile(False, "Pick a file")
        Dim result As DialogResult
        Answering(Sub() result = picker.ShowDialog(), Sub(f) picker.mnuCancel.PerformClick())
        Assert.Equal(DialogResult.Cancel, result)
    End Sub
End Class
