' Hooks into the .NET installer pipeline to register an Explorer context menu through an external
' rundll32 call, and to unregister it after uninstall or rollback. The constructor locates the
' install folder from the executing assembly and derives two XML paths there: a raw template and
' the generated config. Install first runs the removal path, then fills the template's
' {placeholders}, writes the config, and calls the 32- or 64-bit helper DLL with RegisterExtension
' and the config path. Removal calls UnregisterExtension with that config and deletes the config
' only afterwards.
Option Explicit On
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.IO
Imports System.Text

''' <summary>
''' RunInstaller(True) marks this class for discovery by installer tooling such as InstallUtil or a
''' setup custom action.
''' </summary>
<RunInstaller(True)>  _
Public Class CustomInstaller
    Inherits Installer

    Private components As System.ComponentModel.IContainer

    Private Asm As System.Reflection.Assembly

    Private DirLocation As String
    Private ContextMenuConfigFile As String
    Private ContextMenuRawConfigFile As String

    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    <DebuggerStepThrough()>  _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
    Public Sub New()
        Asm = System.Reflection.Assembly.GetExecutingAssembly
        DirLocation = Path.GetDirectoryName(Asm.Location)
        ' Trim removes a trailing backslash before appending, so the path has a single separator.
        ContextMenuConfigFile = DirLocation.Trim("\"c) & "\CopyFilePathsContextmenu.config.xml"
        ContextMenuRawConfigFile = DirLocation.Trim("\"c) & "\CopyFilePathsContextmenu.raw.config.xml"
        InitializeComponent()
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As IDictionary)

        ' Base install runs first, before the menu is registered.
        MyBase.Install(stateSaver)
        contextmenuinstall()
    End Sub

    ''' <summary>
    ''' Rollback and uninstall share the same cleanup: unregister, then delete the generated config.
    ''' </summary>
    Private Sub CustomInstaller_AfterRollback(sender As Object, e As InstallEventArgs) Handles Me.AfterRollback
        contextmenuUninstall()
    End Sub

    Private Sub CustomInstaller_AfterUninstall(sender As Object, e As InstallEventArgs) Handles Me.AfterUninstall
        contextmenuUninstall()
    End Sub

    Private Sub contextmenuinstall()
        ' Errors are skipped so a failed cleanup does not block the fresh registration.
        On Error Resume Next
        ' Unregisters any earlier registration before registering again, so a reinstall starts
        ' from a clean state.
        contextmenuUninstall()

        CybeRoContextMenuInstallOrUninstall(True)

    End Sub
    Private Sub contextmenuUninstall()
        On Error Resume Next

        CybeRoContextMenuInstallOrUninstall(False)

        ' Attributes are reset first so a read-only config can still be deleted.
        If File.Exists(ContextMenuConfigFile) Then
            Dim cfgFileInfo As New FileInfo(ContextMenuConfigFile)
            cfgFileInfo.Attributes = FileAttributes.Normal
            cfgFileInfo.Delete()
        End If

    End Sub
    Public Sub CybeRoContextMenuInstallOrUninstall(installMenu As Boolean)
        On Error Resume Next

        Dim fileName As String = "pdcmse32.dll"
        ' Chooses the helper DLL that matches the bitness IsOS64bit reports.
        If IsOS64bit() Then
            fileName = "pdcmse64.dll"
        End If

        Dim parameters As String = ""
        If installMenu = True Then
            WriteConfigFile()
            ' rundll32 takes dll,EntryPoint followed by the argument, e.g.
            ' pdcmse64.dll,RegisterExtension C:\App\CopyFilePathsContextmenu.config.xml.
            parameters = fileName & ",RegisterExtension " & ContextMenuConfigFile
        Else
            parameters = fileName & ",UnregisterExtension " & ContextMenuConfigFile
        End If

        Using prcs As New Process
            With prcs
                .StartInfo.UseShellExecute = True
                ' The working directory is the install folder, where the bare DLL name is looked
                ' up.
                .StartInfo.WorkingDirectory = DirLocation.Trim("\"c)
                .StartInfo.FileName = "rundll32"
                .StartInfo.Arguments = parameters
                .Start()
                ' Waits at most 15 seconds; disposing the Process object afterwards does not end a
                ' call still running.
                .WaitForExit(15000)
            End With
        End Using
    End Sub

    Private Sub WriteConfigFile()
        On Error Resume Next

        Dim s As String = System.IO.File.ReadAllText(ContextMenuRawConfigFile, Encoding.UTF8)
        Dim Description As String = "Copy paths of the selected files or folders in windows explorer"
        Dim LabelRoothMenu As String = "Copy Paths"
        Dim Executable As String = Asm.Location
        Dim IconFile As String = DirLocation.Trim("\"c) & "\cpath16.bmp"
        Dim Label1 As String = "Copy Full Paths"
        Dim Label2 As String = "Copy Names"
        Dim Label3 As String = "Copy Just Names (No extension)"
        Dim Label4 As String = "Copy Extension"
        Dim Label5 As String = "Copy Parent Folder Path"
        Dim Help As String = "Help"
        Dim Settings As String = "Settings"
        Dim Uninstall As String = "UNINSTALL"

        ' When isTROS() is True, Turkish labels replace the English defaults; the root menu label
        ' stays the same.
        If isTROS() = True Then
            Description = "Windows Explorer'da seçilen dosya ve klasörlerin yollarını panoya (clipboard) kopyalar"
            Label1 = "Tam Yolunu Kopyala"
            Label2 = "İsimleri Kopyala"
            Label3 = "Sadece İsimleri Kopyala (Uzantı yok)"
            Label4 = "Uzantıları Kopyala"
            Label5 = "Bulunduğu Klasörün Yolunu Kopyala"
            Help = "Yardım"
            Settings = "Tercihler"
            Uninstall = "Programı KALDIR"
        End If

        ' Each {Name} token is replaced with a case-sensitive comparison, so the template's tokens
        ' must match exactly, e.g. {UNINSTALL} receives the Uninstall label.
        s = Replace(s, "{Description}", Description)
        s = Replace(s, "{LabelRoothMenu}", LabelRoothMenu)
        s = Replace(s, "{Executable}", Executable)
        s = Replace(s, "{IconFile}", IconFile)
        s = Replace(s, "{Label1}", Label1)
        s = Replace(s, "{Label2}", Label2)
        s = Replace(s, "{Label3}", Label3)
        s = Replace(s, "{Label4}", Label4)
        s = Replace(s, "{Label5}", Label5)
        s = Replace(s, "{Settings}", Settings)
        s = Replace(s, "{Help}", Help)
        s = Replace(s, "{UNINSTALL}", Uninstall)

        ' The generated config is written beside the template and overwrites any earlier one.
        System.IO.File.WriteAllText(ContextMenuConfigFile, s, Encoding.UTF8)
    End Sub

End Class
