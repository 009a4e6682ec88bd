''' <summary>
''' Settings dialog. Each checkbox is stored as True or False in the "settings" section of
''' settings.ini. The preview box shows four sample paths in the chosen format.
''' </summary>
Public Class frmSettings

    ''' <summary>
    ''' Paths which will be previewed in settings form
    ''' </summary>
    Dim samplePaths As New List(Of String)

    ''' <summary>
    ''' The ini values are read before the sample paths are added. A value of True raises
    ''' CheckedChanged, which previews an empty list and writes the same value back.
    ''' </summary>
    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next  ' turn off exception , important

        ' Enable visual styles
        Application.EnableVisualStyles()

        ' set form colour
        Me.BackColor = Color.WhiteSmoke

        ' set textbox colour
        txtPreview.BackColor = Color.White

        ' read from ini file
        CheckPlaceQuate.Checked = readwriteinifile.ReadIniFileBoolean("settings.ini", "settings", "CheckPlaceQuate", False)

        ' read from ini file
        CheckCopysingleLine.Checked = readwriteinifile.ReadIniFileBoolean("settings.ini", "settings", "CheckCopysingleLine", False)

        ' Translate Labels if windows os Language is Turkish
        If Main.isTR() Then
            ' These texts replace the designer's English texts only when Main.isTR() returns true.
            Me.Text = "Tercihler"
            lblEg1.Text = """Yol1"""
            lblEg2.Text = "Yol1,Yol2,Yol3,.......YolN"
            lblPreview.Text = "Ayarlar Önizleme"
            CheckPlaceQuate.Text = "Yolları Tırnak içine al"
            CheckCopysingleLine.Text = "Yolları yan yana koy ve virgül ile ayır onları"
        End If

        ' sample paths for previewing in settings
        samplePaths.Add("C:\Folder1\File1.txt")
        samplePaths.Add("C:\Folder1\File2.txt")
        samplePaths.Add("C:\Folder1\File3.txt")
        samplePaths.Add("C:\Folder1\File4.txt")

        'Preview Settings
        Call previewSettings()
    End Sub

    ''' <summary>
    ''' Preview setting is responsible for making preview,
    ''' which a user selects in settings
    ''' </summary>
    Private Sub previewSettings()
        On Error Resume Next ' turn off exception , important

        ' separator between the paths
        Dim separator As String = Environment.NewLine

        ' format of each path, e.g. Path1 or "Path1"
        Dim pathformat As String = "{0}"

        ' if user selects single line copy then use comma separator
        If CheckCopysingleLine.Checked Then separator = ","

        ' if user wants paths in double quotes
        If CheckPlaceQuate.Checked Then pathformat = """{0}"""

        ' preview variable
        Dim preview As String = ""

        ' The separator goes only between paths and never after the last one. With both options
        ' on, the preview is "C:\Folder1\File1.txt","C:\Folder1\File2.txt" and so on. With both
        ' off, each path gets its own line.
        For i As Integer = 0 To samplePaths.Count - 1
            Dim path As String = samplePaths(i)
            If i < samplePaths.Count - 1 Then
                preview = preview & String.Format(pathformat, path) & separator
            Else : preview = preview & String.Format(pathformat, path)
            End If

        Next

        ' show preview here
        txtPreview.Text = preview

    End Sub

    ''' <summary>
    ''' The preview is rebuilt first, then the value is saved under the same key that load reads
    ''' back.
    ''' </summary>
    Private Sub CheckPlaceQuate_CheckedChanged(sender As Object, e As EventArgs) Handles CheckPlaceQuate.CheckedChanged
        On Error Resume Next  ' turn off exception , important

        ' Preview Settings
        Call previewSettings()

        ' write to ini file
        readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckPlaceQuate", CheckPlaceQuate.Checked.ToString)

    End Sub

    Private Sub CheckCopysingleLine_CheckedChanged(sender As Object, e As EventArgs) Handles CheckCopysingleLine.CheckedChanged
        On Error Resume Next  ' turn off exception , important

        ' Preview Settings
        Call previewSettings()

        ' write to ini file
        readwriteinifile.WriteIniFile("settings.ini", "settings", "CheckCopysingleLine", CheckCopysingleLine.Checked.ToString)

    End Sub
End Class
