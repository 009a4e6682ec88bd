''' <summary>
''' About window. The links open web pages, and the settings button opens the settings dialog and
''' then closes this window.
''' </summary>
Public Class Form1

    ' defining folder path
    Dim appPath As String = Application.StartupPath & "\"

    ''' <summary>
    ''' Open the default System Browser with given URL.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        On Error Resume Next
        OpenLinkInWebBrowser("http://www.cybero.de/index.html", True)
    End Sub

    ''' <summary>
    ''' Open the default System Browser with given URL.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        On Error Resume Next
        OpenLinkInWebBrowser("http://www.dortedor.com/en/", True)
    End Sub

    ''' <summary>
    ''' Open the default System Browser with given URL.
    ''' </summary>
    Public Shared Sub OpenLinkInWebBrowser(ByVal url As String, Optional ByVal openWithDefaultBrowser As Boolean = True)
        Try
            If openWithDefaultBrowser Then
                Dim defaultBrowserPath As String = GetSystemDefaultWebBrowserPath()

                If IO.File.Exists(defaultBrowserPath) Then
                    ' The URL is quoted so it arrives as one argument. The browser path is the file
                    ' to start, which needs no quotes even with spaces in its folder.
                    Process.Start(defaultBrowserPath, """" & url & """")
                Else
                    ' When no browser executable is found on disk, for instance because the lookup
                    ' returned an empty string, Internet Explorer opens the URL instead.
                    Process.Start("IExplore.exe", url)
                End If
            Else
                Process.Start("IExplore.exe", url)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Find default system browser in Windows Registery path
    Public Shared Function GetSystemDefaultWebBrowserPath() As String
        ' This stays empty if the key or its default value is missing, if the value is not a
        ' string, or if any error occurs.
        Dim returnValue As String = String.Empty
        Dim value As Object

        Try
            Using baseKey As Microsoft.Win32.RegistryKey = MM.Registery.OpenRegKey(Microsoft.Win32.RegistryHive.ClassesRoot, False, MM.Registery.RegisterBitnes.Auto)

                If baseKey IsNot Nothing Then
                    Using subKey As Microsoft.Win32.RegistryKey = baseKey.OpenSubKey("HTTP\shell\open\command")

                        If subKey IsNot Nothing Then
                            value = subKey.GetValue(Nothing)

                            If TypeOf value Is String Then
                                returnValue = Convert.ToString(value)

                                If Not String.IsNullOrEmpty(returnValue) Then
                                    ' Quotes are removed and the text is cut after the last
                                    ' ".exe". For example, "C:\Apps\Web\web.exe" -- "%1" becomes
                                    ' c:\apps\web\web.exe.
                                    returnValue = returnValue.ToLower().Replace("""", "")

                                    If Not returnValue.EndsWith("exe") Then
                                        returnValue = returnValue.Substring(0, returnValue.LastIndexOf(".exe") + 4)
                                    End If
                                End If
                            End If
                        End If
                    End Using
                End If
            End Using
        Catch ex As Exception
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Form Load Event and defining GUI Properties
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Errors do not stop the load. If tips.gif is missing from the startup folder, the picture
        ' box simply stays empty.
        On Error Resume Next ' turn off exception , important

        ' loading image into the Picture box
        PictureBox1.Image = Image.FromFile(appPath & "tips.gif")

        ' assigning colour
        Me.BackColor = Color.WhiteSmoke

        ' applying windows language
        If Main.isTR() Then
            ' Check if windows Language is in TURKISH then translate it
            btnSettings.Text = "Tercihler"  ' settings button text in Turkish
        End If
    End Sub

    ''' <summary>
    ''' Setting Button Click
    ''' </summary>
    Private Sub btnSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnSettings.Click
        On Error Resume Next ' turn off exception , important
        frmSettings.ShowDialog()  ' show the form settings
        ' ShowDialog blocks, so this window closes only after the settings dialog is closed.
        Close()  ' close the form
    End Sub
End Class
