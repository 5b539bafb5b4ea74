Imports System.IO
Imports System.Reflection

' Drives the program's windows as a person would: shows them, lets their timers run, calls their
' event handlers, and answers the modal boxes they open. Points the card-reader stand-in at other
' readers or registry folders for one test.
Friend Module FormDriver

    Public ReadOnly StubsDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))

    Public Sub Pump(done As Func(Of Boolean), Optional seconds As Double = 10)
        Dim limit = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Function CallHandler(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If args.Length = 0 AndAlso m.GetParameters().Length = 2 Then args = {Nothing, EventArgs.Empty}
        Return m.Invoke(target, args)
    End Function

    Public Function FieldOf(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>
    ''' Runs action; every modal window it opens is read and closed with the answer given for it
    ''' (OK when none is given). Returns what each window showed: its caption, message and texts.
    ''' </summary>
    Public Function WithDialogs(action As Action, Optional answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal AndAlso f.Visible AndAlso handled.Add(f) Then
                        seen.Add(DialogText(f))
                        f.DialogResult = If(answer Is Nothing, DialogResult.OK, answer(f))
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    Public Function DialogText(f As Form) As String
        Dim parts As New List(Of String) From {f.Text}
        Dim message = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If message IsNot Nothing Then parts.Add(CStr(message.GetValue(f)))
        Dim pending As New Queue(Of Control)(f.Controls.Cast(Of Control)())
        While pending.Count > 0
            Dim c = pending.Dequeue()
            parts.Add(c.Text)
            For Each child As Control In c.Controls
                pending.Enqueue(child)
            Next
        End While
        Return String.Join(vbLf, parts)
    End Function

    ''' <summary>Answers an input box with the text typed into it.</summary>
    Public Function Typed(text As String) As Func(Of Form, DialogResult)
        Return Function(box)
                   box.Controls.OfType(Of TextBox)().First().Text = text
                   Return DialogResult.OK
               End Function
    End Function

    ''' <summary>Runs action with an environment setting of the stand-ins changed.</summary>
    Public Function WithSetting(Of T)(name As String, value As String, action As Func(Of T)) As T
        Dim old = Environment.GetEnvironmentVariable(name)
        Environment.SetEnvironmentVariable(name, value)
        Try
            Return action()
        Finally
            Environment.SetEnvironmentVariable(name, old)
        End Try
    End Function

    Public Sub WithSetting(name As String, value As String, action As Action)
        WithSetting(name, value, Function()
                                     action()
                                     Return True
                                 End Function)
    End Sub

    ''' <summary>A readers folder of its own: each pair is a reader's name and the card file's text.</summary>
    Public Function ReadersFolder(ParamArray readers() As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "renroza-readers-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For i = 0 To readers.Length - 1 Step 2
            File.WriteAllText(Path.Combine(folder, readers(i)), readers(i + 1))
        Next
        Return folder
    End Function

    ''' <summary>A copy of the registry folder: each triple is a record's path in it, a text and what replaces it.</summary>
    Public Function RegistryWith(ParamArray changes() As String) As String
        Dim source = Path.Combine(StubsDir, "registry")
        Dim folder = Path.Combine(Path.GetTempPath(), "renroza-registry-" & Guid.NewGuid().ToString("N"))
        For Each file In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim copy = Path.Combine(folder, file.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            IO.File.Copy(file, copy)
        Next
        For i = 0 To changes.Length - 1 Step 3
            Dim record = Path.Combine(folder, changes(i))
            IO.File.WriteAllText(record, IO.File.ReadAllText(record).Replace(changes(i + 1), changes(i + 2)))
        Next
        Return folder
    End Function

    Public Function CardText(reader As String) As String
        Return File.ReadAllText(Path.Combine(StubsDir, "readers", reader))
    End Function

    ''' <summary>Sends a text request to the Linkage Center as the forms do.</summary>
    Public Sub Ami(request As String)
        Dim size, status As Integer
        Dim buffer = Runtime.InteropServices.Marshal.AllocHGlobal(65536)
        Try
            SCAPI.AMI_REQUEST("", request, request.Length, buffer, 65536, size, 1000, status)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
        End Try
    End Sub

    ''' <summary>Shows MOJAMI and waits until Timer2 has read the officer's card and sent 9080.</summary>
    Public Function StartMojami() As MOJAMI
        Dim f As New MOJAMI()
        f.Show()
        Pump(Function() f.msgBox.Text.Contains("X-KEY"))
        Return f
    End Function

    ''' <summary>Creates GetJsonData in the folder it runs in and picks the officer's and the citizen's readers.</summary>
    Public Function StartGetJsonData() As GetJsonData
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim f As New GetJsonData()
        f.Show()
        f.ComboBox1.SelectedIndex = 0
        f.ComboBox2.SelectedIndex = 1
        Return f
    End Function

    Public Function LoggedInGetJsonData() As GetJsonData
        Dim f = StartGetJsonData()
        CallHandler(f, "Button1_Click", f.Button1, EventArgs.Empty)
        Return f
    End Function

    Public Function LoggedInMojami() As MOJAMI
        Dim f = StartMojami()
        f.Button3.PerformClick()
        Return f
    End Function

End Module
