''' <summary>MainForm_Load: RunStarter(True) and BindToList, against the host stand-in.</summary>
<Collection("Host")>
Public Class ListTests

    <Fact>
    Public Sub Load_lists_every_library_with_Aggiorna_Aggiungi_or_no_action()
        Dim form = HostFixture.ShowMainForm()
        Try
            ' Load takes InstallationPath from the host registered in the run's registry.
            Assert.Equal(HostFixture.HostPath, InstallationPath)
            Assert.Equal(HostFixture.HostPath, form.LabelRootSelezionata.Text)
            ' Installed already; its folder empty; its folder missing.
            Assert.Equal({"Aggiorna", "Aggiungi", ""}, HostFixture.Actions(form))
            ' The titles follow the library list in the order the grid shows them.
            Assert.Equal({"Murature", "Solai tipo", "Rinforzi FRP"}, LibrariesList.Select(Function(l) l.Titolo))
            Dim extracted As New Xml.XmlDocument()
            ' Load also extracts the libraries into ResourcesTempPath. The extracted LibSolai.xml
            ' has to parse, and its root has to carry Nome.
            extracted.Load(Path.Combine(ResourcesTempPath, "LibSolai.xml"))
            Assert.Equal("LibSolai", extracted.DocumentElement.GetAttribute("Nome"))
        Finally
            HostFixture.Discard(form)
        End Try
    End Sub

    <Fact>
    Public Sub English_takes_the_English_list_and_action_words()
        ' language is shared state read when the form loads, so it is set before ShowMainForm. It
        ' is restored in Finally so the other tests see Italian.
        language = "en-US"
        Dim form = HostFixture.ShowMainForm()
        Try
            Assert.Equal("3Muri Libraries Updater", form.Text)
            Assert.Equal({"Masonry", "Floor types", "FRP reinforcements"}, LibrariesList.Select(Function(l) l.Titolo))
            Assert.Equal({"Update", "Add", ""}, HostFixture.Actions(form))
        Finally
            HostFixture.Discard(form)
            language = "it-IT"
        End Try
    End Sub

    <Fact>
    Public Sub The_host_counts_as_installed_only_while_its_folder_exists()
        Dim location As String = Nothing
        ' location comes back through the ByRef argument. Once the folder is moved, the registry
        ' entry still exists but the host no longer counts as installed.
        Assert.True(IsSoftwareInstalled(TreMuri, location))
        Assert.Equal(HostFixture.HostPath, location)
        Directory.Move(HostFixture.HostPath, HostFixture.HostPath & ".moved")
        Try
            Assert.False(IsSoftwareInstalled(TreMuri, location))
        Finally
            ' Moving the folder back restores the host for the rest of the collection.
            Directory.Move(HostFixture.HostPath & ".moved", HostFixture.HostPath)
        End Try
    End Sub
End Class
