Imports System.Reflection

''' <summary>
''' Installing from MainForm: the Action cell (DgvLib_CellContentClick) and the bulk button
''' (ButtonConferma_Click). Each test puts the host stand-in back as it found it.
''' </summary>
<Collection("Host")>
Public Class InstallTests

    ''' <summary>
    ''' Both paths lie inside the host folder the fixture installs. Solai starts absent because its
    ''' folder is installed empty, and Murature starts present, which is why the first row of the
    ''' grid reads Aggiorna and the second Aggiungi.
    ''' </summary>
    Private Shared ReadOnly Solai As String = Path.Combine(HostFixture.HostPath, "Solai", "LibSolai.xml")
    Private Shared ReadOnly Murature As String = Path.Combine(HostFixture.HostPath, "Materiali", "LibMurature.xml")

    ''' <summary>Raises CellContentClick on a row's Action cell, as a click on its text does.</summary>
    Private Shared Sub ClickAction(form As MainForm, row As Integer)
        ' OnCellContentClick is protected, so reflection calls it on the grid itself with the
        ' Action column's index and the given row, reaching the form's handler just as a click on
        ' the cell text would. Pump then lets any dialog, copy and repaint run before the test
        ' reads the result.
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(form.DgvLib, {New DataGridViewCellEventArgs(form.DgvLib.Columns("Action").Index, row)})
        HostFixture.Pump()
    End Sub

    <Fact>
    Public Sub Action_cell_copies_the_library_once_confirmed_and_turns_Aggiungi_into_Aggiorna()
        Dim form = HostFixture.ShowMainForm()
        Try
            ' Row 1 is Solai tipo, the Aggiungi row. Yes answers the confirmation and then the
            ' success box, so the returned texts come in that order.
            Dim boxes = HostFixture.Answering(DialogResult.Yes, Sub() ClickAction(form, 1))
            Assert.StartsWith("Conferma l'aggiunta della libreria ""Solai tipo""", boxes(0))
            Assert.Contains("aggiunto con successo", boxes(1))
            ' The copy must match, as text, the file the program extracted into ResourcesTempPath.
            Assert.Equal(File.ReadAllText(Path.Combine(ResourcesTempPath, "LibSolai.xml")), File.ReadAllText(Solai))
            ' Once the file exists, Solai's row turns into Aggiorna like Murature's, while
            ' Rinforzi keeps its empty cell.
            Assert.Equal({"Aggiorna", "Aggiorna", ""}, HostFixture.Actions(form))
        Finally
            HostFixture.Discard(form)
            ' Deleting the file puts Solai back to its empty folder for the other tests in the
            ' collection.
            File.Delete(Solai)
        End Try
    End Sub

    <Fact>
    Public Sub Action_cell_copies_nothing_on_No_and_does_nothing_where_it_is_empty()
        Dim form = HostFixture.ShowMainForm()
        Try
            Dim before = File.ReadAllText(Murature)
            ' Row 0 is Murature. Only the confirmation opens, and No must leave the installed file
            ' as it was.
            Assert.Single(HostFixture.Answering(DialogResult.No, Sub() ClickAction(form, 0)))
            Assert.Equal(before, File.ReadAllText(Murature))
            ' Row 2 has no action. No dialog opens at all, and no Rinforzi folder is made.
            Assert.Empty(HostFixture.Answering(DialogResult.Yes, Sub() ClickAction(form, 2)))
            Assert.False(Directory.Exists(Path.Combine(HostFixture.HostPath, "Rinforzi")))
        Finally
            HostFixture.Discard(form)
        End Try
    End Sub

    <Fact>
    Public Sub Bulk_button_copies_every_library_whose_folder_exists_and_logs_each()
        Dim form = HostFixture.ShowMainForm()
        Try
            ' The click runs outside Answering, so any modal dialog it opened would block the
            ' test. The log should hold one line for Murature (aggiornato) and one for Solai
            ' (aggiunto), and none for Rinforzi, whose folder is missing.
            form.ButtonConferma.PerformClick()
            Assert.True(form.LabelInsTallResumeLog.Visible)
            Assert.Equal({" - La libreria Murature è stato aggiornato con successo.", " - La libreria Solai tipo è stato aggiunto con successo."},
                         form.LabelInsTallResumeLog.Text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
            ' Murature's installed file is overwritten with the extracted copy.
            Assert.Equal(File.ReadAllText(Path.Combine(ResourcesTempPath, "LibMurature.xml")), File.ReadAllText(Murature))
            Assert.True(File.Exists(Solai))
        Finally
            HostFixture.Discard(form)
            File.Delete(Solai)
            ' Reinstalling with register False restores the original Murature file and leaves the
            ' run's registry as it is.
            HostFixture.InstallHost(False, HostFixture.HostPath, "Materiali", "Solai")
        End Try
    End Sub

    <Fact>
    Public Sub Bulk_button_logs_a_failed_copy_and_goes_on()
        ' A folder in the place of the file makes the copy fail (root ignores read-only bits).
        File.Delete(Murature)
        ' A directory at the file's own path makes the copy onto it fail.
        Directory.CreateDirectory(Murature)
        Dim form = HostFixture.ShowMainForm()
        Try
            form.ButtonConferma.PerformClick()
            Dim lines = form.LabelInsTallResumeLog.Text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
            ' A failed copy is logged with " * " instead of " - ", and the loop still reaches
            ' Solai.
            Assert.StartsWith(" * La libreria Murature non è stato aggiunto per il seguent motivo:", lines(0))
            Assert.Equal(" - La libreria Solai tipo è stato aggiunto con successo.", lines.Last())
            Assert.True(File.Exists(Solai))
        Finally
            HostFixture.Discard(form)
            ' The directory must go before InstallHost can write Murature's file back.
            Directory.Delete(Murature)
            File.Delete(Solai)
            HostFixture.InstallHost(False, HostFixture.HostPath, "Materiali", "Solai")
        End Try
    End Sub
End Class
