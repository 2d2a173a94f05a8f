''' <summary>Package page, program files page and finish page against the vendor server stand-in.</summary>
Public Class InstallTests

    <Fact>
    Public Sub PackagePageListsTheServersPackagesAndDownloadsTheChosenOne()
        WizardSession.Run(
            Sub(w)
                Flow.ToPackagePage(w)
                Dim download = Page(Of wizpage_download)(w)
                ' The package page starts on the download option with the server's package already
                ' chosen.
                Assert.True(download.optdownload.Checked)
                Assert.Equal("Kontor_R4_Paket", download.cbversion.Text)
                Flow.DownloadPackage(w)
                ' The download is saved beside the runner under the package name, and G_ZIPFILE
                ' points to it.
                Assert.Equal(Path.Combine(Application.StartupPath, "Kontor_R4_Paket.zip"), regdbstart.G_ZIPFILE)
                Assert.True(New FileInfo(regdbstart.G_ZIPFILE).Length > 0)
            End Sub)
    End Sub

    <Fact>
    Public Sub DownloadShowsProgressAbbrechenCancelsItAndAFailedOneIsShown()
        ' A large package is created in the web root for this test only and removed again in
        ' Finally.
        Dim big As String = Path.Combine(WebRoot, "install.talmeria.de", "Kontor_R4_Gross")
        Directory.CreateDirectory(big)
        ' VB array bounds are inclusive, so the array holds 99 × 1,048,576 + 1 = 103,809,025
        ' bytes, enough that the download is still running when Abbrechen is clicked.
        Dim data(99 * 1024 * 1024) As Byte
        ' Seed 1 writes the same bytes on every run; Call is needed to invoke a method on a new
        ' object as a statement.
        Call New Random(1).NextBytes(data)
        File.WriteAllBytes(Path.Combine(big, "daten.bin"), data)
        Try
            WizardSession.Run(
                Sub(w)
                    Flow.ToPackagePage(w)
                    Dim download = Page(Of wizpage_download)(w)
                    download.cbversion.Text = "Kontor_R4_Gross"
                    w.btnext.PerformClick()
                    ' Next stays disabled while the download is running.
                    Assert.False(w.btnext.Enabled)
                    WizardSession.WaitUntil(Function() download.btcancel.Visible)
                    Assert.StartsWith("Download aktiv: ", download.lbprog.Text)
                    download.btcancel.PerformClick()
                    ' Once the progress bar is hidden, the pause and DoEvents let pending UI
                    ' updates run before the buttons are checked.
                    WizardSession.WaitUntil(Function() Not download.pb1.Visible)
                    Threading.Thread.Sleep(500)
                    Application.DoEvents()
                    Assert.Equal("Installationspaket laden", w.lbtitle.Text)
                    Assert.True(w.btnext.Enabled)
                    Assert.True(w.btback.Enabled)
                    ' The package has gone from the server: the failed download is shown, the page stays.
                    Directory.Delete(big, True)
                    ' With the folder gone the server answers 404; NextFailsAndStays answers the
                    ' message and checks that the page keeps Next and Back.
                    Flow.NextFailsAndStays(w, "Installationspaket laden", "(404) Not Found")
                End Sub)
        Finally
            If Directory.Exists(big) Then Directory.Delete(big, True)
        End Try
    End Sub

    <Fact>
    Public Sub LocalPackageIsTakenAndAnEmptyOrMissingOneIsRefused()
        ' NewFolder creates only the parent folder, so the folder itself is created on the next
        ' line.
        Dim local As String = Path.Combine(NewFolder("local"), "Kontor_lokal.zip")
        Directory.CreateDirectory(Path.GetDirectoryName(local))
        ' A copy of the server's package is saved under a different name to act as the local
        ' package.
        Call New Net.WebClient().DownloadFile(regdbstart.CG_INSTSERVER & "/Kontor_R4_Paket.zip", local)
        WizardSession.Run(
            Sub(w)
                Flow.ToPackagePage(w)
                Dim download = Page(Of wizpage_download)(w)
                download.optlocal.Checked = True
                Assert.True(download.panselect.Visible)
                ' An empty path and a missing file are each refused with a message, answered with
                ' Ok, and the page stays.
                For Each wrong In {"", local & ".fehlt"}
                    download.txtlocal.Text = wrong
                    WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
                    w.btnext.PerformClick()
                    Assert.Equal("Installationspaket laden", w.lbtitle.Text)
                Next
                ' Assert.All checks both refusal messages.
                Assert.All(WizardSession.Shown, Sub(m) Assert.StartsWith("Bitte wählen Sie ein gültiges Installationspaket", m))
                download.txtlocal.Text = local
                w.btnext.PerformClick()
                Assert.Equal("Programmdateien installieren", w.lbtitle.Text)
                ' A local package is used where it is and not copied: G_ZIPFILE is the chosen
                ' path.
                Assert.Equal(local, regdbstart.G_ZIPFILE)
            End Sub)
    End Sub

    <Fact>
    Public Sub ProgramFilesAreExtractedWithPermissionsAndShortcuts()
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim link As String = Path.Combine(desktop, "Kontor R4 ERP.lnk")
        ' The old shortcut is deleted so that the check reads the one this setup writes.
        File.Delete(link)
        WizardSession.Run(
            Sub(w)
                Dim target As String = Flow.InstallProgramFiles(w, "Kontor_R4")
                Assert.Equal(target, regdbstart.G_TARGETDIR)
                Assert.True(File.Exists(Path.Combine(target, "prog20", "kontor_r4.exe")))
                Assert.True(File.Exists(Path.Combine(target, "config", "config.xml")))
                ' stat -c %a prints the octal permission bits of the target; 777 means read, write
                ' and execute for everyone.
                Dim mode As Process = Process.Start(New ProcessStartInfo("stat", "-c %a """ & target & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Assert.Equal("777", mode.StandardOutput.ReadToEnd().Trim())
                ' The shortcut is read as text lines in key=value form, and its paths use
                ' backslashes.
                Dim lines As String() = File.ReadAllLines(link)
                Assert.Contains("TargetPath=" & target & "\prog20\kontor_r4.exe", lines)
                Assert.Contains("WorkingDirectory=" & target & "\prog20", lines)
                Assert.True(File.Exists(Path.Combine(desktop, "Kontor R4 Backup-Utility.lnk")))
            End Sub)
    End Sub

    <Fact>
    Public Sub TargetFolderHoldingConfigIsRefused()
        WizardSession.Run(
            Sub(w)
                Flow.ToPackagePage(w)
                Flow.DownloadPackage(w)
                Dim target As String = NewFolder("belegt")
                ' A config folder alone makes the target count as not empty.
                Directory.CreateDirectory(Path.Combine(target, "config"))
                Page(Of wizpage_settings)(w).txtpath.Text = target
                WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
                w.btnext.PerformClick()
                Assert.Equal("Programmdateien installieren", w.lbtitle.Text)
                Assert.Contains("ist nicht leer", WizardSession.Shown.Single())
                ' The refusal comes before any extraction, so prog20 is never created.
                Assert.False(Directory.Exists(Path.Combine(target, "prog20")))
            End Sub)
    End Sub

    ''' <summary>The finish page, begun behind the licence request page (no activation file is
    ''' made): Fertig starts the installed program when ticked and ends the setup.</summary>
    <Fact>
    Public Sub FertigStartsTheInstalledProgramOnlyWhenTicked()
        ' The same flow runs twice, once with the box ticked and once without.
        For Each tick In {True, False}
            ' record is declared outside the lambda so that its path can still be checked after
            ' Run returns.
            Dim record As String = ""
            WizardSession.Run(
                Sub(w)
                    Dim target As String = Flow.InstallProgramFiles(w, "Kontor_R4_Start")
                    record = Path.Combine(target, "prog20", "kontor_r4.exe.started.txt")
                    ' Raising PageIndex before InitNextPage skips one more page than ToLocalDbPage
                    ' does, so the database page is passed over and the finish page is built.
                    w.PageIndex += 1
                    w.InitNextPage()
                    Assert.Equal("Herzlichen Glückwunsch", w.lbtitle.Text)
                    Assert.Equal("Fertig", w.btnext.Text)
                    Page(Of wizpage_finalize)(w).chkstart.Checked = tick
                    w.btnext.PerformClick()
                End Sub)
            ' Fertig closes the setup, and the wizard is disposed.
            Assert.True(regdbstart.G_WIZARD.IsDisposed)
            ' Only the ticked round waits, with a limit of 10, for the started program to write
            ' its record; the unticked round checks at once that no record exists.
            If tick Then WizardSession.WaitUntil(Function() File.Exists(record), 10)
            Assert.Equal(tick, File.Exists(record))
        Next
    End Sub

End Class
