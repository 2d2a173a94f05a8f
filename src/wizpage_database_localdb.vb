' Runs a setup-wizard page that picks a SQL Server instance, checks that it answers and is at
' least version 10.5, and then installs the company databases and their configuration. DoNextPage
' first calls CheckSqlServer; on an empty result it copies the page's settings into the G_ globals
' and runs doInstall, which chains CopyFiles, CreateDataBase, StartInitScript and WriteInstalled
' in that order and stops if either of the first two fails. The globals must be set before
' doInstall because CopyFiles writes them into config.xml. Every database step builds its own
' connection from BuildConnectionString, so it reads the controls again each time. Several helpers
' reload config.xml from disk, so each one saves its changes before the next one reads the file.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml

''' <summary>
''' Wizard page that the host drives through IWizardpage; its two events let it lock the Next and
''' Back buttons while the install runs on the UI thread.
''' </summary>
Public Class wizpage_database_localdb
    Implements IWizardpage

    ''' <summary>
    ''' Each of these two names is used both as a SQL Server database name and as a firma id and
    ''' folder name under config.
    ''' </summary>
    Const demofirma As String = "Demofirma_R4"
    Const stfirma As String = "Standardfirma_R4"
    Const ScriptName As String = "DBInit.sql"
    Const BatchName As String = "DBInit.bat"

    ''' <summary>
    ''' Every config, backup and script path is built from this folder; PreparePage replaces the
    ''' default with G_TARGETDIR before any install step runs.
    ''' </summary>
    Private m_progpath As String = "C:\Program Files (x86)\Kontor_R4"

    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements Kontor_R4_Setup.IWizardpage.EnableNextButton
    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements Kontor_R4_Setup.IWizardpage.EnablePrevButton


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' No path returns a value, so the function always yields the default False; the page moves
    ''' forward only through the G_WIZARD calls below.
    ''' </summary>
    Public Function DoNextPage() As Boolean Implements Kontor_R4_Setup.IWizardpage.DoNextPage

        ' An empty string means the server answered with a usable version; any other text is a
        ' question for the user.
        Dim sMsg As String = CheckSqlServer()

        If sMsg = "" Then
            'Alles ok 
            ' The LocalDB connection (standard option or a name holding "localdb") always uses
            ' integrated security, so config.xml gets it too.
            G_SQLINTEGRATEDSECURITY = optinteg.Checked OrElse BuildConnectionString() = G_CONNS_LOCALDB
            ' These globals are read later by CopyFiles to write the firma connection into
            ' config.xml, so they must be filled before doInstall.
            G_SQLPWD = tepw.Text
            G_SQLUSERNAME = teuser.Text
            G_SQLSERVERNAME = codbname.Text

            ' Both buttons stay disabled for the whole install, so the user cannot leave the page
            ' halfway; they come back only on failure.
            RaiseEvent EnableNextButton("", False)
            RaiseEvent EnablePrevButton("", False)

            If doInstall() Then
                G_WIZARD.SetupEndpagelist("standard")
                G_WIZARD.InitNextPage()
            Else
                ' On failure the progress bar, label and cancel button are hidden again so the
                ' user can change the settings and retry.
                ShowPGElements(False)
                RaiseEvent EnableNextButton("", True)
                RaiseEvent EnablePrevButton("", True)
            End If
        Else
            'Das wars nicht 
            Dim iRes As MsgBoxResult = MsgBox(sMsg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Achtung")

            ' Cancel lands in the last branch.
            If iRes = MsgBoxResult.Yes Then
                'ja bitte install database 
                G_WIZARD.PageIndex = -1
                ' Yes switches the wizard to the page list that installs a SQL Server instance.
                G_WIZARD.SetupEndpagelist("sqlinstall")
                G_WIZARD.InitNextPage()

            ElseIf iRes = MsgBoxResult.No Then
                'ohne Server-Installation fortfahren

                G_WIZARD.SetupEndpagelist("standard")
                ' No keeps the standard page list and moves on without creating the databases.
                G_WIZARD.InitNextPage()
            Else
                'ok abbrechen ich ändere mirs noch mal 
                btinstall.Visible = True
            End If
        End If
    End Function

    Public Sub PreparePage() Implements Kontor_R4_Setup.IWizardpage.PreparePage
        ' Lists LocalDB first and then named instances on this computer, followed by the default
        ' instance; the LocalDB entry is preselected.
        m_progpath = G_TARGETDIR

        codbname.Items.Clear()

        Dim host As String = My.Computer.Name
        codbname.Items.Add("(LocalDB)\MSSQLLocalDB")
        codbname.Items.Add(host & "\KONTOR_NET_R4")
        codbname.Items.Add(host & "\SQLEXPRESS")
        codbname.Items.Add(host & "\KONTOR_NET")
        codbname.Items.Add(host)
        codbname.Text = "(LocalDB)\MSSQLLocalDB"

        ' Restores earlier choices from the globals, so going back to this page shows what was
        ' entered before.
        If G_SQLINTEGRATEDSECURITY = True Then
            optinteg.Checked = True
        Else
            optinteg.Checked = False
        End If
        teuser.Text = G_SQLUSERNAME
        tepw.Text = G_SQLPWD

        'Nur neuen SqlServer installieren
        If G_INSTALLMODE_DBONLY Then btinstall.Visible = True

    End Sub


    ''' <summary>
    ''' Wired to both authentication radio buttons; user name and password can only be edited when
    ''' SQL Server authentication is chosen.
    ''' </summary>
    Private Sub optinteg_CheckedChanged(sender As Object, e As EventArgs) Handles optsql.CheckedChanged, optinteg.CheckedChanged
        If optinteg.Checked = True Then
            pansql.Enabled = False
        Else
            pansql.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the server is usable, or otherwise a yes/no question that DoNextPage shows
    ''' with Yes, No and Cancel.
    ''' </summary>
    Private Function CheckSqlServer() As String
        Dim connStr As String
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim sError As String = ""

        Try
            connStr = BuildConnectionString()

            conn = New SqlConnection(connStr)
            G_WIZARD.Cursor = Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor

            ' Lets the wait cursor appear before the connection attempt blocks the UI thread.
            Application.DoEvents()

            ' Takes the first four characters of the product version as a number, e.g.
            ' "10.50.1600.1" gives 10.5 and "11.0.2100.60" gives 11.
            Dim stmt As String = "SELECT CAST(SUBSTRING(CAST(SERVERPROPERTY('productversion') AS NVARCHAR),1,4) AS FLOAT)"
            cmd = New SqlCommand(stmt, conn)
            cmd.Connection.Open()
            cmd.CommandTimeout = 100
            cmd.CommandText = stmt

            ' The connection is opened above, so an unreachable instance throws there and ends up
            ' in the Catch block rather than here.
            Dim iversion = cmd.ExecuteScalar()
            If iversion Is Nothing Then
                'Keine Version ermittelt

                If optstandard.Checked Then
                    sError = "Möchten Sie die Installation des Datenbank-Servers jetzt starten?"
                    Return sError
                End If

                'wir konnten keine Version ermitteln... also gibt es keinen sqlserver
                If optuserdef.Checked Then
                    sError = "Die ausgewählte SQL Server Instanz konnte nicht gefunden werden." & vbCrLf &
                             "Bitte klicken Sie auf 'Abbrechen' falls Sie die Einstellungen noch einmal bearbeiten möchten." & vbCrLf & vbCrLf &
                             "Möchten Sie jetzt eine neue SQL Server Instanz installieren?"

                    Return sError
                End If

            End If

            ' With 10.5 as the floor, 10.5 and 11 pass while e.g. "10.00.5500" gives 10 and is
            ' refused.
            If iversion IsNot Nothing AndAlso CSng(iversion) < 10.5 Then
                sError = "Es ist mindestens ein SQL Server 2008 R2 erforderlich. Die ausgewählte SQL Server Instanz ist nicht für Kontor R4 geeignet." & vbCrLf & vbCrLf &
                         "Möchten Sie jetzt eine neue SQL Server Instanz installieren?"
                Return sError
            End If

            Return ""

        Catch ex As Exception
            ' Any failure to connect or query, e.g. LocalDB not present, is reported as missing
            ' database support and offered for installation.
            sError = "Die Datenbank-Funktionalität ist auf diesem System scheinbar noch nicht eingerichtet."
            sError &= vbCrLf & vbCrLf & "Möchten Sie diese jetzt installieren?"
        Finally
            G_WIZARD.Cursor = Cursors.Default
            Me.Cursor = Cursors.Default
            ' Runs on every path, including the early Returns, so the cursors are always reset and
            ' the connection is released.
            If conn IsNot Nothing Then conn.Dispose()

        End Try

        Return sError

    End Function


    ''' <summary>
    ''' Shows or hides the progress controls together; DoEvents repaints them, since the install
    ''' runs on the UI thread.
    ''' </summary>
    Private Sub ShowPGElements(mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Maximum is set before Value because a Value above the old Maximum would throw, e.g. the
    ''' final 100 of 100 while the maximum is still 15.
    ''' </summary>
    Private Sub ShowBar(info As String, stepnum As Integer, Optional totalsteps As Integer = 15)
        ShowPGElements(True)
        lbprog.Text = info
        pb1.Maximum = totalsteps
        pb1.Value = stepnum
    End Sub

    ''' <summary>
    ''' Builds the connection string used by every server call on this page.
    ''' </summary>
    Private Function BuildConnectionString() As String
        Dim connectionstring As String = ""

        If optstandard.Checked Then
            'Standardwerte
            connectionstring = G_CONNS_LOCALDB
        Else
            'Benutzerdefiniert 

            Dim dbname As String = codbname.Text

            ' Any user-defined name holding "localdb" in any case, e.g. "(LocalDB)\MSSQLLocalDB",
            ' falls back to the shared LocalDB string.
            If Not dbname.ToLower.IndexOf("localdb") < 0 Then
                'Standardwerte
                connectionstring = G_CONNS_LOCALDB

            Else
                Dim sqlse As Boolean = optinteg.Checked
                Dim sqluser As String = teuser.Text
                Dim sqlpw As String = tepw.Text

                ' With SQL authentication, user u and password p on SRV\SQLEXPRESS this gives
                ' "data source=SRV\SQLEXPRESS;Integrated Security=FALSE;user id=u;pwd=p;packet
                ' size=4096;language=Deutsch;".
                connectionstring = "data source=" & dbname & ";Integrated Security="

                If sqlse Then
                    connectionstring &= "TRUE;"
                Else
                    connectionstring &= "FALSE;user id=" & sqluser & ";pwd=" & sqlpw & ";"
                End If
                connectionstring &= "packet size=4096;language=Deutsch;"

            End If

        End If

        Return connectionstring

    End Function


    ''' <summary>
    ''' Returns True once the files and databases exist, even if the init script failed; an
    ''' exception shows its text and falls through to the function's default False.
    ''' </summary>
    Public Function doInstall() As Boolean

        Try
            Dim connectionstring As String = BuildConnectionString()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Log("Installation Parameter")
            Log("Kontor.Net Installationspfad:" & vbTab & m_progpath)

            Log("Starte CopyFiles")
            ' File and config.xml preparation must come first, because the init script later reads
            ' from the Standardfirma_R4 config folder that CopyFiles creates.
            If Not CopyFiles() Then
                Log("CoyFiles mit Fehler beendet")
                Return False
            End If
            Log("CopyFiles ohne Fehler beendet")

            'Datenbank erstellen
            Log("Starte CreateDataBase")
            If Not CreateDataBase() Then
                Log("CreateDataBase mit Fehler beendet")
                Return False
            End If
            Log("CreateDataBase ohne Fehler beendet")

            'SQL Scripts in Standardfirma_R4 starten
            Log("Starte Script Verarbeitung für Standardfirma_R4")
            ' The script runs against the Standardfirma_R4 database using the script in that
            ' firma's config folder; its failure is only logged and does not stop the install.
            If Not StartInitScript(connectionstring, stfirma, stfirma) Then
                Log("Scriptverarbeitung mit Fehler beendet!")
            Else
                Log("Scriptverarbeitung ohne Fehler beendet!")
            End If

            'Install Flag im config.xml setzen sodas kontor.net ausgeliefert wird
            WriteInstalled()

            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Function

    ''' <summary>
    ''' Backs up config.xml, copies the demo firma folder, points the first firma entry at the
    ''' chosen server and adds a Standardfirma_R4 entry if none exists.
    ''' </summary>
    Private Function CopyFiles() As Boolean

        Try
            Dim xDoc As New XmlDocument

            ShowBar("Standardfirma wird erstellt", 1)

            ' The old backup is deleted first because File.Copy without overwrite throws when the
            ' target already exists.
            If File.Exists(m_progpath & "\config\config.xml.bak") Then
                File.Delete(m_progpath & "\config\config.xml.bak")
                Log("Lösche:" & vbTab & m_progpath & "\config\config.xml.bak")
            End If
            If File.Exists(m_progpath & "\config\config.xml") Then
                File.Copy(m_progpath & "\config\config.xml", m_progpath & "\config\config.xml.bak")
                Log("Kopiere:" & vbTab & m_progpath & "\config\config.xml zu " & m_progpath & "\config\config.xml.bak")
            End If

            ShowBar("Standardfirma wird erstellt", 2)

            Dim datDest As String = Path.Combine(m_progpath & "\config", stfirma)
            ' An existing Standardfirma_R4 folder is left as it is, so a repeated install keeps
            ' its files.
            If Not Directory.Exists(datDest) Then
                'Konfigurationsdaten vorbereiten 

                Dim cmd As String = "xcopy " &
                                 """" & m_progpath & "\config\Demofirma_R4\*.*"" """ &
                                 m_progpath & "\config\Standardfirma_R4\*.*"" " &
                                 "/E/V/C/Y"

                Log("Kopiere Standardfirma:" & vbCrLf & cmd)
                ' Waits for xcopy to finish before going on; /E also copies empty subfolders and
                ' /C keeps copying after errors.
                Shell(cmd, AppWinStyle.Hide, True)
                Log("OK")
            Else
                Log("Standardfirma schon vorhanden")
            End If


            ShowBar("Standardfirma wird erstellt", 3)
            'config.xml für Standardfirma modifizieren 
            xDoc.Load(m_progpath & "\config\config.xml")

            Dim sConnectionString = BuildConnectionString()

            ' Only the first firma element under the root is changed; its dbname is set to the
            ' demo database.
            Dim fi As XmlElement = DirectCast(xDoc.DocumentElement.SelectSingleNode("firma"), XmlElement)
            fi.SetAttribute("dbserver", G_SQLSERVERNAME)
            fi.SetAttribute("dbname", demofirma)
            If G_SQLINTEGRATEDSECURITY Then
                sConnectionString = "Pooling=True;Integrated Security=TRUE;Persist Security Info=True;Packet Size=4096;language=Deutsch;"
            Else
                sConnectionString = "Pooling=True;Integrated Security=False;Persist Security Info=True;Packet Size=4096;" &
                                    "user id=" & G_SQLUSERNAME & ";pwd= " & G_SQLPWD & ";language=Deutsch;"
            End If
            fi.SetAttribute("connection", sConnectionString)
            ' With SQL authentication only the user name goes to the log; the password is masked.
            Log("Neu Konfiguration:" & vbTab & "connection: " & If(G_SQLINTEGRATEDSECURITY, sConnectionString, "Integrated Security=False;user id=" & G_SQLUSERNAME & ";pwd=***"))

            ' Saved before GetFirma and CopyFirma, which reload config.xml from disk; saving later
            ' would overwrite the entry they add.
            xDoc.Save(m_progpath & "\config\config.xml")

            ShowBar("Standardfirma wird erstellt", 4)
            'Standardfirma Konfig eintragen 
            If GetFirma(stfirma, m_progpath) Is Nothing Then
                ' Clones the demo entry with id, title and dbname changed to the standard firma.
                If Not CopyFirma(demofirma, stfirma, "Standard Firma R4", m_progpath) Then Return False
                Log("Kopiere Konfiguration Demofirma_R4 zu Standardfirma_R4")
            Else
                Log("Konfiguration Standardfirma_R4 besteht schon.")
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the firma element with the given id, or Nothing if there is none or config.xml
    ''' cannot be read; the caller treats both as absent.
    ''' </summary>
    Private Function GetFirma(ByVal FirmenID As String, ByVal ProgPath As String) As XmlNode
        Dim tdoc As New XmlDocument

        Try
            tdoc.Load(ProgPath & "\config\config.xml")

            Return tdoc.SelectSingleNode("/config/firma[@id=" & Chr(34) & FirmenID & Chr(34) & "]")

        Catch e As Exception
            MsgBox(e.ToString)
            Return Nothing

        End Try


    End Function

    ''' <summary>
    ''' Marks the root config element with installed="1" and fills the progress bar to 100 of 100.
    ''' </summary>
    Public Function WriteInstalled() As Boolean
        'Setzt in der config.xml das Installationsflag

        Try
            Dim xDoc As New XmlDocument
            xDoc.Load(m_progpath & "\config\config.xml")
            Dim xel As XmlElement = DirectCast(xDoc.DocumentElement.SelectSingleNode("/config"), XmlElement)
            xel.SetAttribute("installed", "1")
            xDoc.Save(m_progpath & "\config\config.xml")

            ShowBar("Installation erfolgreich abgeschlossen", 100, 100)
            Log("Installation erfolgreich abgeschlossen!")
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Appends a copy of the source firma element as the last child of the root and saves the file.
    ''' </summary>
    Public Function CopyFirma(ByVal FromFirmaID As String, ByVal ToFirmaID As String, ByVal ToFirmaName As String, ByVal ProgPath As String) As Boolean
        'Kopiert die Firma "FromFirmaID" in die Config unter den Namen "ToFirmaID"
        'ToFirmaName muss der Name der Firma sein
        Dim xDoc As New XmlDocument

        Try
            xDoc.Load(Path.Combine(ProgPath, "config\config.xml"))

            ' A missing source firma makes SelectSingleNode return Nothing and Clone throw; an
            ' entry without id, title or dbname attributes throws too, and both reach the Catch.
            Dim newfirma As XmlNode = xDoc.SelectSingleNode("/config/firma [@id=" & Chr(34) & FromFirmaID & Chr(34) & "]").Clone()

            'Eintragen 
            newfirma.Attributes("id").Value = ToFirmaID
            newfirma.Attributes("title").Value = ToFirmaName
            newfirma.Attributes("dbname").Value = ToFirmaID

            xDoc.DocumentElement.AppendChild(newfirma)
            xDoc.Save(Path.Combine(ProgPath, "config\config.xml"))

            Return True

        Catch ex As Exception
            MsgBox(FromFirmaID & ";" & ToFirmaID & ";" & ToFirmaName & ";" & ProgPath)
            MsgBox(ex.ToString)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Restores both company databases from the demo backup into the folder of the master database,
    ''' then shrinks them; Standardfirma_R4 is restored and its tables emptied only if it does not
    ''' exist yet.
    ''' </summary>
    Public Function CreateDataBase() As Boolean
        'Create both Database and init Standardfirma 
        Dim conn As SqlConnection = Nothing
        Try
            Dim cmd As SqlCommand
            Dim dSet As DataSet = Nothing
            Dim targetdir As String = ""
            Dim sql As String = ""

            Dim StandardfirmaExist As Boolean = False
            Dim i As Integer = 0
            Dim connstring As String = BuildConnectionString()

            'Database 
            ShowBar("Erstelle Datenbank Demofirma", 5)

            Log("Ermittle Datenbankpfad")

            conn = New SqlClient.SqlConnection(connstring)
            ' sp_helpdb for one database returns a second result set listing its files; its first
            ' row's third column is read below as a full file path.
            cmd = New SqlClient.SqlCommand("exec sp_helpdb Master", conn)
            cmd.Connection.Open()
            cmd.Connection.ChangeDatabase("Master")
            cmd.CommandTimeout = 600
            Dim da As New SqlDataAdapter(cmd)
            dSet = New DataSet
            da.Fill(dSet)

            'Zielverzeichnis ermitteln (Verzeichnis der master-Datenbank)
            Dim s() As String = CStr(dSet.Tables(1).Rows(0).Item(2)).Split("\"c)
            da.Dispose()
            dSet.Dispose()
            For i = 0 To UBound(s) - 1
                targetdir = targetdir & s(i) & "\"
            Next
            conn.Close()
            Log("Datenbankpfad: " & vbTab & targetdir)

            Log("Ermittle Pfad zum Demo Backup")
            ShowBar("Erstelle Datenbank Demofirma", 6)

            Dim BackupDemoDB As String = m_progpath & "\DemoDB\Demofirma.bak"
            Log("Pfad zum Demo Backup:" & vbTab & BackupDemoDB)
            Log("Erstelle Demo Datenbank")
            ShowBar("Erstelle Datenbank Demofirma", 7)

            ' REPLACE overwrites an existing Demofirma_R4; single quotes in the paths are doubled
            ' so they stay valid inside the SQL string literals.
            sql = "RESTORE DATABASE Demofirma_R4 " &
                         "FROM DISK='" & BackupDemoDB.Replace("'", "''") & "' " &
                         "WITH MOVE 'Demofirma_DATA' to '" & targetdir.Replace("'", "''") & "Demofirma_R4_data.mdf', " &
                         "MOVE 'Demofirma_LOG' to '" & targetdir.Replace("'", "''") & "Demofirma_R4_log.ldf', REPLACE"

            ExecuteSql(connstring, "master", sql, True)

            ' The logical file names inside the backup are Demofirma_DATA and Demofirma_LOG;
            ' renaming them keeps the two restored databases apart.
            sql = "ALTER DATABASE Demofirma_R4 MODIFY FILE (NAME ='Demofirma_DATA',NEWNAME ='Demofirma_R4_DATA')"
            ExecuteSql(connstring, "master", sql, True)

            sql = "ALTER DATABASE Demofirma_R4 MODIFY FILE (NAME ='Demofirma_LOG',NEWNAME ='Demofirma_R4_LOG')"
            ExecuteSql(connstring, "master", sql, True)

            Log("Standardfirma vorhanden ?")
            ShowBar("Erstelle Datenbank Demofirma", 8)

            sql = "exec sp_helpdb 'Standardfirma_R4'"
            ' ExecuteSql returns 1 when the call fails, e.g. when the database is unknown; any
            ' other return is taken as meaning the database exists. No message box is shown for
            ' this expected failure.
            If ExecuteSql(connstring, "master", sql, False) <> 1 Then
                StandardfirmaExist = True
                Log("Standardfirma vorhanden")
            Else
                StandardfirmaExist = False
                Log("Standardfirma nicht vorhanden.")
            End If

            If Not StandardfirmaExist Then
                Log("Estelle Standardfirma")
                ShowBar("Erstelle Datenbank Standardfirma", 9)

                ' Unlike the demo restore this one has no REPLACE, so an existing Standardfirma_R4
                ' would never be overwritten.
                sql = "RESTORE DATABASE Standardfirma_R4 " &
                       "FROM DISK='" & BackupDemoDB.Replace("'", "''") & "' " &
                       "WITH MOVE 'Demofirma_DATA' to '" & targetdir.Replace("'", "''") & "Standardfirma_R4_data.mdf', " &
                       "MOVE 'Demofirma_LOG' to '" & targetdir.Replace("'", "''") & "Standardfirma_R4_log.ldf'"

                ' The renames and the table reset run only when the restore did not report
                ' failure.
                If ExecuteSql(connstring, "master", sql, True) <> 1 Then
                    ShowBar("Erstelle Datenbank Standardfirma", 10)
                    sql = "ALTER DATABASE Standardfirma_R4 MODIFY FILE (NAME ='Demofirma_DATA',NEWNAME ='Standardfirma_R4_DATA')"
                    ExecuteSql(connstring, "master", sql, True)

                    ShowBar("Erstelle Datenbank Standardfirma", 11)
                    sql = "ALTER DATABASE Standardfirma_R4 MODIFY FILE (NAME ='Demofirma_LOG',NEWNAME ='Standardfirma_R4_LOG')"
                    ExecuteSql(connstring, "master", sql, True)

                    ShowBar("Konfiguriere Datenbank Standardfirma", 12)
                    Application.DoEvents()
                    'Statictabellen in Standardfirma übertragen ! ! 
                    InitTable(connstring, stfirma)
                    Console.WriteLine(" ")

                End If
            End If

            Log("Konfiguriere Datenbank")
            ShowBar("Konfiguriere Datenbank", 13)
            ' Both shrinks run on every install, including when Standardfirma_R4 already existed.
            sql = "DBCC SHRINKDATABASE(Demofirma_R4)"
            ExecuteSql(connstring, "master", sql, True)
            sql = "DBCC SHRINKDATABASE(Standardfirma_R4)"
            ExecuteSql(connstring, "master", sql, True)

            'Beenden 
            cmd.Dispose()
            Return True

        Catch ex As Exception
            MsgBox("Fehler aufgetreten: " & ex.Message, vbCritical, "Fehler")
        Finally

            ' Hides the progress controls on success and on failure; an exception here shows a
            ' message and the function returns False.
            ShowPGElements(False)
            If conn IsNot Nothing Then conn.Dispose()

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reads the table list from _KONTOR_TABELLEN in DBName and truncates every table whose Init
    ''' flag is true.
    ''' </summary>
    Public Function InitTable(ByVal conns As String, ByVal DBName As String) As Boolean
        'Holt aus Datenbank DBName alle Standardtabellen und initialisiert sie !   

        Dim connstate As ConnectionState
        Dim conn As New SqlConnection(conns)
        Dim cmd As New SqlCommand
        Dim sql As String
        Dim DaSet As New DataSet

        Try
            Log("Initalisiere Datenbank:" & vbTab & DBName)

            cmd.Connection = conn
            connstate = cmd.Connection.State

            ' A new connection is always Closed here; the state is recorded so that Finally closes
            ' only what this method opened.
            If connstate = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If

            cmd.Connection.ChangeDatabase(DBName)
            cmd.CommandTimeout = 600
            Log("Change Database:" & vbTab & DBName)

            sql = "SELECT Objektname,Init from _KONTOR_TABELLEN"
            cmd.CommandText = sql
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(DaSet)

            For Each dr As DataRow In DaSet.Tables(0).Rows
                If CBool(dr(1)) = True Then
                    'Kontortabelle und zu Initalisieren 

                    Try
                        ' A failing truncate is logged and the loop goes on with the next table.
                        cmd.CommandText = "TRUNCATE TABLE " & CStr(dr(0))

                        Log("Führe Datenbankbefehl aus:" & vbTab & cmd.CommandText)
                        cmd.ExecuteNonQuery()
                        Log("OK")
                    Catch ex As Exception
                        Log(ex.ToString)

                    End Try

                End If

            Next
            da.Dispose()
            DaSet.Dispose()
            Log("Datenbank Initialisierung beendet")

            Return True

        Catch ex As Exception
            Log(ex.ToString)
            Return False

        Finally
            ' If an exception comes before connstate is set, it still holds the default Closed, so
            ' the connection is closed anyway.
            If connstate = ConnectionState.Closed Then
                cmd.Connection.Close()
            End If

        End Try

    End Function


    ''' <summary>
    ''' Runs config\&lt;Firma&gt;\scripts\DBInit.sql as one command in DBName; returns False if the
    ''' file cannot be read or the script fails.
    ''' </summary>
    Public Function StartInitScript(ByVal conns As String, ByVal DBName As String, ByVal Firma As String) As Boolean
        'Führt das DBInit Script der Firma in der Datenbank DBName aus

        Dim connstate As ConnectionState
        Dim sql As String = ""

        Dim conn As New SqlConnection(conns)
        Dim cmd As New SqlCommand

        Try
            Log("Führe DBinit Script aus:" & vbTab & DBName & vbTab & Firma)
            Try
                'Alte Datei wird nicht mehr benötigt
                'in der 3.0.0 ist nur noch das sql Script im Verzeichnis "Scripts" für die Standardfirma drin
                sql = File.ReadAllText(m_progpath & "\config\" & Firma & "\scripts\DBInit.sql")
            Catch
                Log("Datei DBinit.sql nicht gefunden!" & vbTab & DBName & vbTab & Firma)
                Return False
            End Try
            ' An empty script counts as success and no connection is opened.
            If sql.Length = 0 Then
                Log("DBinit Script ist leer!")
                Return True
            End If

            cmd.Connection = conn
            connstate = cmd.Connection.State
            If connstate = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If
            cmd.Connection.ChangeDatabase(DBName)
            cmd.CommandTimeout = 600

            Log("Change Database:" & vbTab & DBName)

            ' The whole file is sent as a single batch, so it must not contain GO separators,
            ' which only client tools understand.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            Log("DBinit Script beendet")

            Return True

        Catch ex As Exception
            Log("Fehler DBinit Script: " & ex.ToString)

            Return False

        Finally
            ' On the early Return for an unreadable file no connection was attached to the
            ' command, which is why Nothing is checked here.
            If connstate = ConnectionState.Closed AndAlso cmd.Connection IsNot Nothing Then
                cmd.Connection.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Returns the rows affected as reported by ExecuteNonQuery, or 1 on failure; WriteError only
    ''' decides whether a message box is shown, the error is always logged.
    ''' </summary>
    Private Function ExecuteSql(ByVal sqlconns As String, ByVal DatabaseName As String, ByVal Sql As String, Optional ByVal WriteError As Boolean = True) As Integer

        Dim conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(sqlconns)
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Sql, conn)

        ' Open and ChangeDatabase are outside the Try, so a connection failure is thrown to the
        ' caller instead of returning 1.
        cmd.Connection.Open()
        cmd.Connection.ChangeDatabase(DatabaseName)
        Log("Change Database: " & vbTab & DatabaseName)

        Try
            cmd.CommandTimeout = 600
            Log("Führe Datenbankbefehl aus: " & vbCrLf & Sql)
            ExecuteSql = cmd.ExecuteNonQuery()
            Log("OK")

        Catch ex As Exception
            If WriteError Then MsgBox("Fehler aufgetreten: " & ex.ToString, vbCritical, "Fehler")
            Log(ex.ToString)
            Return 1

        Finally
            ' Every call uses its own connection and closes it here, so one statement's failure
            ' does not affect the next.
            cmd.Connection.Close()
        End Try


    End Function

    ''' <summary>
    ''' Shown in DB-only mode or after the user cancels the server question; it switches straight to
    ''' the server install pages.
    ''' </summary>
    Private Sub btinstall_Click(sender As Object, e As EventArgs) Handles btinstall.Click
        G_WIZARD.SetupEndpagelist("sqlinstall")
        G_WIZARD.InitNextPage()
    End Sub

    ''' <summary>
    ''' Wired to both choice buttons; the server and login panel is only visible for the
    ''' user-defined choice.
    ''' </summary>
    Private Sub optstandard_CheckedChanged(sender As Object, e As EventArgs) Handles optstandard.CheckedChanged, optuserdef.CheckedChanged
        panopt.Visible = optuserdef.Checked
    End Sub
End Class
