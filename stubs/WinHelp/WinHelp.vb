' winhlp32: a stand-in for the Windows help viewer (winhlp32.exe), which MB_Comm starts for
' Help > Help Topics. It shows the help file as plain text in a read-only window.
' Usage: winhlp32.exe HELPFILE
Module WinHelp
    <STAThread()> Sub Main(ByVal args As String())
        Dim name As String = If(args.Length > 0, args(0), "")
        Dim text As String
        Dim path As String = FindFile(name)
        If path Is Nothing Then
            text = "Cannot open help file " & name
        Else
            text = File.ReadAllText(path)
        End If
        Application.EnableVisualStyles()
        Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
            .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 10.0!),
            .Text = text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)}
        Dim form As New Form With {.Text = "Help - " & IO.Path.GetFileName(name), .Width = 720, .Height = 560}
        form.Controls.Add(box)
        AddHandler form.Shown, Sub() box.Select(0, 0)
        Application.Run(form)
    End Sub

    ' A rooted name is used as it is; a relative one is looked for beside this exe, then in the
    ' current directory. Nothing means the file was not found.
    Private Function FindFile(ByVal name As String) As String
        If name = "" Then Return Nothing
        If IO.Path.IsPathRooted(name) Then Return If(File.Exists(name), name, Nothing)
        For Each folder As String In {AppDomain.CurrentDomain.BaseDirectory, Directory.GetCurrentDirectory()}
            Dim candidate As String = IO.Path.Combine(folder, name)
            If File.Exists(candidate) Then Return candidate
        Next
        Return Nothing
    End Function
End Module
