''' <summary>Start, welcome page, licence terms page, navigation, closing and the install log.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartsOnWelcomePageWithLogoAndVersionLine()
        ' Run starts the wizard, runs this lambda once the wizard is visible, and then closes it
        ' by answering Yes to the cancel question.
        WizardSession.Run(
            Sub(w)
                Assert.Equal("Willkommen", w.lbtitle.Text)
                Assert.False(w.btback.Visible)
                Assert.False(w.ProgressSteps.Visible)
                Assert.NotNull(w.PictureBox1.Image)
                Assert.Contains("Installationsassistent (" & Application.ProductVersion & ")", w.Label6.Text)
                Assert.Equal("Weiter", w.btnext.Text)
                ' The current page is the first control in panpage.
                Assert.IsType(Of wizpage_start)(w.panpage.Controls(0))
            End Sub)
    End Sub

    <Fact>
    Public Sub AdditionalActionsShowDatabaseServerAndRuntimeOptions()
        WizardSession.Run(
            Sub(w)
                Dim start = DirectCast(w.panpage.Controls(0), wizpage_start)
                Assert.False(start.panopt.Visible)
                ' Ticking opttools reveals panopt, where optsql is preselected.
                start.opttools.Checked = True
                Assert.True(start.panopt.Visible)
                Assert.True(start.optsql.Checked)
                Assert.True(start.opt_runtime.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub NewInstallationLeadsToLicenceTermsThatMustBeAccepted()
        WizardSession.Run(
            Sub(w)
                w.btnext.PerformClick()
                Assert.Equal("Nutzungsbedingungen", w.lbtitle.Text)
                Dim license = DirectCast(w.panpage.Controls(0), wizpage_license)
                Assert.Contains("Nutzungsbedingungen für Endbenutzer", license.RichTextBox1.Text)
                ' Next stays disabled until the checkbox is ticked, and unticking it disables Next
                ' again.
                Assert.False(w.btnext.Enabled)
                license.CheckBox1.Checked = True
                Assert.True(w.btnext.Enabled)
                license.CheckBox1.Checked = False
                Assert.False(w.btnext.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub ProgressStepOfCurrentPageIsHighlightedAndBackReturnsToWelcome()
        WizardSession.Run(
            Sub(w)
                w.btnext.PerformClick()
                Assert.True(w.ProgressSteps.Visible)
                Dim steps = w.ProgressSteps.Controls.Cast(Of Control)().ToList()
                ' The step tags are read in the order of the Controls collection.
                Assert.Equal({"Vorbereiten", "Installation", "Lizenzierung", "Datenbank", "Fertig"}, steps.Select(Function(p) CStr(p.Tag)).ToArray())
                ' On the licence page, the first step is black and every later step is dim gray.
                Assert.Equal(Color.Black, steps(0).BackColor)
                Assert.True(steps.Skip(1).All(Function(p) p.BackColor = Color.DimGray))
                Assert.True(w.btback.Visible)
                w.btback.PerformClick()
                Assert.Equal("Willkommen", w.lbtitle.Text)
                Assert.False(w.ProgressSteps.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingBeforeTheLastPageAsksAndNoKeepsTheWizardOpen()
        WizardSession.Run(
            Sub(w)
                w.btnext.PerformClick()
                ' The AnswerMessageBoxes timer uses this queued No to answer the modal cancel
                ' question, so Close is cancelled.
                WizardSession.Answers.Enqueue(MsgBoxResult.No)
                w.Close()
                Assert.False(w.IsDisposed)
                Assert.True(w.Visible)
                ' Single fails if any other message box appeared.
                Assert.Contains("wirklich abbrechen?", WizardSession.Shown.Single())
            End Sub)
    End Sub

    <Fact>
    Public Sub LogWritesKontorInstallLogBesideTheExe()
        Dim logfile As String = Path.Combine(Application.StartupPath, "Kontor_Install.log")
        ' Deleting the file first means only this run's entry is checked, and File.Delete does not
        ' throw when the file is absent.
        File.Delete(logfile)
        WizardSession.Run(Sub(w) regdbstart.Log("Testeintrag"))
        ' The pattern requires the entry to be the last line of the file, ended by either CRLF or
        ' LF.
        Assert.Matches(" - Testeintrag\r?\n$", File.ReadAllText(logfile))
    End Sub

End Class
