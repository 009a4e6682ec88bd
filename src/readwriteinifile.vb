' Reads and writes settings in INI files through the Win32 profile-string API. The folder is
' settled once, when the module initializes. It is the user's roaming application data folder plus
' the product name, or the program's startup folder while a debugger is attached.
' ReadIniFileInteger and ReadIniFileBoolean build on ReadIniFile and turn any unusable value into
' the caller's default. WriteIniFile creates the folder and a UTF-16 file before writing, so the
' API keeps the file in Unicode.
Option Explicit On
Option Strict On

Imports System.IO

Imports System.Runtime.InteropServices
Imports System.Text


Module readwriteinifile

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileString" ( _
                ByVal lpAppName As String, _
                ByVal lpKeyName As String, _
                ByVal lpDefault As String, _
                ByVal lpReturnedString As System.Text.StringBuilder, _
                ByVal nSize As Integer, _
                ByVal lpFileName As String) As Integer

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileString" ( _
                  ByVal lpAppName As String, _
                     ByVal lpKeyName As String, _
                         ByVal lpString As String, _
                             ByVal lpFileName As String) As Boolean


    ''' <summary>
    ''' Cache filled by the first AppDataOrStartupPath call; an empty value means it has not been
    ''' computed yet.
    ''' </summary>
    Dim AppDataOrStartupPath_ As String = ""

    ''' <summary>
    ''' Shared by every reader and writer; ReadIniFile and WriteIniFile append a trailing backslash
    ''' if it is missing.
    ''' </summary>
    Dim iniFolder As String = AppDataOrStartupPath()


    Private Function isDebug() As Boolean
        If System.Diagnostics.Debugger.IsAttached Then
            Return True
        Else
            Return False
        End If
    End Function


    Private Function AppDataUser() As String
        Dim PathAppDataUser As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Return PathAppDataUser.Trim("\"c) & "\"
    End Function

    ''' <summary>
    ''' The application data folder is created even when a debugger is attached and the startup
    ''' folder is returned instead. A failed create is ignored and left to later file calls.
    ''' </summary>
    Private Function AppDataOrStartupPath() As String

        If AppDataOrStartupPath_ <> "" Then
            Return AppDataOrStartupPath_
        End If

        Dim folder As String = AppDataUser() & Main.Application_ProductName & "\"
        Try

            If Directory.Exists(folder) = False Then
                IO.Directory.CreateDirectory(folder)
            End If
        Catch ex As Exception

        End Try

        If isDebug() Then
            folder = Application.StartupPath.Trim("\"c) & "\"
        End If

        AppDataOrStartupPath_ = folder

        Return folder

    End Function


    Public Function ReadIniFile(justFileNameOrFullName As String, ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String

        If iniFolder.EndsWith("\") = False Then
            iniFolder = iniFolder & "\"
        End If

        On Error Resume Next
        Dim i As Integer
        Dim sBuffer As New StringBuilder()
        Dim s As String

        Dim full As String = ""
        ' A name with no backslash is taken relative to iniFolder, so "app.ini" becomes iniFolder
        ' & "app.ini". Anything containing a backslash is used as given.
        If justFileNameOrFullName.Contains("\") = False Then
            full = iniFolder & justFileNameOrFullName
        Else
            full = justFileNameOrFullName
        End If

        If System.IO.File.Exists(full) = False Then
            Return DefaultValue
        Else
            ' The buffer holds 8192 characters, and longer values come back cut to fit.
            sBuffer.Length = 8192
            ' The API returns the count of characters copied, not counting the terminating null,
            ' so ToString(0, i) takes exactly the value. A missing key makes the API copy
            ' DefaultValue instead.
            i = GetPrivateProfileString(SectionName, KeyName, DefaultValue, sBuffer, sBuffer.Length, full)
            If i > 0 Then
                s = sBuffer.ToString(0, i)
                s = s.Trim
                Return s
            End If
        End If
        ' Reached when nothing was copied, for example when the key is missing and DefaultValue is
        ' empty.
        s = ""
        Return s

    End Function

    Public Function ReadIniFileInteger(ByVal justFileNameOrFullName As String, ByVal SectionName As String, ByVal KeyName As String _
                                       , ByVal MinValue As Integer _
                                       , ByVal MaxValue As Integer _
                                    , ByVal DefaultValue As Integer) As Integer

        On Error Resume Next

        Dim i As Integer
        ' The default goes in as text, so a missing key returns that text, which then passes
        ' through the same checks as a stored value.
        Dim str As String = ReadIniFile(justFileNameOrFullName, SectionName, KeyName, DefaultValue.ToString)
        If IsNumeric(str) Then

            i = CInt(str)
            ' Example: with MinValue 1 and MaxValue 10, a stored "15" returns DefaultValue, not a
            ' clamped 10.
            If i > MaxValue OrElse i < MinValue Then
                Return DefaultValue
            End If

            Return CInt(str)

        Else
            Return DefaultValue
        End If
        ' A number beyond the Integer range cannot be read and falls back to DefaultValue too.
        Return DefaultValue

    End Function
    Public Function ReadIniFileBoolean(ByVal justFileNameOrFullName As String, ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As Boolean) As Boolean

        On Error Resume Next
        ' A missing key yields DefaultValue.ToString, which is "True" or "False", and the
        ' case-insensitive comparisons below map it back.
        Dim str As String = ReadIniFile(justFileNameOrFullName, SectionName, KeyName, DefaultValue.ToString)
        If String.IsNullOrEmpty(str) Then
            Return DefaultValue
        End If

        If str.ToLower = "false" Then
            Return False
        End If

        If str.ToLower = "true" Then
            Return True
        End If

        ' Any other number counts as a flag, so "2" is True and "0" is False; non-numeric text
        ' gives DefaultValue.
        If IsNumeric(str) Then
            Return CInt(str) <> 0
        Else
            Return DefaultValue
        End If
        Return DefaultValue

    End Function

    ''' <summary>
    ''' Unlike ReadIniFile, this always joins the name to iniFolder and never uses it as a full
    ''' path.
    ''' </summary>
    Public Sub WriteIniFile(ByVal justFileName As String, ByVal Section As String, ByVal Variable As String, ByVal Value As String)

        On Error Resume Next

        If Directory.Exists(iniFolder) = False Then
            Directory.CreateDirectory(iniFolder)
            Application.DoEvents()
        End If

        If iniFolder.EndsWith("\") = False Then
            iniFolder = iniFolder & "\"
        End If

        ' WritePrivateProfileString writes Unicode only into a file that already exists with a
        ' UTF-16 byte order mark, so a new file is created first through CreateUnicodeFile.
        If File.Exists(iniFolder & justFileName) = False Then
            CreateUnicodeFile(iniFolder & justFileName)
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
        End If
        Dim SetFile As New System.IO.FileInfo(iniFolder & justFileName)
        ' The read-only flag is cleared so the API can write to the file.
        SetFile.IsReadOnly = False
        WritePrivateProfileString(Section, Variable, Value, iniFolder & justFileName)
    End Sub


    Private Sub CreateUnicodeFile(ByVal fname As String)
        Try
            ' Encoding.Unicode makes the writer emit a UTF-16 little-endian byte order mark, and
            ' the [Settings] header gives the file its first section. Errors are swallowed, so if
            ' the create fails, the API makes the file itself.
            Dim UniFile As New System.IO.StreamWriter(fname, True, System.Text.Encoding.Unicode)
            UniFile.Write("[Settings]")
            UniFile.Close()
            UniFile = Nothing
        Catch ex As Exception
        End Try
    End Sub


End Module
