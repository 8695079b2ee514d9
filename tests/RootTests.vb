''' <summary>ButtonSelezioneRoot_Click: SelezioneRoot, then RunStarter(False).</summary>
<Collection("Host")>
Public Class RootTests

    <Fact>
    Public Sub A_chosen_folder_becomes_InstallationPath_and_the_grid_follows_it()
        ' The second folder has Solai and Materiali, none of the libraries in them.
        Dim second = Path.Combine(HostFixture.Root, "second")
        ' The second folder is installed without registering it, so the registry still points at
        ' HostPath. Its Materiali folder is created empty.
        HostFixture.InstallHost(False, second, "Solai")
        Directory.CreateDirectory(Path.Combine(second, "Materiali"))
        Dim form = HostFixture.ShowMainForm()
        Try
            ' OK picks second in the folder dialog. Skip(1) drops that dialog's title, so an empty
            ' rest means no message box followed.
            Assert.Empty(HostFixture.Answering(DialogResult.OK, Sub() form.ButtonSelezioneRoot.PerformClick(), second).Skip(1))
            ' The extra Pump lets RunStarter(False) rebuild the grid before it is read.
            HostFixture.Pump()
            Assert.Equal(second, InstallationPath)
            Assert.Equal(second, form.LabelRootSelezionata.Text)
            Assert.Equal("Percorso cartella ""3Muri"" selezionata manualmente", form.LabelTipoSelezioneRoot.Text)
            Assert.Equal({"Aggiungi", "Aggiungi", ""}, HostFixture.Actions(form))
            ' No library file exists under second, so no library counts as installed.
            Assert.Equal({False, False, False}, LibrariesList.Select(Function(l) l.Gia_Installata))
        Finally
            HostFixture.Discard(form)
        End Try
    End Sub

    <Fact>
    Public Sub Cancel_warns_and_changes_nothing()
        Dim form = HostFixture.ShowMainForm()
        Try
            ' No folder is passed, and Cancel closes the chooser. The warning box that follows
            ' supplies the last text.
            Dim texts = HostFixture.Answering(DialogResult.Cancel, Sub() form.ButtonSelezioneRoot.PerformClick())
            Assert.Equal("Selezione cartella annullata.", texts.Last())
            Assert.Equal(HostFixture.HostPath, InstallationPath)
            Assert.Equal({"Aggiorna", "Aggiungi", ""}, HostFixture.Actions(form))
        Finally
            HostFixture.Discard(form)
        End Try
    End Sub
End Class
