' Starts the library updater: Main prepares the temporary resources folder, sets the UI culture
' from the saved language, hooks the exception and exit handlers and runs MainForm until it
' closes. RunStarter and SelezioneRoot share InstallationPath, RootDirectories and LibrariesList:
' both list the direct subfolders of the root and flag each library whose folder is there. At
' process exit the temporary folder is removed by an elevated, hidden cmd that is not waited for.
Option Explicit On

Imports System.IO
Imports System.Reflection

Module ModStarter

    ''' <summary>
    ''' Read once when the module starts. "en-US" selects the English strings, and any other value
    ''' selects Italian. The same value names the culture set in Main.
    ''' </summary>
    Public language As String = My.Settings.Lingua

    Public ReadOnly Property AppTitle As String
        Get
            Return If(language = "en-US", "3Muri Libraries Updater", "Aggiornamento Librerie 3Muri")
        End Get
    End Property

    ''' <summary>
    ''' Only the message is logged, and WriteAllText replaces any earlier log, so just the last
    ''' failure is kept.
    ''' </summary>
    Private Sub Application_ThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
        File.WriteAllText(Path.Combine(AppPath, "clyThreadException.Log"), e.Exception.Message)
        Application.Exit()
    End Sub

    Private Sub CurrentDomain_UnhandledException(sender As Object, e As System.UnhandledExceptionEventArgs)
        File.WriteAllText(Path.Combine(AppPath, "clyUnhandledException.Log"), CType(e.ExceptionObject, Exception).Message)
        Application.Exit()
    End Sub

    Private Sub CurrentDomain_ProcessExit(sender As Object, e As EventArgs)
        DelCommonOpenFileDialogLibs()
    End Sub

    ''' <summary>
    ''' choice /T 3 /D Y answers Y by itself after about three seconds, so Del runs only after that
    ''' delay.
    ''' </summary>
    Private Sub DeleteThroughCMD(ByVal mExecutablePath As String)
        Try
            Dim Psi As New ProcessStartInfo
            With Psi
                .Arguments = "/C choice /C Y /N /D Y /T 3 & Del """ & mExecutablePath & """"
                .WindowStyle = ProcessWindowStyle.Hidden
                .CreateNoWindow = True
                ' The runas verb needs UseShellExecute, and Windows may ask for elevation.
                ' Process.Start returns at once, so the deletion runs on its own after this method
                ' ends.
                .UseShellExecute = True
                .Verb = "runas"
                .FileName = "cmd.exe"
            End With

            Process.Start(Psi)
        Catch ex As Exception
            ' Only failures to start cmd reach here, since errors from Del happen in the separate
            ' process.
            ShowErrorMsgBox(mExecutablePath & " not deleted." & vbNewLine & "Cause: " & ex.Message)
        End Try
    End Sub

    Public Sub DelCommonOpenFileDialogLibs()
        Try
            DeleteDirectory(ResourcesTempPath)
        Catch ex As Exception
            ShowErrorMsgBox(ex.Message)
        End Try
    End Sub

    Public Sub DeleteDirectory(ByVal target_dir As String)
        Dim Psi As New ProcessStartInfo
        With Psi
            ' /s removes the whole tree and /q skips the confirmation prompt. The quotes keep
            ' paths with spaces as one argument.
            .Arguments = "/C rd /s /q """ & target_dir & """"
            .WindowStyle = ProcessWindowStyle.Hidden
            .CreateNoWindow = True
            .UseShellExecute = True
            .Verb = "runas"
            .FileName = "cmd.exe"
        End With

        ' Not waited on, so the folder may still exist when this returns.
        Process.Start(Psi)
    End Sub

    ''' <summary>
    ''' Deletes the children before the parent. After one failed attempt it retries once, and a
    ''' second failure propagates to the caller.
    ''' </summary>
    Public Sub DeleteDirectory2(ByVal path As String)
        For Each _Directory As String In Directory.GetDirectories(path)
            'Deletes the sub-directories
            DeleteDirectory2(_Directory)
        Next
        Try
            'Deletes the given directory, sometimes an IOException occurs, so we try it again.
            Directory.Delete(path, True)
        Catch ioex As IOException
            Directory.Delete(path, True)
        Catch uaex As UnauthorizedAccessException
            Directory.Delete(path, True)
        End Try
    End Sub

    Public Property MyPlugins() As Assembly()

    Public Sub LoadAssemblies()

        Dim AppResourcesTempPath As String = ResourcesTempPath
        Dim AppDllPath As String() = Directory.GetFiles(AppResourcesTempPath, "*.dll")
        ' Each DLL in the folder is read for its assembly name and then loaded by that name. An
        ' empty folder gives an empty array, and a DLL that is not a .NET assembly makes
        ' GetAssemblyName throw.
        MyPlugins = AppDllPath.Select(Function(assemblyPath) Assembly.Load(AssemblyName.GetAssemblyName(assemblyPath))).ToArray

    End Sub

    ''' <summary>
    ''' Direct subfolders of InstallationPath from the most recent scan by SelezioneRoot or
    ''' RunStarter.
    ''' </summary>
    Public RootDirectories As List(Of String)

    <STAThread>
    Public Sub Main()
        Try
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            If Not Directory.Exists(ResourcesTempPath) Then Directory.CreateDirectory(ResourcesTempPath)

            ' Set before MainForm is created so its resources load in that culture. An invalid
            ' culture name throws and ends in the catch below.
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(language)

            ' -------- application event handlers -----------
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf CurrentDomain_ProcessExit
            ' These handlers are hooked only after the setup steps above, so errors there go to
            ' this method's catch.
            AddHandler Application.ThreadException, AddressOf Application_ThreadException
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
            ' Blocks until the main form closes.
            Application.Run(My.Forms.MainForm)
        Catch ex As Exception
            ShowErrorMsgBox(ex.ToString)
            Application.Exit()
        End Try
    End Sub

    Sub SelezioneRoot(ByRef CtrlTipoSelezioneRoot As Label, ByRef CtrlRootSelezionata As Label)
        Using mFolderBrowserDialog As New FolderBrowserDialog
            mFolderBrowserDialog.SelectedPath = InstallationPath
            ' Cancelling or choosing a blank path leaves InstallationPath and the library flags
            ' unchanged and shows a warning.
            If mFolderBrowserDialog.ShowDialog = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(mFolderBrowserDialog.SelectedPath) Then
                InstallationPath = mFolderBrowserDialog.SelectedPath

                ' Flags from the previous root are cleared first; this scan and RunStarter's set
                ' them again for the new root.
                LibrariesList.ForEach(Sub(mLib As Libreria)
                                          mLib.Cartella_Esiste = False
                                          mLib.Gia_Installata = False
                                      End Sub)
                ' Not recursive: for root C:\Prog, only folders such as C:\Prog\Lib are compared,
                ' never C:\Prog\Lib\Sub.
                RootDirectories = Directory.GetDirectories(InstallationPath).ToList
                If RootDirectories.Count > 0 Then
                    For Each directoryName As String In RootDirectories
                        LibrariesList.ForEach(Sub(mLib As Libreria)
                                                  ' The folder's whole name must match Cartella,
                                                  ' case-insensitively: "OldLib" does not mark "Lib".
                                                  If directoryName.ToLower.EndsWith(Path.DirectorySeparatorChar & mLib.Cartella.ToLower) Then
                                                      mLib.Cartella_Esiste = True
                                                  End If
                                              End Sub)
                    Next
                End If
                ' Format with an empty format string gives the Tag's plain text, and an empty
                ' string when Tag is Nothing.
                CtrlTipoSelezioneRoot.Text = Format(CtrlTipoSelezioneRoot.Tag, "")
                CtrlRootSelezionata.Text = InstallationPath
            Else
                ShowWarningMsgBox(If(language = "en-US", "Folder selection canceled", "Selezione cartella annullata."))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' With bAuto the embedded libraries are extracted and the installation is checked first.
    ''' Without it, only the current InstallationPath is scanned.
    ''' </summary>
    Sub RunStarter(Optional ByVal bAuto As Boolean = True)
        Dim mWarningString As String
        Try
            If bAuto Then
                If Not ExtractEmbededLibraries() Then
                    mWarningString = If(language = "en-US", "No new library file found.", "Nessun nouveau file di libreria trovato.")
                    ShowWarningMsgBox(mWarningString)
                    ' Application.Exit does not stop this method, so Exit Sub is needed to skip
                    ' the scan below.
                    Application.Exit()
                    Exit Sub
                End If
                Is3MuriInstalled = IsSoftwareInstalled(TreMuri, InstallationPath)
                If Not Is3MuriInstalled Then
                    If language = "en-US" Then
                        mWarningString = """" & TreMuri & """ is not properly installed on this machine." & vbNewLine &
                    "This procedure will be aborted."
                    Else
                        mWarningString = """" & TreMuri & """" & " non risulta correttamente installato su questa macchina." & vbNewLine &
                    "Questa procedura verrà interrotta."
                    End If
                    ShowWarningMsgBox(mWarningString)
                    ' For example, a system directory of C:\Windows\System32 gives "C:\", and the
                    ' scan below then runs on that drive root.
                    InstallationPath = IO.Path.GetPathRoot(Environment.SystemDirectory)
                End If
            End If
            RootDirectories = Directory.GetDirectories(InstallationPath).ToList
            If RootDirectories.Count > 0 Then
                For Each directoryName As String In RootDirectories
                    ' Unlike SelezioneRoot, no flags are cleared first, so this scan can only set
                    ' them to True.
                    LibrariesList.ForEach(Sub(mLib As Libreria)
                                              If directoryName.ToLower.EndsWith(Path.DirectorySeparatorChar & mLib.Cartella.ToLower) Then
                                                  mLib.Cartella_Esiste = True
                                              End If
                                              ' Any subfolder holding a file named Nome marks the
                                              ' library, even if the subfolder's name does not
                                              ' match Cartella.
                                              If File.Exists(Path.Combine(directoryName, mLib.Nome)) Then mLib.Gia_Installata = True
                                          End Sub)
                Next
            End If
        Catch ex As Exception
            ' Any failure in extraction, the check or the scan shows the full exception text and
            ' ends the application.
            ShowErrorMsgBox(ex.ToString)
            Application.Exit()
        End Try

    End Sub

End Module
