''' <summary>
''' Runs Mono's installutil on ZalsaNo.exe with the stubs folder first on PATH and a chosen LANG,
''' then checks the menu config it writes next to the program. Uninstalling must delete that file
''' again. The rollback test builds a CustomInstaller in the test process and raises AfterRollback
''' by hand.
''' </summary>
Public Class InstallerTests
    Private ReadOnly Config As String = IO.Path.Combine(ProgramFolder, "CopyFilePathsContextmenu.config.xml")

    ''' <summary>
    ''' Runs Mono's installer host on the built program, with the stand-ins of stubs/ on PATH.
    ''' </summary>
    Private Function InstallUtil(arguments As String, Optional language As String = "C") As String
        ' The arguments come before the assembly name: an empty string installs and "/u"
        ' uninstalls.
        Dim info As New ProcessStartInfo("mono", "/usr/lib/mono/4.5/installutil.exe " & arguments & " ZalsaNo.exe") With {.WorkingDirectory = ProgramFolder}
        ' Puts the stubs folder first, so its commands are found before those of the system; ":"
        ' is the Unix PATH separator.
        info.EnvironmentVariables("PATH") = IO.Path.Combine(Root, "stubs") & ":" & Environment.GetEnvironmentVariable("PATH")
        ' LANG picks the menu language: "C" gives English labels and tr_TR.UTF-8 gives Turkish
        ' ones.
        info.EnvironmentVariables("LANG") = language
        Return Output(info)
    End Function

    <Fact>
    Sub InstallRegistersTheFilledMenuAndUninstallRemovesIt()
        Assert.Contains(",RegisterExtension", InstallUtil(""))
        Dim menu = IO.File.ReadAllText(Config)
        ' No brace remains, so every placeholder in the menu has been filled.
        Assert.DoesNotContain("{", menu)
        ' The menu refers to the program by its full path in quotes.
        Assert.Contains("""" & IO.Path.Combine(ProgramFolder, "ZalsaNo.exe") & """", menu)
        Assert.Contains("""Copy Full Paths""", menu)
        Assert.Contains("""UNINSTALL""", menu)

        Assert.Contains(",UnregisterExtension", InstallUtil("/u"))
        Assert.False(IO.File.Exists(Config))
    End Sub

    <Fact>
    Sub TurkishSystemGetsTurkishLabels()
        InstallUtil("", "tr_TR.UTF-8")
        Try
            Assert.Contains("""Tam Yolunu Kopyala""", IO.File.ReadAllText(Config))
        Finally
            ' Uninstalls even on failure, so the Turkish config does not reach other tests.
            InstallUtil("/u")
        End Try
    End Sub

    ''' <summary>
    ''' Raises AfterRollback as the installer host's Rollback does; Mono's own Rollback raises nothing.
    ''' </summary>
    Private Class RolledBackInstaller
        Inherits CustomInstaller

        Sub RollBack()
            ' Passes an empty state, as the installation stored nothing in it.
            OnAfterRollback(New Hashtable())
        End Sub
    End Class

    <Fact>
    Sub RollbackRemovesWhatInstallAdded()
        ' Installed in the test process, the config goes next to the assembly holding
        ' CustomInstaller, which need not be ProgramFolder.
        Dim installedConfig = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CustomInstaller).Assembly.Location), "CopyFilePathsContextmenu.config.xml")
        Using installer As New RolledBackInstaller()
            installer.Install(New Hashtable())
            Assert.True(IO.File.Exists(installedConfig))
            installer.RollBack()
        End Using
        Assert.False(IO.File.Exists(installedConfig))
    End Sub
End Class
