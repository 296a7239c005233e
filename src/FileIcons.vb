Imports System.Runtime.InteropServices
''' <summary>
''' Thin wrapper over SHGetFileInfo in coredll.dll. Each call releases the icon handle it asks for,
''' so an instance holds no native resources and Dispose has nothing to free.
''' </summary>
Public Class FileIcons
    Implements IDisposable

    ' Constants that we need in the function call
    Private Const MAX_PATH As Int32 = 260
    ' ListView messages
    Private Const LVM_FIRST As Int32 = &H1000
    Private Const LVM_SETIMAGELIST As Int32 = (LVM_FIRST + 3)
    ' TreeView control messages
    Private Const TVM_SETIMAGELIST As Int32 = &H1109

    ' This structure will contain information about the file
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        ' Handle to the icon representing the file
        Public hIcon As Int32
        ' Index of the icon within the image list
        Public iIcon As Int32
        ' various attributes of the file
        Public dwAttributes As Int32
        ' name of the file
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> _
        <VBFixedString(MAX_PATH)> _
        Public szDisplayName As String
        ' type of the file
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        <VBFixedString(80)> _
        Public szTypeName As String
    End Structure

    ' Enumeration containing the different attributes of the icon
    ' that is to be retrieved from the function call that retrieves
    ' the icon
    Private Enum SHGFI As Int32
        ''' <summary>
        ''' These are bit flags combined with Or. LARGEICON is zero and adds nothing, so large size
        ''' is what you get when SMALLICON is left out.
        ''' </summary>
        ATTRIBUTES = &H800 ' get attributes
        DISPLAYNAME = &H200 ' get display name
        EXETYPE = &H2000 ' get exe type
        ICON = &H100 ' get icon
        ICONLOCATION = &H1000 ' get icon location
        LARGEICON = &H0 ' get large icon
        LINKOVERLAY = &H8000 ' put a link overlay on icon
        OPENICON = &H2 ' get open icon
        PIDL = &H8 ' pszPath is a pidl
        SELECTED = &H10000 ' get selected
        SHELLICONSIZE = &H4 ' get shell size icon
        SMALLICON = &H1 ' get small icon
        SYSICONINDEX = &H4000 ' get system icon index
        TYPENAME = &H400 ' get string type
        USEFILEATTRIBUTES = &H10 ' use passed dwFileAttribute
    End Enum

    ' This performs the call to SHGetFileInfo
    Private Declare Function SHGetFileInfo Lib "coredll.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Int32, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Int32, ByVal uFlags As Int32) As Int32
    ' Destroy an icon
    Private Declare Function DestroyIcon Lib "coredll.dll" (ByVal hIcon As IntPtr) As Int32
    ' Send a message to a control on the form
    Private Declare Function SendMessage Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32


    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Nothing to dispose of
    End Sub

    ' Gets the associated Icon for a file ext.
    Public Function GetAssociatedFileIconIndex(ByVal filePath As String, ByVal largeIcon As Boolean) As Int32
        Dim shfi As New SHFILEINFO()
        Dim uFlags As SHGFI

        ' Use the file's path to determine it's icon
        If largeIcon Then
            ' USEFILEATTRIBUTES with attributes 0 picks the icon from the name alone, so the file
            ' does not have to exist or be read.
            uFlags = SHGFI.ICON Or _
                        SHGFI.LARGEICON Or _
                        SHGFI.USEFILEATTRIBUTES
        Else
            uFlags = SHGFI.ICON Or _
                        SHGFI.SMALLICON Or _
                        SHGFI.USEFILEATTRIBUTES
        End If

        SHGetFileInfo(filePath, 0, shfi, Marshal.SizeOf(shfi), uFlags)
        ' Destroy the icon
        Dim iconHandle As IntPtr = New IntPtr(shfi.hIcon)
        ' The ICON flag makes the shell create an icon handle that the caller owns. Only the index
        ' is wanted here, so the handle is destroyed at once to avoid leaking it.
        DestroyIcon(iconHandle)

        ' This is an index into the shared system image list. It only shows the right picture in a
        ' control given that list by SetListViewImageList or SetTreeViewImageList.
        Return shfi.iIcon
    End Function

    ' Gets the icon of associated filetype as a Drawing.Icon object
    Public Function GetAssociatedFileIconAsIcon(ByVal filePath As String, ByVal largeIcon As Boolean) As Icon
        Dim shfi As New SHFILEINFO()
        Dim uFlags As SHGFI

        ' Use the file's path to determine it's icon
        If largeIcon Then
            uFlags = SHGFI.ICON Or _
                        SHGFI.LARGEICON Or _
                        SHGFI.USEFILEATTRIBUTES
        Else
            uFlags = SHGFI.ICON Or _
                        SHGFI.SMALLICON Or _
                        SHGFI.USEFILEATTRIBUTES
        End If

        SHGetFileInfo(filePath, 0, shfi, Marshal.SizeOf(shfi), uFlags)
        Dim iconHandle As IntPtr
        Dim Icn As Icon = Nothing
        If shfi.hIcon <> 0 Then
            iconHandle = New IntPtr(shfi.hIcon)
            ' The clone lets the returned Icon stay usable after the native handle is destroyed
            ' below. The caller owns the clone and should dispose it.
            Icn = DirectCast(Icon.FromHandle(iconHandle).Clone(), Icon)
        End If

        ' Destroy the icon
        iconHandle = New IntPtr(shfi.hIcon)
        DestroyIcon(iconHandle)
        Return Icn
    End Function

    ' Gets the icon for a folder from the OS
    Public Function GetAssociatedFolderIconIndex(ByVal folderPath As String, ByVal largeIcon As Boolean) As Int32
        Dim shfi As New SHFILEINFO()
        Dim uFlags As SHGFI

        ' Use the folder's path to determine it's icon
        If largeIcon Then
            ' Without USEFILEATTRIBUTES the shell looks the path up on disk, so the folder must
            ' exist.
            uFlags = SHGFI.ICON Or SHGFI.LARGEICON
        Else
            uFlags = SHGFI.ICON Or SHGFI.SMALLICON
        End If
        SHGetFileInfo(folderPath, 0, shfi, Marshal.SizeOf(shfi), uFlags)
        ' Destroy the icon
        Dim iconHandle As IntPtr = New IntPtr(shfi.hIcon)
        DestroyIcon(iconHandle)
        Return shfi.iIcon
    End Function

    ' Gets the icon for a folder as a Drawing.Icon object
    Public Function GetAssociatedFolderIconAsIcon(ByVal folderPath As String, ByVal largeIcon As Boolean) As Icon
        Dim shfi As New SHFILEINFO()
        Dim uFlags As SHGFI

        ' Use the folder's path to determine it's icon
        If largeIcon Then
            uFlags = SHGFI.ICON Or SHGFI.LARGEICON
        Else
            uFlags = SHGFI.ICON Or SHGFI.SMALLICON
        End If
        SHGetFileInfo(folderPath, 0, shfi, Marshal.SizeOf(shfi), uFlags)
        Dim iconHandle As IntPtr
        Dim Icn As Icon = Nothing
        If shfi.hIcon <> 0 Then
            iconHandle = New IntPtr(shfi.hIcon)
            Icn = DirectCast(Icon.FromHandle(iconHandle).Clone(), Icon)
        End If
        ' Destroy the icon
        iconHandle = New IntPtr(shfi.hIcon)
        DestroyIcon(iconHandle)

        Return Icn
    End Function

    ' Sets the image list for a listview
    Public Sub SetListViewImageList(ByVal listViewHandle As IntPtr, ByVal largeIcon As Boolean)
        Dim shfi As New SHFILEINFO()
        Dim himl As Int32

        ' Use the folder to get the system icon list
        If largeIcon Then
            ' With SYSICONINDEX the return value is the handle of the shared system image list,
            ' not a success flag. The root folder "\" is only used to obtain it. The list belongs
            ' to the system and is never destroyed here.
            himl = SHGetFileInfo("\", 0, shfi, Marshal.SizeOf(shfi), SHGFI.LARGEICON Or SHGFI.ICON Or SHGFI.SYSICONINDEX)
            ' Update the image list (large images) for the listview
            SendMessage(listViewHandle, LVM_SETIMAGELIST, 0, himl)
        Else
            himl = SHGetFileInfo("\", 0, shfi, Marshal.SizeOf(shfi), SHGFI.SMALLICON Or SHGFI.ICON Or SHGFI.SYSICONINDEX)
            ' Update the image list (small images) for the listview
            SendMessage(listViewHandle, LVM_SETIMAGELIST, 1, himl)
        End If
    End Sub

    ' Sets the image list for a treeview
    Public Sub SetTreeViewImageList(ByVal treeViewHandle As IntPtr, ByVal largeIcon As Boolean)
        Dim shfi As New SHFILEINFO()
        Dim himl As Int32

        ' Use the folder to get the system icon list
        If largeIcon Then
            himl = SHGetFileInfo("\", 0, shfi, Marshal.SizeOf(shfi), SHGFI.LARGEICON Or SHGFI.ICON Or SHGFI.SYSICONINDEX)
            ' Update the image list (large images) for the treeview
            SendMessage(treeViewHandle, TVM_SETIMAGELIST, 0, himl)
        Else
            himl = SHGetFileInfo("\", 0, shfi, Marshal.SizeOf(shfi), SHGFI.SMALLICON Or SHGFI.ICON Or SHGFI.SYSICONINDEX)
            ' Update the image list (small images) for the treeview
            SendMessage(treeViewHandle, TVM_SETIMAGELIST, 0, himl)
        End If
    End Sub

End Class
