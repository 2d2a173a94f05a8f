Imports System.IO
Imports Ionic.Zip


''' <summary>
''' A wizard page that scans the chosen base folder for .exe.config files and collects the runtime
''' versions they need. It checks each version's date on the server and downloads the newer zips one
''' after another, then extracts every local zip into the folder each config names.
''' </summary>
Public Class wizpage_syncruntime
    Implements IWizardpage


    Private vlist As New Hashtable
    ''' <summary>
    ''' Each version is fetched from beneath this base as &lt;version&gt;.zip, and its server date
    ''' as &lt;version&gt;.txt.
    ''' </summary>
    Private downloadurl As String = "https://downloads.example/runtime"

    ''' <summary>
    ''' Index into Dlist of the download in progress. StartAction resets it to 0 and the completion
    ''' handler advances it.
    ''' </summary>
    Private akt_download As Int32 = 0

    ''' <summary>
    ''' One entry per version whose server date is newer than the local marker. After the zip
    ''' arrives, VersionDate is written to the local marker file.
    ''' </summary>
    Private Class DownloadInfo
        Property NeededVersion As String = ""
        Property VersionDate As DateTime = DateTime.MinValue

        Public TotalSize As Integer = 0
        Public PercentCompleted As Integer = 0
    End Class
    Private Dlist As List(Of DownloadInfo)

    ''' <summary>
    ''' One entry per config file that has both settings. BasePath is the config file's own folder,
    ''' so DestSubpath is resolved relative to it.
    ''' </summary>
    Private Class RuntimeInfo
        Property BasePath As String = ""
        Property DestSubpath As String = ""
        Property NeededVersion As String = ""
    End Class
    ''' <summary>
    ''' This list can hold several entries with the same NeededVersion. Downloads are deduplicated,
    ''' but extraction runs once per entry.
    ''' </summary>
    Private Configlist As List(Of RuntimeInfo)

    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton

    ''' <summary>
    ''' Disables both navigation buttons, then runs the whole check, download and extract sequence.
    ''' The wizard moves on only through regdbstart.G_WIZARD.InitNextPage after extraction succeeds.
    ''' </summary>
    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage
        RaiseEvent EnableNextButton("", False)
        RaiseEvent EnablePrevButton("", False)

        StartAction()
    End Function

    ''' <summary>
    ''' The WebClient progress event writes these values and Timer1 reads them to update the UI. The
    ''' MB values are rounded by CInt.
    ''' </summary>
    Private akt_mb, max_mb, akt_pro As Int32
    Private WithEvents client As System.Net.WebClient

    ''' <summary>
    ''' Takes the path from G_TARGETDIR and starts the work at once, without waiting for a click.
    ''' </summary>
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        Timer1.Enabled = False
        ShowPGElements(False)
        RaiseEvent EnableNextButton("", False)
        inppath.Text = regdbstart.G_TARGETDIR
        DoNextPage()
    End Sub

    ''' <summary>
    ''' Starts an asynchronous download of Dlist(akt_download) into _runtime\&lt;version&gt;.zip.
    ''' Each file gets a new WebClient, assigned to the WithEvents field so its events reach the
    ''' handlers below. StartAction has already created the _runtime folder.
    ''' </summary>
    Public Sub StartDownload()
        Try
            Dim curdl As DownloadInfo = Dlist(akt_download)

            ' Download des aktuellen Eintrags starten
            Dim sfile As String = downloadurl & "/" & curdl.NeededVersion & ".zip"
            Dim dfile As String = Me.inppath.Text & "\_runtime\" & curdl.NeededVersion & ".zip"


            client = New Net.WebClient()
            Dim duri As New Uri(sfile)

            client.DownloadFileAsync(duri, dfile)

            Timer1.Start()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Set by the cancel button and cleared at the start of each extraction. The extract progress
    ''' handler reads it to stop ExtractAll.
    ''' </summary>
    Dim m_cancelzip As Boolean = False
    ''' <summary>
    ''' Chains the downloads. The marker .txt is written only after a successful download, so a
    ''' failed or cancelled file keeps its old local date and is fetched again on the next run.
    ''' </summary>
    Private Sub client_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        ' Set GUI Mode
        ShowPGElements(False)
        client.CancelAsync()
        ' On cancel, btcancel_Click has already re-enabled the buttons, so this handler just
        ' returns.
        If e.Cancelled = True Then
            Exit Sub
        End If
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Exclamation, "Fehler")
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)
            Exit Sub
        End If

        ' StartAction compares this file's date with the server date the next time it runs.
        Dim datfile As String = Me.inppath.Text & "\_runtime\" & Dlist(akt_download).NeededVersion & ".txt"
        File.WriteAllText(datfile, Dlist(akt_download).VersionDate.ToString)


        ' With three entries (indices 0 to 2), finishing index 2 starts extraction. Finishing
        ' index 0 or 1 increments akt_download and starts the next download.
        If (akt_download = Dlist.Count - 1) Then
            If (DoUnzip()) = True Then
                regdbstart.G_WIZARD.InitNextPage()
            End If

        Else
            akt_download += 1
            StartDownload()
        End If
    End Sub

    Private Sub client_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' Example: 5,242,880 bytes / 1024 / 1024 = 5, so max_mb is 5. If the server gives no
        ' length, TotalBytesToReceive is -1 and this rounds to 0.
        max_mb = CInt(e.TotalBytesToReceive / 1024 / 1024)
        akt_mb = CInt(e.BytesReceived / 1024 / 1024)
        akt_pro = e.ProgressPercentage
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Math.Max keeps Maximum at least Value, which ProgressBar requires. For example, with an
        ' unknown total (max 0) and 3 MB received, Maximum becomes 3.
        pb1.Maximum = Math.Max(Me.max_mb, Me.akt_mb)
        pb1.Value = Me.akt_mb
        Me.lbprog.Text = String.Format("Download aktiv: {0}% von {1} MB", Me.akt_pro, Me.max_mb)

        ' The progress panel first appears when the timer ticks, not when the download starts.
        ShowPGElements(True) ' Mit EINblenden beginnen
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Serves both phases. The flag stops extraction, and CancelAsync makes the download complete
    ''' with Cancelled set.
    ''' </summary>
    Private Sub btcancel_Click(sender As Object, e As EventArgs) Handles btcancel.Click
        m_cancelzip = True
        If client IsNot Nothing Then client.CancelAsync()
        RaiseEvent EnableNextButton("", True)
        RaiseEvent EnablePrevButton("", True)

        ShowPGElements(False)
    End Sub


    ''' <summary>
    ''' Timer1 is tied to the panel's visibility, so hiding the panel also stops the progress
    ''' polling.
    ''' </summary>
    Private Sub ShowPGElements(mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode
        Timer1.Enabled = mode
    End Sub

    ''' <summary>
    ''' Starts the folder dialog at the current path when one is set, and enables Next once a folder
    ''' is chosen.
    ''' </summary>
    Private Sub lblink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim f As New FolderBrowserDialog
        If Not inppath.Text = "" Then
            f.SelectedPath = inppath.Text
        End If
        If f.ShowDialog = DialogResult.OK Then
            inppath.Text = f.SelectedPath
            RaiseEvent EnableNextButton("", True)
        End If
    End Sub

    Private Sub btstart_Click(sender As Object, e As EventArgs)
        StartAction()
    End Sub

    Private Sub StartAction()
        Try
            ' Zunächst: Konfigurationsdateien auslesen
            If inppath.Text = "" Then
                MsgBox("Kein Basisverzeichnis gewählt.")
                Exit Sub
            End If

            RaiseEvent EnableNextButton("", False)

            Dim basepath As String = inppath.Text
            Dim destp As String = Path.Combine(basepath, "_runtime")
            If Directory.Exists(destp) = False Then Directory.CreateDirectory(destp)


            Configlist = New List(Of RuntimeInfo) ' Neue List anlegen und alle Configs erfassen
            ' The search is recursive, so configs in every subfolder of the base path count.
            Dim configs As String() = Directory.GetFiles(basepath, "*.exe.config", SearchOption.AllDirectories)
            For Each fname As String In configs
                RegisterConfig(fname)
            Next

            ' Herausfiltern aller downloadbaren Quellen:  Aus Config heraus die NeededVersion
            Dlist = New List(Of DownloadInfo)
            ' Removes duplicate versions. For example, configs needing A, A and B give the list A,
            ' B, so each zip is checked once.
            Dim neededversions As New List(Of String)
            For Each conf In Configlist
                If neededversions.Contains(conf.NeededVersion) = False Then neededversions.Add(conf.NeededVersion)
            Next

            ' Nun sind alle benötigten downloads in neededversions eingedampft worden
            For Each dwfile As String In neededversions

                ' DateiDatum-Check: Das ermittelte Datum aus der Datei DWFILE.txt soll hier erfasst und mit
                ' dem abgelegten verglichen werden.
                Dim dwinfo As String = downloadurl & "/" & dwfile & ".txt"
                Dim clt As New System.Net.WebClient
                Dim onlineinfo As String = ""
                Dim onlinedate As DateTime = DateTime.MinValue
                ' If the fetch or the parse fails, onlinedate stays MinValue and that version is
                ' not downloaded. It is still extracted if its zip is already local.
                Try
                    onlineinfo = clt.DownloadString(dwinfo)
                    DateTime.TryParse(onlineinfo, onlinedate)
                Catch ex As Exception
                End Try

                If onlinedate > DateTime.MinValue Then
                    Dim localdate As DateTime = DateTime.MinValue
                    Dim localfile As String = inppath.Text & "\_runtime\" & dwfile & ".txt"
                    ' A missing or unparsable local marker leaves localdate at MinValue, so any
                    ' valid server date triggers a download.
                    If File.Exists(localfile) Then DateTime.TryParse(File.ReadAllText(localfile), localdate)
                    If localdate < onlinedate Then
                        ' Neuere Version auf dem Server erkannt
                        Dlist.Add(New DownloadInfo With {.NeededVersion = dwfile, .VersionDate = onlinedate})
                    End If
                End If


            Next

            ' An empty Configlist leaves neededversions empty, so no server request was made
            ' before this message.
            If Configlist.Count = 0 Then
                MsgBox("Keine Informationen zu Runtime-Modulen gefunden.")
                Exit Sub
            End If

            If Dlist.Count > 0 Then

                akt_download = 0
                StartDownload()

            Else

                ' When nothing on the server is newer, extraction still runs from the zips already
                ' in _runtime.
                If DoUnzip() Then regdbstart.G_WIZARD.InitNextPage()

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
    End Sub


    ''' <summary>
    ''' The // XPath finds each setting anywhere in the file. The value is read from the setting's
    ''' child element named value. A config missing either setting, or failing to load, is skipped
    ''' without a message.
    ''' </summary>
    Private Sub RegisterConfig(fname As String)
        Try

            Dim configdoc As New Xml.XmlDocument
            configdoc.Load(fname)

            Dim xversion As Xml.XmlElement = configdoc.DocumentElement.SelectSingleNode("//setting[@name=""kontor_runtime_version""]")
            Dim xdestination As Xml.XmlElement = configdoc.DocumentElement.SelectSingleNode("//setting[@name=""kontor_runtime_destinationpath""]")


            If xversion Is Nothing OrElse xdestination Is Nothing Then
                Exit Sub
            End If

            ' Kriterien erfüllt:  Merken
            Dim ri As New RuntimeInfo
            ' If the setting has no child element named value, the indexer yields Nothing, and the
            ' resulting exception skips this config.
            ri.NeededVersion = xversion("value").InnerText
            ri.DestSubpath = xdestination("value").InnerText
            ri.BasePath = IO.Path.GetDirectoryName(fname)
            Me.Configlist.Add(ri)

        Catch ex As Exception
            ' Fehler in den Dateien soll uns nicht weiter kümmern.
        End Try
    End Sub


    ''' <summary>
    ''' Das Dienst ZipFile für die ZIP-Dateien
    ''' </summary>
    Private WithEvents zipfile As ZipFile
    Dim current_zipdescription As String = "Kontor R4 Dateien"
    ''' <summary>
    ''' Extracts the zip for each config that has one locally, stopping at the first failure. It
    ''' returns True when every extraction succeeds, and also when no zip exists at all.
    ''' </summary>
    Private Function DoUnzip() As Boolean
        ShowPGElements(True)

        For Each conf In Configlist

            ' A config whose zip is not in _runtime is passed over without an error.
            Dim srcfile As String = Me.inppath.Text & "\_runtime\" & conf.NeededVersion & ".zip"
            If File.Exists(srcfile) Then

                Dim dstpath As String = IO.Path.Combine(conf.BasePath, conf.DestSubpath)

                If (DoUnzip(srcfile, dstpath)) = False Then Return False
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Entpackt die gewünschte Datei (.zip) srcfile
    ''' ins angegebene Zielverzeichnis dstpath.
    ''' mit Status von ja/nein: true/false
    ''' </summary>
    Private Function DoUnzip(srcfile As String, dstpath As String) As Boolean

        Try

            ' Cleared here so that an earlier cancel does not abort this extraction.
            m_cancelzip = False

            zipfile = New ZipFile(srcfile)

            totalbytes = 0 : currentbytes = 0

            For Each entry As ZipEntry In zipfile.Entries
                totalbytes += entry.UncompressedSize
            Next

            If Directory.Exists(dstpath) = False Then Directory.CreateDirectory(dstpath)

            ' das hauptsächliche EXTRAHIEREN:
            zipfile.ExtractAll(dstpath, ExtractExistingFileAction.OverwriteSilently)

            ' A cancel requested in the progress handler sets e.Cancel, so ExtractAll stops, and
            ' this check then reports failure.
            If (m_cancelzip = True) Then
                ShowPGElements(False)
                Return False
            End If

            ShowPGElements(False)
            If (m_cancelzip = True) Then Return False

            Return True


        Catch ex As Exception
            MsgBox("Das Installationspaket konnte nicht erfolgreich extrahiert werden: [" & ex.Message & "]. " & vbNewLine & vbNewLine & "Bitte kehren Sie zum vorherigen Installationsschritt zurück und laden das Installationspaket erneut herunter.", MsgBoxStyle.Critical, "Fehler")
            ShowPGElements(False)
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)

        Finally
            ' Runs on every path, so the zip file handle is released even after an error.
            If zipfile IsNot Nothing Then zipfile.Dispose()
        End Try

        ' Reached only after the Catch block has run.
        Return False
    End Function


    ''' <summary>
    ''' Raised during ExtractAll. Progress is counted in entries, not bytes. Application.DoEvents
    ''' lets a click on the cancel button be handled while extraction is still running.
    ''' </summary>
    Private Sub zipfile_ExtractProgress(sender As Object, e As ExtractProgressEventArgs) Handles zipfile.ExtractProgress
        Try

            If Me.m_cancelzip = True Then
                e.Cancel = True
                Me.ShowPGElements(False)
                Exit Sub
            End If


            If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then

                pb1.Maximum = e.EntriesTotal
                pb1.Value = e.EntriesExtracted
                lbprog.Text = "Extrahiere: " & current_zipdescription
                ShowPGElements(True)

                Application.DoEvents()
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Shows the full exception text for each error the zip library reports.
    ''' </summary>
    Private Sub zipfile_ZipError(sender As Object, e As ZipErrorEventArgs) Handles zipfile.ZipError
        MsgBox(e.Exception.ToString)
    End Sub


    Dim totalbytes, currentbytes As Long

End Class
