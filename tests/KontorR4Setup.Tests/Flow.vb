''' <summary>Steps through the wizard's pages as a user does, for the tests of the later pages.</summary>
Public Module Flow

    ''' <summary>The stand-ins' web root that stubs/services serves.</summary>
    Public ReadOnly WebRoot As String = Path.Combine(If(Environment.GetEnvironmentVariable("KONTOR_STUBS"), "/tmp/kontor-stubs"), "www")

    Public Function Page(Of T As Control)(w As setupwizard) As T
        Return DirectCast(w.panpage.Controls(0), T)
    End Function

    ''' <summary>The SQL login of the SQL Server stand-ins (stubs/services).</summary>
    Public Const SqlLogin As String = "sa"
    Public Const SqlPassword As String = "Kontor-R4-Stand-in"

    ''' <summary>Runs a query on the SQL Server stand-in and returns the first column of the
    ''' given result set.</summary>
    Public Function SqlValues(database As String, sql As String, Optional resultset As Integer = 0) As List(Of Object)
        Using conn As New Data.SqlClient.SqlConnection("data source=" & Environment.MachineName & "\KONTOR_NET_R4;Integrated Security=FALSE;user id=" & SqlLogin & ";pwd=" & SqlPassword)
            conn.Open()
            conn.ChangeDatabase(database)
            Using r = New Data.SqlClient.SqlCommand(sql, conn).ExecuteReader()
                Dim values As New List(Of Object)
                For i As Integer = 1 To resultset
                    r.NextResult()
                Next
                While r.Read()
                    values.Add(r(0))
                End While
                Return values
            End Using
        End Using
    End Function

    ''' <summary>Chooses user-defined settings on a database page: the server, SQL login and
    ''' password.</summary>
    Public Sub ChooseServer(page As Control, server As String, password As String)
        Dim field = Function(name As String) page.Controls.Find(name, True)(0)
        DirectCast(field("optuserdef"), RadioButton).Checked = True
        DirectCast(field("codbname"), ComboBox).Text = server
        DirectCast(field("optsql"), RadioButton).Checked = True
        field("teuser").Text = SqlLogin
        field("tepw").Text = password
    End Sub

    ''' <summary>The user's Downloads folder, where the SQL install page puts the installer; a
    ''' Windows user has it, so it is made here where it is missing.</summary>
    Public Function DownloadsFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")).FullName
    End Function

    ''' <summary>Clicks a link label's first link, as the mouse does.</summary>
    Public Sub ClickLink(link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>Clicks Next on a page whose step fails: the failure's message is answered and the
    ''' page with that title stays, with Next and Back.</summary>
    Public Sub NextFailsAndStays(w As setupwizard, title As String, failure As String)
        WizardSession.Answers.Enqueue(MsgBoxResult.Ok)
        w.btnext.PerformClick()
        WizardSession.WaitUntil(Function() w.btnext.Enabled OrElse w.lbtitle.Text <> title)
        Assert.Equal(title, w.lbtitle.Text)
        Assert.True(w.btback.Enabled)
        Assert.Contains(failure, WizardSession.Shown.Last())
    End Sub

    ''' <summary>A new, empty folder under the system's temp folder.</summary>
    Public Function NewFolder(name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "kontor-tests", name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(Path.GetDirectoryName(folder))
        Return folder
    End Function

    ''' <summary>Welcome page, "Neue Installation", licence terms accepted: the package page.</summary>
    Public Sub ToPackagePage(w As setupwizard)
        w.btnext.PerformClick()
        Page(Of wizpage_license)(w).CheckBox1.Checked = True
        w.btnext.PerformClick()
        Assert.Equal("Installationspaket laden", w.lbtitle.Text)
    End Sub

    ''' <summary>On the package page: downloads the chosen package, on to the program files page.</summary>
    Public Sub DownloadPackage(w As setupwizard)
        ' An earlier session of this process may still hold the last download open.
        File.Delete(Path.Combine(Application.StartupPath, "Kontor_R4_Paket.zip"))
        w.btnext.PerformClick()
        WizardSession.WaitUntil(Function() w.lbtitle.Text = "Programmdateien installieren")
    End Sub

    ''' <summary>Installs the program files into a new folder; the runtime page follows by itself
    ''' and hands on to the licence request page.</summary>
    Public Function InstallProgramFiles(w As setupwizard, name As String) As String
        ToPackagePage(w)
        DownloadPackage(w)
        Dim target As String = NewFolder(name)
        Page(Of wizpage_settings)(w).txtpath.Text = target
        w.btnext.PerformClick()
        WizardSession.WaitUntil(Function() w.lbtitle.Text = "Lizenzen anfordern")
        Return target
    End Function

End Module
