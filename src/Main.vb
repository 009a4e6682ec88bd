''' <summary>
''' Entry point for a tool started with file paths followed by a command word as the last argument:
''' Main turns the paths into text according to that word and puts it on the clipboard, or opens the
''' help or settings form. Before any of that, CheckUninstallRequest looks for a "/u=" argument. If
''' it finds one, it uses PrevInstance to detect other running copies, closes them once the user
''' confirms, starts msiexec to remove the product and ends the process. Two settings read from
''' settings.ini decide whether each item is wrapped in double quotes and whether items are joined
''' by commas instead of line breaks. The language helpers read the culture to choose Turkish or
''' English message text.
''' </summary>
Module Main
    Public Application_ProductName As String = "Copy Paths To Clipboard"

    ''' <summary>
    ''' Cache for isTR; an empty value means the UI culture has not been read yet.
    ''' </summary>
    Private TwoLetterISOLanguageName As String = ""
    ''' <summary>
    ''' Reads the UI culture on the first call and reuses the cached code afterwards; any exception
    ''' gives False, so messages fall back to English.
    ''' </summary>
    Function isTR() As Boolean
        Try
            If String.IsNullOrEmpty(TwoLetterISOLanguageName) Then
                TwoLetterISOLanguageName = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
                Return (TwoLetterISOLanguageName = "tr")
            Else
                Return (TwoLetterISOLanguageName = "tr")
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike isTR, this reads the formatting culture rather than the UI culture, reads it again on
    ''' every call and lowercases it before comparing.
    ''' </summary>
    Function isTROS() As Boolean
        Try
            Return (System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToLower = "tr")
        Catch ex As Exception
            Return False
        End Try
    End Function

    Function GetExecutingAssemblyName() As String
        Return reflection.Assembly.GetExecutingAssembly.GetName.Name
    End Function

    Function Is64bit() As Boolean
        ' Reports the bitness of the running process, not of Windows: a 32-bit process on 64-bit
        ' Windows gets False here but True from IsOS64bit.
        Return System.Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) = 8
    End Function
    Function IsOS64bit() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function
    <STAThread()> _
    Sub Main()
        Try
            System.Windows.Forms.Application.EnableVisualStyles()
            CheckUninstallRequest()


            ' Known command words. Item 0 is the fallback for an unknown word. DoNothing has no
            ' Case below, so it leaves the builder empty and nothing is copied.
            Dim CommandList As New List(Of String)
            CommandList.Add("CopyFullPaths")
            CommandList.Add("CopyFileNames")
            CommandList.Add("CopyJustFileNames")
            CommandList.Add("CopyExtension")
            CommandList.Add("CopyParentFolderPath")
            CommandList.Add("DoNothing")
            CommandList.Add("Help")
            CommandList.Add("Settings")
            CommandList.Add("UNINSTALL")

            Dim CommandToDO As String = "CopyFullPaths"
            ' Element 0 is the program path, so the loop starts at 1. Empty arguments are dropped
            ' and do not count as paths.
            Dim args() As String = System.Environment.GetCommandLineArgs()
            Dim UserFiles As New List(Of String)
            For j As Integer = 1 To args.Length - 1
                Dim item As String = args(j)
                If Not (String.IsNullOrEmpty(item)) Then
                    UserFiles.Add(item)
                End If
            Next

            If (UserFiles.Count > 0) Then
                ' The last kept argument is always treated as the command, even when it is not a
                ' known word. For example, with arguments a.txt and b.txt the command becomes the
                ' fallback CopyFullPaths, and only a.txt is copied.
                CommandToDO = UserFiles.Item(UserFiles.Count - 1)
                If Not (CommandList.Contains(CommandToDO)) Then
                    CommandToDO = CommandList.Item(0)
                End If

                ' Both settings come from the settings section of settings.ini, with False passed
                ' as the fallback value.
                Dim CheckPlaceQuate As Boolean = readwriteinifile.ReadIniFileBoolean( _
                               "settings.ini", _
                               "settings", _
                               "CheckPlaceQuate", False)

                Dim CheckCopysingleLine As Boolean = readwriteinifile.ReadIniFileBoolean( _
                  "settings.ini", _
                  "settings", _
                  "CheckCopysingleLine", False)


                ' With both settings on, paths C:\a.txt and C:\b.txt become "C:\a.txt","C:\b.txt".
                ' With both off, they become two lines with no quotes.
                Dim NewLineCharacter = Environment.NewLine
                Dim PlaceWithQuate As String = "{0}"
                If CheckCopysingleLine Then NewLineCharacter = ","
                If CheckPlaceQuate Then PlaceWithQuate = """{0}"""

                Dim ClipStr As New System.Text.StringBuilder
                Select Case CommandToDO
                    Case "CopyFullPaths"
                        ' Indexes run from 0 to Count-2, so the command word at the end is
                        ' skipped. Only items before index Count-2 get a separator, so the text
                        ' never ends with one. With two paths plus the command (Count 3), item 0
                        ' gets a separator and item 1 does not.
                        For i As Integer = 0 To UserFiles.Count - 2
                            Dim FullPath As String = UserFiles.Item(i)
                            If (i < UserFiles.Count - 2) Then
                                ClipStr.Append(String.Format(PlaceWithQuate, FullPath)).Append(NewLineCharacter)
                            Else
                                ClipStr.Append(String.Format(PlaceWithQuate, FullPath))
                            End If
                        Next

                    Case "CopyFileNames"
                        For i As Integer = 0 To UserFiles.Count - 2
                            Dim FullPath As String = UserFiles.Item(i)
                            ' GetFileName keeps the extension. A path that ends in a separator
                            ' gives an empty name, which still gets its slot and separator.
                            Dim FileName As String = System.IO.Path.GetFileName(FullPath)
                            If (i < UserFiles.Count - 2) Then
                                ClipStr.Append(String.Format(PlaceWithQuate, FileName)).Append(NewLineCharacter)
                            Else
                                ClipStr.Append(String.Format(PlaceWithQuate, FileName))
                            End If
                        Next
                    Case "CopyJustFileNames"
                        For i As Integer = 0 To UserFiles.Count - 2
                            Dim FullPath As String = UserFiles.Item(i)
                            ' Only the last extension is removed, so archive.tar.gz gives
                            ' archive.tar.
                            Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(FullPath)
                            If (i < UserFiles.Count - 2) Then
                                ClipStr.Append(String.Format(PlaceWithQuate, FileName)).Append(NewLineCharacter)
                            Else
                                ClipStr.Append(String.Format(PlaceWithQuate, FileName))
                            End If
                        Next
                    Case "CopyExtension"
                        For i As Integer = 0 To UserFiles.Count - 2
                            Dim FullPath As String = UserFiles.Item(i)
                            ' The extension includes its dot, such as .txt. A file without one
                            ' gives an empty string, which can leave a blank entry between
                            ' separators.
                            Dim Extension As String = System.IO.Path.GetExtension(FullPath)
                            If (i < UserFiles.Count - 2) Then
                                ClipStr.Append(String.Format(PlaceWithQuate, Extension)).Append(NewLineCharacter)
                            Else
                                ClipStr.Append(String.Format(PlaceWithQuate, Extension))
                            End If
                        Next
                    Case "CopyParentFolderPath"
                        For i As Integer = 0 To UserFiles.Count - 2
                            Dim FullPath As String = UserFiles.Item(i)
                            ' Trimming and re-adding gives exactly one trailing backslash.
                            ' Example: C:\Dir\file.txt gives C:\Dir\, and C:\file.txt gives C:\
                            ' (not C:\\). A root such as C:\ has no parent and gives itself.
                            Dim ParentFolderPath As String = If(System.IO.Path.GetDirectoryName(FullPath), FullPath).TrimEnd(New Char() {"\"c}) & "\"
                            If (i < UserFiles.Count - 2) Then
                                ClipStr.Append(String.Format(PlaceWithQuate, ParentFolderPath)).Append(NewLineCharacter)
                            Else
                                ClipStr.Append(String.Format(PlaceWithQuate, ParentFolderPath))
                            End If
                        Next

                    Case "Help"
                        Form1.ShowDialog()
                    Case "Settings"
                        frmSettings.ShowDialog()
                    Case "UNINSTALL"
                        ' Runs the shortcut placed beside the executable. UseShellExecute is
                        ' needed because a .lnk file cannot be started directly as an executable.
                        Dim UninstallLinkPath As String = System.Windows.Forms.Application.StartupPath & "\uninstall.lnk"
                        Using P As New Process
                            P.StartInfo.UseShellExecute = True
                            P.StartInfo.WorkingDirectory = System.Windows.Forms.Application.StartupPath
                            P.StartInfo.FileName = UninstallLinkPath
                            P.Start()
                            System.Windows.Forms.Application.DoEvents()
                        End Using
                        ' The process ends right after starting the shortcut, so no clipboard text
                        ' is written for this command.
                        System.Windows.Forms.Application.Exit()
                        End
                        Return
                End Select
                ' Lets pending window messages be handled, for example those left by a closed
                ' form, before the clipboard is used.
                System.Windows.Forms.Application.DoEvents()
                Dim ClipText As String = ClipStr.ToString()
                ' Nothing empty is placed on the clipboard. Help and Settings leave the builder
                ' empty, so they never touch the clipboard. The text is placed with copy, so it
                ' stays on the clipboard after the program ends.
                If (Not String.IsNullOrEmpty(ClipText)) Then
                    System.Windows.Forms.Clipboard.SetDataObject(ClipText, True)
                End If
            Else
                ' With no usable arguments, the help form is shown instead of copying anything.
                Form1.ShowDialog()
            End If
            System.Windows.Forms.Application.Exit()

        Catch ex As Exception
            ' Any failure, including from clipboard access or the forms, is reported in an error
            ' box titled with the product name.
            System.Windows.Forms.MessageBox.Show(ex.Message, Application_ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            System.Windows.Forms.Application.Exit()
            End
        End Try
    End Sub


    Function PrevInstance() As Boolean
        ' GetProcessesByName includes this process, so an upper bound above 0 means at least one
        ' other copy with the same name is running. Any failure while showing the notice is
        ' ignored, and True is still returned.
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            Try
                Dim msg As String = ""
                If isTR() Then
                    msg &= String.Format("Uygulama ""{0}"" zaten çalışıyor.", Application_ProductName)
                Else
                    msg &= String.Format("The application ""{0}"" is already running.", Application_ProductName)
                End If
                System.Windows.Forms.MessageBox.Show(msg, Application_ProductName, _
                                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                                     System.Windows.Forms.MessageBoxIcon.Information)
            Catch ex As Exception

            End Try
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Main calls this before it parses the command, so an uninstall request takes priority over
    ''' copying. When a "/u" argument is found, the process ends here and does not return.
    ''' </summary>
    Sub CheckUninstallRequest()

        Dim args() As String = Environment.GetCommandLineArgs()
        For Each arg As String In args
            ' Only the part before the first "=" is compared, and it is lowercased, so "/U=..."
            ' and "/u=..." both match.
            Select Case arg.Split("="c)(0).ToLower
                Case "/u"
                    If (PrevInstance) Then
                        For Each Prev As Process In System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
                            ' The current process is skipped by Id, so only other copies are
                            ' offered for closing.
                            If Prev.Id <> System.Diagnostics.Process.GetCurrentProcess.Id Then
                                Dim ProgName As String = System.Diagnostics.Process.GetCurrentProcess.ProcessName
                                If MessageBox.Show( _
                                    "Click YES to close (" & ProgName & ") and continue Uninstallation, are you sure?", _
                                    "Uninstalling (" & ProgName & ")", _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    Prev.Kill()
                                Else
                                    ' Answering No ends the program without starting the
                                    ' uninstall.
                                    Windows.Forms.Application.Exit()
                                    End
                                End If
                            End If

                        Next
                    End If
                    ' The product code is the text after the first "=" in the argument.
                    Dim ProductCode As String = arg.Split("="c)(1)
                    Dim SystemDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                    ' Any quotes in the code are removed and one pair is put back around it, so
                    ' msiexec /x receives a single quoted product code.
                    Dim ps As New ProcessStartInfo(SystemDirectory & "\msiexec.exe", "/x """ & ProductCode.Replace("""", "") & """")
                    Process.Start(ps)
                    Windows.Forms.Application.Exit()
                    End
            End Select
        Next

    End Sub

End Module
