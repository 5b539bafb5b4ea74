' Stand-in for notepad.exe: shows the text file named on its command line in a window. A Windows
' path is read as it is, or with its backslashes as folder separators; where the runtime that
' started it dropped the backslashes, the file below the current folder whose path without
' separators matches is shown. A file it can't find ends it with an error, before any window.
Imports System.IO

Module Notepad

    Sub Main(args As String())
        Dim name = String.Join(" ", args)
        Dim path = name
        If Not File.Exists(path) Then path = name.Replace("\"c, "/"c)
        If Not File.Exists(path) Then
            Dim wanted = Flat(name)
            path = Directory.EnumerateFiles(".", "*", SearchOption.AllDirectories).FirstOrDefault(Function(f) Flat(f.Substring(2)) = wanted)
        End If
        Dim page As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
        page.Text = File.ReadAllText(path)
        Dim window As New Form With {.Text = name & " - Notepad", .Width = 700, .Height = 500}
        window.Controls.Add(page)
        Application.Run(window)
    End Sub

    Private Function Flat(path As String) As String
        Return path.Replace("\", "").Replace("/", "")
    End Function

End Module
