''' <summary>Runtime sync (both pages), licence request page and the SQL install page.</summary>
Public Class RuntimeAndLicenceTests

    ''' <summary>
    ''' Downloads the date text that the given host publishes for runtime 4_2 and parses it; the
    ''' tests compare the local .txt date with this value.
    ''' </summary>
    Private Shared Function ServerDate(host As String) As Date
        Return Date.Parse(New Net.WebClient().DownloadString("https://" & host & "/runtime/kontor_runtime_4_2.txt"))
    End Function

    ''' <summary>The server names a runtime whose zip it lacks, then hands out a broken zip: each
    ''' failure is shown and the page stays with Next and Back; once the server has it again, Next
    ''' fetches and extracts it.</summary>
    <Fact>
    Public Sub RuntimePageFetchesTheNewerRuntimeAndExtractsItBesideEachConfig()
        ' Moving the runtime folder aside and writing a .txt beside it leaves the server naming a
        ' runtime dated 2000-01-01 with no zip to fetch.
        Dim served As String = Path.Combine(WebRoot, "downloads.example", "runtime", "kontor_runtime_4_2")
        Directory.Move(served, served & ".weg")
        File.WriteAllText(served & ".txt", "2000-01-01")
        Try
            WizardSession.Run(
                Sub(w)
                    Flow.ToPackagePage(w)
                    Flow.DownloadPackage(w)
                    Dim target As String = NewFolder("Kontor_R4_Runtime")
                    Page(Of wizpage_settings)(w).txtpath.Text = target
                    Dim local As String = Path.Combine(target, "_runtime", "kontor_runtime_4_2")
                    ' The first Next fails with 404; after that a text file is served as the zip,
                    ' so the next two attempts fail at extraction, and writing it again each time
                    ' changes nothing.
                    For Each failure In {"(404) Not Found", "konnte nicht erfolgreich extrahiert", "konnte nicht erfolgreich extrahiert"}
                        Flow.NextFailsAndStays(w, "Runtime-Dateien installieren", failure)
                        ' A failed fetch must not leave a local .txt date behind.
                        If failure.StartsWith("(404)") Then Assert.False(File.Exists(local & ".txt"))
                        File.WriteAllText(served & ".zip", "kein Zip")
                    Next
                    ' The broken files are removed and the real runtime folder is put back, so the
                    ' following Next can fetch and extract it.
                    File.Delete(served & ".zip")
                    File.Delete(served & ".txt")
                    Directory.Move(served & ".weg", served)
                    w.btnext.PerformClick()
                    WizardSession.WaitUntil(Function() w.lbtitle.Text = "Lizenzen anfordern")
                    ' The local .txt now holds the server's date, not 2000-01-01.
                    Assert.Equal(ServerDate("downloads.example"), Date.Parse(File.ReadAllText(local & ".txt")))
                    Assert.True(File.Exists(Path.Combine(target, "prog20", "runtime", "kontor_runtime.txt")))
                End Sub)
        Finally
            File.Delete(served & ".zip")
            File.Delete(served & ".txt")
            If Directory.Exists(served & ".weg") Then Directory.Move(served & ".weg", served)
        End Try
    End Sub

    ''' <summary>Tools: the runtime of a picked folder is fetched where the server's is newer;
    ''' with nothing newer a second sync only extracts; failures and a cancel keep the page.</summary>
    <Fact>
    Public Sub ToolsRuntimeSyncFetchesNewerRuntimeAndOnlyExtractsWhenNothingIsNewer()
        ' The first session only installs; target is kept for the tools sessions that follow.
        Dim target As String = ""
        WizardSession.Run(Sub(w) target = Flow.InstallProgramFiles(w, "Kontor_R4_Tools"))
        Dim runtime As String = Path.Combine(target, "_runtime")
        Dim extracted As String = Path.Combine(target, "prog20", "runtime", "kontor_runtime.txt")
        ' Deleting _runtime forces round 1 to fetch the runtime; in round 2 the local date matches
        ' the server's, so the runtime is only extracted.
        Directory.Delete(runtime, True)
        WizardSession.Run(
            Sub(w)
                Dim start = Page(Of wizpage_start)(w)
                start.opttools.Checked = True
                start.opt_runtime.Checked = True
                w.btnext.PerformClick()
                Assert.Equal("Runtime-Module synchronisieren", w.lbtitle.Text)
                Dim tools = Page(Of wizpage_tools_syncruntime)(w)
                For Each round In {1, 2}
                    ' The extracted file is deleted so that waiting for it proves this round
                    ' extracted again.
                    File.Delete(extracted)
                    ' Next stays disabled until a folder has been picked.
                    Assert.False(w.btnext.Enabled)
                    tools.inppath.Text = target
                    ' The queued path answers the folder dialog that the link opens.
                    WizardSession.Picks.Enqueue(target)
                    Flow.ClickLink(tools.lblink)
                    Assert.True(w.btnext.Enabled)
                    ' Round 1 needs no time stamp, so Date.MinValue only fills the variable.
                    Dim zipwritten As Date = If(round = 2, File.GetLastWriteTime(Path.Combine(runtime, "kontor_runtime_4_2.zip")), Date.MinValue)
                    w.btnext.PerformClick()
                    WizardSession.WaitUntil(Function() File.Exists(extracted))
                    Assert.Equal(ServerDate("install.vendor.example"), Date.Parse(File.ReadAllText(Path.Combine(runtime, "kontor_runtime_4_2.txt"))))
                    ' An unchanged write time of the zip shows that round 2 did not download it
                    ' again.
                    If round = 2 Then Assert.Equal(zipwritten, File.GetLastWriteTime(Path.Combine(runtime, "kontor_runtime_4_2.zip")))
                Next
            End Sub)
        ' A broken zip with nothing newer, a cancel while a large one is extracted, then a runtime
        ' whose zip the server lacks: each is shown or stopped, and the page stays with Next and Back.
        Dim served As String = Path.Combine(WebRoot, "install.vendor.example", "runtime", "kontor_runtime_4_2")
        ' The local zip is replaced on purpose: a broken one first, then a large valid one.
        Dim localzip As String = Path.Combine(runtime, "kontor_runtime_4_2.zip")
        Try
            WizardSession.Run(
                Sub(w)
                    Page(Of wizpage_start)(w).opttools.Checked = True
                    Page(Of wizpage_start)(w).opt_runtime.Checked = True
                    w.btnext.PerformClick()
                    Dim tools = Page(Of wizpage_tools_syncruntime)(w)
                    WizardSession.Picks.Enqueue(target)
                    tools.inppath.Text = target
                    Flow.ClickLink(tools.lblink)
                    ' The server has nothing newer, so the sync only extracts this broken local
                    ' zip and fails.
                    File.WriteAllText(localzip, "kein Zip")
                    Flow.NextFailsAndStays(w, "Runtime-Module synchronisieren", "konnte nicht erfolgreich extrahiert")
                    ' 2000 small entries make the extraction take long enough for Abbrechen to
                    ' reach it.
                    Using zip As New Compression.ZipArchive(File.Create(localzip), Compression.ZipArchiveMode.Create)
                        For i As Integer = 1 To 2000
                            Using part As New StreamWriter(zip.CreateEntry("teil" & i & ".txt").Open())
                                part.Write(i)
                            End Using
                        Next
                    End Using
                    ' The timer clicks Abbrechen as soon as the page shows it during the
                    ' extraction, and stops itself first so that it clicks only once.
                    Dim clicker As New Timer With {.Interval = 20}
                    AddHandler clicker.Tick, Sub()
                                                 If Not tools.btcancel.Visible Then Return
                                                 clicker.Stop()
                                                 tools.btcancel.PerformClick()
                                             End Sub
                    clicker.Start()
                    w.btnext.PerformClick()
                    clicker.Dispose()
                    ' Cancelling leaves some but not all of the 2000 entries extracted.
                    Assert.InRange(Directory.GetFiles(Path.GetDirectoryName(extracted), "teil*").Length, 1, 1999)
                    Assert.True(w.btnext.Enabled AndAlso w.btback.Enabled)
                    ' With no local runtime and the server folder moved aside, the next sync must
                    ' fetch and gets 404.
                    Directory.Delete(runtime, True)
                    Directory.Move(served, served & ".weg")
                    File.WriteAllText(served & ".txt", "2000-01-01")
                    Flow.NextFailsAndStays(w, "Runtime-Module synchronisieren", "(404) Not Found")
                    ' The failed fetch leaves no local date file.
                    Assert.False(File.Exists(Path.Combine(runtime, "kontor_runtime_4_2.txt")))
                End Sub)
        Finally
            ' The server's runtime folder is restored even when the test fails.
            File.Delete(served & ".txt")
            If Directory.Exists(served & ".weg") Then Directory.Move(served & ".weg", served)
        End Try
    End Sub

    ''' <summary>The licence request page's refusals; no activation file is made.</summary>
    <Fact>
    Public Sub LicenceRequestRefusesWrongInputTheServiceRefusalAndAForeignFile()
        Dim foreign As String = Path.Combine(NewFolder("reginfo"), "reginfo.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(foreign))
        ' A text file that is not an activation file, for the option that uses an existing file.
        File.WriteAllText(foreign, "Dies ist keine Freischaltungsdatei" & vbCrLf & "Muster GmbH")
        WizardSession.Run(
            Sub(w)
                Flow.InstallProgramFiles(w, "Kontor_R4_Lizenz")
                Dim register = Page(Of wizpage_register)(w)
                ' A company name that is too short and an e-mail without @ are refused by the
                ' input checks; the third entry passes them, but creating the e-mail then fails.
                For Each entry In {({"Mu", "info@muster.example"}), ({"Muster GmbH", "info.muster.example"}), ({"Muster GmbH", "info@muster.example"})}
                    register.inpfirma.Text = entry(0)
                    register.inpemail.Text = entry(1)
                    WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
                    w.btnext.PerformClick()
                    Assert.Equal("Lizenzen anfordern", w.lbtitle.Text)
                Next
                Assert.StartsWith("Bitte geben Sie gültige Werte", WizardSession.Shown(0))
                Assert.StartsWith("Bitte geben Sie gültige Werte", WizardSession.Shown(1))
                Assert.StartsWith("Die E-Mail mit Freischaltungsdatei konnte nicht erstellt werden", WizardSession.Shown(2))
                ' The option for an existing file opens a file dialog, which is answered from
                ' Picks.
                register.optexist.Checked = True
                WizardSession.Picks.Enqueue(foreign)
                WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
                w.btnext.PerformClick()
                Assert.Equal("Lizenzen anfordern", w.lbtitle.Text)
                Assert.Equal("Die angegebene Datei ist keine gültige Freischaltungsdatei.", WizardSession.Shown(3))
            End Sub)
    End Sub

    ''' <summary>Welcome option "sql": the SQL install page downloads the installer for this
    ''' machine's word size, runs it and goes on to the database page. While the server lacks the
    ''' installer, or the installer fails (it cannot write its record), the page stays with Next
    ''' and Back.</summary>
    <Fact>
    Public Sub SqlOptionDownloadsAndRunsTheLocalDbInstallerThenShowsTheDatabasePage()
        Dim downloads As String = Flow.DownloadsFolder()
        ' The installer's name depends on whether the operating system is 64-bit.
        Dim installer As String = Path.Combine(downloads, If(Environment.Is64BitOperatingSystem, "sqllocaldb_64bit.msi", "sqllocaldb_32bit.msi"))
        Dim served As String = Path.Combine(WebRoot, "install.example", "localdb", Path.GetFileName(installer))
        File.Delete(installer)
        ' The installer and the record from earlier runs are removed so that the checks see only
        ' this run.
        File.Delete(installer & ".started.txt")
        ' At first the server lacks the installer, so the first Next fails with 404.
        File.Move(served, served & ".weg")
        Try
            WizardSession.Run(
                Sub(w)
                    Page(Of wizpage_start)(w).opttools.Checked = True
                    ' Choosing tools selects the SQL install option by default.
                    Assert.True(Page(Of wizpage_start)(w).optsql.Checked)
                    For Each failure In {"(404) Not Found", "Die Installation des Datenbank-Servers"}
                        Flow.NextFailsAndStays(w, "Datenbank installieren", failure)
                        If File.Exists(served & ".weg") Then File.Move(served & ".weg", served)
                        ' A folder at the record's path stops the installer from writing its
                        ' record, so the second Next fails as a failed installation; creating it
                        ' again is a no-op.
                        Directory.CreateDirectory(installer & ".started.txt")
                    Next
                    ' Removing the folder lets the third Next succeed.
                    Directory.Delete(installer & ".started.txt")
                    w.btnext.PerformClick()
                    WizardSession.WaitUntil(Function() w.lbtitle.Text = "Datenbank")
                    Assert.IsType(Of wizpage_database_localdb)(w.panpage.Controls(0))
                    ' The record holds the arguments the installer was started with.
                    Assert.Equal("IACCEPTSQLNCLILICENSETERMS=YES" & vbLf, File.ReadAllText(installer & ".started.txt"))
                End Sub)
        Finally
            ' Finally puts the served installer back and removes the blocking folder if the test
            ' stopped early.
            If File.Exists(served & ".weg") Then File.Move(served & ".weg", served)
            If Directory.Exists(installer & ".started.txt") Then Directory.Delete(installer & ".started.txt")
        End Try
    End Sub

End Class
