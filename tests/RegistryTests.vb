Imports Microsoft.Win32

''' <summary>
''' Builds browsers as shell scripts, each in a random folder, that record the URL they receive in a
''' file named url. They are made reachable through the HTTP\shell\open\command key or through PATH,
''' and the test checks that Form1.OpenLinkInWebBrowser hands the URL over. Another test checks that
''' the MM.Registery helpers follow SYSTEM\Select\Current. Each test removes the key or PATH entry
''' it added in Finally.
''' </summary>
Public Class RegistryTests
    ''' <summary>
    ''' A browser in a folder of its own, which writes the URL it is given to the file url there.
    ''' </summary>
    Private Function FakeBrowser(name As String) As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        ' printf %s writes the argument with no trailing newline, so the file holds exactly the
        ' URL.
        IO.File.WriteAllText(IO.Path.Combine(folder, name), "#!/bin/sh" & vbLf & "printf %s ""$1"" > """ & folder & "/url""" & vbLf)
        ' Makes the script executable so it can be started as a program.
        Output(New ProcessStartInfo("chmod", "+x " & IO.Path.Combine(folder, name)))
        Return folder
    End Function

    Private Function UrlOpenedIn(folder As String) As String
        Dim url = IO.Path.Combine(folder, "url")
        ' The browser runs as a separate process, so this polls up to 100 times at 100 ms, about
        ' ten seconds. It requires content because the shell creates url before printf writes into
        ' it, and it returns Nothing if nothing arrives.
        For i = 1 To 100
            If IO.File.Exists(url) AndAlso IO.File.ReadAllText(url) <> "" Then Return IO.File.ReadAllText(url)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Sub LinkOpensTheBrowserRegisteredForHttp()
        Dim folder = FakeBrowser("browser.exe")
        Using key = Registry.ClassesRoot.CreateSubKey("HTTP\shell\open\command")
            ' The key's default value is the open command, and %1 marks where the URL goes.
            key.SetValue("", """" & folder & "/browser.exe"" -- ""%1""")
        End Using
        Try
            Form1.OpenLinkInWebBrowser("http://www.dortedor.com/en/")
            Assert.Equal("http://www.dortedor.com/en/", UrlOpenedIn(folder))
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree("HTTP")
        End Try
    End Sub

    <Fact>
    Sub LinkOpensIExploreWhenNoBrowserIsRegistered()
        ' With no HTTP key registered, IExplore.exe must be found through PATH, so the folder is
        ' put first there.
        Dim folder = FakeBrowser("IExplore.exe")
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & ":" & path)
        Try
            Form1.OpenLinkInWebBrowser("http://www.cybero.de/index.html")
            Assert.Equal("http://www.cybero.de/index.html", UrlOpenedIn(folder))
        Finally
            ' Restores PATH for the rest of the test process.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    <Fact>
    Sub ControlSetFollowsSelectCurrent()
        ' Without SYSTEM\Select, the path is SYSTEM\CurrentControlSet.
        Assert.Equal("SYSTEM\CurrentControlSet", MM.Registery.GetRegistryCurrentControlSetFolderPath())
        Using key = Registry.LocalMachine.CreateSubKey("SYSTEM\Select")
            ' Current set to 1 gives ControlSet001, the number padded to three digits.
            key.SetValue("Current", 1)
        End Using
        Try
            Assert.Equal("SYSTEM\ControlSet001", MM.Registery.GetRegistryCurrentControlSetFolderPath())
            Using key = MM.Registery.OpenRegKey(RegistryHive.LocalMachine, "SYSTEM\Select", False)
                Assert.Equal(1, key.GetValue("Current"))
            End Using
            ' A key that does not exist gives Nothing rather than an exception.
            Assert.Null(MM.Registery.OpenRegKey(RegistryHive.LocalMachine, "SYSTEM\NoSuchKey", False))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\Select")
        End Try
    End Sub
End Class
