''' <summary>
''' Each test runs the program through the start script with two file paths and a command name, then
''' reads the clipboard with xclip and compares it with the expected text. Expected values use "|"
''' between items, which becomes Environment.NewLine before comparing. Settings written to
''' settings.ini are set back to False afterwards, so later runs get one unquoted item per line.
''' </summary>
Public Class CopyCommandTests
    ''' <summary>
    ''' The trailing space makes whatever is appended the last argument.
    ''' </summary>
    Private Const Paths As String = "/tmp/d/a.txt /tmp/e/b.tar.gz "

    <Theory>
    <InlineData("CopyFullPaths", "/tmp/d/a.txt|/tmp/e/b.tar.gz")>
    <InlineData("CopyFileNames", "a.txt|b.tar.gz")>
    <InlineData("CopyJustFileNames", "a|b.tar")>
    <InlineData("CopyExtension", ".txt|.gz")>
    <InlineData("CopyParentFolderPath", "/tmp/d\|/tmp/e\")>
    <InlineData("NoSuchCommand", "/tmp/d/a.txt|/tmp/e/b.tar.gz")>
    Sub CopiesOneItemALineThatOutlivesTheProgram(command As String, expected As String)
        ' The clipboard is read only after the program has exited, so its text must still be
        ' there.
        Start(Paths & command)
        Assert.Equal(expected.Replace("|", Environment.NewLine), Clipboard())
    End Sub

    <Fact>
    Sub BothSettingsOnQuoteTheItemsOnOneLine()
        readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckPlaceQuate", "True")
        readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckCopysingleLine", "True")
        Try
            Start(Paths & "CopyFileNames")
            Assert.Equal("""a.txt"",""b.tar.gz""", Clipboard())
        Finally
            ' Runs even if the assertion fails, so other tests see the default output.
            readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckPlaceQuate", "False")
            readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckCopysingleLine", "False")
        End Try
    End Sub

    <Theory>
    <InlineData("/tmp/d/a.txt DoNothing")>
    <InlineData("/tmp/d/a.txt")>
    Sub LeavesTheClipboardAsItWas(arguments As String)
        ' Presetting the clipboard shows whether a run wrote anything; DoNothing, or a path with
        ' no command, must leave it alone.
        SetClipboard("unchanged")
        Start(arguments)
        Assert.Equal("unchanged", Clipboard())
    End Sub
End Class
