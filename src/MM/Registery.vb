' Opens registry keys through a chosen 32-bit or 64-bit registry view and works out the path of
' the control set Windows is actually using. OpenRegKey opens a base key for the hive in each view
' it needs, opens the subkey from it and hands that subkey to the caller, who must dispose it. The
' second OpenRegKey overload only forwards to the first. GetRegistryCurrentControlSetFolderPath
' reads SYSTEM\Select on its own and never throws, falling back to the CurrentControlSet alias.
Option Explicit On
Option Strict On

Namespace MM
Public Class Registery


    ''' <summary>
    ''' Chooses which registry view OpenRegKey reads; Auto means the 64-bit view first, with the
    ''' 32-bit view as fallback.
    ''' </summary>
    Public Enum RegisterBitnes
        Auto = 0
        Bit32 = 1
        Bit64 = 2
    End Enum


    ''' <summary>
    ''' Returns Nothing when the subkey exists in none of the views tried. It also returns Nothing
    ''' when opening throws, and in that case both base keys are disposed first.
    ''' </summary>
    Public Shared Function OpenRegKey(ByVal hkey As Microsoft.Win32.RegistryHive, ByVal regName As String, ByVal rWritable As Boolean, _
                                                 Optional ByVal regBitnes As RegisterBitnes = RegisterBitnes.Auto) As Microsoft.Win32.RegistryKey

        Dim baseKey32 As Microsoft.Win32.RegistryKey = Nothing 'sollte immer auch im 64bit reichen
        Dim baseKey64 As Microsoft.Win32.RegistryKey = Nothing

        Try

            Dim objKey As Microsoft.Win32.RegistryKey = Nothing


            ' A 32-bit Windows has only one view, so the requested bitness is ignored there.
            If Environment.Is64BitOperatingSystem = False Then

                baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(hkey, Microsoft.Win32.RegistryView.Registry32)
                objKey = baseKey32.OpenSubKey(regName, rWritable)


                Return objKey
            End If

            baseKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(hkey, Microsoft.Win32.RegistryView.Registry64)
            baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(hkey, Microsoft.Win32.RegistryView.Registry32)


            If regBitnes = RegisterBitnes.Auto Then

                objKey = baseKey64.OpenSubKey(regName, rWritable)

                ' The fallback finds keys that exist only under the 32-bit view, such as those
                ' written by 32-bit programs.
                If objKey Is Nothing Then
                    objKey = baseKey32.OpenSubKey(regName, rWritable)
                Else
                    If baseKey32 IsNot Nothing Then
                        baseKey32.Dispose()
                    End If
                End If


            ElseIf regBitnes = RegisterBitnes.Bit32 Then
                objKey = baseKey32.OpenSubKey(regName, rWritable)
                If baseKey64 IsNot Nothing Then baseKey64.Dispose()

            ElseIf regBitnes = RegisterBitnes.Bit64 Then
                objKey = baseKey64.OpenSubKey(regName, rWritable)
                If baseKey32 IsNot Nothing Then baseKey32.Dispose()
            End If

            Return objKey

        Catch ex As Exception
            Try
                If baseKey64 IsNot Nothing Then baseKey64.Dispose()

                If baseKey32 IsNot Nothing Then baseKey32.Dispose()
            Catch ex2 As Exception

            End Try

        End Try

        Return Nothing

    End Function


    Public Shared Function OpenRegKey(ByVal hkey As Microsoft.Win32.RegistryHive, ByVal rWritable As Boolean, _
                                        Optional ByVal regBitnes As RegisterBitnes = RegisterBitnes.Auto) As Microsoft.Win32.RegistryKey
        ' Passes an empty subkey name, so the view and fallback rules above apply to the hive
        ' itself.
        Return OpenRegKey(hkey, "", rWritable, regBitnes)

    End Function


    Public Shared Function GetRegistryCurrentControlSetFolderPath() As String

        Try
            Dim Current_ControlSet As String = ""

            Dim Default_ControlSet As String = ""
            Dim Failed_ControlSet As String = ""
            Dim LastKnownGood_ControlSet As String = ""
            Dim cSet As String = ""

            ' Select holds the numbers of the control sets. Only Current decides the result; the
            ' other three values are read just for the debug output.
            Using Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\Select", False)
                If Key IsNot Nothing Then
                    Current_ControlSet = Key.GetValue("Current", "").ToString
                    Default_ControlSet = Key.GetValue("Default", "").ToString
                    Failed_ControlSet = Key.GetValue("Failed", "").ToString
                    LastKnownGood_ControlSet = Key.GetValue("LastKnownGood", "").ToString
                End If
            End Using


            If Microsoft.VisualBasic.IsNumeric(Current_ControlSet) Then
                ' Example: Current = 1 gives "SYSTEM\ControlSet001", with the number padded to
                ' three digits.
                cSet = "SYSTEM\ControlSet" & CInt(Current_ControlSet).ToString("000")
            Else
                ' A missing key or a non-numeric value falls back to the CurrentControlSet alias,
                ' the same path the Catch returns.
                cSet = "SYSTEM\CurrentControlSet"
            End If

            If Diagnostics.Debugger.IsAttached Then
                Debug.WriteLine("Current_ControlSet: " & Current_ControlSet)
                Debug.WriteLine("Default_ControlSet: " & Default_ControlSet)
                Debug.WriteLine("Failed_ControlSet: " & Failed_ControlSet)
                Debug.WriteLine("LastKnownGood_ControlSet: " & LastKnownGood_ControlSet)
                Debug.WriteLine("cSet: " & cSet)
            End If

            Return cSet

        Catch ex As Exception
            Return "SYSTEM\CurrentControlSet"
        End Try


    End Function

End Class
End Namespace
