''' <summary>The built program started as a user starts it, with its own config.</summary>
<Collection("Host")>
Public Class StartTests

    <Fact>
    Public Sub Start_opens_MainForm_titled_AppTitle_and_extracts_the_libraries_beside_the_exe()
        Dim dir = HostFixture.CopyOfProgram("it-IT")
        Dim temp = Path.Combine(dir, "ResourcesTemp")
        Using app = HostFixture.StartProgram(dir)
            Try
                Assert.True(HostFixture.WaitFor(Function() HostFixture.WindowShown("Aggiornamento Librerie 3Muri")))
                Assert.True(HostFixture.WaitFor(Function() Directory.Exists(temp) AndAlso Directory.GetFiles(temp).Length = 3))
                Assert.Equal({"LibMurature.xml", "LibRinforzi.xml", "LibSolai.xml"}, Directory.GetFiles(temp).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
            Finally
                app.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Lingua_en_US_in_the_config_gives_the_English_title()
        Using app = HostFixture.StartProgram(HostFixture.CopyOfProgram("en-US"))
            Try
                Assert.True(HostFixture.WaitFor(Function() HostFixture.WindowShown("3Muri Libraries Updater")))
            Finally
                app.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Esci_ends_the_program_and_removes_ResourcesTemp()
        Dim dir = HostFixture.CopyOfProgram("it-IT")
        Dim temp = Path.Combine(dir, "ResourcesTemp")
        Using app = HostFixture.StartProgram(dir)
            Try
                Assert.True(HostFixture.WaitFor(Function() HostFixture.WindowShown("Esci") AndAlso Directory.Exists(temp) AndAlso Directory.GetFiles(temp).Length = 3))
                Using click = Process.Start(New ProcessStartInfo("sh", "-c ""xdotool mousemove --window $(xdotool search --onlyvisible --name '^Esci$' | head -n 1) 10 10 click 1""") With {.UseShellExecute = False})
                    click.WaitForExit()
                End Using
                Assert.True(app.WaitForExit(30000))
                Assert.Equal(0, app.ExitCode)
                Assert.True(HostFixture.WaitFor(Function() Not Directory.Exists(temp)))
            Finally
                If Not app.HasExited Then app.Kill()
            End Try
        End Using
    End Sub
End Class
