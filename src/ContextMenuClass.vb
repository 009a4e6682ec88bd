' Registers and removes an Explorer context-menu verb under HKEY_CLASSES_ROOT for all files (the *
' class) and for directories, then tells the shell to reload its associations.
' InstallCopyPathToClipboardContextMenu builds a quoted command line and an icon string and writes
' both keys through AddContextMenu2WindowsExplorer. UnInstallCopyPathToClipboardContextMenu
' deletes each command subkey before its parent verb key. Both finish with an SHCNE_ASSOCCHANGED
' broadcast so Explorer picks up the change without a restart.
Imports System.IO
Imports Microsoft.Win32

Class ContextMenuClass
    ''' <summary>
    ''' Shell change-event codes passed as wEventID to SHChangeNotify; of these, only
    ''' SHCNE_ASSOCCHANGED is sent in this class.
    ''' </summary>
    <Flags()> Public Enum HChangeNotifyEventID
        SHCNE_ALLEVENTS = &H7FFFFFFF
        SHCNE_ASSOCCHANGED = &H8000000
        SHCNE_ATTRIBUTES = &H800
        SHCNE_CREATE = &H2
        SHCNE_DELETE = &H4
        SHCNE_DRIVEADD = &H100
        SHCNE_DRIVEADDGUI = &H10000
        SHCNE_DRIVEREMOVED = &H80
        SHCNE_EXTENDED_EVENT = &H4000000
        SHCNE_FREESPACE = &H40000
        SHCNE_MEDIAINSERTED = &H20
        SHCNE_MEDIAREMOVED = &H40
        SHCNE_MKDIR = &H8
        SHCNE_NETSHARE = &H200
        SHCNE_NETUNSHARE = &H400
        SHCNE_RENAMEFOLDER = &H20000
        SHCNE_RENAMEITEM = &H1
        SHCNE_RMDIR = &H10
        SHCNE_SERVERDISCONNECT = &H4000
        SHCNE_UPDATEDIR = &H1000
        SHCNE_UPDATEIMAGE = &H8000
    End Enum
    ''' <summary>
    ''' Tells SHChangeNotify how to read dwItem1 and dwItem2; SHCNF_IDLIST with two zero pointers is
    ''' used because an association change names no particular item.
    ''' </summary>
    <Flags()> Public Enum HChangeNotifyFlags
        SHCNF_DWORD = &H3
        SHCNF_IDLIST = &H0
        SHCNF_PATHA = &H1
        SHCNF_PATHW = &H5
        SHCNF_PRINTERA = &H2
        SHCNF_PRINTERW = &H6
        SHCNF_FLUSH = &H1000
        SHCNF_FLUSHNOWAIT = &H2000
    End Enum
    ''' <summary>
    ''' P/Invoke declaration: the empty body is bound at runtime to the shell32 export of the same
    ''' name.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll")> _
    Public Shared Sub SHChangeNotify(ByVal wEventID As HChangeNotifyEventID, ByVal uFlags As HChangeNotifyFlags, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    End Sub
    Private Shared menuTitle_ As String = Convert.ToString(IIf(isTR() = False, "Copy Path to Clipboard", "Yolunu Kopyala"))
    ''' <summary>
    ''' Verbs under the * class appear for every file type, and the Directory class covers folders,
    ''' so these two keys give the menu item for both.
    ''' </summary>
    Private Shared AllFilesPath As String = "*\shell\CopyPathToClipboard"
    Private Shared AllFoldersPath As String = "Directory\shell\CopyPathToClipboard"

    ''' <summary>
    ''' Maps FileExt to FileClass, creates the class description, an optional DefaultIcon and the
    ''' shell\Verb\command key, then broadcasts an association change.
    ''' </summary>
    Private Shared Sub registerFileAssociation( _
    ByVal FileExt As String, _
    ByVal FileClass As String, _
    ByVal Description As String, _
    ByVal Icon As String, _
    ByVal Verb As String, _
    ByVal VerbDescription As String, _
    ByVal Command As String)
        ' Any registry error skips to the next statement, so the caller never sees an exception
        ' and a registration can be left partly written.
        On Error Resume Next
        Using MyFileType As RegistryKey = Registry.ClassesRoot.CreateSubKey(FileExt)
            MyFileType.SetValue("", FileClass)
        End Using

        Using MyFileClass As RegistryKey = Registry.ClassesRoot.CreateSubKey(FileClass)

            MyFileClass.SetValue("", Description)
            If Icon IsNot Nothing Then
                Using MyDefaultIcon As RegistryKey = MyFileClass.CreateSubKey("DefaultIcon")
                    MyDefaultIcon.SetValue("", Icon)
                End Using
            End If

            Using MyShell As RegistryKey = MyFileClass.CreateSubKey("shell")
            End Using

            If VerbDescription IsNot Nothing Then
                ' With no VerbDescription the verb key gets no display text, but the command key
                ' below still creates it as its parent.
                Using MyVerb As RegistryKey = MyFileClass.CreateSubKey("shell\" & Verb)
                    MyVerb.SetValue("", VerbDescription)
                End Using
            End If

            Using MyCommand As RegistryKey = MyFileClass.CreateSubKey("shell\" & Verb & "\command")
                MyCommand.SetValue("", Command)
            End Using

        End Using

        SHChangeNotify(HChangeNotifyEventID.SHCNE_ASSOCCHANGED, HChangeNotifyFlags.SHCNF_IDLIST, IntPtr.Zero, IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Parameterless overload that broadcasts an association change so Explorer reloads the verbs
    ''' just written or removed.
    ''' </summary>
    Public Shared Sub SHChangeNotify()
        SHChangeNotify(HChangeNotifyEventID.SHCNE_ASSOCCHANGED, HChangeNotifyFlags.SHCNF_IDLIST, IntPtr.Zero, IntPtr.Zero)
    End Sub

    Public Shared Sub InstallCopyPathToClipboardContextMenu(Optional exePath As String = "", Optional iconPath As String = "")

        ' Defaults to the running executable so the verb launches this program.
        If String.IsNullOrEmpty(exePath) Then exePath = Application.ExecutablePath
        ' Without an existing icon file, falls back to the executable's first embedded icon, e.g.
        ' C:\App\a.exe gives "C:\App\a.exe",0.
        If Not File.Exists(iconPath) Then iconPath = """" & exePath & """,0"

        Dim MenuTitle As String = Convert.ToString(IIf(isTR() = False, "Copy Path to Clipboard", "Yolunu Kopyala"))
        ' %L expands to the selected item's long path; both parts are quoted so spaces survive,
        ' e.g. "C:\App\a.exe" "%L".
        Dim cmdString As String = """" & exePath & """ ""%L"""
        ' A real icon file is wrapped in quotes; the fallback already contains quotes, fails
        ' File.Exists, and passes through unchanged.
        Dim iconstr As String = If(File.Exists(iconPath), """" & iconPath & """", iconPath)

        '********************************************************************************************************
        ' this adds a CPYTOCLIP shortcut to win explorer context menu for ALL FILES
        AddContextMenu2WindowsExplorer(AllFilesPath, MenuTitle, cmdString, iconstr)
        ' *********************************************************************************************************
        ' this adds a CPYTOCLIP shortcut to win explorer context menu for FOLDERS
        AddContextMenu2WindowsExplorer(AllFoldersPath, MenuTitle, cmdString, iconstr)

        SHChangeNotify()
    End Sub
    ''' <summary>
    ''' Removes the all-files key, then the folders key, then refreshes the shell, the same order
    ''' install writes them.
    ''' </summary>
    Public Shared Sub UnInstallCopyPathToClipboardContextMenu()
        RemoveContextMenuFromWindowsExplorer(AllFilesPath)
        RemoveContextMenuFromWindowsExplorer(AllFoldersPath)
        SHChangeNotify()
    End Sub

    ''' <summary>
    ''' CreateSubKey opens a key that already exists, so reinstalling overwrites the title, icon and
    ''' command in place.
    ''' </summary>
    Private Shared Sub AddContextMenu2WindowsExplorer(menuPath As String, MenuTitle As String, cmdString As String, IconStr As String)
        ' MenuPath (New context menu registration folder)
        ' MenuTitle (New context menu name displayed in explorer)
        ' cmdString (Command line - path to the app and parameters 
        '            - usually inludes file name: "C:\Windows\Notepad \"%L\"")
        ' IconStr   (Full path to the new conext menu icon "c:\temp\1.ico")
        ' Reg.Key for context menu pop-up title:

        Dim win As RegistryKey = Nothing
        Dim CmdReg As RegistryKey = Nothing
        Dim CommandPath As String = ""
        ' Appends the command subkey without doubling the separator: Directory\shell\X\ and
        ' Directory\shell\X both give Directory\shell\X\command.
        If menuPath.EndsWith("\") Then
            CommandPath = menuPath & "command"
        Else
            CommandPath = menuPath & "\command"
        End If

        Try
            win = Registry.ClassesRoot.CreateSubKey(menuPath)
            If win IsNot Nothing Then
                win.SetValue("", MenuTitle)
                win.SetValue("Icon", IconStr)
            End If

            ' Make command for new item - name doesn't have to be "command"
            CmdReg = Registry.ClassesRoot.CreateSubKey(CommandPath)
            If CmdReg IsNot Nothing Then CmdReg.SetValue("", cmdString)
        Catch ex As Exception
            ' Errors are shown to the user instead of rethrown, so installation continues with the
            ' next key.
            MessageBox.Show(ex.ToString)
        Finally
            ' Both handles are closed even when a write fails partway.
            If win IsNot Nothing Then win.Close()
            If CmdReg IsNot Nothing Then CmdReg.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the command subkey first and then the verb key; keys that OpenSubKey cannot find are
    ''' skipped.
    ''' </summary>
    Private Shared Sub RemoveContextMenuFromWindowsExplorer(menuPath As String)
        Dim CommandPath As String = ""
        If menuPath.EndsWith("\") Then
            CommandPath = menuPath & "command"
        Else
            CommandPath = menuPath & "\command"
        End If

        Dim win As RegistryKey
        ' Any exception during removal is swallowed, so uninstall reports no failure.
        Try
            win = Registry.ClassesRoot.OpenSubKey(CommandPath)
            If win IsNot Nothing Then
                ' The probe handle is closed before the key it points to is deleted.
                win.Close()
                Registry.ClassesRoot.DeleteSubKeyTree(CommandPath, False)
            End If

            win = Registry.ClassesRoot.OpenSubKey(menuPath)
            If win IsNot Nothing Then
                win.Close()
                Registry.ClassesRoot.DeleteSubKeyTree(menuPath, False)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
