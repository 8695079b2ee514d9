''' <summary>The built program started as a user starts it, from a folder of its own.</summary>
<Collection("Host")>
Public Class StartTests

    <Fact>
    Public Sub Start_opens_MainForm_titled_AppTitle_and_extracts_the_libraries_beside_the_exe()
        Running("it-IT", Sub(temp, app)
                             Assert.True(WaitFor(Function() WindowShown("Aggiornamento Librerie 3Muri")))
                             ' The three library files are extracted into ResourcesTemp beside the
                             ' copied exe, not beside the test binaries.
                             Assert.True(WaitFor(Function() Directory.Exists(temp) AndAlso Directory.GetFiles(temp).Length = 3))
                             Assert.Equal({"LibMurature.xml", "LibRinforzi.xml", "LibSolai.xml"}, Directory.GetFiles(temp).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
                         End Sub)
    End Sub

    <Fact>
    Public Sub Lingua_en_US_in_the_config_gives_the_English_title()
        Running("en-US", Sub(temp, app) Assert.True(WaitFor(Function() WindowShown("3Muri Libraries Updater"))))
    End Sub

    <Fact>
    Public Sub Esci_ends_the_program_and_removes_ResourcesTemp()
        Running("it-IT", Sub(temp, app)
                             Assert.True(WaitFor(Function() WindowShown("Esci") AndAlso Directory.Exists(temp) AndAlso Directory.GetFiles(temp).Length = 3))
                             ' xdotool clicks 10,10 pixels inside the first visible window whose
                             ' name is exactly Esci.
                             Using click = Process.Start(New ProcessStartInfo("sh", "-c ""xdotool mousemove --window $(xdotool search --onlyvisible --name '^Esci$' | head -n 1) 10 10 click 1""") With {.UseShellExecute = False})
                                 click.WaitForExit()
                             End Using
                             ' Leaving through Esci must end the process with code 0 and remove
                             ' ResourcesTemp afterwards.
                             Assert.True(app.WaitForExit(30000))
                             Assert.Equal(0, app.ExitCode)
                             Assert.True(WaitFor(Function() Not Directory.Exists(temp)))
                         End Sub)
    End Sub

    ''' <summary>
    ''' Copies the built program into a folder of its own with Lingua set in its config, starts
    ''' it with mono and runs check on its ResourcesTemp path and process; then ends it.
    ''' </summary>
    Private Shared Sub Running(lingua As String, check As Action(Of String, Process))
        ' Each run gets a fresh folder under Root, so the fixture's Dispose deletes it with the
        ' rest.
        Dim dir = Path.Combine(HostFixture.Root, "app-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        ' The pattern takes the exe and its config together, and the System dlls go with them so
        ' mono can load the program from the new folder.
        For Each f In Directory.GetFiles(bin, "TreMuriLibrariesManager.exe*").Concat(Directory.GetFiles(bin, "System.*.dll"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Dim config = Path.Combine(dir, "TreMuriLibrariesManager.exe.config")
        ' Lingua is switched by plain text replacement, which relies on the config holding exactly
        ' <value>it-IT</value>.
        File.WriteAllText(config, File.ReadAllText(config).Replace("<value>it-IT</value>", "<value>" & lingua & "</value>"))
        Using app = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(dir, "TreMuriLibrariesManager.exe") & """") With {.UseShellExecute = False})
            Try
                check(Path.Combine(dir, "ResourcesTemp"), app)
            Finally
                ' A check that fails or times out leaves the program running, so it is killed here
                ' rather than left behind.
                If Not app.HasExited Then app.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>Polls condition for up to 30 s.</summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        ' 150 tries with a 200 ms sleep between them give the 30 s limit.
        For i = 1 To 150
            If condition() Then Return True
            Threading.Thread.Sleep(200)
        Next
        Return False
    End Function

    Private Shared Function WindowShown(title As String) As Boolean
        ' xdotool exits with 0 only when a visible window matches. The ^ and $ anchors make the
        ' title match the whole window name.
        Using p = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ""^" & title & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            p.WaitForExit()
            Return p.ExitCode = 0
        End Using
    End Function
End Class
