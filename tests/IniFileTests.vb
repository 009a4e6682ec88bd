''' <summary>
''' Writes values with WriteIniFile and reads them back with the typed readers, checking which texts
''' count as True or False, and when the given default is returned instead.
''' </summary>
Public Class IniFileTests
    <Theory>
    <InlineData("tRuE", False, True)>
    <InlineData("FALSE", True, False)>
    <InlineData("0", True, False)>
    <InlineData("yes", True, True)>
    Sub ReadIniFileBooleanRules(value As String, defaultValue As Boolean, expected As Boolean)
        readwriteinifile.WriteIniFile("rules.ini", "section", "key", value)
        Assert.Equal(expected, readwriteinifile.ReadIniFileBoolean("rules.ini", "section", "key", defaultValue))
    End Sub

    <Fact>
    Sub ReadIniFileBooleanGivesTheDefaultWithoutAFile()
        ' With no file, the default is returned.
        Assert.True(readwriteinifile.ReadIniFileBoolean("missing.ini", "section", "key", True))
    End Sub

    <Fact>
    Sub ReadIniFileIntegerFallsBackOutsideItsRange()
        readwriteinifile.WriteIniFile("rules.ini", "section", "number", "5")
        ' 5 lies within 0 to 10 and is returned; 15 is above the maximum and gives the default 7;
        ' 99999999999 does not fit an Integer and also gives 7.
        Assert.Equal(5, readwriteinifile.ReadIniFileInteger("rules.ini", "section", "number", 0, 10, 7))
        readwriteinifile.WriteIniFile("rules.ini", "section", "number", "15")
        Assert.Equal(7, readwriteinifile.ReadIniFileInteger("rules.ini", "section", "number", 0, 10, 7))
        readwriteinifile.WriteIniFile("rules.ini", "section", "number", "99999999999")
        Assert.Equal(7, readwriteinifile.ReadIniFileInteger("rules.ini", "section", "number", 0, 10, 7))
    End Sub
End Class
