Public Class FormTests
    <Fact>
    Sub HelpWindowShowsItsLinksAndItsButtonOpensSettings()
        Using help As New Form1()
            help.Show()
            Application.DoEvents()
            Assert.Equal("www.cybero.de", help.LinkLabel1.Text)
            Assert.Equal("www.DorteDor.com", help.LinkLabel2.Text)

            Dim shown As frmSettings = Nothing
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       shown = Application.OpenForms.OfType(Of frmSettings)().FirstOrDefault()
                                       If shown IsNot Nothing Then timer.Stop() : shown.Close()
                                   End Sub
            timer.Start()
            help.btnSettings.PerformClick()
            Assert.NotNull(shown)
            Assert.False(help.Visible)
        End Using
    End Sub

End Class
