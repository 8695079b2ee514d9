' Shared helpers for a tool that manages XML library files shipped as embedded string resources.
' ExtractEmbededLibraries reads the library list resource for the current language into
' LibrariesList as Libreria records. It then writes each string resource to the ResourcesTemp
' folder as an XML file, records it in EmbededLibrariesFiles, and flags the libraries whose file
' was written. Registry helpers scan the uninstall keys under HKLM to report whether a program is
' installed and where. The rest are small helpers: path properties, resource extraction to disk,
' assembly-resolve handlers, grid binding and title casing.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Xml
Imports Microsoft.Win32

Module ModCommonSharedMethods

    ''' <summary>
    ''' One library described by a line of the list resource, plus flags about its state. Only
    ''' ExtractEmbededLibraries in this module builds these and sets their flags.
    ''' </summary>
    Public Class Libreria

        Private _Nome As String
        Private _Titolo As String
        Private _Cartella As String
        Private _Descrizione As String
        Private _Risorsa_Disponibile As Boolean
        Private _Cartella_Esiste As Boolean
        Private _Gia_Installata As Boolean

        Public Sub New()
        End Sub

        Public Property Nome() As String
            Get
                Return Format(_Nome, "")
            End Get
            Set(ByVal value As String)
                _Nome = Format(value, "")
            End Set
        End Property

        Public Property Titolo() As String
            Get
                Return Format(_Titolo, "")
            End Get
            Set(ByVal value As String)
                _Titolo = Format(value, "")
            End Set
        End Property

        Public Property Cartella() As String
            Get
                Return Format(_Cartella, "")
            End Get
            Set(ByVal value As String)
                _Cartella = Format(value, "")
            End Set
        End Property

        Public Property Descrizione() As String
            Get
                Return Format(_Descrizione, "")
            End Get
            Set(ByVal value As String)
                _Descrizione = Format(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Set True by ExtractEmbededLibraries when an extracted XML file's key starts with this
        ''' library's Nome, ignoring case.
        ''' </summary>
        Public Property Risorsa_Disponibile() As Boolean
            Get
                Return _Risorsa_Disponibile
            End Get
            Set(ByVal value As Boolean)
                _Risorsa_Disponibile = value
            End Set
        End Property

        Public Property Cartella_Esiste() As Boolean
            Get
                Return _Cartella_Esiste
            End Get
            Set(ByVal value As Boolean)
                _Cartella_Esiste = value
            End Set
        End Property

        Public Property Gia_Installata() As Boolean
            Get
                Return _Gia_Installata
            End Get
            Set(ByVal value As Boolean)
                _Gia_Installata = value
            End Set
        End Property

    End Class

    Public Const TreMuri As String = "3Muri_x64"
    Public Is3MuriInstalled As Boolean
    Public InstallationPath As String
    Public LibrariesFolderPath As String
    Public InstalledLibraries As List(Of String)
    Public InstalledLibrariesFiles As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a file name (resource key plus ".xml") to the full path it was written to under
    ''' ResourcesTempPath. It is Nothing while extraction runs, after a failure, or when no file was
    ''' written.
    ''' </summary>
    Public EmbededLibrariesFiles As Dictionary(Of String, String)
    Public LibrariesFiles As List(Of ModCommonSharedMethods.Libreria)
    ''' <summary>
    ''' Filled from the language-specific list resource. It is replaced only when that resource has
    ''' more than one line, so otherwise a list from an earlier call stays.
    ''' </summary>
    Public LibrariesList As List(Of ModCommonSharedMethods.Libreria)
    Dim RigheInfoLibrerie As List(Of String)

    ''' <summary>
    ''' Returns True as soon as any subkey's DisplayName contains c_name, a case-sensitive substring
    ''' test. It checks the key without Wow6432Node first and then the Wow6432Node one, closing each
    ''' key before returning.
    ''' </summary>
    Private Function CheckInstalled(ByVal c_name As String) As Boolean

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strKey As String = X86UnInstallRegKey

        regKey = Registry.LocalMachine.OpenSubKey(strKey)

        If regKey IsNot Nothing Then
            For Each kn As RegistryKey In regKey.GetSubKeyNames.Select(Function(keyName) regKey.OpenSubKey(keyName))
                Dim displayName As String = TryCast(kn.GetValue("DisplayName"), String)
                kn.Close()
                If displayName IsNot Nothing AndAlso displayName.Contains(c_name) Then
                    regKey.Close()
                    Return True
                End If
            Next

            regKey.Close()

        End If

        strKey = X64UnInstallRegKey

        regKey = Registry.LocalMachine.OpenSubKey(strKey)

        If regKey IsNot Nothing Then
            For Each kn As RegistryKey In regKey.GetSubKeyNames.Select(Function(keyName) regKey.OpenSubKey(keyName))
                Dim displayName As String = TryCast(kn.GetValue("DisplayName"), String)
                kn.Close()
                If displayName IsNot Nothing AndAlso displayName.Contains(c_name) Then
                    regKey.Close()
                    Return True
                End If
            Next
            regKey.Close()
        End If

        Return False

    End Function

    ''' <summary>
    ''' Shows an open-file dialog that starts in the application folder and returns the chosen path.
    ''' It returns String.Empty on cancel, or after showing the error if the dialog throws. The wait
    ''' cursor is reset in Finally on every path.
    ''' </summary>
    Private Function SelectMyFile(ByVal StrExt As String) As String
        Dim fileOpen As New OpenFileDialog()
        Try
            Cursor.Current = Cursors.WaitCursor
            fileOpen.ValidateNames = False
            fileOpen.CheckFileExists = False
            fileOpen.CheckPathExists = True
            fileOpen.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory()
            fileOpen.Filter = "Licenza files " & StrExt
            If fileOpen.ShowDialog() = DialogResult.OK Then Return fileOpen.FileName Else Return String.Empty
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            ModMsgDialogBoxes.ShowErrorMsgBox(Ex.Message, "", True)
            Return String.Empty
        Finally
            Cursor.Current = Cursors.Default
            fileOpen.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Writes a byte array to pExtractedFile and replaces any existing file. Bytes that GDI+ can
    ''' decode as an image are re-saved through a Bitmap, and other bytes are written as they are.
    ''' Any exception gives False instead of being raised.
    ''' </summary>
    Private Function ClyExtractEmbededFile(pEmbededFile As Byte(), pExtractedFile As String) As Boolean
        Try
            If System.IO.File.Exists(pExtractedFile) Then System.IO.File.Delete(pExtractedFile)
            If IsValidImage(pEmbededFile) Then
                Using ms As New System.IO.MemoryStream(pEmbededFile)
                    Using MEMORYIMAGE As System.Drawing.Bitmap = New Bitmap(ms)
                        MEMORYIMAGE.Save(pExtractedFile)
                    End Using
                End Using
            Else
                Using fs As FileStream = New FileStream(pExtractedFile, FileMode.Create)
                    fs.Write(pEmbededFile, 0, pEmbededFile.Length)
                End Using
                GC.Collect()
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Function ClyLoadEmbededXmlFile(ByVal StringEmbededResData As String, stringEmbededResDestPath As String) As Boolean
        Try

            If System.IO.File.Exists(stringEmbededResDestPath) Then System.IO.File.Delete(stringEmbededResDestPath)

            Dim xDoc As New XmlDocument()
            ' With no resolver, LoadXml does not fetch external DTDs or entities that the resource
            ' text refers to.
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(StringEmbededResData)

            xDoc.Save(stringEmbededResDestPath)

            ShowInfoMsgBox(stringEmbededResDestPath & vbCrLf & "Estratto e salvato con successo!", "", True)

            Return True
        Catch ex As Exception
            Dim StrTemp As String
            StrTemp = "Problema di estrazione e salvataggio file"
            ' The error text is Italian unless language is exactly "en-US".
            If language = "en-US" Then StrTemp = "File extraction and saving problem"
            ShowErrorMsgBox(StrTemp & vbCrLf & stringEmbededResDestPath & vbCrLf & ex.Message, "", True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans the subkeys of one uninstall key and stops at the first whose DisplayName contains
    ''' softwareName. InstallLocation is written from every subkey read, so when nothing matches it
    ''' holds the last subkey's value, possibly Nothing. Callers should check the return value
    ''' before using it. The early Returns still pass through Finally, which closes regkey.
    ''' </summary>
    Public Function CheckSoftwareFromUnInstallRegKey(UnInstallRegKey As String, softwareName As String, ByRef InstallLocation As String) As Boolean
        Dim keyList As List(Of String)
        Dim regkey As RegistryKey = Nothing
        Dim isItThere As Boolean = False
        Dim sSwPath As String = ""
        Try
            'vedo se da x64 si legge una chiave
            regkey = Registry.LocalMachine.OpenSubKey(UnInstallRegKey)
            If regkey Is Nothing Then Return False

            keyList = regkey.GetSubKeyNames.ToList
            If keyList.Count = 0 Then Return False
            For Each subKeyName As String In keyList
                'If subkey is null, then ignore it
                Dim subkey As RegistryKey = regkey.OpenSubKey(subKeyName)
                If subkey IsNot Nothing Then
                    Dim strDisplayName As String = TryCast(subkey.GetValue("DisplayName"), String)
                    sSwPath = TryCast(subkey.GetValue("InstallLocation"), String)
                    subkey.Close()
                    isItThere = strDisplayName IsNot Nothing AndAlso strDisplayName.Contains(softwareName)
                    If isItThere Then
                        Exit For
                    End If
                End If
            Next
            InstallLocation = sSwPath
            Return isItThere
        Catch ex As Exception
            InstallLocation = ""
            Return False
        Finally
            regkey?.Close()
        End Try
    End Function

    ''' <summary>
    ''' Checks the key without Wow6432Node first, then the Wow6432Node one, then requires the
    ''' install folder to exist. Example: a match whose InstallLocation is Nothing or names a
    ''' deleted folder makes Directory.Exists return False, so the result is False.
    ''' </summary>
    Public Function IsSoftwareInstalled(softwareName As String, ByRef InstallLocation As String) As Boolean

        Dim CurrentSoftwareIsInstalled As Boolean = False

        Try

            CurrentSoftwareIsInstalled = CheckSoftwareFromUnInstallRegKey(X86UnInstallRegKey, softwareName, InstallLocation)

            If Not CurrentSoftwareIsInstalled Then
                CurrentSoftwareIsInstalled = CheckSoftwareFromUnInstallRegKey(X64UnInstallRegKey, softwareName, InstallLocation)
            End If

            'Ulteriore controllo sulla presenza della cartellam di installazione
            If CurrentSoftwareIsInstalled Then
                CurrentSoftwareIsInstalled = Directory.Exists(InstallLocation)
            End If

            Return CurrentSoftwareIsInstalled
        Catch ex As Exception
            InstallLocation = ""
            Return False
        End Try

    End Function


    Public ReadOnly Property AppPath() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' Folder under the application directory that receives the extracted XML files. The DLL path
    ''' properties below also point into this folder.
    ''' </summary>
    Public ReadOnly Property ResourcesTempPath() As String
        Get
            Return Path.Combine(AppPath, "ResourcesTemp")
        End Get
    End Property

    ''' <summary>
    ''' Relative to HKEY_LOCAL_MACHINE. This is the key without Wow6432Node, and both registry scans
    ''' read it first.
    ''' </summary>
    Private ReadOnly Property X86UnInstallRegKey() As String
        Get
            Return "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        End Get
    End Property

    Private ReadOnly Property X64UnInstallRegKey() As String
        Get
            Return "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
        End Get
    End Property
    Public ReadOnly Property StrMicrosoft_WindowsAPICodePackPath() As String
        Get
            Return Path.Combine(ResourcesTempPath, "Microsoft.WindowsAPICodePack.dll")
        End Get
    End Property

    Public ReadOnly Property StrMicrosoft_WindowsAPICodePack_Shell() As String
        Get
            Return Path.Combine(ResourcesTempPath, "Microsoft.WindowsAPICodePack.Shell.dll")
        End Get
    End Property

    Public ReadOnly Property StrXmlDiffLib() As String
        Get
            Return Path.Combine(ResourcesTempPath, "XmlDiffLib.dll")
        End Get
    End Property

    Public ReadOnly Property StrAppConfig As String
        Get
            Return Path.Combine(ModCommonSharedMethods.AppPath, "TreMuriLibrariesManager.exe.config")
        End Get
    End Property

    ''' <summary>
    ''' Converts an image to bytes through ImageConverter, in the format the converter chooses for
    ''' that image.
    ''' </summary>
    Private Function ImageToByte(ByVal img As Image) As Byte()
        Dim converter As ImageConverter = New ImageConverter()
        Return CType(converter.ConvertTo(img, GetType(Byte())), Byte())
    End Function

    ''' <summary>
    ''' Returns False only when GDI+ rejects the data with an ArgumentException. An empty array
    ''' fails this way, and so does Nothing, because ArgumentNullException derives from
    ''' ArgumentException. Other exceptions reach the caller.
    ''' </summary>
    Private Function IsValidImage(bytes As Byte()) As Boolean
        Try
            Using ms = New MemoryStream(bytes)
                System.Drawing.Image.FromStream(ms).Dispose()
            End Using
        Catch ex As ArgumentException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Unlike ClyExtractEmbededFile, an existing file is kept untouched and exceptions are not
    ''' caught.
    ''' </summary>
    Public Sub LoadEmbededRes(stringEmbededResDestPath As String, ByteEmbededResData As Byte())
        If File.Exists(stringEmbededResDestPath) Then Exit Sub

        If IsValidImage(ByteEmbededResData) Then
            Using ms As New MemoryStream(ByteEmbededResData)
                Using MEMORYIMAGE As Bitmap = New Bitmap(ms)
                    MEMORYIMAGE.Save(stringEmbededResDestPath)
                End Using
            End Using
        Else
            Using fs As FileStream = New FileStream(stringEmbededResDestPath, FileMode.Create)
                fs.Write(ByteEmbededResData, 0, ByteEmbededResData.Length)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Ignores args and always loads the Shell DLL from ResourcesTempPath, whatever assembly was
    ''' requested. That file must already be on disk when the event fires.
    ''' </summary>
    Public Function CurrentDomain_AssemblyResolve1(ByVal sender As Object, ByVal args As ResolveEventArgs) As [Assembly]
        Return [Assembly].LoadFrom(StrMicrosoft_WindowsAPICodePack_Shell)
    End Function


    ''' <summary>
    ''' Same as above but for the core DLL; args.Name is not checked.
    ''' </summary>
    Public Function CurrentDomain_AssemblyResolve2(ByVal sender As Object, ByVal args As ResolveEventArgs) As [Assembly]
        Return [Assembly].LoadFrom(StrMicrosoft_WindowsAPICodePackPath)
    End Function

    ''' <summary>
    ''' Returns True when at least one library in the list has an extracted XML file. The first pass
    ''' over the resource set only builds LibrariesList; the second writes the files; the last step
    ''' matches the two. Each resource's errors are swallowed by its own Try, so one bad resource
    ''' does not stop the others.
    ''' </summary>
    Public Function ExtractEmbededLibraries() As Boolean
        EmbededLibrariesFiles = Nothing
        Dim LibrerieString As String
        Try

            ' The folder must exist before xDoc.Save writes into it below.
            If Not Directory.Exists(ResourcesTempPath) Then Call Directory.CreateDirectory(ResourcesTempPath)

            ' The resources are loaded for the current UI culture, falling back to parent
            ' cultures.
            Dim embeddedResources As System.Resources.ResourceSet = My.Resources.ResourceManager.GetResourceSet(CultureInfo.CurrentUICulture, True, True)

            If Not IsNothing(embeddedResources) Then

                For Each el As DictionaryEntry In embeddedResources

                    Try
                        ' The list resource key depends on language: "ListaLibrerie_Eng" only for
                        ' "en-US", "ListaLibrerie_Ita" for anything else.
                        LibrerieString = If(language = "en-US", "ListaLibrerie_Eng", "ListaLibrerie_Ita")
                        If el.Key.ToString = LibrerieString AndAlso el.Value.GetType.Name = "String" Then

                            RigheInfoLibrerie = el.Value.ToString.Split({Environment.NewLine}, StringSplitOptions.None).ToList

                            If RigheInfoLibrerie.Count > 1 Then

                                LibrariesList = New List(Of ModCommonSharedMethods.Libreria)

                                For i As Integer = 1 To RigheInfoLibrerie.Count - 1
                                    ' Each line after the header splits on "==>" into name,
                                    ' folder, title and description. "abc ==> f ==> t ==> d" gives
                                    ' Nome "abc.xml", because ".xml" is appended when missing. A
                                    ' line with fewer than four parts, such as a blank trailing
                                    ' line, is skipped and the lines after it are still read.
                                    Dim vt() As String = RigheInfoLibrerie(i).Split({"==>"}, StringSplitOptions.None)
                                    If vt.Length < 4 Then Continue For
                                    LibrariesList.Add(New ModCommonSharedMethods.Libreria With {
                                                                                                    .Nome = If(vt(0).Trim.EndsWith(".xml"), vt(0).Trim, vt(0).Trim & ".xml"),
                                                                                                    .Cartella = vt(1).Trim,
                                                                                                    .Titolo = vt(2).Trim,
                                                                                                    .Descrizione = vt(3).Trim
                                                                                                    })
                                Next


                            End If
                            ' Only the first matching list resource is read. A list with just a
                            ' header line leaves LibrariesList as it was.
                            Exit For
                        End If

                    Catch ex As Exception

                    End Try
                Next

                If IsNothing(LibrariesList) OrElse LibrariesList.Count < 1 Then Return False
                ' Flags are cleared so that a list kept from an earlier call starts again from
                ' False before the matching below.
                LibrariesList.ForEach(Sub(mLib)
                                          mLib.Risorsa_Disponibile = False
                                          mLib.Cartella_Esiste = False
                                      End Sub)

                EmbededLibrariesFiles = New Dictionary(Of String, String)

                For Each el As DictionaryEntry In embeddedResources
                    Try

                        Dim ResourceKey As String = el.Key.ToString
                        ' Any other string resource, including the language list resources, is
                        ' tried as XML. A failed LoadXml only skips that resource.
                        If el.Key.ToString = "ListaLibrerie" Then Continue For
                        If el.Value.GetType.Name <> "String" Then Continue For

                        ' The file name is the resource key plus ".xml", and the same name is the
                        ' dictionary key. For example, resource "Muri" becomes "Muri.xml".
                        Dim stringEmbededResDestPath As String = Path.Combine(ResourcesTempPath, ResourceKey & ".xml")

                        If File.Exists(stringEmbededResDestPath) Then File.Delete(stringEmbededResDestPath)

                        Dim StringEmbededResData = el.Value.ToString


                        Dim xDoc As New XmlDocument()
                        xDoc.XmlResolver = Nothing
                        xDoc.LoadXml(StringEmbededResData)

                        xDoc.Save(stringEmbededResDestPath)

                        EmbededLibrariesFiles.Add(ResourceKey & ".xml", stringEmbededResDestPath)

                    Catch ex As Exception

                    End Try
                Next

                If EmbededLibrariesFiles.Keys.Count = 0 Then
                    EmbededLibrariesFiles = Nothing
                    Return False
                End If

            End If

            ' Matching is a case-insensitive prefix test. File key "Muri.xml" marks a library
            ' whose Nome is "muri.xml", since both lower to "muri.xml". A Nome of "ab.xml" would
            ' not match it.
            For Each el As String In EmbededLibrariesFiles.Keys
                LibrariesList.ForEach(Sub(mLib)
                                          If el.ToLower.StartsWith(mLib.Nome.ToLower) Then mLib.Risorsa_Disponibile = True
                                      End Sub)
            Next

            Return LibrariesList.Any(Function(mlib) mlib.Risorsa_Disponibile = True)


        Catch ex As Exception
            ' The dictionary is cleared so callers never see a partly filled one after an error.
            EmbededLibrariesFiles = Nothing
            ShowErrorMsgBox(ex.ToString, "", True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Binds the list through a new BindingSource with AutoGenerateColumns off. Only columns
    ''' already defined on the grid, with a matching DataPropertyName, show data, and the user
    ''' cannot add, delete or resize columns.
    ''' </summary>
    Public Sub BindToList(ByVal dgv As DataGridView, ByVal myList As IList)
        dgv.AutoGenerateColumns = False
        With dgv
            Dim bdsource As BindingSource = New BindingSource()
            bdsource.DataSource = myList
            .DataSource = bdsource
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AutoSize = True
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Lowercases before ProperCase so mixed input is normalised. For example, "hELLO wORLD"
    ''' becomes "Hello World". Nothing and "" are returned as they are.
    ''' </summary>
    Public Function ToTitleCase(ByVal strText As String) As String

        If String.IsNullOrEmpty(strText) Then

            Return strText

        Else

            Return StrConv(strText.ToLower(), VbStrConv.ProperCase)

        End If

    End Function
End Module
