' Main window for installing library files into a chosen program folder. After RunStarter,
' BindToList fills the DgvLib grid from LibrariesList, and CellFormatting sets each row's Action
' cell to Add, Update or blank from the library's flags. Clicking an Action cell copies one file
' from ResourcesTempPath into InstallationPath after the user confirms. The Conferma button copies
' every eligible library at once and writes a summary log. The RunStarter(False)/BindToList pair
' runs again after each copy and after a new root is chosen, and both copy paths share the
' SourceFile/DestFile fields.
Imports System.IO
Imports TreMuriLibrariesManager.ModMsgDialogBoxes
Imports TreMuriLibrariesManager.ModCommonSharedMethods
Imports TreMuriLibrariesManager.ModStarter

Public Class MainForm
    ''' <summary>
    ''' Paths of the copy in progress, shared by the single-cell click and the batch install; each
    ''' of them sets both fields again before calling CopyFile, so stale values are never reused.
    ''' </summary>
    Private SourceFile, DestFile As String
    ''' <summary>
    ''' One line per library is added during ButtonConferma_Click and the text is then shown in
    ''' LabelInsTallResumeLog; a new builder is created on every click, so earlier runs are
    ''' discarded.
    ''' </summary>
    Private InsTallResumeLog As Text.StringBuilder

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The Tag holds the localized caption; any language other than "en-US" gets the
            ' Italian text, a rule repeated in every message of this form.
            LabelTipoSelezioneRoot.Tag = If(language <> "en-US",
                "Percorso cartella ""3Muri"" selezionata manualmente",
                """3Muri "" folder path manually selected")
            ' Hidden until a batch install has produced a summary; re-hidden when the root folder
            ' changes.
            LabelInsTallResumeLog.Visible = False
            Text = AppTitle

            ' Only this first call passes True; every later refresh in this form calls
            ' RunStarter(False) before rebinding.
            RunStarter(True)
            BindToList(DgvLib, LibrariesList)

            With DgvLib
                .EnableHeadersVisualStyles = False 'serve per assegnare la formattazione alle intestazioni di colonna
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True
                .GridColor = Color.Gray

                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False 'Risolve l'impossibilità di impostare l'allineamento verticale delle intestazioni di colonna
                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                .ColumnHeadersDefaultCellStyle.Font = New Font("Tahoma", 8.25!, FontStyle.Bold)
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.FromKnownColor(KnownColor.RoyalBlue)

                .AutoResizeRows()
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DefaultCellStyle.SelectionBackColor = Color.FromKnownColor(KnownColor.Transparent)
                .Refresh()
            End With

            'RIPORTO NELLE LABEL SUL FORM LE INFO SU ROOT FOLDER SELEZIONATA
            LabelRootSelezionata.Text = InstallationPath

        Catch ex As Exception
            ' Any failure during setup is reported in a message box and the form stays open with
            ' whatever was already configured.
            ShowErrorMsgBox(ex.Message, "", True)
        End Try
    End Sub

    Private Sub DgvLib_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) _
        Handles DgvLib.CellFormatting

        Try
            ' The grid can raise formatting events before the list exists, so formatting is
            ' skipped until it does.
            If LibrariesList Is Nothing Then Exit Sub
            If e.RowIndex = -1 Then Exit Sub
            ' Only the Action column is rewritten; every other column shows its bound value
            ' unchanged.
            If DgvLib.Columns(e.ColumnIndex).Name <> "Action" Then Exit Sub

            Dim DgvCell As DataGridViewTextBoxCell
            DgvCell = DgvLib.Rows(e.RowIndex).Cells("Action")

            Dim [Lib] As Libreria
            ' The grid row index is used directly as the list index, so the grid rows must stay in
            ' the same order as LibrariesList.
            [Lib] = LibrariesList(e.RowIndex)

            ' An unavailable resource or a missing target folder gives an empty cell, which the
            ' mouse handlers and the click handler then treat as inactive.
            If Not [Lib].Risorsa_Disponibile OrElse Not [Lib].Cartella_Esiste Then
                DgvCell.ReadOnly = False 'Necessario per poter cancellare il contenuto
                DgvCell.Value = ""
            ElseIf Not [Lib].Gia_Installata Then

                DgvCell.ReadOnly = False 'Necessario per poter modificare il contenuto
                ' A library not yet installed offers "Add"; one already installed falls to the
                ' Else branch and offers "Update".
                DgvCell.Value = If(language <> "en-US", "Aggiungi", "Add")
                DgvCell.Style.ForeColor = Color.Black

            Else

                DgvCell.ReadOnly = False 'Necessario per poter modificare il contenuto
                DgvCell.Value = If(language <> "en-US", "Aggiorna", "Update")
                DgvCell.Style.ForeColor = Color.Black

            End If

            [Lib] = Nothing
            ' The cell is locked again after its text is set, so the user can only click the
            ' action and never type into it.
            DgvCell.ReadOnly = True
            ' Clears the highlight that formatting would otherwise leave on the current cell.
            DgvLib.ClearSelection()

        Catch ex As Exception
            ShowErrorMsgBox(ex.Message, "", True)
        End Try
    End Sub

    Private Sub DgvLib_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DgvLib.CellContentClick

        Try
            'Se la cella è nella colonna action
            If e.ColumnIndex <> DgvLib.ColumnCount - 1 Then Exit Sub
            ' Header clicks have RowIndex -1 and must not index the list.
            If e.RowIndex <= -1 Then Exit Sub

            Dim Msgrisultato As String = ""
            Dim [Lib] As Libreria = LibrariesList(e.RowIndex)
            ' Same eligibility test as CellFormatting, so clicking a blank Action cell does
            ' nothing.
            If [Lib].Risorsa_Disponibile AndAlso [Lib].Cartella_Esiste Then

                ' For example InstallationPath "C:\Root", Cartella "Sub" and Nome "a.lib" give
                ' "C:\Root\Sub\a.lib"; the source is the same Nome under ResourcesTempPath.
                DestFile = Path.Combine(InstallationPath, [Lib].Cartella, [Lib].Nome) 'path completo file di destinazione
                SourceFile = Path.Combine(ResourcesTempPath, [Lib].Nome) 'path nella cartella temporanea

                If Not [Lib].Gia_Installata Then
                    Try
                        Msgrisultato = If(language <> "en-US",
                            "Conferma l'aggiunta della libreria " & """" & [Lib].Titolo & """" & vbCrLf &
                            "al programma " & TreMuri & "?",
                            "Confirm adding the library " & """" & [Lib].Titolo & """" & vbCrLf &
                            "to the program " & TreMuri & "?")
                        ' Nothing is copied unless the user answers Yes.
                        If WarningYesNoResBox(Msgrisultato, "", True) = MsgBoxResult.Yes Then

                            ' The overwrite flag is True, so adding and updating perform the
                            ' identical copy; only the confirmation and result texts differ
                            ' between the two branches.
                            My.Computer.FileSystem.CopyFile(SourceFile, DestFile, True)

                            Msgrisultato = If(language <> "en-US",
                                " - La libreria " & [Lib].Titolo & " è stato aggiunto con successo.",
                                " - Library " & [Lib].Titolo & " has benn added successfully.")
                            ShowInfoMsgBox(Msgrisultato, "", True)

                            'AGGIORNO LISTA RISULTANDO LE NUOVE LIBRERIE INSTALLATE
                            RunStarter(False)
                            ' Rebinding after the copy lets CellFormatting run again on the
                            ' refreshed list.
                            BindToList(DgvLib, LibrariesList)

                        End If
                    Catch ex As Exception
                        ' A copy failure is caught here and reported per library, leaving the
                        ' outer handler for errors outside the copy.
                        Msgrisultato = If(language <> "en-US",
                            " * La libreria " & """" & [Lib].Titolo & """" & " non è stato aggiunto per il seguente motivo:" & vbCrLf &
                            """" & ex.Message & """",
                            " * Library " & """" & [Lib].Titolo & """" & " was not added for the following reason:" & vbCrLf &
                            """" & ex.Message & """")
                        ShowErrorMsgBox(Msgrisultato, "", True)
                    End Try
                Else
                    Try
                        Msgrisultato = If(language <> "en-US",
                            "Conferma l'aggiornamento della libreria " & """" & [Lib].Titolo & """" & vbCrLf &
                            "per il programma " & TreMuri & "?",
                            "Confirm the library update " & """" & [Lib].Titolo & """" & vbCrLf &
                            "for the program " & TreMuri & "?")
                        If WarningYesNoResBox(Msgrisultato, "", True) = MsgBoxResult.Yes Then

                            ' Overwrites the installed file with the one in the temporary folder.
                            My.Computer.FileSystem.CopyFile(SourceFile, DestFile, True)
                            Msgrisultato = If(language <> "en-US",
                                "La libreria " & """" & [Lib].Titolo & """" & vbCrLf &
                                "è stato aggiornato con successo.",
                                " - Library " & """" & [Lib].Titolo & """" & vbCrLf &
                                "has benn updated successfully.")
                            ShowInfoMsgBox(Msgrisultato, "", True)

                            'AGGIORNO LISTA RISULTANDO LE NUOVE LIBRERIE INSTALLATE
                            RunStarter(False)
                            BindToList(DgvLib, LibrariesList)

                        End If
                    Catch ex As Exception
                        Msgrisultato = If(language <> "en-US",
                            " * La libreria " & """" & [Lib].Titolo & """" & " non è stato aggiornato per il seguente motivo:" & vbCrLf &
                            """" & ex.Message & """",
                            " * Library " & """" & [Lib].Titolo & """" & " was not updated for the following reason:" & vbCrLf &
                            """" & ex.Message & """")
                        ShowErrorMsgBox(Msgrisultato, "", True)
                    End Try
                End If
            End If
            [Lib] = Nothing

        Catch ex As Exception
            ' Catches failures outside the copy, such as a row index outside LibrariesList.
            ShowErrorMsgBox(ex.Message, "", True)
        End Try
    End Sub

    Private Sub DgvLib_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DgvLib.CellMouseEnter

        Try
            ' The cursor is reset on every entry, so a hand left from the previous cell never
            ' carries over.
            DgvLib.Cursor = Cursors.Default
            If e.RowIndex = -1 Then Return
            ' Hover effects are limited to grid column index 7, and the Name check below narrows
            ' them further to the Action column.
            If e.ColumnIndex <> 7 Then Exit Sub

            Dim DgvCell As DataGridViewCell
            DgvCell = DgvLib.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If DgvLib.Columns(e.ColumnIndex).Name = "Action" Then
                ' Blank Action cells (ineligible libraries) get no hand cursor or highlight,
                ' matching the click handler that ignores them.
                If String.IsNullOrEmpty(DgvCell.FormattedValue.Trim) = True Then Return
                DgvLib.Cursor = Cursors.Hand
                DgvCell.Style.BackColor = Color.FromKnownColor(KnownColor.GradientInactiveCaption)
            End If

        Catch ex As Exception
            ' Any error only falls back to the default cursor; hover styling is cosmetic, so no
            ' message is shown.
            DgvLib.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub DgvLib_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DgvLib.CellMouseLeave

        ' Reset before the checks so the cursor returns to default even when leaving header or
        ' non-action cells.
        DgvLib.Cursor = Cursors.Default
        Try
            If e.RowIndex = -1 Then Exit Sub
            If e.ColumnIndex <> 7 Then Exit Sub

            Dim DgvCell As DataGridViewCell
            DgvCell = DgvLib.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If DgvLib.Columns(e.ColumnIndex).Name = "Action" Then
                If String.IsNullOrEmpty(DgvCell.FormattedValue.Trim) = True Then Return
                ' Restores the background set on entry; blank cells were never highlighted and so
                ' are skipped.
                DgvCell.Style.BackColor = Color.FromKnownColor(KnownColor.Control)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButtonEsc_Click(sender As Object, e As EventArgs) Handles ButtonEsc.Click
        ' Closing raises FormClosing, which ends the process.
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Ends the whole process with exit code 0 rather than only closing this form.
        Environment.Exit(0)
    End Sub

    Private Sub ButtonSelezioneRoot_Click(sender As Object, e As EventArgs) Handles ButtonSelezioneRoot.Click
        Try

            ' Hides the previous summary, since it refers to the earlier root.
            LabelInsTallResumeLog.Visible = False
            ' The two labels are passed in so the selection routine can update the caption and the
            ' path shown.
            SelezioneRoot(LabelTipoSelezioneRoot, LabelRootSelezionata)
            RunStarter(False)
            ' Reloads and rebinds after the root changes so the Action texts match the newly
            ' chosen folder.
            BindToList(DgvLib, LibrariesList)

        Catch ex As Exception
            ShowErrorMsgBox(ex.Message, "", True)
        End Try
    End Sub

    Private Sub ButtonConferma_Click(sender As Object, e As EventArgs) Handles ButtonConferma.Click
        Dim msgResult As String
        Try
            ' The wait cursor is reset in Finally, so it is cleared even if the loop throws.
            Cursor.Current = Cursors.WaitCursor
            InsTallResumeLog = New Text.StringBuilder

            ' Every eligible library is copied on its own; a failed copy is logged and the loop
            ' goes on to the next entry.
            LibrariesList.ForEach(Sub(mLib)
                                      With mLib
                                          'Se la libreria è disponibile e la sua cartella esiste
                                          If .Risorsa_Disponibile AndAlso .Cartella_Esiste Then

                                              DestFile = Path.Combine(InstallationPath, .Cartella, .Nome) 'path completo file di destinazione
                                              SourceFile = Path.Combine(ResourcesTempPath, .Nome) 'path nella cartella temporanea

                                              ' Installed and not-installed libraries get the same
                                              ' overwriting copy; the flag only chooses between
                                              ' the "added" and "updated" log wording.
                                              If Not .Gia_Installata Then

                                                  Try
                                                      My.Computer.FileSystem.CopyFile(SourceFile, DestFile, True)
                                                      msgResult = If(language <> "en-US",
                                                $" - La libreria {.Titolo} è stato aggiunto con successo.",
                                                $" * Library {.Titolo} has been added successfully.")
                                                      InsTallResumeLog.AppendLine(msgResult)

                                                  Catch ex As Exception
                                                      msgResult = If(language <> "en-US",
                                                $" * La libreria {.Titolo} non è stato aggiunto per il seguent motivo:" & vbCrLf &
                                                $"""{ex.Message}""",
                                                $" * Library {.Titolo} was not added for the following reason:" & vbCrLf &
                                                $"""{ex.Message}""")
                                                      InsTallResumeLog.AppendLine(msgResult)
                                                  End Try
                                              Else
                                                  Try
                                                      My.Computer.FileSystem.CopyFile(SourceFile, DestFile, True)
                                                      msgResult = If(language <> "en-US",
                                                $" - La libreria {.Titolo} è stato aggiornato con successo.",
                                                $" * Library {.Titolo} has been updated successfully.")
                                                      InsTallResumeLog.AppendLine(msgResult)

                                                  Catch ex As Exception
                                                      msgResult = If(language <> "en-US",
                                                $" * La libreria {.Titolo} non è stato aggiornato per il seguent motivo:" & vbCrLf &
                                                $"""{ex.Message}""",
                                                $" * Library {.Titolo} was not updated for the following reason:" & vbCrLf &
                                                $"""{ex.Message}""")
                                                      InsTallResumeLog.AppendLine(msgResult)
                                                  End Try
                                              End If
                                          End If
                                      End With
                                  End Sub)
            'AGGIORNO LISTA RISULTANDO LE NUOVE LIBRERIE INSTALLATE
            RunStarter(False)
            ' A single refresh after the whole batch, instead of one per library as in the click
            ' handler.
            BindToList(DgvLib, LibrariesList)
        Catch ex As Exception
            msgResult = If(language <> "en-US",
                "Installazione ibrerie fallita per il seguent motivo:" & vbCrLf &
                $"""{ex.Message}""",
                "Library installation failed for the following reason:" & vbCrLf &
                $"""{ex.Message}""")
            ' Logs failures that escape the per-library handlers, for example from the refresh
            ' after the loop.
            InsTallResumeLog.AppendLine(msgResult)
        Finally
            Cursor.Current = Cursors.Default

            ' Shown from Finally, so the summary appears whether the batch finished or stopped
            ' early.
            LabelInsTallResumeLog.Text = InsTallResumeLog.ToString()
            LabelInsTallResumeLog.Visible = True
        End Try
    End Sub

End Class
