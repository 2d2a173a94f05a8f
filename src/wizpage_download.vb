Imports System.IO
Imports System.Net

Partial Public Class wizpage_download
    Implements IWizardpage

    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton

    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton

    Private WithEvents client As WebClient
    Private WithEvents clientapp As WebClient

    ''' <summary>
    ''' Maps each display name shown in cbversion to the server-relative path of its package.
    ''' GetVersionFile fills it, and DoNextPage and the completion handler look it up by
    ''' cbversion.Text.
    ''' </summary>
    Dim vlist As New Hashtable

    ''' <summary>
    ''' For a local package, the wizard advances at once only if the file exists. Otherwise
    ''' navigation is locked and an async download starts. The wizard then advances later, from
    ''' client_DownloadFileCompleted, not from this call.
    ''' </summary>
    Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage

        If optlocal.Checked Then
            Dim localfile As String = txtlocal.Text

            If localfile = "" Then
                MsgBox("Bitte wählen Sie ein gültiges Installationspaket für Kontor R4 aus! ", MsgBoxStyle.Exclamation, "Fehler")
                Exit Function
            End If
            If System.IO.File.Exists(localfile) = True Then
                regdbstart.G_ZIPFILE = localfile
                regdbstart.G_WIZARD.InitNextPage()
                Exit Function
            Else
                MsgBox("Bitte wählen Sie ein gültiges Installationspaket für Kontor R4 aus! ", MsgBoxStyle.Exclamation, "Fehler")
                Exit Function
            End If
        End If

        RaiseEvent EnableNextButton("", False)
        RaiseEvent EnablePrevButton("", False)
        Dim sel As String = vlist.Item(cbversion.Text)
        ' Starting the timer first lets the progress UI appear while the download runs.
        Timer1.Enabled = True
        Download(sel, CG_INSTSERVER, CG_INSTUSERNAME, CG_INSTPASSWD, True)
    End Function

    ''' <summary>
    ''' If the version list cannot be fetched, downloading is disabled and the local-file option is
    ''' forced on, so the user can still continue offline.
    ''' </summary>
    Public Sub PreparePage() Implements IWizardpage.PreparePage
        Timer1.Enabled = False
        ShowPGElements(False)
        Dim succ As Boolean = GetVersionFile()
        cbversion.Enabled = succ
        optdownload.Checked = succ
        optdownload.Enabled = succ
        optlocal.Checked = Not (succ)
    End Sub


    ''' <summary>
    ''' The same Filename serves as both the URL path under the server and the save path under the
    ''' startup folder. In async mode, progress and the result arrive through the client event
    ''' handlers. Only errors thrown while setting up the download reach the Catch, which then
    ''' unlocks navigation.
    ''' </summary>
    Sub Download(ByVal Filename As String, ByVal server As String, ByVal Username As String, ByVal passwd As String, ByVal loadasync As Boolean)
        Try
            client = New WebClient
            Dim uri = New Uri(String.Format("{0}/{1}", server, Filename))
            Dim cred = New System.Net.NetworkCredential(Username, passwd)
            client.Credentials = cred


            If loadasync Then
                client.DownloadFileAsync(uri, Path.Combine(Application.StartupPath, Filename))
            Else
                client.DownloadFile(uri, Path.Combine(Application.StartupPath, Filename))
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
            ShowPGElements(False)
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)

        End Try


    End Sub

    Private Function GetVersionFile() As Boolean
        Try
            Dim nocancel As Boolean = True
            Dim versions As String = ""
            ' Keeps retrying until the download succeeds or the user declines, in which case the
            ' page reports failure.
            Do While nocancel
                Try

                    Dim clientapp = New WebClient
                    Dim uriapp = New Uri(CG_INSTSERVER & "/" & CG_INSTVERSIONFILE)

                    versions = clientapp.DownloadString(uriapp)
                    nocancel = False

                Catch ex As Exception

                    Dim msg As String = "Versions-Datei konnte nicht geladen werden!" + vbCrLf + "Überprüfen Sie Ihre Internetverbindung!" + vbCrLf + vbCrLf + "Soll der Vorgang wiederholt werden?"


                    If MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Fehler") <> MsgBoxResult.Yes Then
                        Return False
                    End If
                End Try
            Loop
            cbversion.Items.Clear()
            vlist = New Hashtable

            ' Lines are split on LF, and Trim removes any trailing CR. Each line needs at least
            ' three semicolon fields: field 1 is the display name and field 2 is the path. For
            ' example, "x;Version 4.1;r4/k41.zip" lists "Version 4.1" mapped to "r4/k41.zip".
            Dim lines() = versions.Split(vbLf)
            For Each a In lines
                a = a.Trim()
                If a.Length > 0 Then
                    Dim fn() = a.Split(";"c)
                    Dim fname As String = fn(1)
                    Dim totpath As String = fn(2)
                    ' A line with fewer than three fields, or a repeated display name, throws. The
                    ' outer Catch then makes the function return False.
                    vlist.Add(fname, totpath)
                    cbversion.Items.Add(fname)
                End If
            Next
            ' With no entries, this throws, so an empty version file also counts as failure.
            cbversion.SelectedIndex = 0
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' A cancelled download only hides the progress UI, because btcancel_Click has already
    ''' re-enabled navigation. On success, the local path is rebuilt from the current combo
    ''' selection.
    ''' </summary>
    Private Sub client_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        client.CancelAsync()
        If e.Cancelled Then
            ShowPGElements(False)
            Exit Sub
        End If
        If e.Error IsNot Nothing Then
            ShowPGElements(False)
            MsgBox(e.Error.Message, MsgBoxStyle.Exclamation, "Fehler")
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)
            Exit Sub
        End If
        regdbstart.G_ZIPFILE = Path.Combine(Application.StartupPath, vlist.Item(cbversion.Text).ToString)
        ShowPGElements(False)
        regdbstart.G_WIZARD.InitNextPage()

    End Sub


    Private Sub clientapp_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles clientapp.DownloadFileCompleted


        ShowPGElements(False)
        client.CancelAsync()
        If e.Cancelled Then
            Exit Sub
        End If
        regdbstart.G_ZIPFILE = Path.Combine(Application.StartupPath, vlist.Item(cbversion.Text).ToString)


        regdbstart.G_WIZARD.InitNextPage()

    End Sub

    ''' <summary>
    ''' Whole megabytes, written by the progress event and read by the timer tick.
    ''' </summary>
    Private akt_mb, max_mb, akt_pro As Integer

    Private Sub client_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' Dividing gives a Double, which the assignment rounds to an Integer. For example,
        ' 1,572,864 bytes is 1.5 MB and becomes 2. An unknown total of -1 rounds to 0.
        max_mb = (e.TotalBytesToReceive / 1024) / 1024
        akt_mb = (e.BytesReceived / 1024) / 1024
        akt_pro = e.ProgressPercentage
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Taking the maximum keeps Value within range when the total is unknown or rounds lower
        ' than the bytes received.
        pb1.Maximum = Math.Max(max_mb, akt_mb)
        pb1.Value = akt_mb
        lbprog.Text = "Download aktiv: " & akt_pro & "% von " & max_mb & " MB"
        ShowPGElements(True)
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so the file picker panel and the version combo always follow the
    ''' current choice.
    ''' </summary>
    Private Sub optlocal_CheckedChanged(sender As Object, e As EventArgs) Handles optlocal.CheckedChanged, optdownload.CheckedChanged
        panselect.Enabled = optlocal.Checked
        panselect.Visible = optlocal.Checked
        cbversion.Enabled = optdownload.Checked
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim fd As OpenFileDialog = New OpenFileDialog
        fd.Filter = "Kontor Installations-Archiv (*.zip)|Kontor*.zip"
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtlocal.Text = fd.FileName
        End If

    End Sub

    ''' <summary>
    ''' Cancelling raises the completion event with Cancelled set. That path only hides the progress
    ''' UI, so navigation is restored here.
    ''' </summary>
    Private Sub btcancel_Click(sender As Object, e As EventArgs) Handles btcancel.Click
        client.CancelAsync()
        RaiseEvent EnableNextButton("", True)
        RaiseEvent EnablePrevButton("", True)
        ShowPGElements(False)

    End Sub

    Private Sub ShowPGElements(ByVal mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode
        ' Hiding the progress elements also stops the timer, which ends progress polling.
        Timer1.Enabled = mode
    End Sub


End Class
