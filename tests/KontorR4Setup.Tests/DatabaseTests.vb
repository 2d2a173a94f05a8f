Imports System.IO.Compression
Imports System.Xml

''' <summary>The database pages against the SQL Server stand-in: the LocalDB page of the standard
''' flow, begun behind the licence request page (no activation file is made).</summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Installs the program files into a new folder named by name and stops on the licence request
    ''' page, then builds the next page directly, so the tests start on the LocalDB page and no
    ''' activation file is ever made.
    ''' </summary>
    Private Shared Sub ToLocalDbPage(w As setupwizard, name As String)
        Flow.InstallProgramFiles(w, name)
        ' InitNextPage builds the following page without running the licence request's own Next
        ' step; the assert fails at once if that page is not the LocalDB one.
        w.InitNextPage()
        Assert.IsType(Of wizpage_database_localdb)(w.panpage.Controls(0))
    End Sub

    <Fact>
    Public Sub AutomaticSettingsFindNoLocalDbAndOfferTheInstallButton()
        WizardSession.Run(
            Sub(w)
                ToLocalDbPage(w, "Kontor_R4_LocalDB")
                ' The answer is queued before the click that raises the message; Cancel declines
                ' the offer to set up the database, so the wizard stays on the "Datenbank" page.
                WizardSession.Answers.Enqueue(MsgBoxResult.Cancel)
                w.btnext.PerformClick()
                ' Shown holds the texts of the messages raised, so Single also proves that exactly
                ' one message appeared.
                Assert.StartsWith("Die Datenbank-Funktionalität ist auf diesem System scheinbar noch nicht eingerichtet.", WizardSession.Shown.Single())
                Assert.Equal("Datenbank", w.lbtitle.Text)
                ' The same page instance is still shown because Cancel did not navigate; it is
                ' kept so the wait below can tell a new page from it.
                Dim dbpage = Page(Of wizpage_database_localdb)(w)
                ' Switching to user-defined settings must leave visible the install button that
                ' the declined offer brought up.
                dbpage.optuserdef.Checked = True
                Assert.True(dbpage.btinstall.Visible)
                ' The SQL install page puts its installer into Downloads, so that folder has to
                ' exist before the install button is clicked.
                Flow.DownloadsFolder()
                dbpage.btinstall.PerformClick()
                Assert.Equal("Datenbank installieren", w.lbtitle.Text)
                ' Both pages have the same type, so only the reference check against dbpage shows
                ' that the wizard came back with a new LocalDB page after the install page.
                WizardSession.WaitUntil(Function() w.panpage.Controls(0) IsNot dbpage AndAlso TypeOf w.panpage.Controls(0) Is wizpage_database_localdb)
            End Sub)
    End Sub

    <Fact>
    Public Sub UserDefinedServerGetsTheCompanyDatabases()
        WizardSession.Run(
            Sub(w)
                ' A different folder name from the first test keeps each test in its own target;
                ' NewFolder empties it first.
                ToLocalDbPage(w, "Kontor_R4_Datenbank")
                ' User-defined settings for the named instance on this machine, using the SQL
                ' login and the correct password.
                Flow.ChooseServer(w.panpage.Controls(0), Environment.MachineName & "\KONTOR_NET_R4", SqlPassword)
                w.btnext.PerformClick()
                ' A successful Next goes straight to the finish page, and no answer is queued
                ' because no message is expected.
                Assert.Equal("Installation Fertigstellen", w.lbtitle.Text)
                Dim config As New XmlDocument
                ' G_TARGETDIR is the folder that InstallProgramFiles created and the program files
                ' page took over.
                config.Load(Path.Combine(regdbstart.G_TARGETDIR, "config", "config.xml"))
                Assert.Equal("1", config.DocumentElement.GetAttribute("installed"))
                ' The XPath picks the firma element by its id and reads its dbname attribute; if
                ' the element is missing, SelectSingleNode gives Nothing and .Value throws, which
                ' fails the test.
                Assert.Equal("Standardfirma_R4", config.SelectSingleNode("/config/firma[@id='Standardfirma_R4']/@dbname").Value)
                Assert.True(File.Exists(Path.Combine(regdbstart.G_TARGETDIR, "config", "Standardfirma_R4", "scripts", "DBInit.sql")))
                ' These checks query the server directly: the new standard company has no
                ' customers but two articles.
                Assert.Empty(Flow.SqlValues("Standardfirma_R4", "SELECT Nummer FROM Kunden"))
                Assert.Equal(2, Flow.SqlValues("Standardfirma_R4", "SELECT Nummer FROM Artikel").Count)
            End Sub)
    End Sub

End Class

''' <summary>The database-only start: the runner sits in prog20 of an installation and is started
''' with /dbinstall (tests/run), so main targets the parent folder.</summary>
<Trait("Start", "dbinstall")>
Public Class DatabaseOnlyTests

    ''' <summary>A fresh installation from the server's package in the parent of the runner's
    ''' folder, as the setup's program files page leaves it.</summary>
    Private Shared Function FreshInstallation() As String
        ' The target is the parent of the runner's folder, the same folder that the /dbinstall
        ' start gives to main.
        Dim target As String = Path.GetDirectoryName(Application.StartupPath)
        ' config and DemoDB are deleted so that each test starts from the package's files and not
        ' from what an earlier run wrote there.
        For Each folder In {"config", "DemoDB"}
            If Directory.Exists(Path.Combine(target, folder)) Then Directory.Delete(Path.Combine(target, folder), True)
        Next
        ' The package is downloaded into memory and extracted over the target; overwrite=True
        ' replaces files that are already there, such as those in prog20 beside the runner.
        Using zip As New ZipArchive(New MemoryStream(New Net.WebClient().DownloadData(regdbstart.CG_INSTSERVER & "/Kontor_R4_Paket.zip")))
            ' Entries with an empty Name are folder entries, whose FullName ends in a slash; they
            ' are skipped, and each file's folder is created from its own path instead.
            For Each entry In zip.Entries.Where(Function(e) e.Name <> "")
                Dim file As String = Path.Combine(target, entry.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                entry.ExtractToFile(file, True)
            Next
        End Using
        Return target
    End Function

    <Fact>
    Public Sub InstallsBothCompanyDatabasesAndTheirConfigurationThenShowsTheFinishPage()
        ' The installation has to exist before Run, because in this start the wizard opens
        ' directly on the database page of that folder.
        Dim target As String = FreshInstallation()
        Dim logfile As String = Path.Combine(Application.StartupPath, "Kontor_Install.log")
        ' The log is removed so that the check at the end sees only this run's text; File.Delete
        ' does not throw when the file is missing.
        File.Delete(logfile)
        WizardSession.Run(
            Sub(w)
                Assert.Equal(target, regdbstart.G_TARGETDIR)
                Assert.IsType(Of wizpage_database)(w.panpage.Controls(0))
                Dim server As String = Environment.MachineName & "\KONTOR_NET_R4"
                ' The server box is filled in beforehand with this machine's named instance.
                Assert.Equal(server, Page(Of wizpage_database)(w).codbname.Text)
                Flow.ChooseServer(w.panpage.Controls(0), server, SqlPassword)
                w.btnext.PerformClick()
                Assert.Equal("Installation Fertigstellen", w.lbtitle.Text)
                Dim config As New XmlDocument
                config.Load(Path.Combine(target, "config", "config.xml"))
                Assert.Equal("1", config.DocumentElement.GetAttribute("installed"))
                ' The firma nodes are cast to XmlElement to use GetAttribute, which gives an empty
                ' string for a missing attribute.
                Dim demo = DirectCast(config.SelectSingleNode("/config/firma[@id='Demofirma_R4']"), XmlElement)
                Dim standard = DirectCast(config.SelectSingleNode("/config/firma[@id='Standardfirma_R4']"), XmlElement)
                Assert.Equal(server, demo.GetAttribute("dbserver"))
                Assert.Contains("user id=sa;", demo.GetAttribute("connection"))
                ' The arrays are compared element by element, in the order title, dbname,
                ' dbserver.
                Assert.Equal({"Standard Firma R4", "Standardfirma_R4", server}, {standard.GetAttribute("title"), standard.GetAttribute("dbname"), standard.GetAttribute("dbserver")})
                Assert.True(File.Exists(Path.Combine(target, "config", "config.xml.bak")))
                Assert.True(File.Exists(Path.Combine(target, "config", "Standardfirma_R4", "scripts", "DBInit.sql")))
            End Sub)
        ' These checks run after Run returns, against the server itself: the demo database keeps
        ' its 3 customers, while the standard one has no customers or documents and has 2
        ' articles.
        Assert.Equal(3, Flow.SqlValues("Demofirma_R4", "SELECT Nummer FROM Kunden").Count)
        Assert.Empty(Flow.SqlValues("Standardfirma_R4", "SELECT Nummer FROM Kunden"))
        Assert.Empty(Flow.SqlValues("Standardfirma_R4", "SELECT Nummer FROM Belege"))
        Assert.Equal(2, Flow.SqlValues("Standardfirma_R4", "SELECT Nummer FROM Artikel").Count)
        ' ORDER BY Name puts 'Firmenname' before 'Initialisiert', so the values come back as the
        ' company title and then "1".
        Assert.Equal({"Standard Firma R4", "1"}, Flow.SqlValues("Standardfirma_R4", "SELECT Wert FROM Einstellungen WHERE Name IN ('Firmenname', 'Initialisiert') ORDER BY Name"))
        ' With resultset 1, the reader skips sp_helpdb's first result set (the database summary)
        ' and reads the file list, whose first column is the logical name of each file.
        Assert.Equal({"Standardfirma_R4_DATA", "Standardfirma_R4_LOG"}, Flow.SqlValues("master", "exec sp_helpdb Standardfirma_R4", 1))
        Assert.Contains("Installation erfolgreich abgeschlossen!", File.ReadAllText(logfile))
    End Sub

    ''' <summary>An old server, none, or a wrong password: the offer's Yes leads to the SQL install
    ''' page, No to the finish page, Cancel stays and shows the install button.</summary>
    <Fact>
    Public Sub OldMissingOrRefusingServerGetsTheInstallOffer()
        ' The installation is prepared once, and each attempt then runs a new wizard session over
        ' it.
        FreshInstallation()
        ' Downloads is needed for the last attempt, whose Yes leads to the SQL install page.
        Flow.DownloadsFolder()
        Dim host As String = Environment.MachineName
        ' Each attempt holds server, password, expected message text, answer and expected title;
        ' port 1533 must be refused as too old, port 1 must find no server, and "falsch" must fail
        ' the login.
        For Each attempt In {({host & ",1533", SqlPassword, "Es ist mindestens ein SQL Server 2008 R2 erforderlich.", MsgBoxResult.Cancel, "Datenbank"}),
                             ({host & "\KONTOR_NET_R4", "falsch", "Login failed for user 'sa'.", MsgBoxResult.Cancel, "Datenbank"}),
                             ({host & ",1", SqlPassword, "Es konnte kein Datenbank-Server gefunden werden", MsgBoxResult.No, "Installation Fertigstellen"}),
                             ({host & ",1", SqlPassword, "Es konnte kein Datenbank-Server gefunden werden", MsgBoxResult.Yes, "Datenbank installieren"})}
            WizardSession.Run(
                Sub(w)
                    ' The attempt arrays hold Object, so each value is converted back to its type
                    ' before use.
                    Flow.ChooseServer(w.panpage.Controls(0), CStr(attempt(0)), CStr(attempt(1)))
                    WizardSession.Answers.Enqueue(CType(attempt(3), MsgBoxResult))
                    w.btnext.PerformClick()
                    ' Exactly one message is expected per attempt, and Contains matches part of
                    ' its text.
                    Assert.Contains(CStr(attempt(2)), WizardSession.Shown.Single())
                    Assert.Equal(CStr(attempt(4)), w.lbtitle.Text)
                    If w.lbtitle.Text = "Datenbank" Then Assert.True(Page(Of wizpage_database)(w).btinstall.Visible)
                    ' On the install page the wizard goes on to a LocalDB page by itself, so the
                    ' session waits for that before it ends.
                    If w.lbtitle.Text = "Datenbank installieren" Then WizardSession.WaitUntil(Function() TypeOf w.panpage.Controls(0) Is wizpage_database_localdb)
                End Sub)
        Next
    End Sub

End Class
