' Checks a chosen SQL Server instance and then installs the company databases and their
' configuration. DoNextPage validates the server with CheckSqlServer, copies the settings into the
' shared G_ globals, and runs doInstall, which calls CopyFiles, CreateDataBase, StartInitScript
' and WriteInstalled in that order. Those steps read the server settings back through
' BuildConnectionString(False) and the install folder through m_progpath, which PreparePage sets,
' so PreparePage must run first. Several methods load and save config.xml in turn, so each one
' sees what the one before it saved. If the check fails, the user chooses the server install page
' list, the standard page list, or staying on the page.
Imports System.IO
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Xml

''' <summary>
''' Wizard page implementing IWizardpage; it tells the host wizard when to enable its buttons
''' through the two events.
''' </summary>
Public Class wizpage_database
    Implements IWizardpage
    ''' <summary>
    ''' Install target folder, copied from G_TARGETDIR in PreparePage; every config, DemoDB and
    ''' script path is built from it.
    ''' </summary>
    Private m_progpath As String

    ''' <summary>
    ''' Company ID that CopyFiles writes into the first firma element of config.xml; the same name
    ''' appears hard-coded as a folder name and as the restored database name.
    ''' </summary>
    Private Const demofirma = "Demofirma_R4"
    ''' <summary>
    ''' Company ID used as the config folder name, as the firma id in config.xml and as the database
    ''' name passed to StartInitScript.
    ''' </summary>
    Private Const stfirma = "Standardfirma_R4"
    Private Const ScriptName = "DBInit.sql"
    Private Const BatchName = "DBInit.bat"
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        ' An empty string means the server passed the check; any other text is a question for the
        ' user.
        Dim ret As String = CheckSqlServer()
        If ret = "" Then
            ' The settings are stored in the globals before doInstall, because every install step
            ' builds its connection from the globals, not from the controls.
            G_SQLINTEGRATEDSECURITY = optinteg.Checked
            G_SQLPWD = tepw.Text
            G_SQLUSERNAME = teuser.Text
            G_SQLSERVERNAME = codbname.Text
            ' Both buttons are disabled while the install runs, so the user cannot leave the page
            ' partway through.
            RaiseEvent EnableNextButton("", False)
            RaiseEvent EnablePrevButton("", False)

            If doInstall() Then
                G_WIZARD.SetupEndpagelist("standard")
                G_WIZARD.InitNextPage()
            Else
                ' After a failed install the progress bar, label and cancel button are hidden and
                ' navigation is enabled again, so the user can change the settings and retry.
                ShowPGElements(False)
                RaiseEvent EnableNextButton("", True)
                RaiseEvent EnablePrevButton("", True)
            End If

        Else
            ' Yes switches to the server install page list, No continues with the standard list
            ' anyway, and Cancel stays on the page and shows the install button as a later way
            ' out.
            Dim result = MsgBox(ret, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Achtung")
            If result = MsgBoxResult.Yes Then
                G_WIZARD.SetupEndpagelist("sqlinstall")
                G_WIZARD.InitNextPage()
            ElseIf result = MsgBoxResult.No Then
                G_WIZARD.SetupEndpagelist("standard")
                G_WIZARD.InitNextPage()
            Else
                btinstall.Visible = True
            End If
        End If

    End Function
    Public Event EnableNextButton(ByVal msg As String, ByVal bEnable As Boolean) Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton(ByVal msg As String, ByVal bEnable As Boolean) Implements IWizardpage.EnablePrevButton
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        m_progpath = G_TARGETDIR
        ' The instance list is rebuilt on each visit, so entries are not duplicated when the page
        ' is shown again.
        codbname.Items.Clear()
        'Instanzen auf dem aktuellen Rechner anbieten

        Dim compname As String = My.Computer.Name()

        ' Offers three named instances and the default instance on the local machine; the first
        ' one is preselected.
        codbname.Items.Add(compname & "\KONTOR_NET_R4")
        codbname.Items.Add(compname & "\SQLEXPRESS")
        codbname.Items.Add(compname & "\KONTOR_NET")
        codbname.Items.Add(compname)
        codbname.Text = compname & "\KONTOR_NET_R4"

        ' Restores the login choice and credentials from the globals, so values entered on an
        ' earlier visit reappear.
        If G_SQLINTEGRATEDSECURITY Then
            optinteg.Checked = True
        Else
            optinteg.Checked = False
        End If
        teuser.Text = G_SQLUSERNAME
        tepw.Text = G_SQLPWD

        ' In database-only mode the server install button is shown straight away, without waiting
        ' for a failed check.
        If G_INSTALLMODE_DBONLY Then
            btinstall.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Handles both login radio buttons; the user name and password panel is enabled only for SQL
    ''' login.
    ''' </summary>
    Private Sub optinteg_CheckedChanged(sender As Object, e As EventArgs) Handles optinteg.CheckedChanged, optsql.CheckedChanged
        If optinteg.Checked Then
            pansql.Enabled = False
        Else
            pansql.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns "" when the instance in the form can be reached and is new enough, otherwise the
    ''' German question that DoNextPage shows. The connection uses the values in the form (fromui
    ''' True), because the globals are set only after this check succeeds.
    ''' </summary>
    Private Function CheckSqlServer() As String

        Dim connStr As String
        Dim ret As String = ""
        Dim dbConnection As SqlConnection = Nothing
        Try
            connStr = BuildConnectionString(True)
            dbConnection = New SqlConnection(connStr)

            G_WIZARD.Cursor = Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor appear before the connection attempt, which can block the UI
            ' thread for some time.
            Application.DoEvents()

            ' Reads the first four characters of the product version as a number, for example
            ' "10.50.1600.1" gives 10.5 and "10.0.1600.22" gives 10.0.
            Dim stmt As String = "SELECT CAST(SUBSTRING(CAST(SERVERPROPERTY('productversion') AS NVARCHAR),1,4) AS FLOAT)"
            Dim cmd As New SqlCommand(stmt, dbConnection)
            cmd.Connection.Open()

            cmd.CommandTimeout = 100
            cmd.CommandText = stmt
            Dim vers = cmd.ExecuteScalar()


            ' The message depends on whether the standard or the user-defined option is selected.
            If vers Is Nothing AndAlso optstandard.Checked Then
                ret = "Möchten Sie die Installation des Datenbank-Servers jetzt starten?"
                Return ret
            ElseIf vers Is Nothing AndAlso optuserdef.Checked Then
                ret = "Die ausgewählte SQL Server Instanz konnte nicht gefunden werden." & vbNewLine & "Bitte klicken Sie auf 'Abbrechen' falls Sie die Einstellungen noch einmal bearbeiten möchten." & vbNewLine & vbNewLine & "Möchten Sie jetzt eine neue SQL Server Instanz installieren?"
                Return ret
            ElseIf vers IsNot Nothing AndAlso CSng(vers) < 10.5 Then
                ret = "Es ist mindestens ein SQL Server 2008 R2 erforderlich. Die ausgewählte SQL Server Instanz ist nicht für Kontor R4 geeignet." & vbNewLine & vbNewLine & "Möchten Sie jetzt eine neue SQL Server Instanz installieren?"
                Return ret
            Else
                ' The Finally block still runs on this early return, so the cursors are reset and
                ' the connection is disposed.
                Return ""
            End If

        Catch ex As Exception
            ' A failed connection, such as a wrong instance name or bad credentials, ends up here;
            ' the exception text is appended so the user sees the cause.
            ret = "Es konnte kein Datenbank-Server gefunden werden, bzw. bei der Erkennung ist ein Fehler aufgetreten."
            ret = ret & vbNewLine & vbNewLine & "(" & ex.Message & ")"
            ret = ret & vbNewLine & vbNewLine & "Möchten Sie jetzt eine neue Datenbank (SQL Server Instanz) installieren?"
        Finally
            G_WIZARD.Cursor = Cursors.Default
            Me.Cursor = Cursors.Default
            If dbConnection IsNot Nothing Then dbConnection.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Shows or hides the progress controls together; DoEvents repaints them at once, because the
    ''' install runs on the UI thread.
    ''' </summary>
    Private Sub ShowPGElements(ByVal mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Each install step calls this with its step number, by default out of 15, so the bar moves
    ''' from 1 to 13 across CopyFiles and CreateDataBase.
    ''' </summary>
    Private Sub ShowBar(ByVal info As String, ByVal stepnum As Integer, Optional ByVal totalsteps As Integer = 15)
        ShowPGElements(True)
        lbprog.Text = info

        ' The maximum is set before the value, so a call like ShowBar(..., 100, 100) does not set
        ' a value above the old maximum of 15.
        pb1.Maximum = totalsteps
        pb1.Value = stepnum
    End Sub
    ''' <summary>
    ''' Builds a connection string without a database name from the form (fromui True) or from the
    ''' globals (fromui False). For example, integrated security on server PC\INST gives "data
    ''' source=PC\INST;Integrated Security=TRUE;packet size=4096;language=Deutsch;".
    ''' </summary>
    Private Function BuildConnectionString(ByVal fromui As Boolean) As String
        Dim servername As String = IIf(fromui, codbname.Text, G_SQLSERVERNAME).ToString()
        Dim insec As Boolean = IIf(fromui, optinteg.Checked, G_SQLINTEGRATEDSECURITY)
        Dim dbuser As String = IIf(fromui, teuser.Text, G_SQLUSERNAME).ToString()
        Dim dbkennwort As String = IIf(fromui, tepw.Text, G_SQLPWD).ToString()
        Dim ret As String
        ret = "data source=" & servername & ";Integrated Security="
        If insec Then
            ret = ret & "TRUE;"
        Else
            ' User id and password are added only for SQL login; with integrated security they are
            ' left out completely.
            ret = ret & "FALSE;user id=" & dbuser & ";pwd=" & dbkennwort & ";"
        End If
        ret = ret & "packet size=4096;language=Deutsch;"

        Return ret
    End Function
    ''' <summary>
    ''' Runs the install steps in order and stops with False at the first of CopyFiles or
    ''' CreateDataBase that fails. A failed init script is only logged, and the result is still
    ''' True. If an exception occurs, the message box appears and the function ends with no Return,
    ''' so it gives the Boolean default False.
    ''' </summary>
    Public Function doInstall() As Boolean

        Try

            Dim DBConnection As String = BuildConnectionString(False)
            Cursor.Current = Cursors.WaitCursor
            Log("Installation Parameter")
            Log("Kontor.Net Installationspfad:" & vbTab & m_progpath)
            Log("Server Name:" & vbTab & G_SQLSERVERNAME)
            Log("Integrierte Sicherheit:" & vbTab & CStr(IIf(G_SQLINTEGRATEDSECURITY, "Ja", "Nein")))
            Log("Benutzer:" & vbTab & G_SQLUSERNAME)
            ' Only asterisks are logged, and only for a password that is not empty.
            Log("Kennwort:" & vbTab & CStr(IIf(G_SQLPWD.Length = 0, "", "****")))
            Log("Starte CopyFiles")

            If Not CopyFiles() Then
                Log("CoyFiles mit Fehler beendet")
                Return False
            Else
                Log("CopyFiles ohne Fehler beendet")
            End If

            Log("Starte CreateDataBase")
            If Not CreateDataBase() Then
                Log("CreateDataBase mit Fehler beendet")
                Return False
            Else
                Log("CreateDataBase ohne Fehler beendet")
            End If
            Log("Starte Script Verarbeitung für Standardfirma_R4")
            ' Runs the Standardfirma_R4 init script against the database with the same name, using
            ' the connection built from the globals.
            If Not StartInitScript(DBConnection, stfirma, stfirma) Then
                Log("Scriptverarbeitung mit Fehler beendet!")
            Else
                Log("Scriptverarbeitung ohne Fehler beendet!")
            End If
            WriteInstalled()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function
    ''' <summary>
    ''' Prepares the files and config.xml for the standard company: it backs up config.xml, copies
    ''' the demo company folder, writes server and connection data into config.xml, and adds a
    ''' Standardfirma_R4 entry when none exists. Any exception shows a message and returns False.
    ''' </summary>
    Private Function CopyFiles() As Boolean


        Try

            Dim mDoc As New XmlDocument()
            ShowBar("Standardfirma wird erstellt", 1, 15)
            '**************************************************************
            ' wenn es schon mal eine alte config.xml gab wird sie ins 
            ' backup nach config.xml.bak kopiert.
            '
            If IO.File.Exists(m_progpath & "\config\config.xml.bak") Then
                ' An older backup is deleted first, because File.Copy without overwrite would
                ' throw if config.xml.bak already existed.
                File.Delete(m_progpath & "\config\config.xml.bak")
                Log("Lösche:" & vbTab & m_progpath & "\config\config.xml.bak")
            End If
            If IO.File.Exists(m_progpath & "\config\config.xml") Then
                File.Copy(m_progpath & "\config\config.xml", m_progpath & "\config\config.xml.bak")
                Log("Kopiere:" & vbTab & m_progpath & "\config\config.xml" & " zu " & m_progpath & "\config\config.xml.bak")
            End If

            '**********************************************
            ' die Standardfirma wird erzeugt wenn noch nicht vorhanden
            ' sonst wird sie nicht neu erzeugt
            ShowBar("Standardfirma wird erstellt", 2, 15)
            Dim cmd As String
            ' The folder is copied only if Standardfirma_R4 does not exist yet, so files of an
            ' existing standard company are kept.
            If IO.Directory.Exists(IO.Path.Combine(m_progpath & "\config", stfirma)) = False Then
                cmd = "xcopy """ & m_progpath & "\config\Demofirma_R4\*.*"" """ & m_progpath & "\config\Standardfirma_R4\*.*"" /E/V/C/Y"
                Log("Kopiere Standardfirma:" & vbNewLine & cmd)
                ' Shell waits for xcopy to finish (wait True), so the files exist before the next
                ' step. /E copies subfolders, including empty ones, and /Y overwrites without
                ' asking.
                Shell(cmd, AppWinStyle.Hide, True)
                Log("OK")
                Debug.Print("Copy Demofirma_R4 -> Standardfirma_R4")
            Else
                Log("Standardfirma schon vorhanden")
            End If

            ' falls also es eine config.xml gab, wird daraus die Datei
            ' aktualisiert
            ShowBar("Standardfirma wird erstellt", 3, 15)

            'Load files into in memory xml documents
            mDoc.Load(m_progpath & "\config\config.xml")

            Dim DBConnection As String = BuildConnectionString(False)
            Dim mElem As XmlElement
            '**********************************************
            ' nur demofirma wird geändert
            mElem = mDoc.DocumentElement.SelectSingleNode("firma")
            mElem.SetAttribute("dbserver", G_SQLSERVERNAME)
            mElem.SetAttribute("dbname", demofirma)

            ' connection string müssen wir auch erstellen
            If G_SQLINTEGRATEDSECURITY Then
                ' This connection string has no data source; the server name goes into the
                ' separate dbserver attribute set above.
                DBConnection = "Pooling=True;" & _
                "Integrated Security=TRUE;" & _
                "Persist Security Info=True;" & _
                "Packet Size=4096;language=Deutsch;"
            Else
                DBConnection = "Pooling=True;" & _
                "Integrated Security=False;" & _
                "Persist Security Info=True;" & _
                "Packet Size=4096;" & _
                "user id=" & G_SQLUSERNAME & ";" & _
                "pwd= " & G_SQLPWD & ";language=Deutsch;"
            End If

            mElem.SetAttribute("connection", DBConnection)
            ' The password is masked by replacing the exact "pwd= <password>;" text that was built
            ' above, including the space after the equals sign.
            Log("Neu Konfiguration:" & vbTab & "connection: " & DBConnection.Replace("pwd= " & G_SQLPWD & ";", "pwd= ****;"))

            ' config.xml is saved before GetFirma and CopyFirma reload it from disk, so they see
            ' the attributes just written.
            mDoc.Save(m_progpath & "\config\config.xml")

            ' Standardfirma reingesetzt, jetzt kopieren
            ShowBar("Standardfirma wird erstellt", 4, 15)

            ' CopyFirma runs only when no firma entry with id Standardfirma_R4 exists, so repeated
            ' installs do not add duplicate entries.
            If GetFirma(stfirma, m_progpath) Is Nothing Then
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
    ''' Loads config.xml again and returns the firma element whose id attribute equals FirmenID, or
    ''' Nothing if there is none. A load error shows the exception and also returns Nothing, which
    ''' the caller treats as "not present".
    ''' </summary>
    Private Function GetFirma(ByVal FirmenID As String, ByVal ProgPath As String) As XmlNode

        '*************************************************
        ' Liefert einen Knoten für die angegebene Firmen_ID zurück.
        '*************************************************
        Dim mDoc As XmlDocument = New XmlDocument()
        Try
            mDoc.Load(ProgPath & "\config\config.xml")
            Return mDoc.SelectSingleNode("/config/firma[@id=" & Chr(34) & FirmenID & Chr(34) & "]")
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Marks the install as finished by setting installed="1" on the root config element and saving
    ''' config.xml; the progress bar is then shown full at 100 of 100.
    ''' </summary>
    Public Function WriteInstalled() As Boolean
        Try
            Dim mDoc As XmlDocument = New XmlDocument()
            mDoc.Load(m_progpath & "\config\config.xml")
            Dim mElem = CType(mDoc.DocumentElement.SelectSingleNode("/config"), XmlElement)
            mElem.SetAttribute("installed", "1")
            mDoc.Save(m_progpath & "\config\config.xml")
            ShowBar("Installation erfolgreich abgeschlossen", 100, 100)
            Log("Installation erfolgreich abgeschlossen!")
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Appends a copy of the FromFirmaID entry with a new id and title. dbname is set to the new ID
    ''' as well, so the copied entry points to a database with the same name as the company. A
    ''' missing source entry or a missing id, title or dbname attribute raises an exception, which
    ''' shows the parameters and returns False.
    ''' </summary>
    Public Function CopyFirma(ByVal FromFirmaID As String, ByVal ToFirmaID As String, ByVal ToFirmaName As String, ByVal ProgPath As String) As Boolean
        Dim mDoc As XmlDocument = New XmlDocument()
        Try
            mDoc.Load(IO.Path.Combine(ProgPath, "config\config.xml"))
            ' Clone copies the whole element, including child nodes, so the new entry keeps every
            ' setting of the source entry except the three attributes changed below.
            Dim nd As XmlNode = mDoc.SelectSingleNode("/config/firma" & " [@id=" & Chr(34) & FromFirmaID & Chr(34) & "]").Clone()
            nd.Attributes("id").Value = ToFirmaID
            nd.Attributes("title").Value = ToFirmaName
            nd.Attributes("dbname").Value = ToFirmaID
            mDoc.DocumentElement.AppendChild(nd)
            mDoc.Save(IO.Path.Combine(ProgPath, "config\config.xml"))
            Return True
        Catch ex As Exception
            MsgBox(FromFirmaID & ";" & ToFirmaID & ";" & ToFirmaName & ";" & ProgPath)
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Restores the demo backup as Demofirma_R4 and, if it does not exist yet, as Standardfirma_R4.
    ''' Both are placed in the folder that holds master's data file, and the standard database is
    ''' then emptied by InitTable. Any exception, including a failed connection in ExecuteSql, shows
    ''' a message and returns False.
    ''' </summary>
    Public Function CreateDataBase() As Boolean
        Dim dbConnection1 As SqlConnection = Nothing
        Try


            Dim DBConnection As String = BuildConnectionString(False)
            dbConnection1 = New SqlConnection(DBConnection)
            ' With a database name, sp_helpdb returns two result sets: general data first, then
            ' one row per file, with the physical file name in the third column.
            Dim dbcommand1 As New SqlCommand("exec sp_helpdb Master", dbConnection1)

            Dim ds As DataSet = Nothing
            Dim dbpath As String = ""
            Dim bakpath As String
            Dim sql As String = ""
            Dim stexist As Boolean = False

            ShowBar("Erstelle Datenbank Demofirma", 5, 15)


            '********************************************************************************************
            ' Nehemen den Pfad von der Masterdatenbank. Das ist doch der Datenbankpfad
            '********************************************************************************************

            Log("Ermittle Datenbankpfad")

            dbcommand1.Connection.Open()
            dbcommand1.Connection.ChangeDatabase("Master")
            dbcommand1.CommandTimeout = 600
            Dim da As New SqlDataAdapter(dbcommand1)
            ds = New DataSet
            da.Fill(ds)
            Dim dbpath_ar() As String
            ' name -> Tabelle 1.Zeile .. feld 2 (Dbpath)
            dbpath_ar = CType(ds.Tables(1).Rows.Item(0).Item(2), String).Split("\")

            da.Dispose()
            ds.Dispose()

            ' der letzte ist immer "master"
            For i = 0 To UBound(dbpath_ar) - 1
                dbpath = dbpath & dbpath_ar(i) & "\"
            Next

            dbcommand1.Connection.Close()

            Log("Datenbankpfad: " & vbTab & dbpath)

            Log("Ermittle Pfad zum Demo Backup")
            ShowBar("Erstelle Datenbank Demofirma", 6, 15)

            bakpath = m_progpath & "\DemoDB\Demofirma.bak"
            Log("Pfad zum Demo Backup:" & vbTab & bakpath)
            '**********************************************************************
            ' Demo-Datenbank anlegen
            '
            Log("Erstelle Demo Datenbank")
            ShowBar("Erstelle Datenbank Demofirma", 7, 15)
            ' REPLACE overwrites an existing Demofirma_R4, so a reinstall always brings back a
            ' fresh demo database. The logical files of the backup are moved to new physical names
            ' in the master folder, and single quotes in the paths are doubled so the SQL literals
            ' stay valid.
            sql = "RESTORE DATABASE Demofirma_R4 FROM DISK='" _
                     + bakpath.Replace("'", "''") _
                     + "' WITH MOVE 'Demofirma_DATA' to '" & dbpath.Replace("'", "''") & "Demofirma_R4_data.mdf'," _
                     + " MOVE 'Demofirma_LOG' to '" & dbpath.Replace("'", "''") & "Demofirma_R4_log.ldf'," _
                     + " REPLACE"
            ExecuteSql(DBConnection, "master", sql)

            ' After the restore the logical file names are still the backup's names; they are
            ' renamed to match the database name.
            sql = "ALTER DATABASE Demofirma_R4 MODIFY FILE (NAME ='Demofirma_DATA',NEWNAME ='Demofirma_R4_DATA')"
            ExecuteSql(DBConnection, "master", sql)
            sql = "ALTER DATABASE Demofirma_R4 MODIFY FILE (NAME ='Demofirma_LOG',NEWNAME ='Demofirma_R4_LOG')"
            ExecuteSql(DBConnection, "master", sql)

            '**************************************************
            ' falls die Standardfirma nicht vorhanden ist, 
            ' wird sie angelegt
            Log("Standardfirma vorhanden ?")
            ShowBar("Erstelle Datenbank Demofirma", 8, 15)
            sql = "exec sp_helpdb '" & stfirma & "'"
            ' ExecuteSql returns 1 when the statement throws, which is what happens here if the
            ' database is missing; WriteError False suppresses the error dialog for this expected
            ' case.
            If ExecuteSql(DBConnection, "master", sql, False) = 1 Then
                stexist = False
                Log("Standardfirma nicht vorhanden.")
            Else
                stexist = True
                Log("Standardfirma vorhanden")
            End If

            If Not stexist Then
                Log("Estelle Standardfirma")
                ShowBar("Erstelle Datenbank Standardfirma", 9, 15)
                ' This restore has no REPLACE option, and it runs only when sp_helpdb found no
                ' Standardfirma_R4.
                sql = "RESTORE DATABASE Standardfirma_R4 FROM DISK='" _
                      & bakpath.Replace("'", "''") & "' WITH" _
                      & " MOVE 'Demofirma_DATA' to '" & dbpath.Replace("'", "''") & "Standardfirma_R4_data.mdf'," _
                      & " MOVE 'Demofirma_LOG' to '" & dbpath.Replace("'", "''") & "Standardfirma_R4_log.ldf'"

                ' A result other than 1 is taken as success; only then are the logical files
                ' renamed and the tables emptied.
                If ExecuteSql(DBConnection, "master", sql) <> 1 Then
                    ' es hat geklappt

                    ShowBar("Erstelle Datenbank Standardfirma", 10, 15)
                    sql = "ALTER DATABASE Standardfirma_R4 MODIFY FILE (NAME ='Demofirma_DATA',NEWNAME ='Standardfirma_R4_DATA')"
                    ExecuteSql(DBConnection, "master", sql)

                    ShowBar("Erstelle Datenbank Standardfirma", 11, 15)
                    sql = "ALTER DATABASE Standardfirma_R4 MODIFY FILE (NAME ='Demofirma_LOG',NEWNAME ='Standardfirma_R4_LOG')"
                    ExecuteSql(DBConnection, "master", sql)

                    '**************************************************
                    ' die neue Datenbank Standardfirma initialisieren
                    ' Datenbank initialisieren - Logging
                    ShowBar("Konfiguriere Datenbank Standardfirma", 12, 15)
                    Application.DoEvents()
                    InitTable(DBConnection, stfirma)
                    Console.WriteLine(" ")

                End If
            End If

            Log("Konfiguriere Datenbank")
            ShowBar("Konfiguriere Datenbank", 13, 15)

            ' Both databases are shrunk, even if Standardfirma_R4 already existed.
            sql = "DBCC SHRINKDATABASE(Demofirma_R4)"
            ExecuteSql(DBConnection, "master", sql)

            sql = "DBCC SHRINKDATABASE(Standardfirma_R4)"
            ExecuteSql(DBConnection, "master", sql)

            dbcommand1.Dispose()

            Return True
        Catch ex As Exception
            MsgBox("Fehler aufgetreten: " & ex.Message, vbOKOnly Or vbCritical, "Fehler")
        Finally
            If dbConnection1 IsNot Nothing Then dbConnection1.Dispose()
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Empties the tables of DBName whose Init flag is set in the _KONTOR_TABELLEN list. A failed
    ''' TRUNCATE is only logged and the loop goes on to the next table; only errors outside the loop
    ''' return False.
    ''' </summary>
    Public Function InitTable(ByVal conns As String, ByVal DBName As String) As Boolean
        Dim dbConnection As New SqlConnection(conns)
        Dim dbcommand As New SqlCommand
        Dim ds As New DataSet
        Dim dbcomm As String
        Dim connstate As ConnectionState
        Try
            Log("Initalisiere Datenbank:" & vbTab & DBName)
            dbcommand.Connection = dbConnection

            connstate = dbcommand.Connection.State
            ' The connection is new, so it is always Closed here; the saved state makes the
            ' Finally block close it again.
            If connstate = ConnectionState.Closed Then
                dbcommand.Connection.Open()
            End If


            dbcommand.Connection.ChangeDatabase(DBName)
            dbcommand.CommandTimeout = 600
            Log("Change Database:" & vbTab & DBName)

            dbcomm = "SELECT Objektname,Init from _KONTOR_TABELLEN"
            dbcommand.CommandText = dbcomm

            Dim dadapter As New SqlDataAdapter(dbcommand)
            dadapter.Fill(ds)
            Dim row As DataRow
            ' alle Tabellen einzeln leeren, die bei datenbankinitialisierung auch gelöscht werden
            For Each row In ds.Tables(0).Rows
                ' Only rows with a true Init value are emptied; the table name is used as it
                ' stands in the list.
                If CBool(row.Item(1)) Then
                    Try

                        dbcommand.CommandText = "TRUNCATE TABLE " & CStr(row.Item(0))

                        Log("Führe Datenbankbefehl aus:" & vbTab & dbcommand.CommandText)
                        dbcommand.ExecuteNonQuery()

                        Log("OK")
                    Catch ex As Exception
                        Log(ex.ToString)
                    End Try
                End If
            Next
            dadapter.Dispose()
            ds.Dispose()

            Log("Datenbank Initialisierung beendet")
            Return True
        Catch ex As Exception
            Log(ex.ToString)
            Return False
        Finally
            If connstate = ConnectionState.Closed Then dbcommand.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Reads DBInit.sql from the scripts folder of the company folder named by Firma and runs the
    ''' whole file as one command against DBName. An empty file counts as success without opening a
    ''' connection.
    ''' </summary>
    Public Function StartInitScript(ByVal conns As String, ByVal DBName As String, ByVal Firma As String) As Boolean

        Dim connstate As ConnectionState
        Dim sql As String = ""

        '***************************************************************************
        ' Sql-Script als Datei einlesen
        '
        Dim dbConnection As New SqlConnection(conns)
        Dim dbcommand As New SqlCommand
        Try
            Log("Führe DBinit Script aus:" & vbTab & DBName & vbTab & Firma)
            Try
                ' The script is read from the company folder, not from the ScriptName constant. A
                ' missing file returns False.
                sql = System.IO.File.ReadAllText(m_progpath & "\config\" + Firma + "\scripts\DBInit.sql")
            Catch
                Log("Datei DBinit.sql nicht gefunden!" & vbTab & DBName & vbTab & Firma)
                Return False
            End Try

            If sql.Length = 0 Then
                Log("DBinit Script ist leer!")
                Return True
            End If

            dbcommand.Connection = dbConnection

            connstate = dbcommand.Connection.State
            If connstate = ConnectionState.Closed Then
                dbcommand.Connection.Open()
            End If

            ' The connection string has no database name, so the command switches to the target
            ' database before the script runs.
            dbcommand.Connection.ChangeDatabase(DBName)
            dbcommand.CommandTimeout = 600
            Log("Change Database:" & vbTab & DBName)

            dbcommand.CommandText = sql
            dbcommand.ExecuteNonQuery()

            Log("DBinit Script beendet")
            Return True

        Catch ex As Exception
            Log("Fehler DBinit Script: " & ex.ToString)
            Return False
        Finally
            If connstate = ConnectionState.Closed Then dbcommand.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Opens a new connection for each statement and switches to DatabaseName. It returns the
    ''' ExecuteNonQuery count, or 1 if the statement throws. The error dialog appears only when
    ''' WriteError is True. Open and ChangeDatabase are outside the Try, so their exceptions go to
    ''' the caller.
    ''' </summary>
    Private Function ExecuteSql(ByVal sqlconns As String, ByVal DatabaseName As String, ByVal Sql As String, Optional WriteError As Boolean = True) As Integer
        Dim dbConnection As New SqlConnection(sqlconns)
        Dim dbcommand1 As New SqlCommand(Sql, dbConnection)
        dbcommand1.Connection.Open()
        dbcommand1.Connection.ChangeDatabase(DatabaseName)
        Log("Change Database: " & vbTab & DatabaseName)
        Dim ret As Integer
        Try
            dbcommand1.CommandTimeout = 600
            Log("Führe Datenbankbefehl aus: " & vbNewLine & Sql)
            ret = dbcommand1.ExecuteNonQuery()
            Log("OK")
            Return ret
        Catch ex As Exception
            If WriteError Then MsgBox("Fehler aufgetreten: " & ex.ToString, vbOKOnly Or vbCritical, "Fehler")
            Log(ex.ToString)
            Return 1
        Finally
            ' Closing in Finally releases the connection after success and after failure alike.
            dbcommand1.Connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Goes straight to the server install page list, without running the connection check.
    ''' </summary>
    Private Sub btinstall_Click(sender As Object, e As EventArgs) Handles btinstall.Click
        G_WIZARD.SetupEndpagelist("sqlinstall")
        G_WIZARD.InitNextPage()
    End Sub

    Private Sub optstandard_CheckedChanged(sender As Object, e As EventArgs) Handles optstandard.CheckedChanged, optuserdef.CheckedChanged
        ' The extra options panel is visible only while the user-defined option is selected; the
        ' choice also changes the message CheckSqlServer shows when no version can be read.
        panopt.Visible = optuserdef.Checked
    End Sub
End Class
