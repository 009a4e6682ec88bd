<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program, and the tools that the tests read from, as processes of their own.
''' </summary>
Friend Module Run
    Friend ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Friend ReadOnly ProgramFolder As String = IO.Path.Combine(Root, "src/bin/Debug/net48")

    ''' <summary>
    ''' Starts the program with the README's start command, as Explorer starts it, and returns what
    ''' it and the programs it started printed.
    ''' </summary>
    Friend Function Start(arguments As String) As String
        Return Output(New ProcessStartInfo(IO.Path.Combine(Root, "start"), arguments))
    End Function

    Friend Function Clipboard() As String
        Return Output(New ProcessStartInfo("xclip", "-o -selection clipboard"))
    End Function

    Friend Sub SetClipboard(text As String)
        Output(New ProcessStartInfo("sh", "-c 'printf %s ""$0"" | xclip -selection clipboard >/dev/null 2>&1' '" & text & "'"))
    End Sub

    Friend Function Output(info As ProcessStartInfo) As String
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim text = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(60000) Then
                p.Kill()
                Assert.Fail(info.FileName & " " & info.Arguments & " did not end")
            End If
            Return text.Result
        End Using
    End Function
End Module
