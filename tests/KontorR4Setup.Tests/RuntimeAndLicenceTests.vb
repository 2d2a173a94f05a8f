''' <summary>Runtime sync (both pages), licence request page and the SQL install page.</summary>
Public Class RuntimeAndLicenceTests

    Private Shared Function ServerDate(host As String) As Date
        Return Date.Parse(New Net.WebClient().DownloadString("http://" & host & "/runtime/kontor_runtime_4_2.txt"))
    End Function

    <Fact>
    Public Sub RuntimePageFetchesTheNewerRuntimeAndExtractsItBesideEachConfig()
        WizardSession.Run(
            Sub(w)
                Dim target As String = Flow.InstallProgramFiles(w, "Kontor_R4_Runtime")
                Assert.True(File.Exists(Path.Combine(target, "_runtime", "kontor_runtime_4_2.zip")))
                Assert.Equal(ServerDate("downloads.example"), Date.Parse(File.ReadAllText(Path.Combine(target, "_runtime", "kontor_runtime_4_2.txt"))))
                Assert.True(File.Exists(Path.Combine(target, "prog20", "runtime", "kontor_runtime.txt")))
            End Sub)
    End Sub

    ''' <summary>Tools: the runtime of a picked folder is fetched where the server's is newer;
    ''' with nothing newer a second sync only extracts.</summary>
    <Fact>
    Public Sub ToolsRuntimeSyncFetchesNewerRuntimeAndOnlyExtractsWhenNothingIsNewer()
        Dim target As String = ""
        WizardSession.Run(Sub(w) target = Flow.InstallProgramFiles(w, "Kontor_R4_Tools"))
        Dim runtime As String = Path.Combine(target, "_runtime")
        Dim extracted As String = Path.Combine(target, "prog20", "runtime", "kontor_runtime.txt")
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
                    File.Delete(extracted)
                    Assert.False(w.btnext.Enabled)
                    tools.inppath.Text = target
                    WizardSession.Picks.Enqueue(target)
                    Flow.ClickLink(tools.lblink)
                    Assert.True(w.btnext.Enabled)
                    Dim zipwritten As Date = If(round = 2, File.GetLastWriteTime(Path.Combine(runtime, "kontor_runtime_4_2.zip")), Date.MinValue)
                    w.btnext.PerformClick()
                    WizardSession.WaitUntil(Function() File.Exists(extracted))
                    Assert.Equal(ServerDate("install.vendor.example"), Date.Parse(File.ReadAllText(Path.Combine(runtime, "kontor_runtime_4_2.txt"))))
                    If round = 2 Then Assert.Equal(zipwritten, File.GetLastWriteTime(Path.Combine(runtime, "kontor_runtime_4_2.zip")))
                Next
            End Sub)
    End Sub

    ''' <summary>The licence request page's refusals; no activation file is made.</summary>
    <Fact>
    Public Sub LicenceRequestRefusesWrongInputTheServiceRefusalAndAForeignFile()
        Dim foreign As String = Path.Combine(NewFolder("reginfo"), "reginfo.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(foreign))
        File.WriteAllText(foreign, "Dies ist keine Freischaltungsdatei" & vbCrLf & "Muster GmbH")
        WizardSession.Run(
            Sub(w)
                Flow.InstallProgramFiles(w, "Kontor_R4_Lizenz")
                Dim register = Page(Of wizpage_register)(w)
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
                register.optexist.Checked = True
                WizardSession.Picks.Enqueue(foreign)
                WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
                w.btnext.PerformClick()
                Assert.Equal("Lizenzen anfordern", w.lbtitle.Text)
                Assert.Equal("Die angegebene Datei ist keine gültige Freischaltungsdatei.", WizardSession.Shown(3))
            End Sub)
    End Sub

    ''' <summary>Welcome option "sql": the SQL install page downloads the installer for this
    ''' machine's word size, runs it and goes on to the database page.</summary>
    <Fact>
    Public Sub SqlOptionDownloadsAndRunsTheLocalDbInstallerThenShowsTheDatabasePage()
        Dim downloads As String = Flow.DownloadsFolder()
        Dim installer As String = Path.Combine(downloads, If(Environment.Is64BitOperatingSystem, "sqllocaldb_64bit.msi", "sqllocaldb_32bit.msi"))
        File.Delete(installer)
        File.Delete(installer & ".started.txt")
        WizardSession.Run(
            Sub(w)
                Page(Of wizpage_start)(w).opttools.Checked = True
                Assert.True(Page(Of wizpage_start)(w).optsql.Checked)
                w.btnext.PerformClick()
                WizardSession.WaitUntil(Function() w.lbtitle.Text = "Datenbank")
                Assert.IsType(Of wizpage_database_localdb)(w.panpage.Controls(0))
                Assert.Equal("IACCEPTSQLNCLILICENSETERMS=YES" & vbLf, File.ReadAllText(installer & ".started.txt"))
            End Sub)
    End Sub

End Class
