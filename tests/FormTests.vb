''' <summary>
''' Opens the program's windows inside the test process and calls Application.DoEvents so that they
''' load before their controls are checked. The help test clicks its settings button and must see a
''' settings window appear. The settings test uses two dialogs in a row: the first changes a
''' checkbox, and the second must load that change from settings.ini in the application data folder.
''' The second dialog then clears the checkbox again.
''' </summary>
Public Class FormTests
    <Fact>
    Sub HelpWindowShowsItsLinksAndItsButtonOpensSettings()
        Using help As New Form1()
            help.Show()
            Application.DoEvents()
            Assert.Equal("www.cybero.de", help.LinkLabel1.Text)
            Assert.Equal("www.DorteDor.com", help.LinkLabel2.Text)

            Dim shown As frmSettings = Nothing
            ' Every 200 ms the timer looks for an open frmSettings, then stops and closes it, so a
            ' dialog shown modally cannot hold the click forever, and shown records that it
            ' appeared.
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       shown = Application.OpenForms.OfType(Of frmSettings)().FirstOrDefault()
                                       If shown IsNot Nothing Then timer.Stop() : shown.Close()
                                   End Sub
            timer.Start()
            help.btnSettings.PerformClick()
            Assert.NotNull(shown)
            ' The help window is hidden once the settings window has been opened.
            Assert.False(help.Visible)
        End Using
    End Sub

    <Fact>
    Sub SettingsDialogSavesEachChangeAndShowsItWhenOpenedAgain()
        Dim settingsFile = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Copy Paths To Clipboard", "settings.ini")
        Using dialog As New frmSettings()
            dialog.Show()
            Application.DoEvents()
            ' This sample preview, one path per line without quotes, holds only while both
            ' settings are False.
            Assert.Equal(String.Join(Environment.NewLine, "C:\Folder1\File1.txt", "C:\Folder1\File2.txt", "C:\Folder1\File3.txt", "C:\Folder1\File4.txt"), dialog.txtPreview.Text)
            dialog.CheckPlaceQuate.Checked = True
            Assert.StartsWith("""C:\Folder1\File1.txt""" & Environment.NewLine, dialog.txtPreview.Text)
            ' Checking the box updates the preview and writes settings.ini at once, with no OK
            ' step.
            Assert.Contains("CheckPlaceQuate=True", IO.File.ReadAllText(settingsFile))
        End Using
        Using again As New frmSettings()
            again.Show()
            Application.DoEvents()
            Assert.True(again.CheckPlaceQuate.Checked)
            Assert.False(again.CheckCopysingleLine.Checked)
            ' Clears the setting so that later tests start without quotes.
            again.CheckPlaceQuate.Checked = False
        End Using
    End Sub
End Class
