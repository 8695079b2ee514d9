Imports System.Reflection

''' <summary>
''' What the tests share: the host stand-in (stubs/install-host.sh) installed once into a
''' temporary folder with the folders Materiali and Solai only, and registered in a registry of
''' the run's own (Mono reads MONO_REGISTRY_PATH once a process); the cmd.exe stand-in on PATH;
''' the program shown as MainForm; the answers to its dialogs.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "tremuri-tests-" & Guid.NewGuid().ToString("N"))
    Public Shared ReadOnly HostPath As String = Path.Combine(Root, "host")

    Public Shared ReadOnly Property RepoRoot As String
        Get
            Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until File.Exists(Path.Combine(dir.FullName, "stubs", "install-host.sh"))
                dir = dir.Parent
            Loop
            Return dir.FullName
        End Get
    End Property

    Public Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        Environment.SetEnvironmentVariable("PATH", Path.Combine(RepoRoot, "stubs") & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        InstallHost(True, HostPath, "Materiali", "Solai")
    End Sub

    ''' <summary>Runs the host stand-in; register False leaves the registry as it is.</summary>
    Public Shared Sub InstallHost(register As Boolean, folder As String, ParamArray cartelle As String())
        Dim args = String.Join(" ", {Path.Combine(RepoRoot, "stubs", "install-host.sh"), folder}.Concat(cartelle).Select(Function(a) """" & a & """"))
        Dim info As New ProcessStartInfo("sh", args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If Not register Then info.EnvironmentVariables.Remove("MONO_REGISTRY_PATH")
        Using p = Process.Start(info)
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>MainForm as Main shows it, its Load done and its grid painted.</summary>
    Public Shared Function ShowMainForm() As MainForm
        Dim form As New MainForm()
        form.Show()
        Pump()
        Return form
    End Function

    ''' <summary>Drops a shown MainForm without closing it: closing ends the process.</summary>
    Public Shared Sub Discard(form As MainForm)
        form.Dispose()
        Pump()
    End Sub

    Public Shared Sub Pump()
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Public Shared Function Actions(form As MainForm) As String()
        form.DgvLib.Refresh()
        Return form.DgvLib.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Action").Value)).ToArray()
    End Function

    ''' <summary>
    ''' Runs action while a timer answers every dialog it opens, as a user would: a message box
    ''' with answer; a folder dialog with answer, having chosen folder first. Gives back the
    ''' message boxes' texts and the folder dialogs' titles.
    ''' </summary>
    Public Shared Function Answering(answer As DialogResult, action As Action, Optional folder As String = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                           Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box)
                                           Dim chooser = TryCast(box.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box), FolderBrowserDialog)
                                           If chooser IsNot Nothing AndAlso folder IsNot Nothing Then chooser.SelectedPath = folder
                                           texts.Add(If(CStr(text), box.Text).Trim())
                                           box.DialogResult = answer
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class

<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of HostFixture)
End Class
