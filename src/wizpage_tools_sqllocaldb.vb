Imports System.IO
Imports System.Runtime.CompilerServices

Public Class wizpage_tools_sqllocaldb
    Implements IWizardpage


    ''' <summary>
    ''' Declared WithEvents so the DownloadFileCompleted and DownloadProgressChanged handlers below
    ''' attach; each Download call assigns a new client, and the handlers follow it.
    ''' </summary>
    Dim WithEvents client As Net.WebClient
    Dim vlist As New Hashtable

    ''' <summary>
    ''' The 64-bit or 32-bit installer URL is picked in DoNextPage from
    ''' Environment.Is64BitOperatingSystem.
    ''' </summary>
    Dim downloadpath_64 As String = "https://install.example/localdb/sqllocaldb_64bit.msi"
    Dim downloadpath_32 As String = "https://install.example/localdb/sqllocaldb_32bit.msi"

    Dim download_url As String = ""
    Dim download_dst As String = ""
    ''' <summary>
    ''' Passed unchanged as the argument string when the downloaded installer is started after the
    ''' download completes.
    ''' </summary>
    Dim setupoptions As String = "IACCEPTSQLNCLILICENSETERMS=YES"

    Public Function DoNextPage() As Boolean Implements IWizardpage.DoNextPage

        ' Both wizard buttons stay disabled through download and install, and come back only on
        ' error, a failing exit code or cancel.
        RaiseEvent EnableNextButton("", False)
        RaiseEvent EnablePrevButton("", False)

        If Environment.Is64BitOperatingSystem Then
            download_url = downloadpath_64
        Else
            download_url = downloadpath_32
        End If

        Dim downloadsfolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
        ' Slashes become backslashes so GetFileName takes the last URL segment; for example
        ' ".../sqllocaldb_64bit.msi" gives "<profile>\Downloads\sqllocaldb_64bit.msi".
        download_dst = downloadsfolder & "\" & IO.Path.GetFileName(download_url.Replace("/", "\"))

        Download(download_url, download_dst)

    End Function
    Public Event EnableNextButton As IWizardpage.EnableNextButtonEventHandler Implements IWizardpage.EnableNextButton
    Public Event EnablePrevButton As IWizardpage.EnablePrevButtonEventHandler Implements IWizardpage.EnablePrevButton

    Public Sub PreparePage() Implements IWizardpage.PreparePage
        Timer1.Enabled = False
        ShowPGElements(False)
        DoNextPage()
    End Sub

    Sub Download(url As String, dstfile As String)
        Try
            client = New Net.WebClient
            Dim uri As New Uri(url)
            ' Writes to the download_dst field set in DoNextPage, the same path the completion
            ' handler later starts.
            client.DownloadFileAsync(uri, download_dst)
            ' The timer polls the progress fields; its first tick makes the bar, label and cancel
            ' button visible.
            Timer1.Start()

        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    Private Sub client_DownloadFileCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        ShowPGElements(False)
        client.CancelAsync()

        ' A cancel comes from btcancel, which already re-enabled the buttons, so nothing more is
        ' done here.
        If e.Cancelled = True Then
            Exit Sub
        End If
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Exclamation, "Fehler")
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)
            Exit Sub
        End If
        Dim si As New ProcessStartInfo(download_dst, setupoptions)
        si.WindowStyle = ProcessWindowStyle.Normal
        Dim MyProcess As New Process With {
                .StartInfo = si
            }
        MyProcess.Start()
        ' WaitForExit blocks the UI thread until the installer ends.
        MyProcess.WaitForExit()
        Dim exitcode As Integer = MyProcess.ExitCode
        MyProcess.Dispose()
        ' 3010: installiert, Neustart erforderlich
        If exitcode <> 0 AndAlso exitcode <> 3010 Then
            MsgBox(String.Format("Die Installation des Datenbank-Servers wurde nicht abgeschlossen (Fehlercode {0}).", exitcode), MsgBoxStyle.Exclamation, "Fehler")
            RaiseEvent EnableNextButton("", True)
            RaiseEvent EnablePrevButton("", True)
            Exit Sub
        End If

        ' Only a finished download and an accepted exit code reach this step, which moves the
        ' wizard forward.
        regdbstart.G_WIZARD.InitNextPage()

    End Sub

    Dim akt_mb As Integer = 0
    Dim max_mb As Integer = 0
    Dim akt_pro As Integer = 0

    Private Sub client_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' Byte counts become whole megabytes; for example, 52428800 bytes gives 50.
        max_mb = CInt(e.TotalBytesToReceive / 1024 / 1024)
        akt_mb = CInt(e.BytesReceived / 1024 / 1024)
        akt_pro = e.ProgressPercentage
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Math.Max keeps Value within Maximum when the total size is unknown and max_mb comes out
        ' as 0.
        pb1.Maximum = Math.Max(max_mb, akt_mb)
        pb1.Value = akt_mb
        lbprog.Text = String.Format("Download aktiv: {0}% von {1} MB", akt_pro, max_mb)
        ShowPGElements(True)

        Application.DoEvents()
    End Sub

    Private Sub btcancel_Click(sender As Object, e As EventArgs) Handles btcancel.Click
        ' CancelAsync ends the download with Cancelled set, which the completion handler returns
        ' on straight away.
        client.CancelAsync()
        RaiseEvent EnableNextButton("", True)
        RaiseEvent EnablePrevButton("", True)
        ShowPGElements(False)
    End Sub


    ''' <summary>
    ''' Bar, label, cancel button and polling timer are always shown or hidden together.
    ''' </summary>
    Private Sub ShowPGElements(mode As Boolean)
        pb1.Visible = mode
        lbprog.Visible = mode
        btcancel.Visible = mode
        Timer1.Enabled = mode
    End Sub


End Class
