''' <summary>
''' Starts the program with uninstall arguments and checks that the msiexec on PATH reports the
''' removal and the product code.
''' </summary>
Public Class UninstallTests
    <Fact>
    Sub UninstallRequestStartsMsiexecWithTheProductCode()
        Assert.Contains("(/x {a code})", Start("'/u=""{a code}""'"))
    End Sub

    <Fact>
    Sub UninstallCommandReachesMsiexecThroughTheShortcut()
        Assert.Contains("msiexec stand-in: asked to remove the product {", Start("x UNINSTALL"))
    End Sub
End Class
