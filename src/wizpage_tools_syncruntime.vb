Imports System.IO
Imports System.IO.Directory
Imports System.Xml
Imports Ionic.Zip

Public Class wizpage_tools_syncruntime
    Implements IWizardpage

    'Runtimes die benötigt werden können definiert werden
    'Die jeweiligen Runtimes stehen dann unter 'downloadurl' zur Verfügung
    Private Class RuntimeInfo
        ''' <summary>
        ''' BasePath is the folder of the config file that asked for the runtime. DoUnzip joins
        ''' DestSubpath to it to get the extraction target. NeededVersion names the remote .zip and
        ''' .txt files and the local copies under _runtime.
        ''' </summary>
        Property BasePath As String = ""
        Property DestSubpath As String = ""
        Property NeededVersion As String = ""
    End Class

    Private Class DownloadInfo

        ''' <summary>
        ''' VersionDate is the server's date for this version; it is written to the local .txt stamp
        ''' only after the zip has arrived.
        ''' </summary>
        Property NeededVersion As String = ""
        Property VersionDate As Date = Nothing
        Public TotalSize As Integer = 0
        Public PercentCompleted As Integer = 0

    End Class


    Private vlist As New Hashtable

    Private downloadurl As String = "https://install.vendor.example/runtime"

    ''' <summary>
    ''' Index into Dlist of the current download. StartDownload reads it and
    ''' client_DownloadFileCompleted advances it, so queued files are fetched one at a time in list
    ''' order.
    ''' </summary>
    Private akt_download As Integer = 0

    'Liste mit herunterzuladenen Daten
    Private Dlist As List(Of DownloadInfo)

    'Liste der in den installierten Modulen vorgefunden Config-Informationen
    Private Configlist As List(Of RuntimeInfo)


    ''' <summary>
    ''' Instead of moving on at once, this locks both wizard buttons and runs the scan, download and
    ''' extract sequence; the wizard only advances later, through G_WIZARD.InitNextPage, once
    ''' extraction succeeds.
    ''' </summary>
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        'Buttons deaktivieren
        RaiseEvent EnableNextButton("", False)
        RaiseEvent EnablePrevButton("", False)
        StartAction()
    End Function

    Public Event EnableNextButton(value As String, state As Boolean) Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton(value As String, state As Boolean) Implements IWizardpage.EnablePrevButton


    ''' <summary>
    ''' Written by the download progress handler and read only by Timer1_Tick, so the progress bar
    ''' repaints at the timer's pace rather than at every WebClient report.
    ''' </summary>
    Private akt_mb As Integer = 0
    Private max_mb As Integer = 0
    Private akt_pro As Integer = 0

    ''' <summary>
    ''' Hides the progress controls and keeps Next disabled until a base folder is chosen through
    ''' lblink.
    ''' </summary>
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        Timer1.Enabled = False
        ShowPGElements(False)

        RaiseEvent EnableNextButton("", False) 'Nächste Seite ist noch nicht erreichbar 

    End Sub


    ''' <summary>
    ''' Fetches Dlist(akt_download) asynchronously into &lt;base&gt;\_runtime\&lt;version&gt;.zip
    ''' and returns at once; the chain continues in client_DownloadFileCompleted. A new WebClient is
    ''' put into the WithEvents field each time, so the Handles clauses attach to that instance.
    ''' </summary>
    Public Sub StartDownload()

        Try

            Dim dinfo As DownloadInfo = Dlist(akt_download)

            Dim zipurl As String = downloadurl + "/" + dinfo.NeededVersion + ".zip"
            Dim dstfile As String = inppath.Text + "\_runtime\" + dinfo.NeededVersion + ".zip"

            client = New Net.WebClient
            Dim uri As New Uri(zipurl)
            client.DownloadFileAsync(uri, dstfile)

            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' A cancelled download exits before any chaining, so the next queued file is not started.
    ''' </summary>
    Private Sub client_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        ShowPGElements(False)
        client.CancelAsync()
        If e.Cancelled Then
            Exit Sub
        End If
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Exclamation, "Fehler")
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)
            Exit Sub
        End If

        ' --- Neueste Dateidaten schreiben
        Dim datfile As String = inppath.Text + "\_runtime\" + Dlist(akt_download).NeededVersion + ".txt"
        ' The stamp is written only after a successful download, so a later StartAction compares
        ' the server date with this file and skips versions that are already current.
        File.WriteAllText(datfile, Dlist(akt_download).VersionDate.ToString)


        ' Once the last queued file finishes, all archives are extracted; otherwise the index
        ' advances and the next download starts.
        If akt_download = Me.Dlist.Count - 1 Then ' Download abgeschlossen, auspacken !
            If DoUnzip() Then G_WIZARD.InitNextPage()
        Else
            akt_download += 1
            StartDownload()
        End If
    End Sub

    ' Download-Lade Status ermitteln
    Private Sub client_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' Byte counts become whole megabytes with CInt rounding: 5,767,168 bytes is 5.5 MB, which
        ' CInt turns into 6. An unknown length of -1 gives max_mb 0.
        max_mb = CInt(e.TotalBytesToReceive / 1024 / 1024)
        akt_mb = CInt(e.BytesReceived / 1024 / 1024)
        akt_pro = e.ProgressPercentage
    End Sub


    Private WithEvents client As Net.WebClient


    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Math.Max keeps Maximum at least as large as Value, so setting Value does not throw when
        ' the total size is unknown and max_mb is 0.
        pb1.Maximum = Math.Max(max_mb, akt_mb)
        pb1.Value = akt_mb


        lbprog.Text = String.Format("Download aktiv: {0}% von {1} MB", akt_pro, max_mb)
        ShowPGElements(True)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sets the flag that the zip progress handler and DoUnzip read, and cancels any running
    ''' download.
    ''' </summary>
    Private Sub btcancel_Click(sender As Object, e As EventArgs) Handles btcancel.Click
        m_cancelzip = True
        If client IsNot Nothing Then client.CancelAsync()

        RaiseEvent EnableNextButton("", True)
        RaiseEvent EnablePrevButton("", True)
        ShowPGElements(False)

    End Sub

    ''' <summary>
    ''' Progress bar, label, cancel button and timer are switched together, so hiding the progress
    ''' view also stops the tick updates.
    ''' </summary>
    Private Sub ShowPGElements(ByVal mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode
        Timer1.Enabled = mode
    End Sub


    ''' <summary>
    ''' The chosen folder becomes the base path for scanning, for _runtime and for stamps; choosing
    ''' one enables Next.
    ''' </summary>
    Private Sub lblink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblink.LinkClicked
        Dim f As New FolderBrowserDialog
        If inppath.Text <> "" Then f.SelectedPath = inppath.Text
        If (f.ShowDialog = DialogResult.OK) Then
            inppath.Text = f.SelectedPath
            RaiseEvent EnableNextButton("", True)
        End If
    End Sub

    Private Sub btstart_Click(sender As Object, e As EventArgs)
        StartAction()
    End Sub


    '-------------------------------------------------------------------------
    ' Hier die eigentliche Aktions-Routine
    '-------------------------------------------------------------------------

    Private Sub StartAction()

        Try
            If inppath.Text = "" Then
                MsgBox("Kein Basisverzeichnis gewählt.")
                Exit Sub
            End If


            ' Buttons deaktivieren
            RaiseEvent EnableNextButton("", False)
            Dim basepath As String = inppath.Text
            Dim rtpath As String = Path.Combine(basepath, "_runtime")

            ' _runtime holds the downloaded zips and their .txt date stamps.
            If Not Directory.Exists(rtpath) Then
                Directory.CreateDirectory(rtpath)
            End If


            ' --- Gesuchte Laufzeitversionen ermitteln
            Configlist = New List(Of RuntimeInfo)


            ' Nach allen *.exe.config Files suchen, welche Hinweise auf die benötigten Runtimes geben

            Dim configfiles = Directory.GetFiles(basepath, "*.exe.config", SearchOption.AllDirectories)

            ' Every *.exe.config in any subfolder is examined; RegisterConfig quietly skips files
            ' that cannot be read or lack the runtime settings.
            For Each fname In configfiles
                RegisterConfig(fname)

            Next


            ' --- Nach Runtime-Informationen suchen

            Dlist = New List(Of DownloadInfo)

            ' Versions are deduplicated, so several programs needing the same version cause one
            ' server check and at most one download.
            Dim rtlist As New List(Of String)
            For Each item In Configlist
                If Not rtlist.Contains(item.NeededVersion) Then rtlist.Add(item.NeededVersion)
            Next

            For Each fname In rtlist
                Dim dfile As String = downloadurl + "/" + fname + ".txt"
                Dim wwc As New Net.WebClient
                Dim val As String = ""
                Dim d As Date = Nothing
                Try
                    ' A network or parse failure leaves d at the default Date, and that version is
                    ' then skipped.
                    val = wwc.DownloadString(dfile)
                    Date.TryParse(val, d)
                Catch ex As Exception
                End Try

                ' Comparing with Nothing means comparing with Date.MinValue, so only a
                ' successfully parsed server date counts.
                If d > Nothing Then ' Existierende Version gefunden
                    Dim locdate As Date = Nothing
                    Dim locfile As String = inppath.Text + "\_runtime\" + fname + ".txt"
                    If File.Exists(locfile) Then Date.TryParse(File.ReadAllText(locfile), locdate)

                    ' A missing or unparseable local stamp leaves locdate at Date.MinValue, so any
                    ' valid server date queues the download; a stamp equal to the server date
                    ' skips it.
                    If locdate < d Then ' Update notwendig
                        Dlist.Add(New DownloadInfo With {
                            .NeededVersion = fname,
                            .VersionDate = d
                        })
                    End If

                End If
            Next

            ' When no config named a runtime, the server loop above ran zero times, so this check
            ' costs nothing extra.
            If Configlist.Count = 0 Then
                MsgBox("Keine Informationen zu Runtime-Modulen gefunden.")
                Exit Sub

            End If

            ' With nothing to download, the zips already present are still extracted, so running
            ' the page again reinstalls from local files.
            If Dlist.Count > 0 Then
                akt_download = 0
                StartDownload()
            Else ' nur extrahieren
                If DoUnzip() Then G_WIZARD.InitNextPage()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
    End Sub

    ' Für eine .exe-config-file die Ziel-Runtimes ermitteln, und in der Configlist
    ' speichern

    Private Sub RegisterConfig(fname As String)

        ' Any load or XPath failure is swallowed, so a malformed config adds nothing to
        ' Configlist.
        Try
            Dim xdoc As New XmlDocument
            xdoc.Load(fname)

            ' --- Wenn Runtime-Info > Informationen auswerten
            Dim nversion = CType(xdoc.DocumentElement.SelectSingleNode("//setting[@name=""kontor_runtime_version""]"), XmlElement)
            Dim d_path = CType(xdoc.DocumentElement.SelectSingleNode("//setting[@name=""kontor_runtime_destinationpath""]"), XmlElement)

            ' Both settings must be present; a file with only one of them is treated as needing no
            ' runtime.
            If nversion Is Nothing OrElse d_path Is Nothing Then
                ' Kein Runtime
                Exit Sub
            End If


            Dim nfo As New RuntimeInfo()

            ' nversion("value") selects the first child element named value, whose text is the
            ' version.
            nfo.NeededVersion = nversion("value").InnerText
            nfo.DestSubpath = d_path("value").InnerText
            ' The destination is relative to the config's own folder, so each program gets the
            ' runtime extracted next to itself.
            nfo.BasePath = Path.GetDirectoryName(fname)

            Configlist.Add(nfo)

        Catch ex As Exception
        End Try
    End Sub

#Region "Extract archive and copy to destination"

    ' Ionic.Zip Objekt
    Private WithEvents zipfile As ZipFile
    ''' <summary>
    ''' Reset at the start of each archive, so a cancel from an earlier run does not stop the next
    ''' extraction.
    ''' </summary>
    Private m_cancelzip As Boolean = False


    Private current_zipdescription As String = "Kontor R4 Dateien"

    Private totalbytes As Long = 0
    Private currentbytes As Long = 0

    ' Zip komplett auspacken
    Private Function DoUnzip() As Boolean
        ' Goes over Configlist, not Dlist, so a version's zip is extracted to every config
        ' destination that needs it, including zips not downloaded in this run. It stops at the
        ' first failure and returns False, so InitNextPage is not called.
        ShowPGElements(True)

        For Each item In Configlist
            Dim srcfile As String = inppath.Text + "\_runtime\" + item.NeededVersion + ".zip"

            ' Zips that are not present locally, for example when the server check failed, are
            ' skipped without a message.
            If File.Exists(srcfile) Then
                Dim destfolder = Path.Combine(item.BasePath, item.DestSubpath)
                If Not DoUnzip(srcfile, destfolder) Then
                    Return False
                End If

            End If
        Next
        Return True
    End Function


    ' Zip auspacken
    Private Function DoUnzip(srcfile As String, dstpath As String) As Boolean

        Try
            m_cancelzip = False
            zipfile = New ZipFile(srcfile)

            zipfile.Password = "<ZIP_PASSWORD>"

            totalbytes = 0
            currentbytes = 0

            For Each entry In zipfile.Entries
                totalbytes += entry.UncompressedSize
            Next


            'Kopieren in das aktuelle AppExec Verzeichnis

            If Not Directory.Exists(dstpath) Then
                Directory.CreateDirectory(dstpath)
            End If

            ' OverwriteSilently replaces files from an earlier install. ExtractAll blocks while it
            ' works and raises ExtractProgress during it, where the cancel flag is turned into
            ' e.Cancel.
            zipfile.ExtractAll(dstpath, ExtractExistingFileAction.OverwriteSilently)
            If m_cancelzip Then

                ShowPGElements(False)
                Return False
            End If

            ShowPGElements(False)
            If m_cancelzip Then Return False


            Return True
        Catch ex As Exception
            MsgBox("Das Installationspaket konnte nicht erfolgreich extrahiert werden: [" + ex.Message + "]. " + vbCrLf + vbCrLf + _
            "Bitte kehren Sie zum vorherigen Installationsschritt zurück und laden das Installationspaket erneut herunter.", MsgBoxStyle.Critical, "Fehler")
            ShowPGElements(False)
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)

        Finally
            ' The archive is disposed on every path out of the Try: success, cancel or exception.
            If zipfile IsNot Nothing Then zipfile.Dispose()
        End Try

        ' Reached only after the Catch, because every other path returns inside the Try.
        Return False

    End Function

    ''' <summary>
    ''' The bar counts entries, not bytes: after the 3rd of 12 entries it shows 3 of 12. DoEvents
    ''' keeps the cancel button responsive during the blocking ExtractAll.
    ''' </summary>
    Private Sub zipfile_ExtractProgress(sender As Object, e As ExtractProgressEventArgs) Handles zipfile.ExtractProgress

        Try
            If Me.m_cancelzip = True Then
                e.Cancel = True
                ShowPGElements(False)
                Exit Sub
            End If

            If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then

                pb1.Maximum = e.EntriesTotal
                pb1.Value = e.EntriesExtracted
                lbprog.Text = "Extrahiere: " + current_zipdescription

                ShowPGElements(True)

                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reports errors that the zip library raises for individual entries during extraction.
    ''' </summary>
    Private Sub zipfile_ZipError(sender As Object, e As ZipErrorEventArgs) Handles zipfile.ZipError
        MsgBox(e.Exception.ToString)

    End Sub


#End Region
End Class
